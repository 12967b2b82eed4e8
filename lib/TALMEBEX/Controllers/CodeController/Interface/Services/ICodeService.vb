Imports TALMEBEX.CodeController.Interface.BusinessEntities

Namespace CodeController.Interface.Services

    ''' <summary>
    ''' The code lists, by code type number.
    ''' </summary>
    Public Interface ICodeService

        ''' <summary>
        ''' The codes of a type, sorted by description when asked; only the active ones when
        ''' activeOnly is True.
        ''' </summary>
        Function GetCodeList(ByVal codeTypeId As Integer, ByVal sortByDescription As Boolean, Optional ByVal activeOnly As Boolean = False) As cCodeType

        ''' <summary>
        ''' The description of a code of a type; empty when the code is unknown.
        ''' </summary>
        Function GetCodeDescription(ByVal codeTypeId As Integer, ByVal code As String) As String

    End Interface

End Namespace
