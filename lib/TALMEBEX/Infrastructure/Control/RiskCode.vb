Namespace Infrastructure.Control

    ''' <summary>
    ''' The codes of one code list that the screen hands the panel for a combo: Codes are the codes
    ''' that may be picked, AllCodes every code of the list, so an answer stored under a code no
    ''' longer offered still shows.
    ''' </summary>
    Public Class RiskCode
        Public Property Codes As Object
        Public Property AllCodes As Object
    End Class

    ''' <summary>
    ''' What the screen tells the panel about one risk code: the text of its box, the risk's Id
    ''' (the Tag of the box and the key of the risk registries) and whether it is active for the
    ''' participant's type.
    ''' </summary>
    Public Class RiskData
        Public Property Text As String
        Public Property Id As Guid
        Public Property Active As Boolean
    End Class

End Namespace
