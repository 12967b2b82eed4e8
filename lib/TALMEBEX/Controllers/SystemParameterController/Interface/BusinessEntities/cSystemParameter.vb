Namespace SystemParameterController.Interface.BusinessEntities

    ''' <summary>
    ''' A system parameter's value, as text or as a whole number.
    ''' </summary>
    Public Class cSystemParameter
        Public Property CharacterValue As String
        Public Property IntegerValue As Integer?
    End Class

End Namespace
