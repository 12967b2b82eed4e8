Imports TALMEBEX.BFPCController.Interface.BusinessEntities

Namespace BFPCController.Interface.Services

    ''' <summary>
    ''' The breastfeeding peer counselors, by ID.
    ''' </summary>
    Public Interface IBFPCService
        Function GetBFPC(ByVal bfpcId As Guid) As cBFPC
    End Interface

End Namespace
