' Stand-in for the host's code service, which reads the code lists from the clinic database
' server (not to be had here): they are looked up by code type number in data\codes.xml.
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.WICExtensions

''' <summary>
''' The code lists, each a CodeType element (ID, Name) holding Code elements (Code, Description,
''' Status "A" active or "I" inactive) in their usual order.
''' </summary>
Public Class CodeService
    Implements ICodeService

    Private ReadOnly _codeTypes As XElement

    Public Sub New(ByVal codeFile As String)
        Me._codeTypes = XElement.Load(codeFile)
    End Sub

    ''' <summary>
    ''' The codes of the type (none for an unknown type), only the active ones when activeOnly,
    ''' sorted by description when asked.
    ''' </summary>
    Public Function GetCodeList(ByVal codeTypeId As Integer, ByVal sortByDescription As Boolean, Optional ByVal activeOnly As Boolean = False) As cCodeType Implements ICodeService.GetCodeList
        Dim codes As IEnumerable(Of XElement) = Me.Codes(codeTypeId).Where(Function(c As XElement) Not activeOnly OrElse c.@Status.IsEqual("A"))
        If sortByDescription Then codes = codes.OrderBy(Function(c As XElement) c.@Description, StringComparer.CurrentCultureIgnoreCase)
        Dim codeType As New cCodeType
        For Each code As XElement In codes
            codeType.cCodeList.Add(New cCode With {.Code = code.@Code, .Description = code.@Description})
        Next
        Return codeType
    End Function

    ''' <summary>
    ''' The description of the code, active or not; empty when the code is unknown.
    ''' </summary>
    Public Function GetCodeDescription(ByVal codeTypeId As Integer, ByVal code As String) As String Implements ICodeService.GetCodeDescription
        Dim found As XElement = Me.Codes(codeTypeId).FirstOrDefault(Function(c As XElement) c.@Code.IsEqual(code))
        Return If(found Is Nothing, String.Empty, found.@Description)
    End Function

    Private Function Codes(ByVal codeTypeId As Integer) As IEnumerable(Of XElement)
        Return Me._codeTypes.<CodeType>.Where(Function(t As XElement) CInt(t.@ID) = codeTypeId).<Code>
    End Function

End Class
