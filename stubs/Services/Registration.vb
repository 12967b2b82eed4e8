' The host's part of handing its services to a module: registers the stand-ins of this project.
Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.BFPCController.Interface.Services
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.InterviewStarterController.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.ProgramParticipationController.Interface.Services
Imports TALMEBEX.RiskController.Interface.Services
Imports TALMEBEX.SystemParameterController.Interface.Services

Public Module Registration

    ''' <summary>
    ''' Registers every stand-in in the work item's services under its interface type, on the data
    ''' files of dataFolder; the family comes from familyFile when one is given, else from
    ''' dataFolder\family.xml.
    ''' </summary>
    Public Sub Register(ByVal workItem As WorkItem, ByVal dataFolder As String, Optional ByVal familyFile As String = Nothing)
        Dim services As ServiceCollection = workItem.Services
        Dim staffFile As String = Path.Combine(dataFolder, "staff.xml")
        services.Add(Of IClinicServicesDataModuleService)(New FamilyDataService(If(familyFile, Path.Combine(dataFolder, "family.xml"))))
        services.Add(Of ISystemParameterService)(New SystemParameterService(Path.Combine(dataFolder, "parameters.xml")))
        services.Add(Of IRiskService)(New RiskService(Path.Combine(dataFolder, "risks.xml")))
        services.Add(Of ICodeService)(New CodeService(Path.Combine(dataFolder, "codes.xml")))
        services.Add(Of IInterviewStarterService)(New InterviewStarterService(Path.Combine(dataFolder, "starters.xml")))
        services.Add(Of ILocalAgencyService)(New LocalAgencyService(Path.Combine(dataFolder, "agencies.xml")))
        services.Add(Of IBFPCService)(New BFPCService(Path.Combine(dataFolder, "counselors.xml")))
        services.Add(Of IProgramParticipationService)(New ProgramParticipationService(Path.Combine(dataFolder, "programs.xml")))
        services.Add(Of IErrorMessageService)(New ErrorMessageService(Path.Combine(dataFolder, "messages.xml")))
        services.Add(Of ILoginService)(New LoginService(staffFile))
        services.Add(Of ISecurityService)(New SecurityService(staffFile))
        services.Add(Of IHIEService)(New HIEService(Path.Combine(dataFolder, "hie.xml")))
        services.Add(Of IEntityTranslatorService)(New EntityTranslatorService())
    End Sub

End Module
