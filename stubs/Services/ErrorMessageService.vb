' Stand-in for the host's error message service, which reads the messages from the clinic
' database server (not to be had here): they are looked up by number in data\messages.xml.
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services

''' <summary>
''' The messages, each a Message element (ID, MessageBoxType: 16 error, 48 warning, 64
''' information; Text with {0} placeholders).
''' </summary>
Public Class ErrorMessageService
    Implements IErrorMessageService

    Private ReadOnly _messages As XElement

    Public Sub New(ByVal messageFile As String)
        Me._messages = XElement.Load(messageFile)
    End Sub

    ''' <summary>
    ''' A new copy of the message each call; Nothing for an unknown number.
    ''' </summary>
    Public Function GetErrorMessage(ByVal errorMessageId As Integer) As cErrorMessage Implements IErrorMessageService.GetErrorMessage
        Dim found As XElement = Me._messages.<Message>.FirstOrDefault(Function(m As XElement) CInt(m.@ID) = errorMessageId)
        If found Is Nothing Then Return Nothing
        Return New cErrorMessage With {
            .PublicErrorDc = found.@Text,
            .MessageBoxType = CType(found.Attribute("MessageBoxType"), Integer?)}
    End Function

End Class
