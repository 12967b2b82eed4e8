Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace CodeController.Interface.BusinessEntities

    ''' <summary>
    ''' A code list; a combo shows the Description and stores the Code.
    ''' </summary>
    Public Class cCodeType
        Public ReadOnly Property cCodeList As New ClientList(Of cCode)
    End Class

    Public Class cCode
        Public Property Code As String
        Public Property Description As String
    End Class

End Namespace
