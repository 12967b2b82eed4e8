' Stand-in for the host's program participation service, which reads the program types from the
' clinic database server (not to be had here): they are read from data\programs.xml.
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports TALMEBEX.ProgramParticipationController.Interface.BusinessEntities
Imports TALMEBEX.ProgramParticipationController.Interface.Services

''' <summary>
''' The program types, each a Program element (ID, Name, Status "A" active or "I" inactive,
''' NutritionIn).
''' </summary>
Public Class ProgramParticipationService
    Implements IProgramParticipationService

    Private ReadOnly _programs As XElement

    Public Sub New(ByVal programFile As String)
        Me._programs = XElement.Load(programFile)
    End Sub

    ''' <summary>
    ''' The program types; only the active ones, which can be chosen, when filterByAvailability.
    ''' </summary>
    Public Function GetProgramParticipations(ByVal filterByAvailability As Boolean) As ClientList(Of cProgramType) Implements IProgramParticipationService.GetProgramParticipations
        Dim programs As New ClientList(Of cProgramType)
        For Each program As XElement In Me._programs.<Program>
            If filterByAvailability AndAlso Not program.@Status.IsEqual("A") Then Continue For
            programs.Add(New cProgramType With {
                .ID = CType(program.Attribute("ID"), Guid),
                .Name = program.@Name,
                .Status = program.@Status,
                .NutritionIn = CType(program.Attribute("NutritionIn"), Boolean)})
        Next
        Return programs
    End Function

End Class
