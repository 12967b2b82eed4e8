Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.Services

    ''' <summary>
    ''' The clinic data of the family being served, handed in by the host.
    ''' </summary>
    Public Interface IClinicServicesDataModuleService

        ''' <summary>
        ''' The loaded family; Nothing until one is loaded.
        ''' </summary>
        ReadOnly Property BenefitFamily As cBenefitFamily

        ''' <summary>
        ''' Stores the family's changes.
        ''' </summary>
        Sub SaveBenefitFamily()

    End Interface

End Namespace
