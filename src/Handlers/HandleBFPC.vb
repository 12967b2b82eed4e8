Imports TALMEBEX.Infrastructure.Control

Namespace Handlers
    ''' <summary>
    ''' Offers the breastfeeding peer counselor interest question only where it may be asked.
    ''' </summary>
    Public Class HandleBFPC
        Implements IHandleBFPC

        ''' <summary>
        ''' The question is enabled when canShow is set, that is when the local agency has peer
        ''' counselors; otherwise it stays disabled.
        ''' </summary>
        Public Sub DisableBFPCInterest(ByVal canShow As Boolean, ByVal pnlMain As EvaluationPanel) Implements IHandleBFPC.DisableBFPCInterest
            Dim question As YesNoType = Nothing
            If pnlMain.YesNoControls.TryGetValue("BFPCInterestIn", question) Then
                question.Enabled = canShow
            End If
        End Sub

    End Class
End Namespace
