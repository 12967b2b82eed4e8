Namespace ErrorMessageController.Interface.BusinessEntities

    ''' <summary>
    ''' A message shown to the user, with {0} placeholders. MessageBoxType is the message box
    ''' icon: 16 an error (it blocks the save), 48 a warning, 64 information.
    ''' </summary>
    Public Class cErrorMessage
        Public Property PublicErrorDc As String
        Public Property MessageBoxType As Integer?
    End Class

End Namespace
