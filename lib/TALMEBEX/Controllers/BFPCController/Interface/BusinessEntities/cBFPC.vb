Namespace BFPCController.Interface.BusinessEntities

    ''' <summary>
    ''' A breastfeeding peer counselor, as IBFPCService.GetBFPC returns it by ID.
    ''' </summary>
    Public Class cBFPC
        Public Property FirstLastName As String
    End Class

End Namespace
