Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace RiskController.Interface.BusinessEntities

    ''' <summary>
    ''' A participant risk code with its status ("A" active) and its status per participant type.
    ''' </summary>
    Public Class cParticipantRiskCode
        Public Property ID As Guid
        Public Property ParticipantRiskCd As String
        Public Property Name As String
        Public Property Status As String
        Public ReadOnly Property cParticipantRiskCodePriorityList As New ClientList(Of cParticipantRiskCodePriority)
    End Class

    ''' <summary>
    ''' The status of a risk code for one participant type.
    ''' </summary>
    Public Class cParticipantRiskCodePriority
        Public Property ParticipantTypeCd As String
        Public Property Status As String
    End Class

End Namespace
