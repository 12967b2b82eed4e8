Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities

Namespace ErrorMessageController.Interface.Services

    Public Interface IErrorMessageService

        ''' <summary>
        ''' A new copy of the message each call, so the caller may fill its placeholders.
        ''' </summary>
        Function GetErrorMessage(ByVal errorMessageId As Integer) As cErrorMessage

    End Interface

End Namespace
