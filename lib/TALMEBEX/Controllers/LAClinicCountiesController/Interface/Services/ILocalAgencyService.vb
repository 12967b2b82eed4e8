Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities

Namespace LAClinicCountiesController.Interface.Services

    Public Interface ILocalAgencyService
        ''' <summary>
        ''' Finds a local agency by ID; its BFPCIn flag, for peer counseling, may be Nothing.
        ''' </summary>
        Function GetLocalAgency(ByVal localAgencyId As Guid) As cLocalAgency
    End Interface

End Namespace
