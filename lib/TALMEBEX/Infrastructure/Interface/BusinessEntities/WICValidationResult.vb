Imports Microsoft.Practices.EnterpriseLibrary.Validation

Namespace Infrastructure.Interface.BusinessEntities

    ''' <summary>
    ''' A broken rule whose Message is the id of the error message to show, with the values that
    ''' fill the message's placeholders.
    ''' </summary>
    Public Class WICValidationResult
        Inherits ValidationResult

        Public Sub New(ByVal messageId As Integer, ByVal ParamArray parameters As Object())
            MyBase.New(messageId.ToString())
            Me.Parameters = parameters
        End Sub

        Public ReadOnly Property Parameters As Object()
    End Class

End Namespace
