Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ProgramParticipationController.Interface.BusinessEntities

Namespace ProgramParticipationController.Interface.Services

    ''' <summary>
    ''' The program types a participant can take part in.
    ''' </summary>
    Public Interface IProgramParticipationService
        Function GetProgramParticipations(ByVal filterByAvailability As Boolean) As ClientList(Of cProgramType)
    End Interface

End Namespace
