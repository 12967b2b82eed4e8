' Runs the clinic interview screen for a family's pregnant, postpartum/breastfeeding, infant and
' child interviews, between an IInterviewView and the clinic-services data service that holds the
' current benefit family. Composite UI injects the collaborators: the constructor takes the data
' and translator services, and write-only properties receive the rest. On view ready the presenter
' caches the future-termination parameter, fills each pregnant interview's last actual delivery
' date, then binds the view; the same fill-then-bind runs after a family refresh and after every
' successful save. The Create and Copy methods build new interviews from earlier ones. The
' Validate methods record blocking text in a shared builder that Save checks before it persists
' anything, and PrepareToClose turns edited infant and child interviews into breastfeeding
' records.
#Region " Option Statements "

Option Explicit On
Option Strict Off

#End Region

#Region " Imports "

Imports System.Text
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.EnterpriseLibrary
Imports TALMEBEX.Infrastructure.Interface.WICExtensions

#End Region

''' <summary>
''' Overrides the base presenter's OnViewReady, OnRefreshFamily, Save, PrepareToClose,
''' ProcessPreClose and EndSave hooks. The generic argument types View as IInterviewView, so every
''' View call here goes through that interface.
''' </summary>
Public Class InterviewViewPresenter
    Inherits CSViewModule.ClinicServicePresenter(Of IInterviewView)

#Region " Fields "

    Private _translator As Infrastructure.Interface.Services.IEntityTranslatorService
    Private _service As ClinicServicesDataModule.Interface.Services.IClinicServicesDataModuleService
    Private _systemParmService As SystemParameterController.Interface.Services.ISystemParameterService
    Private _clinicList As New Infrastructure.Interface.BusinessEntities.ClientList(Of LAClinicCountiesController.Interface.BusinessEntities.cClinicList)
    Private _coderiskService As RiskController.Interface.Services.IRiskService
    Private _interviewService As InterviewStarterController.Interface.Services.IInterviewStarterService
    Private _codeService As CodeController.Interface.Services.ICodeService

    ''' <summary>
    ''' Shared between the Validate methods and Save. Each Validate method replaces it with a new
    ''' builder and appends blocking text to it, and Save persists only when it is Nothing or empty.
    ''' It therefore reflects the last validation run, whichever interview type that run checked.
    ''' ClearAllMessages resets it, so an earlier failure does not block the next Save.
    ''' </summary>
    Private _strErrormsg As StringBuilder
    Private _pregnancyRiskList As Infrastructure.Interface.BusinessEntities.ClientList(Of ClinicServicesDataModule.Interface.BusinessEntities.cPregnantInterviewRisk) = New Infrastructure.Interface.BusinessEntities.ClientList(Of ClinicServicesDataModule.Interface.BusinessEntities.cPregnantInterviewRisk)
    Private _codelocalagencyService As LAClinicCountiesController.Interface.Services.ILocalAgencyService
    Private _loginservice As LoginController.Interface.Services.ILoginService
    Private _BFPCservice As BFPCController.Interface.Services.IBFPCService
    Private _programParticipationService As ProgramParticipationController.Interface.Services.IProgramParticipationService
    ''' <summary>
    ''' Filled by GatherSystemParameters during OnViewReady. GetLatestDate treats Nothing, or a
    ''' parameter with no integer value, as zero extra days.
    ''' </summary>
    Private _futureDateParm As SystemParameterController.Interface.BusinessEntities.cSystemParameter
    ''' <summary>
    ''' Nullable cache that MaxDrinksPerWeek checks first. The getter returns this value when it has
    ''' one and otherwise reads the system parameter.
    ''' </summary>
    Private _maxDrinksPerWeek As Integer?

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Composite UI resolves both constructor arguments from the work item when it builds the
    ''' presenter. The data service supplies the BenefitFamily that Data returns, and Save calls
    ''' SaveBenefitFamily on it.
    ''' </summary>
    Public Sub New(
        <ServiceDependency()> ByVal service As ClinicServicesDataModule.Interface.Services.IClinicServicesDataModuleService,
        <ServiceDependency()> ByVal translator As Infrastructure.Interface.Services.IEntityTranslatorService)
        MyBase.New()
        _service = service
        _translator = translator
    End Sub

#End Region

#Region " Properties "

#Region " Services "

    ''' <summary>
    ''' The ServiceDependency attribute makes Composite UI set this after construction.
    ''' PRAMSDisplay, the DTaP ages, FoodIssuanceCycle and MaxDrinksPerWeek all read through this
    ''' field, so they work only once injection has happened. GatherSystemParameters fetches its own
    ''' copy from the work item instead.
    ''' </summary>
    <ServiceDependency()> _
    Public WriteOnly Property SystemParmService() As SystemParameterController.Interface.Services.ISystemParameterService
        Set(ByVal value As SystemParameterController.Interface.Services.ISystemParameterService)
            _systemParmService = value
        End Set
    End Property

    ''' <summary>
    ''' Read only by GetBFPCName, which resolves an ID to a display name.
    ''' </summary>
    <ServiceDependency()> _
    Public WriteOnly Property BFPCService() As BFPCController.Interface.Services.IBFPCService
        Set(ByVal value As BFPCController.Interface.Services.IBFPCService)
            _BFPCservice = value
        End Set
    End Property

    ''' <summary>
    ''' Backs InterviewStarterPromts, which looks up starter text by participant type and section
    ''' code.
    ''' </summary>
    <ServiceDependency()> _
  Public WriteOnly Property InterviewService() As InterviewStarterController.Interface.Services.IInterviewStarterService
        Set(ByVal value As InterviewStarterController.Interface.Services.IInterviewStarterService)
            _interviewService = value
        End Set
    End Property

    ''' <summary>
    ''' Backs the default RiskCode property. GetParamsRisk and GetRiskName make every risk lookup
    ''' through that property.
    ''' </summary>
    <ServiceDependency()> _
    Public WriteOnly Property RiskService() As RiskController.Interface.Services.IRiskService
        Set(ByVal value As RiskController.Interface.Services.IRiskService)
            _coderiskService = value
        End Set
    End Property

    ''' <summary>
    ''' Supplies the code lists for RiskList and AllRiskList and the single description lookup in
    ''' GetBloodSmokePackPerDay.
    ''' </summary>
    <ServiceDependency()> _
 Public WriteOnly Property CodeService() As CodeController.Interface.Services.ICodeService
        Set(ByVal value As CodeController.Interface.Services.ICodeService)
            _codeService = value
        End Set
    End Property

    ''' <summary>
    ''' Read by GetBFPCChecked to fetch the local agency of the loaded family.
    ''' </summary>
    <ServiceDependency()> _
  Public WriteOnly Property CodeLocalagencyService() As LAClinicCountiesController.Interface.Services.ILocalAgencyService
        Set(ByVal value As LAClinicCountiesController.Interface.Services.ILocalAgencyService)
            _codelocalagencyService = value
        End Set
    End Property

    ''' <summary>
    ''' Program Participation Service used to add Program Sub Type Cash Assistance About Food.
    ''' </summary>
    ''' <value>Program Participation Service</value>
    ''' <remarks></remarks>
    <ServiceDependency()> _
    Public WriteOnly Property ProgramParticipantService() As ProgramParticipationController.Interface.Services.IProgramParticipationService
        Set(ByVal value As ProgramParticipationController.Interface.Services.IProgramParticipationService)
            _programParticipationService = value
        End Set
    End Property

    ''' <summary>
    ''' Injected and stored here, but GetStaffPersonId reads an ILoginService from the work item
    ''' rather than this field.
    ''' </summary>
    <ServiceDependency()> _
    Public WriteOnly Property LoginService() As LoginController.Interface.Services.ILoginService
        Set(ByVal value As LoginController.Interface.Services.ILoginService)
            _loginservice = value
        End Set
    End Property

#End Region

#Region " Event Subscriptions "

    ''' <summary>
    ''' Composite UI calls this on the UI thread whenever the ShowOverAgeAndDeceased topic is
    ''' published. Only the participant header is re-bound, not the whole screen as BindData would
    ''' do.
    ''' </summary>
    <EventSubscription("ShowOverAgeAndDeceased", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnShowingOverAgeAndDeceased(ByVal sender As Object, ByVal e As EventArgs)
        View.BindParticipantHeaderData()
    End Sub

#End Region

    ''' <summary>
    ''' Retrieve values needed from System Parameters
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GatherSystemParameters()
        ' The True argument asks Composite UI to raise an error when the service is missing,
        ' rather than return Nothing. This lookup does not depend on the injected
        ' _systemParmService.
        Dim parameterService As SystemParameterController.Interface.Services.ISystemParameterService = _
            WorkItem.Services.Get(Of SystemParameterController.Interface.Services.ISystemParameterService)(True)

        ' Only the future termination days parameter is cached. GetLatestDate reads its integer
        ' value later and adds that many days to the current date.
        _futureDateParm = parameterService.GetSystemParameter("ClinicServices.FutureTerminationDays")
    End Sub

    ''' <summary>
    ''' Pregnant Interview PRAMS Display flag from system parameter.
    ''' </summary>
    ''' <value>PRAMS Display flag</value>
    ''' <returns>If no Pregnant Interview PRAMS Display value is setup then sets default to YES</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PRAMSDisplay() As String
        Get
            ' Any non-empty character value is returned exactly as stored, so a configured "No"
            ' passes through unchanged. A blank or Nothing character value yields "Yes". The
            ' parameter object itself must exist, because CharacterValue is read from it directly.
            Dim prams As String = String.Empty
            Dim param As SystemParameterController.Interface.BusinessEntities.cSystemParameter = _systemParmService.GetSystemParameter("ClinicServices.Assessment.PregIntrvwPRAMSDisplay")
            If Not String.IsNullOrEmpty(param.CharacterValue) Then
                prams = param.CharacterValue
            Else
                prams = "Yes"
            End If
            Return prams
        End Get
    End Property

    ''' <summary>
    ''' DTap Completion 1st Shot age (months).
    ''' </summary>
    ''' <value>Number of months</value>
    ''' <returns>Completion 1st shot age in months</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DTapCompletionAge1() As Integer
        Get
            ' IntegerValue.Value throws when the parameter has no integer value, so this ages row
            ' must be configured. ValidateInfant and ValidateChild use the four ages as the
            ' boundaries of consecutive month bands: first up to second, second up to third, third
            ' up to fourth, and fourth onward. The bands only partition the ages when the four
            ' values rise in order.
            Return _systemParmService.GetSystemParameter("ClinicServices.DTaPCompletionAge1st").IntegerValue.Value
        End Get
    End Property

    ''' <summary>
    ''' DTaP Completion 2nd Shot age (months).
    ''' </summary>
    ''' <value>Number of months</value>
    ''' <returns>Completion 2nd shot age in months</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DTapCompletionAge2() As Integer
        Get
            ' Upper bound of the first DTaP band, where one shot is enough, and lower bound of the
            ' second, where two are needed.
            Return _systemParmService.GetSystemParameter("ClinicServices.DTaPCompletionAge2nd").IntegerValue.Value
        End Get
    End Property

    ''' <summary>
    ''' DTaP Completion 3rd Shot age (months).
    ''' </summary>
    ''' <value>Number of months</value>
    ''' <returns>Completion 3rd shot age in months</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DTapCompletionAge3() As Integer
        Get
            ' Upper bound of the second DTaP band and lower bound of the third, where three shots
            ' are needed.
            Return _systemParmService.GetSystemParameter("ClinicServices.DTaPCompletionAge3rd").IntegerValue.Value
        End Get
    End Property

    ''' <summary>
    ''' DTaP Completion 4th Shot age (months).
    ''' </summary>
    ''' <value>Number of months</value>
    ''' <returns>Completion 4th shot age in months</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DTapCompletionAge4() As Integer
        Get
            ' From this age on, the validators accept only exactly 4 shots as up to date,
            ' independent of DTapTotal.
            Return _systemParmService.GetSystemParameter("ClinicServices.DTaPCompletionAge4th").IntegerValue.Value
        End Get
    End Property

    ''' <summary>
    ''' DTaP Completion total number of shots.
    ''' </summary>
    ''' <value>Total # of DTaP shots</value>
    ''' <returns>Completion total # of DTaP shots</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DTapTotal() As Integer
        Get
            ' Compared with the entered shot count. An equal count shows "Series is Complete"
            ' before any age check. When the shot record was viewed, a count outside 1 through
            ' this total raises message 10036.
            Return _systemParmService.GetSystemParameter("ClinicServices.DTaPTotal").IntegerValue.Value
        End Get
    End Property

    ''' <summary>
    ''' Foodissuance Cycle from system parameter
    ''' </summary>
    ''' <value>FoodissuanceCycle</value>
    ''' <returns>FoodissuanceCycle</returns>
    ''' <remarks></remarks> 
    Public ReadOnly Property FoodIssuanceCycle() As String
        Get
            ' Returned as the raw character text. No default is applied when the parameter has no
            ' character value.
            Return _systemParmService.GetSystemParameter("FI.FoodIssuanceCycle").CharacterValue
        End Get
    End Property

    ''' <summary>
    ''' Pregnant Interview Maximum allowable Drinks Per Week before showing a warning message and require recording a reason.
    ''' </summary> 
    ''' <returns>Pregnant Interview Maximum allowable Drinks Per Week before showing a warning message</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MaxDrinksPerWeek() As Integer
        Get
            ' Falls back to 0 when neither the cache nor the parameter supplies a value. With a
            ' limit of 0, any positive drinks count, for example 1, exceeds it in ValidatePregnant
            ' and ValidateSupplementControls and raises message 4418.
            Dim intDrinksPerWeek As Integer = 0

            If _maxDrinksPerWeek.HasValue = True Then
                intDrinksPerWeek = _maxDrinksPerWeek.Value
            Else
                Dim paramMaxDrinksPerWek As SystemParameterController.Interface.BusinessEntities.cSystemParameter = _systemParmService.GetSystemParameter("ClinicServices.MaxDrinksPerWeek")
                ' Unlike the DTaP properties, a missing parameter or an empty integer value is
                ' tolerated here and leaves the fallback of 0.
                If paramMaxDrinksPerWek IsNot Nothing Then
                    If paramMaxDrinksPerWek.IntegerValue.HasValue Then
                        intDrinksPerWeek = paramMaxDrinksPerWek.IntegerValue.Value
                    End If
                End If
            End If

            Return intDrinksPerWeek
        End Get
    End Property


    ''' <summary>
    ''' Resolved from the work item on every read. Without the ensure-exists flag, Composite UI
    ''' returns Nothing for a missing service, and the GetStfpID call would then fail.
    ''' </summary>
    Public ReadOnly Property GetStaffPersonId() As System.Guid
        Get
            Dim lgnservice As LoginController.Interface.Services.ILoginService = WorkItem.Services.Get(Of LoginController.Interface.Services.ILoginService)()
            Return lgnservice.GetStfpID
        End Get
    End Property

    ''' <summary>
    ''' Declared Default, so an indexed access on the presenter, such as RiskCode("341"), is
    ''' forwarded to the risk service with that code string. Every caller in this class checks the
    ''' result for Nothing before reading it.
    ''' </summary>
    Default Public ReadOnly Property RiskCode(ByVal riskid As String) As RiskController.Interface.BusinessEntities.cParticipantRiskCode
        Get
            Return _coderiskService.GetRisk(riskid)
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string, not Nothing, when the service has no starter for this participant
    ''' type and section code pair. The caller can bind the result to a control without a check.
    ''' </summary>
    Public ReadOnly Property InterviewStarterPromts(ByVal parttype As String, ByVal sectioncode As String) As String
        Get
            Dim interviewstarterpromt As String = String.Empty
            Dim interviewStarter As InterviewStarterController.Interface.BusinessEntities.cInterviewStarter
            interviewStarter = _interviewService.GetInterviewStarter(parttype, sectioncode)
            If Not interviewStarter Is Nothing Then
                interviewstarterpromt = interviewStarter.StarterText
            End If
            Return interviewstarterpromt
        End Get
    End Property

    ''' <summary>
    ''' Turns risk code strings into the IDs of risk codes whose status is "A". A code that is
    ''' unknown or has another status is dropped silently, so the result can be shorter than the
    ''' input or empty. Callers that pass a single code must test Count before reading index 0.
    ''' </summary>
    Public Function GetParamsRisk(ByVal riskid As String) As List(Of Guid)
        Dim risklist As New List(Of Guid)
        Dim parmList As New List(Of String)
        ' Nothing selects the fixed carry-forward set of 21 codes used by the Copy methods. Any
        ' other value looks up only that one code, which is how 335, 343, 363 and 381 are resolved
        ' elsewhere in this class.
        If riskid Is Nothing Then
            parmList.Add("341")
            parmList.Add("342")
            parmList.Add("343")
            parmList.Add("344")
            parmList.Add("345")
            parmList.Add("346")
            parmList.Add("347")
            parmList.Add("348")
            parmList.Add("349")
            parmList.Add("350")
            parmList.Add("351")
            ' The only suffixed entry in the set. It is matched as text like the others, so the
            ' plain "352" is not part of the carry-forward set.
            parmList.Add("352b")
            parmList.Add("353")
            parmList.Add("354")
            parmList.Add("355")
            parmList.Add("356")
            parmList.Add("358")
            parmList.Add("360")
            parmList.Add("361")
            parmList.Add("362")
            parmList.Add("383")
        Else
            parmList.Add(riskid)
        End If

        Dim coderisk As RiskController.Interface.BusinessEntities.cParticipantRiskCode
        ' One GetRisk call per code, in list order. When a single code is active, its ID is
        ' therefore always at index 0.
        For Each param As String In parmList
            coderisk = RiskCode(param)
            If Not coderisk Is Nothing Then
                If coderisk.Status.IsEqual("A") Then
                    risklist.Add(coderisk.ID)
                End If
            End If

        Next

        Return risklist

    End Function

    ''' <summary>
    ''' Builds "&lt;risk code&gt;-&lt;name&gt;"; for example, ParticipantRiskCd "341" with Name
    ''' "Sample" gives "341-Sample". An unknown code, or one whose status is not "A", gives an empty
    ''' string rather than Nothing.
    ''' </summary>
    Public Function GetRiskName(ByVal riskid As String) As String
        Dim riskname As String = String.Empty
        Dim coderisk As RiskController.Interface.BusinessEntities.cParticipantRiskCode

        coderisk = RiskCode(riskid)
        If Not coderisk Is Nothing Then
            If coderisk.Status.IsEqual("A") Then
                riskname = coderisk.ParticipantRiskCd & "-" & coderisk.Name
            End If
        End If

        Return riskname

    End Function

    ''' <summary>
    ''' Maps a screen key to a code-type number and loads that list with both flags True.
    ''' AllRiskList is the same mapping with the second flag only. The cCodeType created up front is
    ''' returned unchanged, and empty, when the key matches no case or matches a case that assigns
    ''' nothing.
    ''' </summary>
    Public ReadOnly Property RiskList(ByVal codetype As String) As CodeController.Interface.BusinessEntities.cCodeType
        Get
            Dim codetyperisk As New CodeController.Interface.BusinessEntities.cCodeType
            ' With no Option Compare statement, Select Case compares strings in binary order, so
            ' keys must match exactly in case and spacing. For example, "risk341" or "BF Action "
            ' falls through to the empty result.
            Select Case codetype
                Case "Risk341"
                    codetyperisk = _codeService.GetCodeList(117, True, True) ' participant
                Case "Risk342"
                    codetyperisk = _codeService.GetCodeList(118, True, True) ' participant 
                Case "Risk346"
                    codetyperisk = _codeService.GetCodeList(119, True, True) ' participant
                Case "Risk348"
                    codetyperisk = _codeService.GetCodeList(120, True, True) ' participant
                Case "Risk349"
                    codetyperisk = _codeService.GetCodeList(121, True, True) ' participant
                Case "Risk351"
                    codetyperisk = _codeService.GetCodeList(122, True, True) ' participant
                Case "Risk352"
                    codetyperisk = _codeService.GetCodeList(123, True, True) ' participant
                ' "Risk352", "Risk352a" and "Risk352b" are three separate keys with three separate
                ' code types. A lookup for one never returns another's list.
                Case "Risk352a"
                    codetyperisk = _codeService.GetCodeList(200, True, True) ' participant
                Case "Risk352b"
                    codetyperisk = _codeService.GetCodeList(201, True, True) ' participant
                Case "Risk358"
                    codetyperisk = _codeService.GetCodeList(124, True, True) ' participant
                Case "Risk360"
                    codetyperisk = _codeService.GetCodeList(125, True, True) ' participant
                Case "Risk361"
                    codetyperisk = _codeService.GetCodeList(209, True, True) ' participant
                Case "Risk383"
                Case "Pregnancy Feeling"
                    codetyperisk = _codeService.GetCodeList(106, True, True) ' participant
                Case "Vitamin Before Pregnant"
                    codetyperisk = _codeService.GetCodeList(150, True, True) ' participant
                Case "YesNoUnkn"
                    codetyperisk = _codeService.GetCodeList(157, True, True) ' participant
                Case "BF Term Reason"
                    codetyperisk = _codeService.GetCodeList(36, True, True) ' participant 
                Case "BF Action"
                    codetyperisk = _codeService.GetCodeList(34, True, True) ' participant
                Case "Breastmilk Other"
                    codetyperisk = _codeService.GetCodeList(194, True, True) ' participant
                Case "Formula Amount"
                    codetyperisk = _codeService.GetCodeList(193, True, True) ' participant
            End Select
            Return codetyperisk
        End Get
    End Property

    ''' <summary>
    ''' Get all states code from code control based upon the state code
    ''' </summary>
    ''' <value>codetype</value>
    ''' <returns>all states description</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AllRiskList(ByVal codetype As String) As CodeController.Interface.BusinessEntities.cCodeType
        Get
            Dim codetyperisk As New CodeController.Interface.BusinessEntities.cCodeType
            Select Case codetype
                Case "Risk341"
                    codetyperisk = _codeService.GetCodeList(117, True) ' participant
                Case "Risk342"
                    codetyperisk = _codeService.GetCodeList(118, True) ' participant 
                Case "Risk346"
                    codetyperisk = _codeService.GetCodeList(119, True) ' participant
                Case "Risk348"
                    codetyperisk = _codeService.GetCodeList(120, True) ' participant
                Case "Risk349"
                    codetyperisk = _codeService.GetCodeList(121, True) ' participant
                Case "Risk351"
                    codetyperisk = _codeService.GetCodeList(122, True) ' participant
                Case "Risk352"
                    codetyperisk = _codeService.GetCodeList(123, True) ' participant
                Case "Risk352a"
                    codetyperisk = _codeService.GetCodeList(200, True) ' participant
                Case "Risk352b"
                    codetyperisk = _codeService.GetCodeList(201, True) ' participant
                Case "Risk358"
                    codetyperisk = _codeService.GetCodeList(124, True) ' participant
                Case "Risk360"
                    codetyperisk = _codeService.GetCodeList(125, True) ' participant
                Case "Risk361"
                    codetyperisk = _codeService.GetCodeList(209, True) ' participant
                Case "Risk383"
                Case "Pregnancy Feeling"
                    codetyperisk = _codeService.GetCodeList(106, True) ' participant
                Case "Vitamin Before Pregnant"
                    codetyperisk = _codeService.GetCodeList(150, True) ' participant
                Case "YesNoUnkn"
                    codetyperisk = _codeService.GetCodeList(157, True) ' participant
                Case "BF Term Reason"
                    codetyperisk = _codeService.GetCodeList(36, True) ' participant
                Case "BF Action"
                    codetyperisk = _codeService.GetCodeList(34, True) ' participant
                Case "Breastmilk Other"
                    codetyperisk = _codeService.GetCodeList(194, True) ' participant 
                Case "Formula Amount"
                    codetyperisk = _codeService.GetCodeList(193, True) ' participant 
            End Select
            Return codetyperisk
        End Get
    End Property

    ''' <summary>
    ''' Nothing or an empty code returns an empty string without calling the code service. Otherwise
    ''' the description comes from the code service for type 97 and the given value.
    ''' </summary>
    Public ReadOnly Property GetBloodSmokePackPerDay(ByVal codevalue As String) As String
        Get
            Dim codesmokepackperday As String = String.Empty

            If codevalue IsNot Nothing Then
                If codevalue.Length > 0 Then
                    codesmokepackperday = _codeService.GetCodeDescription(97, codevalue)
                End If
            End If

            Return codesmokepackperday
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' tell View to update screen information and sets actual delivery date if necessary
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub OnRefreshFamily()
        'sets actual delivery dates for pregnant interviews if necessary and resets members dictionary
        AssignPreviousActualDeliveryDateForMom()
        'Refresh the screen and update information
        View.BindData()
    End Sub
    ''' <summary>
    ''' Passes the inherited IsRefreshFamily flag through, so the view can ask the presenter whether
    ''' a family has been retrieved.
    ''' </summary>
    Public Function IsFamilyRefreshed() As Boolean
        'tell view if a family has been retrieved for this view
        Return IsRefreshFamily
    End Function

    ''' <summary>
    ''' Read from the data service on every access, so it always reflects the family that service
    ''' currently holds. PrepareToClose, GetBFPCChecked and AssignPreviousActualDeliveryDateForMom
    ''' test it for Nothing first, while InfantBirthDate reads it directly.
    ''' </summary>
    Public ReadOnly Property Data() As ClinicServicesDataModule.Interface.BusinessEntities.cBenefitFamily
        Get
            Return _service.BenefitFamily
        End Get
    End Property

    ''' <summary>
    ''' Order matters here. The base runs first, then the parameter cache is filled for
    ''' GetLatestDate. Last delivery dates are set on the pregnant interviews before BindData, so
    ''' the first binding already shows them.
    ''' </summary>
    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()
        'retrieves some system parameters needed for screen
        GatherSystemParameters()
        'sets actual delivery dates for pregnant interviews if necessary and resets members dictionary
        AssignPreviousActualDeliveryDateForMom()
        View.BindData()
    End Sub

    Public Overrides Sub OnCloseView()
        MyBase.OnCloseView()
    End Sub

    ''' <summary>
    ''' Fills a new pregnant interview from the latest earlier interview of any of the four kinds.
    ''' The medical condition flag is copied when it has a value. Each old risk is recreated on the
    ''' new interview only if its ID is among the active carry-forward risks. The interview passed
    ''' in is changed in place and is also the return value.
    ''' </summary>
    Public Function CopyPreviousToPregnant(ByVal interviewpregnant As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant,
                                  ByVal previousInterview As ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation,
                                  ByVal pregnancy As ClinicServicesDataModule.Interface.BusinessEntities.cPregnancy) As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant

        ' Resolved once, so each old risk needs only a List.Contains check against at most 21 IDs.
        Dim risklist As List(Of Guid) = GetParamsRisk(Nothing)
        ' A multifetal pregnancy adds the active 335 risk first, even when there is no previous
        ' interview. Code 335 is not in the carry-forward set, so the loops below cannot add it a
        ' second time.
        If Not pregnancy Is Nothing Then
            If pregnancy.MultifetalIn Then
                Dim multifetalriskid As List(Of Guid) = GetParamsRisk("335")
                If multifetalriskid.Count > 0 Then
                    Dim interviewpregnantrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cPregnantInterviewRisk(True, interviewpregnant.ID, multifetalriskid(0))
                    interviewpregnant.cPregnantInterviewRiskList.Add(interviewpregnantrisk)
                End If
            End If
        End If
        ' The TypeOf chain picks the source shape. A previous interview of any other type, or
        ' Nothing, skips all copying and leaves at most the multifetal risk.
        If TypeOf previousInterview Is ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant Then
            Dim previouspregnancy As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant = DirectCast(previousInterview, ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant)
            If previouspregnancy.MedicalConditionIn.HasValue Then
                interviewpregnant.MedicalConditionIn = previouspregnancy.MedicalConditionIn
            End If
            If previouspregnancy.cPregnantInterviewRiskList IsNot Nothing Then
                For Each oldrisk As ClinicServicesDataModule.Interface.BusinessEntities.cPregnantInterviewRisk In previouspregnancy.cPregnantInterviewRiskList
                    If risklist.Contains(oldrisk.PRC_ID) Then
                        ' A fresh risk record is built against the new interview's ID. Only
                        ' PRC_ID, RiskCd and RiskList carry over from the old risk; its other
                        ' fields stay behind.
                        Dim interviewpregnantrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cPregnantInterviewRisk(True, interviewpregnant.ID, oldrisk.PRC_ID)
                        interviewpregnantrisk.RiskCd = oldrisk.RiskCd
                        interviewpregnantrisk.RiskList = oldrisk.RiskList
                        interviewpregnant.cPregnantInterviewRiskList.Add(interviewpregnantrisk)
                    End If
                Next
            End If
        ElseIf TypeOf previousInterview Is ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPPBF Then
            Dim breastfeedinterview As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPPBF = DirectCast(previousInterview, ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPPBF)
            If breastfeedinterview.MedicalConditionIn.HasValue Then
                interviewpregnant.MedicalConditionIn = breastfeedinterview.MedicalConditionIn
            End If
            If breastfeedinterview.cPPBFInterviewRiskList IsNot Nothing Then
                For Each oldrisk As ClinicServicesDataModule.Interface.BusinessEntities.cPPBFInterviewRisk In breastfeedinterview.cPPBFInterviewRiskList
                    If risklist.Contains(oldrisk.PRC_ID) Then
                        Dim interviewpregnantrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cPregnantInterviewRisk(True, interviewpregnant.ID, oldrisk.PRC_ID)
                        interviewpregnantrisk.RiskCd = oldrisk.RiskCd
                        interviewpregnantrisk.RiskList = oldrisk.RiskList
                        interviewpregnant.cPregnantInterviewRiskList.Add(interviewpregnantrisk)
                    End If
                Next
            End If
        ElseIf TypeOf previousInterview Is ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild Then
            Dim childinterview As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild = DirectCast(previousInterview, ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild)
            If childinterview.MedicalConditionIn.HasValue Then
                interviewpregnant.MedicalConditionIn = childinterview.MedicalConditionIn
            End If
            If childinterview.cChildInterviewRiskList IsNot Nothing Then
                For Each oldrisk As ClinicServicesDataModule.Interface.BusinessEntities.cChildInterviewRisk In childinterview.cChildInterviewRiskList
                    If risklist.Contains(oldrisk.PRC_ID) Then
                        Dim interviewpregnantrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cPregnantInterviewRisk(True, interviewpregnant.ID, oldrisk.PRC_ID)
                        interviewpregnantrisk.RiskCd = oldrisk.RiskCd
                        interviewpregnantrisk.RiskList = oldrisk.RiskList
                        interviewpregnant.cPregnantInterviewRiskList.Add(interviewpregnantrisk)
                    End If
                Next
            End If
        ElseIf TypeOf previousInterview Is ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant Then
            Dim infantinterview As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant = DirectCast(previousInterview, ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant)
            If infantinterview.MedicalConditionIn.HasValue Then
                interviewpregnant.MedicalConditionIn = infantinterview.MedicalConditionIn
            End If
            If infantinterview.cInfantInterviewRiskList IsNot Nothing Then
                For Each oldrisk As ClinicServicesDataModule.Interface.BusinessEntities.cInfantInterviewRisk In infantinterview.cInfantInterviewRiskList
                    If risklist.Contains(oldrisk.PRC_ID) Then
                        Dim interviewpregnantrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cPregnantInterviewRisk(True, interviewpregnant.ID, oldrisk.PRC_ID)
                        interviewpregnantrisk.RiskCd = oldrisk.RiskCd
                        interviewpregnantrisk.RiskList = oldrisk.RiskList
                        interviewpregnant.cPregnantInterviewRiskList.Add(interviewpregnantrisk)
                    End If
                Next
            End If
        End If

        Return interviewpregnant
    End Function

    ''' <summary>
    ''' Mirrors CopyPreviousToPregnant for a postpartum/breastfeeding interview. The same multifetal
    ''' rule and the same four source shapes apply, and the copied risks are built as
    ''' cPPBFInterviewRisk records. The interview passed in is changed and returned.
    ''' </summary>
    Public Function CopyPreviousToBF(ByVal interviewbf As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPPBF,
                                     ByVal previousInterview As ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation,
                                     ByVal pregnancy As ClinicServicesDataModule.Interface.BusinessEntities.cPregnancy) As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPPBF
        Dim interviewbfriskList As New Infrastructure.Interface.BusinessEntities.ClientList(Of ClinicServicesDataModule.Interface.BusinessEntities.cPPBFInterviewRisk)
        Dim risklist As List(Of Guid) = GetParamsRisk(Nothing)
        If Not pregnancy Is Nothing Then
            If pregnancy.MultifetalIn Then
                Dim multifetalriskid As List(Of Guid) = GetParamsRisk("335")
                If multifetalriskid.Count > 0 Then
                    Dim interviewbfrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cPPBFInterviewRisk(True, interviewbf.ID, multifetalriskid(0))
                    interviewbf.cPPBFInterviewRiskList.Add(interviewbfrisk)
                    ' The only place in this method that sets ComplicationsIn. Copying old risks
                    ' below leaves the flag as it was, even when a copied risk would matter.
                    interviewbf.ComplicationsIn = True
                End If
            End If
        End If
        ' Source branches match those in CopyPreviousToPregnant, so a change to the carry-forward
        ' rules must be made in both methods.
        If TypeOf previousInterview Is ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant Then
            Dim previouspregnancy As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant = DirectCast(previousInterview, ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant)
            If previouspregnancy.MedicalConditionIn.HasValue Then
                interviewbf.MedicalConditionIn = previouspregnancy.MedicalConditionIn
            End If
            If previouspregnancy.cPregnantInterviewRiskList IsNot Nothing Then
                For Each oldrisk As ClinicServicesDataModule.Interface.BusinessEntities.cPregnantInterviewRisk In previouspregnancy.cPregnantInterviewRiskList
                    If risklist.Contains(oldrisk.PRC_ID) Then
                        ' New record against the new interview's ID. Only PRC_ID, RiskCd and
                        ' RiskList are taken from the old risk.
                        Dim interviewbfrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cPPBFInterviewRisk(True, interviewbf.ID, oldrisk.PRC_ID)
                        interviewbfrisk.RiskCd = oldrisk.RiskCd
                        interviewbfrisk.RiskList = oldrisk.RiskList
                        interviewbf.cPPBFInterviewRiskList.Add(interviewbfrisk)
                    End If
                Next
            End If
        ElseIf TypeOf previousInterview Is ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPPBF Then
            Dim breastfeedinterview As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPPBF = DirectCast(previousInterview, ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPPBF)
            If breastfeedinterview.MedicalConditionIn.HasValue Then
                interviewbf.MedicalConditionIn = breastfeedinterview.MedicalConditionIn
            End If
            If breastfeedinterview.cPPBFInterviewRiskList IsNot Nothing Then
                For Each oldrisk As ClinicServicesDataModule.Interface.BusinessEntities.cPPBFInterviewRisk In breastfeedinterview.cPPBFInterviewRiskList
                    If risklist.Contains(oldrisk.PRC_ID) Then
                        Dim interviewbfrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cPPBFInterviewRisk(True, interviewbf.ID, oldrisk.PRC_ID)
                        interviewbfrisk.RiskCd = oldrisk.RiskCd
                        interviewbfrisk.RiskList = oldrisk.RiskList
                        interviewbf.cPPBFInterviewRiskList.Add(interviewbfrisk)
                    End If
                Next
            End If
        ElseIf TypeOf previousInterview Is ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild Then
            Dim childinterview As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild = DirectCast(previousInterview, ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild)
            If childinterview.MedicalConditionIn.HasValue Then
                interviewbf.MedicalConditionIn = childinterview.MedicalConditionIn
            End If
            If childinterview.cChildInterviewRiskList IsNot Nothing Then
                For Each oldrisk As ClinicServicesDataModule.Interface.BusinessEntities.cChildInterviewRisk In childinterview.cChildInterviewRiskList
                    If risklist.Contains(oldrisk.PRC_ID) Then
                        Dim interviewbfrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cPPBFInterviewRisk(True, interviewbf.ID, oldrisk.PRC_ID)
                        interviewbfrisk.RiskCd = oldrisk.RiskCd
                        interviewbfrisk.RiskList = oldrisk.RiskList
                        interviewbf.cPPBFInterviewRiskList.Add(interviewbfrisk)
                    End If
                Next
            End If
        ElseIf TypeOf previousInterview Is ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant Then
            Dim infantinterview As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant = DirectCast(previousInterview, ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant)
            If infantinterview.MedicalConditionIn.HasValue Then
                interviewbf.MedicalConditionIn = infantinterview.MedicalConditionIn
            End If
            If infantinterview.cInfantInterviewRiskList IsNot Nothing Then
                For Each oldrisk As ClinicServicesDataModule.Interface.BusinessEntities.cInfantInterviewRisk In infantinterview.cInfantInterviewRiskList
                    If risklist.Contains(oldrisk.PRC_ID) Then
                        Dim interviewbfrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cPPBFInterviewRisk(True, interviewbf.ID, oldrisk.PRC_ID)
                        interviewbfrisk.RiskCd = oldrisk.RiskCd
                        interviewbfrisk.RiskList = oldrisk.RiskList
                        interviewbf.cPPBFInterviewRiskList.Add(interviewbfrisk)
                    End If
                Next
            End If
        End If

        Return interviewbf
    End Function

    ''' <summary>
    ''' Carries an earlier infant interview into a new one. Risks come from the risklist argument,
    ''' not from oldinfant, and are filtered to active carry-forward IDs. Feeding and shot answers
    ''' come from oldinfant: all four breastfeeding fields are copied when the breastfeeding panel
    ''' is active, and only some of them are copied otherwise.
    ''' </summary>
    Public Function CopyInfantToInfant(ByVal interviewinfant As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant,
                             ByVal risklist As Infrastructure.Interface.BusinessEntities.ClientList(Of ClinicServicesDataModule.Interface.BusinessEntities.cInfantInterviewRisk),
                             ByVal oldinfant As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant) As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant
        ' The first pass selects qualifying risks into a temporary list, and the second builds
        ' fresh records on the new interview. The caller's risklist is only read, never added to
        ' or removed from.
        Dim interviewrisklist As New Infrastructure.Interface.BusinessEntities.ClientList(Of ClinicServicesDataModule.Interface.BusinessEntities.cInfantInterviewRisk)
        Dim selectedrisk As List(Of Guid) = GetParamsRisk(Nothing)
        If risklist IsNot Nothing Then
            For Each selectedrisklist As ClinicServicesDataModule.Interface.BusinessEntities.cInfantInterviewRisk In risklist
                If selectedrisk.Contains(selectedrisklist.PRC_ID) Then
                    interviewrisklist.Add(selectedrisklist)
                End If
            Next
        End If

        For Each listinterviewrisk As ClinicServicesDataModule.Interface.BusinessEntities.cInfantInterviewRisk In interviewrisklist
            ' Each copied risk belongs to the new interview's ID and keeps the old RiskCd and
            ' RiskList.
            Dim interviewinfantrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cInfantInterviewRisk(True, interviewinfant.ID, listinterviewrisk.PRC_ID)
            interviewinfantrisk.RiskCd = listinterviewrisk.RiskCd
            interviewinfantrisk.RiskList = listinterviewrisk.RiskList
            interviewinfant.cInfantInterviewRiskList.Add(interviewinfantrisk)
        Next

        ' Without a previous infant interview everything below is skipped, and the new interview
        ' keeps the defaults it got from CreateInfant.
        If oldinfant IsNot Nothing Then
            If oldinfant.MedicalConditionIn IsNot Nothing Then
                interviewinfant.MedicalConditionIn = oldinfant.MedicalConditionIn
            End If
            'Check if the Breastfeeding panel active to update the Breast feeding and  which fields need to update
            If IsBreastfeedingPanelActive Then
                ' With the panel active, all four breastfeeding fields are copied as they are,
                ' whatever the action code.
                interviewinfant.BFTermRsnCd = oldinfant.BFTermRsnCd
                interviewinfant.BFTermWeekNr = oldinfant.BFTermWeekNr
                interviewinfant.BFActionCd = oldinfant.BFActionCd
                interviewinfant.BreastMilkOtherIn = oldinfant.BreastMilkOtherIn
            Else
                ''BFActionCd
                If oldinfant.BFActionCd IsNot Nothing Then
                    ' With the panel inactive, the action code and its termination week and reason
                    ' carry over only for TERM or NEVR. Any other code leaves the new interview at
                    ' its default. Carrying one of these two codes over also refreshes the current
                    ' breastfeeding family alert.
                    If oldinfant.BFActionCd.IsEqual("TERM") OrElse oldinfant.BFActionCd.IsEqual("NEVR") Then
                        interviewinfant.BFActionCd = oldinfant.BFActionCd
                        interviewinfant.BFTermWeekNr = oldinfant.BFTermWeekNr
                        interviewinfant.BFTermRsnCd = oldinfant.BFTermRsnCd
                        UpdateFamilyAlerts(CSViewModule.Enumerations.FamilyAlertUpdateData.InterviewBfCurrentEntity)
                    End If
                End If

                ' A Nothing flag compared with True gives Nothing, which the If treats as False.
                ' An unanswered flag therefore skips this block.
                If oldinfant.BreastMilkOtherIn = True Then
                    If Not String.IsNullOrWhiteSpace(oldinfant.BreastMilkOtherCd) AndAlso Not oldinfant.BreastMilkOtherCd.IsEqual("NOTH") Then
                        ' True when the old code equals the value AssignCode returns for "RARE",
                        ' and False for any other non-blank code except NOTH; for example, REG
                        ' gives False. A blank or NOTH code leaves the flag at its current value.
                        interviewinfant.BreastMilkOtherRareorReg = (oldinfant.BreastMilkOtherCd.IsEqual(AssignCode("RARE")))
                    End If
                    If Not String.IsNullOrWhiteSpace(oldinfant.FormulaAmountCd) AndAlso Not oldinfant.FormulaAmountCd.IsEqual("NOTH") Then
                        interviewinfant.FormulaAmountRareorReg = (oldinfant.FormulaAmountCd.IsEqual(AssignCode("RARE")))
                    End If
                End If
                ' Keeps the flag only when it was True. False and Nothing both become Nothing, so
                ' a previous "No" must be answered again on the new interview.
                interviewinfant.BreastMilkOtherIn = If(oldinfant.BreastMilkOtherIn = True, oldinfant.BreastMilkOtherIn, Nothing)
            End If
            ' These lines run in both panel modes, after the branch above. BreastMilkOtherCd and
            ' FormulaAmountCd always follow oldinfant, as do all five introduction week fields.
            interviewinfant.BFEverIn = oldinfant.BFEverIn
            interviewinfant.BreastMilkOtherCd = oldinfant.BreastMilkOtherCd
            interviewinfant.OtherIntroducedWeekNr = oldinfant.OtherIntroducedWeekNr
            interviewinfant.OtherFoodIntroducedWeekNr = oldinfant.OtherFoodIntroducedWeekNr
            interviewinfant.OtherIntroducedRegWeekNr = oldinfant.OtherIntroducedRegWeekNr
            interviewinfant.FormulaAmountCd = oldinfant.FormulaAmountCd
            interviewinfant.FormulaIntroducedWeekNr = oldinfant.FormulaIntroducedWeekNr
            interviewinfant.FormulaIntroducedRegWeekNr = oldinfant.FormulaIntroducedRegWeekNr
            ' A missing shot count does not overwrite the new interview's default count.
            If oldinfant.DTapNrValue.HasValue Then
                interviewinfant.DTapNrValue = oldinfant.DTapNrValue
            End If

            interviewinfant.ShotRecordDiscussIn = oldinfant.ShotRecordDiscussIn
            interviewinfant.ShotRecordViewIn = oldinfant.ShotRecordViewIn
        End If

        Return interviewinfant
    End Function

    ''' <summary>
    ''' Carries an earlier child interview into a new one. Unlike the infant copy, the breastfeeding
    ''' panel state is ignored: the termination fields, the shot answers and any non-Nothing action
    ''' code always follow oldchild. The food and formula details are copied only when
    ''' BreastMilkOtherIn was True.
    ''' </summary>
    Public Function CopyChildToChild(ByVal interviewchild As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild,
                                     ByVal risklist As Infrastructure.Interface.BusinessEntities.ClientList(Of ClinicServicesDataModule.Interface.BusinessEntities.cChildInterviewRisk),
                                     ByVal oldchild As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild) As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild
        Dim interviewrisklist As New Infrastructure.Interface.BusinessEntities.ClientList(Of ClinicServicesDataModule.Interface.BusinessEntities.cChildInterviewRisk)
        Dim selectedrisk As List(Of Guid) = GetParamsRisk(Nothing)
        ' The medical condition flag is copied only when it has a value, so a Nothing on the old
        ' interview keeps the new interview's default.
        If oldchild IsNot Nothing AndAlso Not oldchild.MedicalConditionIn Is Nothing Then
            interviewchild.MedicalConditionIn = oldchild.MedicalConditionIn
        End If
        If risklist IsNot Nothing Then
            For Each selectedrisklist As ClinicServicesDataModule.Interface.BusinessEntities.cChildInterviewRisk In risklist
                If selectedrisk.Contains(selectedrisklist.PRC_ID) Then
                    interviewrisklist.Add(selectedrisklist)
                End If
            Next
        End If

        For Each listinterviewrisk As ClinicServicesDataModule.Interface.BusinessEntities.cChildInterviewRisk In interviewrisklist
            ' Fresh child risk records are built against the new interview's ID from the filtered
            ' list, as in the infant copy.
            Dim interviewchildrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cChildInterviewRisk(True, interviewchild.ID, listinterviewrisk.PRC_ID)
            interviewchildrisk.RiskCd = listinterviewrisk.RiskCd
            interviewchildrisk.RiskList = listinterviewrisk.RiskList
            interviewchild.cChildInterviewRiskList.Add(interviewchildrisk)
        Next

        If oldchild IsNot Nothing Then
            interviewchild.BFTermWeekNr = oldchild.BFTermWeekNr
            interviewchild.BFTermRsnCd = oldchild.BFTermRsnCd
            interviewchild.ShotRecordDiscussIn = oldchild.ShotRecordDiscussIn
            interviewchild.ShotRecordViewIn = oldchild.ShotRecordViewIn
            ' Any non-Nothing action code is copied, not only TERM or NEVR. Each copy refreshes
            ' the current breastfeeding family alert.
            If oldchild.BFActionCd IsNot Nothing Then
                interviewchild.BFActionCd = oldchild.BFActionCd
                UpdateFamilyAlerts(CSViewModule.Enumerations.FamilyAlertUpdateData.InterviewBfCurrentEntity)
            End If

            ' Copied as is, including False or Nothing. The block below fills the food and formula
            ' details only when the flag was True, so a False leaves them at their defaults.
            interviewchild.BreastMilkOtherIn = oldchild.BreastMilkOtherIn
            interviewchild.BFEverIn = oldchild.BFEverIn
            If oldchild.BreastMilkOtherIn = True Then
                If Not String.IsNullOrWhiteSpace(oldchild.BreastMilkOtherCd) AndAlso Not oldchild.BreastMilkOtherCd.IsEqual("NOTH") Then
                    interviewchild.BreastMilkOtherRareorReg = oldchild.BreastMilkOtherCd.IsEqual(AssignCode("RARE"))
                End If
                If Not String.IsNullOrWhiteSpace(oldchild.FormulaAmountCd) AndAlso Not oldchild.FormulaAmountCd.IsEqual("NOTH") Then
                    interviewchild.FormulaAmountRareorReg = oldchild.FormulaAmountCd.IsEqual(AssignCode("RARE"))
                End If
                interviewchild.BreastMilkOtherCd = oldchild.BreastMilkOtherCd
                interviewchild.OtherIntroducedWeekNr = oldchild.OtherIntroducedWeekNr
                interviewchild.OtherFoodIntroducedWeekNr = oldchild.OtherFoodIntroducedWeekNr
                interviewchild.OtherIntroducedRegWeekNr = oldchild.OtherIntroducedRegWeekNr
                interviewchild.FormulaAmountCd = oldchild.FormulaAmountCd
                interviewchild.FormulaIntroducedWeekNr = oldchild.FormulaIntroducedWeekNr
                interviewchild.FormulaIntroducedRegWeekNr = oldchild.FormulaIntroducedRegWeekNr
            End If
            If oldchild.DTapNrValue.HasValue Then
                interviewchild.DTapNrValue = oldchild.DTapNrValue
            End If

        End If

        Return interviewchild
    End Function

    ''' <summary>
    ''' Builds a new child interview from an earlier infant interview. Infant risks become child
    ''' risk records. The week fields and the shot answers are always copied, while the action code
    ''' and the rare-or-regular flags move only when the panel is inactive. BreastMilkOtherCd and
    ''' FormulaAmountCd are not copied to the child.
    ''' </summary>
    Public Function CopyInfantToChild(ByVal interviewchild As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild,
                                                              ByVal risklist As Infrastructure.Interface.BusinessEntities.ClientList(Of ClinicServicesDataModule.Interface.BusinessEntities.cInfantInterviewRisk),
                                                              ByVal oldinfant As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant) As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild
        Dim interviewrisklist As New Infrastructure.Interface.BusinessEntities.ClientList(Of ClinicServicesDataModule.Interface.BusinessEntities.cInfantInterviewRisk)
        Dim selectedrisk As List(Of Guid) = GetParamsRisk(Nothing)
        If oldinfant IsNot Nothing AndAlso Not oldinfant.MedicalConditionIn Is Nothing Then
            interviewchild.MedicalConditionIn = oldinfant.MedicalConditionIn
        End If
        If risklist IsNot Nothing Then
            For Each selectedrisklist As ClinicServicesDataModule.Interface.BusinessEntities.cInfantInterviewRisk In risklist
                If selectedrisk.Contains(selectedrisklist.PRC_ID) Then
                    interviewrisklist.Add(selectedrisklist)
                End If
            Next
        End If

        For Each listinterviewrisk As ClinicServicesDataModule.Interface.BusinessEntities.cInfantInterviewRisk In interviewrisklist
            ' A child risk is built from each selected infant risk's PRC_ID, RiskCd and RiskList,
            ' against the child interview's ID.
            Dim interviewchildrisk As New ClinicServicesDataModule.Interface.BusinessEntities.cChildInterviewRisk(True, interviewchild.ID, listinterviewrisk.PRC_ID)
            interviewchildrisk.RiskCd = listinterviewrisk.RiskCd
            interviewchildrisk.RiskList = listinterviewrisk.RiskList
            interviewchild.cChildInterviewRiskList.Add(interviewchildrisk)
        Next

        If oldinfant IsNot Nothing Then
            interviewchild.BFTermWeekNr = oldinfant.BFTermWeekNr
            interviewchild.BFTermRsnCd = oldinfant.BFTermRsnCd
            If oldinfant.DTapNrValue.HasValue Then
                interviewchild.DTapNrValue = oldinfant.DTapNrValue
            End If

            interviewchild.ShotRecordDiscussIn = oldinfant.ShotRecordDiscussIn
            interviewchild.ShotRecordViewIn = oldinfant.ShotRecordViewIn
            interviewchild.BFEverIn = oldinfant.BFEverIn

            ' Copied regardless of panel state or value, including Nothing.
            interviewchild.BreastMilkOtherIn = oldinfant.BreastMilkOtherIn
            interviewchild.OtherIntroducedWeekNr = oldinfant.OtherIntroducedWeekNr
            interviewchild.OtherFoodIntroducedWeekNr = oldinfant.OtherFoodIntroducedWeekNr
            interviewchild.OtherIntroducedRegWeekNr = oldinfant.OtherIntroducedRegWeekNr

            interviewchild.FormulaIntroducedWeekNr = oldinfant.FormulaIntroducedWeekNr
            interviewchild.FormulaIntroducedRegWeekNr = oldinfant.FormulaIntroducedRegWeekNr

            ' With the panel active, BFActionCd stays at the new child's default. With it
            ' inactive, only TERM or NEVR carries over, and each such carry refreshes the current
            ' breastfeeding family alert.
            If Not IsBreastfeedingPanelActive Then
                ''BFActionCd
                If oldinfant.BFActionCd IsNot Nothing Then
                    If oldinfant.BFActionCd.IsEqual("TERM") OrElse oldinfant.BFActionCd.IsEqual("NEVR") Then
                        interviewchild.BFActionCd = oldinfant.BFActionCd
                        UpdateFamilyAlerts(CSViewModule.Enumerations.FamilyAlertUpdateData.InterviewBfCurrentEntity)
                    End If
                End If
                If oldinfant.BreastMilkOtherIn = True Then
                    If Not String.IsNullOrWhiteSpace(oldinfant.BreastMilkOtherCd) AndAlso Not oldinfant.BreastMilkOtherCd.IsEqual("NOTH") Then
                        ' The flags are derived from the infant's codes even though those codes
                        ' themselves are not copied to the child. For example, a RARE food code
                        ' sets BreastMilkOtherRareorReg to True while the child's
                        ' BreastMilkOtherCd keeps its default.
                        interviewchild.BreastMilkOtherRareorReg = oldinfant.BreastMilkOtherCd.IsEqual(AssignCode("RARE"))
                    End If
                    If Not String.IsNullOrWhiteSpace(oldinfant.FormulaAmountCd) AndAlso Not oldinfant.FormulaAmountCd.IsEqual("NOTH") Then
                        interviewchild.FormulaAmountRareorReg = oldinfant.FormulaAmountCd.IsEqual(AssignCode("RARE"))
                    End If
                End If
            End If
        End If

        Return interviewchild
    End Function

    ''' <summary>
    ''' Create an InterviewEvaluation object for a mother
    ''' </summary>
    ''' <param name="participantid">Anyone can own a pregentent interview</param>
    ''' <returns>New Interview Evaluation</returns>
    ''' <remarks></remarks>
    Public Function CreatePregnant(ByVal participantid As Guid) As ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation
        ' Builds a pregnant interview with default values. When an application covers the
        ' interview's RecordedDt, LastADD is set from the latest pregnancy before that
        ' application.
        Dim interviewpregnant As New ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant(True, participantid)
        interviewpregnant.SetDefaultValues()
        ' The application is looked up by RecordedDt as it stands after SetDefaultValues. No
        ' application means LastADD is left unset.
        Dim appl As ClinicServicesDataModule.Interface.BusinessEntities.cApplication = View.CurrentParticipantData.GetApplication(interviewpregnant.RecordedDt.DateTime)
        If Not appl Is Nothing Then
            Dim appldate As Date = appl.ApplicationDt.DateTime
            ' Subtracting one day makes the pregnancy search end the day before the application.
            ' For example, an application on day D searches up to day D minus 1.
            appldate = appldate.AddDays(-1)
            Dim latestpregnancy As ClinicServicesDataModule.Interface.BusinessEntities.cPregnancy = View.CurrentParticipantData.GetLatestPregnancy(appldate)
            If Not latestpregnancy Is Nothing Then
                ' Only the saved actual delivery date counts. A pregnancy without one leaves
                ' LastADD unset, the same rule that AssignPreviousActualDeliveryDateForMom applies
                ' to existing interviews.
                If latestpregnancy.ActualDeliveryDtAsSaved.HasValue Then
                    interviewpregnant.LastADD = latestpregnancy.ActualDeliveryDtAsSaved.Value.DateTime
                End If
            End If
        End If

        Return interviewpregnant
    End Function

    ''' <summary>
    ''' Create an InterviewEvaluation object for a mother
    ''' </summary>
    ''' <param name="participantid">Anyone can own a pregentent interview</param>
    ''' <returns>New Interview Evaluation</returns>
    ''' <remarks></remarks>
    Public Function CreateBreastfeeding(ByVal participantid As Guid, ByVal type As String) As ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation
        ' The type string goes straight to the constructor. Unlike the infant and child factories,
        ' no panel flag or XML file name is set and no family alert is refreshed.
        Dim interviewBF As New ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPPBF(True, participantid, type)
        interviewBF.SetDefaultValues()
        Return interviewBF
    End Function

    ''' <summary>
    ''' Create an InterviewEvaluation object for an infant
    ''' </summary>
    ''' <param name="participantid">Anyone can own a pregentent interview</param>
    ''' <returns>New Interview Evaluation</returns>
    ''' <remarks></remarks>
    Public Function CreateInfant(ByVal participantid As Guid, ByVal recorddt As Date) As ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation
        ' The breastfeeding panel state picks the XML layout file. It is also stored on the
        ' interview, together with FromBF set to False.
        Dim interviewinfant As New ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant(True, participantid)
        If IsBreastfeedingPanelActive Then
            interviewinfant.XMLFileName = "InfantBF.xml"
        End If
        interviewinfant.FromBF = False
        interviewinfant.BreastFeedingPanelActive = IsBreastfeedingPanelActive
        ' RecordedDt is assigned before SetDefaultValues runs, so the caller's date is already in
        ' place when the defaults are applied.
        interviewinfant.RecordedDt = recorddt
        interviewinfant.SetDefaultValues()
        ' Creating an infant or child interview always refreshes the current breastfeeding family
        ' alert.
        UpdateFamilyAlerts(CSViewModule.Enumerations.FamilyAlertUpdateData.InterviewBfCurrentEntity)
        Return interviewinfant
    End Function

    ''' <summary>
    ''' Create an InterviewEvaluation object for a child
    ''' </summary>
    ''' <param name="participantid">Anyone can own a pregentent interview</param>
    ''' <returns>New Interview Evaluation</returns>
    ''' <remarks></remarks>
    Public Function CreateChild(ByVal participantid As Guid) As ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation
        ' Same steps as the two-argument overload, except that RecordedDt is not assigned here, so
        ' the constructor and SetDefaultValues decide it.
        Dim interviewchild As New ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild(True, participantid)
        If IsBreastfeedingPanelActive Then
            interviewchild.XMLFileName = "ChildBF.xml"
        End If
        interviewchild.FromBF = False
        interviewchild.BreastFeedingPanelActive = IsBreastfeedingPanelActive
        interviewchild.SetDefaultValues()
        UpdateFamilyAlerts(CSViewModule.Enumerations.FamilyAlertUpdateData.InterviewBfCurrentEntity)
        Return interviewchild
    End Function

    ''' <summary>
    ''' Create an InterviewEvaluation object for a child
    ''' </summary>
    ''' <param name="participantid">Anyone can own a pregentent interview</param>
    ''' <returns>New Interview Evaluation</returns>
    ''' <remarks></remarks>
    Public Function CreateChild(ByVal participantid As Guid, ByVal recorddt As Date) As ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation
        Dim interviewchild As New ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild(True, participantid)
        If IsBreastfeedingPanelActive Then
            interviewchild.XMLFileName = "ChildBF.xml"
        End If
        interviewchild.FromBF = False
        interviewchild.BreastFeedingPanelActive = IsBreastfeedingPanelActive
        interviewchild.RecordedDt = recorddt
        interviewchild.SetDefaultValues()
        UpdateFamilyAlerts(CSViewModule.Enumerations.FamilyAlertUpdateData.InterviewBfCurrentEntity)
        Return interviewchild
    End Function

    ''' <summary>
    ''' Save the general interview info
    ''' </summary>
    ''' <returns>If the save is successful</returns>
    ''' <remarks></remarks>
    Protected Overrides Function Save() As Boolean
        ' Save persists only when the last validation left no blocking text. Otherwise it shows
        ' that text and returns False without touching the data. A Save with no prior validation
        ' run also proceeds, because a Nothing builder counts as empty.
        Dim saved As Boolean = True

        View.SetFocus()
        If _strErrormsg Is Nothing OrElse _strErrormsg.Length <= 0 Then
            ' Captured before saving, so BindData can return to the same interview afterwards. An
            ' empty GUID skips that targeted rebind.
            Dim currentInterviewId As Guid = View.CurrentinterviewId()

            'Set the interview deleted to true if the interview was deleted in the view
            View.SetValidate()

            'SaveChanges
            _service.SaveBenefitFamily()

            'Change the buttons' status
            View.EnableButtons()

            'Change the infant information
            View.ChangeInfant()

            'Clear all messages
            ClearAllMessages()

            ' for Bug 6827 ; change actual delivery date for mom everytime save.
            AssignPreviousActualDeliveryDateForMom()

            'Bind some objects on the view after updating
            If Not currentInterviewId.Equals(Guid.Empty) Then
                View.BindData(currentInterviewId)
            End If
        Else
            ' All accumulated lines appear together in one information box. Returning False
            ' reports the failure, and EndSave makes the controls read-only only when it is passed
            ' True.
            MessageBox.Show(_strErrormsg.ToString(), "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            saved = False
        End If

        Return saved
    End Function

    ''' <summary>
    ''' Runs only when the breastfeeding panel is inactive and a family is loaded. Each new or
    ''' changed infant and child interview is converted into one or two breastfeeding records on its
    ''' participant. Existing records that share the interview's ID are replaced; otherwise the new
    ''' ones are appended. The view's PrepareToClose runs last in every case.
    ''' </summary>
    Protected Overrides Sub PrepareToClose()
        MyBase.PrepareToClose()
        ' And, not AndAlso, so both sides are evaluated and Data is read even when the panel is
        ' active.
        If Not IsBreastfeedingPanelActive And Data IsNot Nothing Then
            For Each participant As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant In Data.AllParticipants
                If participant.cInterviewInfantList.Count > 0 Then
                    For Each infant As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant In participant.cInterviewInfantList
                        If infant.isNew OrElse infant.isChanged Then

                            ' SplitRecordIfNeeded returns either a second record or Nothing. The
                            ' code below handles both outcomes, replacing or appending one or two
                            ' entries.
                            Dim infantBF As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding = infant.ConvertToBreastfeeding
                            infantBF.ParticipantRef = participant
                            Dim infantBF2 As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding = infantBF.SplitRecordIfNeeded()

                            If Not infantBF Is Nothing Then
                                infantBF.InitializeAgeAndStartDate()

                                'removed old from breastfeeding list
                                If infant.isChanged OrElse (infant.isNew AndAlso participant.cBreastfeedingList.Exists(Function(bf As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding) bf.ID.Equals(infant.ID))) Then
                                    ' FindAll rather than Find, because the split branch expects
                                    ' up to two existing records with this ID.
                                    Dim bfList As List(Of ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding) = participant.cBreastfeedingList.FindAll(Function(bf As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding) bf.ID.Equals(infant.ID))
                                    If infantBF2 Is Nothing Then
                                        ' Without a split, the first existing record is swapped
                                        ' for the single converted record.
                                        Dim bfOld As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding = bfList(0)
                                        participant.cBreastfeedingList.ReplaceTarget(bfOld, infantBF)
                                    Else
                                        infantBF2.InitializeAgeAndStartDate()
                                        ' With a split, the existing record with neither
                                        ' other-food week set is replaced by the first converted
                                        ' record, and the one with neither formula week set by the
                                        ' second. The old records are told apart only by those
                                        ' empty week fields.
                                        Dim bfOldFood As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding = bfList.Find(Function(bf As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding) Not bf.OtherFoodIntroducedWeekNr.HasValue AndAlso Not bf.OtherIntroducedRegWeekNr.HasValue)
                                        participant.cBreastfeedingList.ReplaceTarget(bfOldFood, infantBF)
                                        Dim bfOldForm As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding = bfList.Find(Function(bf As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding) Not bf.FormulaIntroducedWeekNr.HasValue AndAlso Not bf.FormulaIntroducedRegWeekNr.HasValue)
                                        participant.cBreastfeedingList.ReplaceTarget(bfOldForm, infantBF2)

                                    End If
                                Else
                                    ' No existing record to replace, so the converted record, and
                                    ' the second one when the conversion split, are added at the
                                    ' end of the list.
                                    participant.cBreastfeedingList.Add(infantBF)
                                    If infantBF2 IsNot Nothing Then
                                        infantBF2.InitializeAgeAndStartDate()
                                        participant.cBreastfeedingList.Add(infantBF2)
                                    End If

                                End If

                            End If

                        End If


                    Next

                End If

                ' Same conversion and the same replace-or-append rules for child interviews. Any
                ' change to the infant block above needs the same change here.
                If participant.cInterviewChildList.Count > 0 Then
                    For Each child As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild In participant.cInterviewChildList
                        If child.isNew OrElse child.isChanged Then
                            'new child will change to breastfeeding or remove old and add new
                            Dim childBF As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding = child.ConvertToBreastfeeding
                            childBF.ParticipantRef = participant
                            Dim childBF2 As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding = childBF.SplitRecordIfNeeded()

                            If Not childBF Is Nothing Then
                                'child was changed, set termdate which will give child an appropriate resolutiondate
                                childBF.InitializeAgeAndStartDate()


                                'removed old from breastfeeding list
                                If child.isChanged OrElse (child.isNew AndAlso participant.cBreastfeedingList.Exists(Function(bf As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding) bf.ID.Equals(child.ID))) Then
                                    ' Gathers every existing record with the child's ID so the
                                    ' split branch can pick two of them by their empty week
                                    ' fields.
                                    Dim bfList As List(Of ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding) = participant.cBreastfeedingList.FindAll(Function(bf As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding) bf.ID.Equals(child.ID))
                                    If childBF2 Is Nothing Then
                                        Dim bfOld As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding = bfList(0)
                                        participant.cBreastfeedingList.ReplaceTarget(bfOld, childBF)

                                    Else
                                        childBF2.InitializeAgeAndStartDate()
                                        Dim bfOldFood As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding = bfList.Find(Function(bf As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding) Not bf.OtherFoodIntroducedWeekNr.HasValue AndAlso Not bf.OtherIntroducedRegWeekNr.HasValue)
                                        participant.cBreastfeedingList.ReplaceTarget(bfOldFood, childBF)
                                        Dim bfOldForm As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding = bfList.Find(Function(bf As ClinicServicesDataModule.Interface.BusinessEntities.cBreastfeeding) Not bf.FormulaIntroducedWeekNr.HasValue AndAlso Not bf.FormulaIntroducedRegWeekNr.HasValue)
                                        participant.cBreastfeedingList.ReplaceTarget(bfOldForm, childBF2)

                                    End If

                                Else
                                    'added child to applicationlist
                                    participant.cBreastfeedingList.Add(childBF)
                                    If childBF2 IsNot Nothing Then
                                        childBF2.InitializeAgeAndStartDate()
                                        participant.cBreastfeedingList.Add(childBF2)
                                    End If

                                End If

                            End If

                        End If

                    Next

                End If

            Next

        End If
        ' The view's own close preparation runs whether or not any records were converted.
        View.PrepareToClose()

    End Sub

    ''' <summary>
    ''' The base pre-close step runs before the view's.
    ''' </summary>
    Protected Overrides Sub ProcessPreClose()
        MyBase.ProcessPreClose()
        View.ProcessPreClose()
    End Sub

    ''' <summary>
    ''' Controls become read-only only after a completed save. The base EndSave runs afterwards in
    ''' both cases.
    ''' </summary>
    Protected Overrides Sub EndSave(ByVal isDone As Boolean)
        If isDone Then
            View.MakeControlsReadonly()
        End If
        MyBase.EndSave(isDone)
    End Sub
    ''' <summary>
    ''' Shows message 9040 with "Interview" in its first placeholder as a Yes/No question. Only a
    ''' Yes answer returns True.
    ''' </summary>
    Public Function GetDeleteConfirmation() As Boolean
        Dim serviceError As ErrorMessageController.Interface.Services.IErrorMessageService = WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)(True)
        Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage
        errormessage = serviceError.GetErrorMessage(9040)
        errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "Interview")
        Dim dialogresult As DialogResult = MessageBox.Show(errormessage.PublicErrorDc, "Delete Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Return dialogresult.Equals(DialogResult.Yes)
    End Function

    ''' <summary>
    ''' CInt converts the code text and throws for non-numeric input such as "abc". Passing "9040"
    ''' would show the same text as GetDeleteConfirmation, but under the title "Information".
    ''' </summary>
    Public Function GetConfirmation(ByVal errorcode As String) As Boolean
        Dim serviceError As ErrorMessageController.Interface.Services.IErrorMessageService = WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)(True)
        Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage
        errormessage = serviceError.GetErrorMessage(CInt(errorcode))
        errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "Interview")
        Dim dialogresult As DialogResult = MessageBox.Show(errormessage.PublicErrorDc, "Information", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Return dialogresult.Equals(DialogResult.Yes)
    End Function

    ''' <summary>
    ''' Fixed message 4405 in a Yes/No box with an empty title. True means the user answered Yes.
    ''' </summary>
    Public Function GetCurrentlyBreastfeeding() As Boolean
        Dim serviceError As ErrorMessageController.Interface.Services.IErrorMessageService = WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)(True)
        Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage
        errormessage = serviceError.GetErrorMessage(4405)
        errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "Interview")
        Dim dialogresult As DialogResult = MessageBox.Show(errormessage.PublicErrorDc, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Return dialogresult.Equals(DialogResult.Yes)
    End Function

    ''' <summary>
    ''' Fixed message 10048 under the title "Change Breastfeeding Information". Only Yes returns
    ''' True.
    ''' </summary>
    Public Function GetChangeBFInfo() As Boolean
        Dim serviceError As ErrorMessageController.Interface.Services.IErrorMessageService = WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)(True)
        Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage
        errormessage = serviceError.GetErrorMessage(10048)
        errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "Interview")
        Dim dialogresult As DialogResult = MessageBox.Show(errormessage.PublicErrorDc, "Change Breastfeeding Information", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Return dialogresult.Equals(DialogResult.Yes)
    End Function

    ''' <summary>
    ''' Places a sentence built from the name and first birthday in front of message 4406. For an
    ''' infant named Sam, the prefix reads "Infant Sam turns 1 year old on &lt;birth date plus one
    ''' year&gt;." in the user's short date format. AddYears moves a February 29 birth date to
    ''' February 28 of the next year.
    ''' </summary>
    Public Function CreateChildInterview(ByVal infantname As String, ByVal birthdate As Date) As Boolean
        Dim oneyearolddate As String = birthdate.AddYears(1).ToShortDateString()

        Dim messg As String = "Infant " & infantname & " turns 1 year old on " & oneyearolddate & ".  "
        Dim serviceError As ErrorMessageController.Interface.Services.IErrorMessageService = WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)(True)
        Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage
        errormessage = serviceError.GetErrorMessage(4406)
        errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "Interview")
        Dim dialogresult As DialogResult = MessageBox.Show(messg & errormessage.PublicErrorDc, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Return dialogresult.Equals(DialogResult.Yes)
    End Function

    ''' <summary>
    ''' Warning box with only an OK button. The caller supplies the message number as text, which
    ''' CInt converts. The result is True when the box returns OK.
    ''' </summary>
    Public Function ShowRisk335Message(ByVal errorcode As String) As Boolean
        Dim serviceError As ErrorMessageController.Interface.Services.IErrorMessageService = WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)(True)
        Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage
        errormessage = serviceError.GetErrorMessage(CInt(errorcode))
        errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "Interview")
        Dim dialogresult As DialogResult = MessageBox.Show(errormessage.PublicErrorDc, "Interview", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return dialogresult.Equals(DialogResult.OK)
    End Function

    ''' <summary>
    ''' Fixed message 10059 in a warning box with only an OK button, titled "Interview".
    ''' </summary>
    Public Function ShowNoPregnancyMessage() As Boolean
        Dim serviceError As ErrorMessageController.Interface.Services.IErrorMessageService = WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)(True)
        Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage
        errormessage = serviceError.GetErrorMessage(10059)
        errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "Interview")
        Dim dialogresult As DialogResult = MessageBox.Show(errormessage.PublicErrorDc, "Interview", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return dialogresult.Equals(DialogResult.OK)
    End Function

    ''' <summary>
    ''' Gets the list of active program participation types. Filtering by availibility is unnecessary here.
    ''' </summary>
    ''' <value>list of program participation types</value>
    ''' <returns>list of program participation types</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ProgramParticipationList() As Infrastructure.Interface.BusinessEntities.ClientList(Of ProgramParticipationController.Interface.BusinessEntities.cProgramType)
        Get
            Return _programParticipationService.GetProgramParticipations(False)
        End Get
    End Property

    ''' <summary>
    ''' validate the infant information
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ValidateInfant(ByVal infant As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant,
                                    ByVal participant As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant,
                                    ByVal sectionheader As String,
                                    ByVal riskcheckbox As Dictionary(Of String, String)) As Boolean
        ' Collects messages in this order: entity validation, the breastfeeding-description rules
        ' (panel inactive only), the 381 risk, blank risk checkboxes, and the DTaP and shot-record
        ' checks. It also writes derived values back onto the infant: age in weeks, BFEverIn and
        ' three BMIs. Box type 16 makes the result False. Every message is passed to
        ' DisplayErrorMessages, and blocking text collects in _strErrormsg for Save.
        Dim isValid As Boolean = True
        'Initialize a string builder obejct
        _strErrormsg = New StringBuilder()
        Dim serviceError As ErrorMessageController.Interface.Services.IErrorMessageService = WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)()
        Dim errorMessageList As New Infrastructure.Interface.BusinessEntities.ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
        'Validate the infant business entity and add the error message to the messagelist.
        Dim partType As ClinicServicesDataModule.Interface.BusinessEntities.cParticipantType = participant.cParticipantTypeList(0)
        ' Age in weeks at the recorded date is set before validation runs, so any rule that reads
        ' AgeInWeeks sees the value for this interview.
        infant.AgeInWeeks = CType(participant.AgeInWeeks(infant.RecordedDt.DateTime), Short)
        ' Each result is cast to WICValidationResult and its Message parsed with Convert.ToInt32.
        ' Every rule on these entities must therefore emit that result type with a numeric message
        ' ID.
        Dim results As Validation.ValidationResults = Validation.Validation.Validate(infant)
        For Each result As Validation.ValidationResult In results
            Dim msg As Infrastructure.Interface.BusinessEntities.WICValidationResult = DirectCast(result, Infrastructure.Interface.BusinessEntities.WICValidationResult)
            Dim errorMessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(Convert.ToInt32(msg.Message))
            ' Parameters fill the placeholders of the stored text. For example, a stored "{0} is
            ' required" with the parameter "Weight" becomes "Weight is required".
            errorMessage.PublicErrorDc = String.Format(errorMessage.PublicErrorDc, msg.Parameters)

            errorMessageList.Add(errorMessage)
            'Add the message in the string builder if the message box type is ERR.
            If errorMessage.MessageBoxType = 16 Then
                _strErrormsg.AppendLine(errorMessage.PublicErrorDc) 'Only display the warning messages 16 is for error messages.
            End If
        Next
        ' The description rules apply only with the panel inactive. Each rule adds a message
        ' number and its format arguments to a list, and that list is turned into messages after
        ' the Select.
        If Not IsBreastfeedingPanelActive Then
            Dim tpStartPanelList As New List(Of Tuple(Of Integer, String()))()
            ' A Nothing code is treated as empty and reaches Case Else, which reports the missing
            ' breastfeeding description. Surrounding spaces are trimmed before the codes are
            ' matched.
            Select Case If(infant.BFActionCd, String.Empty).Trim()
                Case "BFC"
                    ' BFC matters only for participant type "I". The type is taken from the
                    ' participant's first type entry.
                    If partType.ParticipantTypeCD.IsEqual("I") Then
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4403, New String() {"BF Description"}))
                    End If
                Case "EXCL"
                    ' OriginalValues holds the value from before this edit. In section B, message
                    ' 4401 fires only when the action changed from a previous non-Nothing value to
                    ' EXCL.
                    Dim OldBFAction As String = DirectCast(infant.OriginalValues("BFActionCd"), String)

                    'Check if the Breastfeeding is checked.
                    If sectionheader.IsEqual("B") AndAlso (Not OldBFAction Is Nothing AndAlso OldBFAction <> infant.BFActionCd) Then
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4401, New String() {"Breastfeeding Description"}))
                    End If
                    ' EXCL combined with BreastMilkOtherIn True adds message 4400; False or
                    ' Nothing adds nothing here.
                    If infant.BreastMilkOtherIn = True Then
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Breastfeeding description Excl BF"}))
                    End If
                Case "NEVR"
                    'Defect #6899 (Button Selected and Other Fields Populated)
                    '*********************************************************
                    If infant.BreastMilkOtherIn = False Then
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Breastfeeding description Never BF"}))
                    End If
                    ' The empty Then branch makes this read as "add the message unless the formula
                    ' amount is RARE or REG".
                    If infant.FormulaAmountCd.IsEqual("RARE") OrElse infant.FormulaAmountCd.IsEqual("REG") Then
                    Else
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Formula Blank or Nothing"}))
                    End If

                Case "TERM"
                    ' TERM in section N requires both the termination week and the termination
                    ' reason. Section B skips those two checks.
                    If sectionheader.IsEqual("N") Then
                        If infant.BFTermWeekNr Is Nothing Then
                            tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {"Age of participant when he/she completely stopped breastfeeding or being fed breast milk"}))
                        End If
                    End If

                    If sectionheader.IsEqual("N") AndAlso String.IsNullOrEmpty(infant.BFTermRsnCd) Then
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {"The main reason for stopping breastfeeding"}))
                    End If

                    If infant.BreastMilkOtherIn = False Then
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Breastfeeding description No Longer BF"}))
                    End If

                    ' AndAlso binds tighter than OrElse. The check passes when the other-food code
                    ' is set and not NOTH, or when formula is RARE or REG. For example, NOTH food
                    ' with REG formula passes, while NOTH with NOTH adds "Foods Blank or Nothing".
                    If Not infant.BreastMilkOtherCd.IsEqual("NOTH") AndAlso Not String.IsNullOrWhiteSpace(infant.BreastMilkOtherCd) OrElse (infant.FormulaAmountCd.IsEqual("RARE") OrElse infant.FormulaAmountCd.IsEqual("REG")) Then

                    Else
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Foods Blank or Nothing"}))
                    End If
                Case "PART"
                    'Check if the Breastfeeding is checked.

                    If infant.BreastMilkOtherIn = False Then
                        ' PART with a False other-than-breast-milk answer is flagged; a formula
                        ' amount other than REG or RARE is flagged below.
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Breastfeeding description Part BF"}))
                    End If

                    If infant.FormulaAmountCd.IsEqual("REG") OrElse infant.FormulaAmountCd.IsEqual("RARE") Then

                    Else
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Formula Blank or Nothing"}))
                    End If
                Case "PRIM"
                    'Check if the Breastfeeding is checked.

                    If infant.BreastMilkOtherCd.IsEqual("REG") Then
                        ' PRIM with other food given regularly adds message 4413 with two
                        ' arguments. The same food-or-formula check as TERM follows.
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4413, New String() {"Prim Excl/No F Pkg", "''Regularly''"}))
                    End If
                    If Not infant.BreastMilkOtherCd.IsEqual("NOTH") AndAlso Not String.IsNullOrWhiteSpace(infant.BreastMilkOtherCd) OrElse (infant.FormulaAmountCd.IsEqual("RARE") OrElse infant.FormulaAmountCd.IsEqual("REG")) Then
                    Else
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Foods Blank or Nothing"}))
                    End If
                Case "COMP"
                    ' COMP passes only when other food is REG. RARE, NOTH or blank add the
                    ' message.
                    If infant.BreastMilkOtherCd.IsEqual("REG") Then

                    Else
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Foods Rarely, Blank or Nothing"}))
                    End If
                Case Else
                    tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {"Breastfeeding description"}))
            End Select

            ' BFEverIn is derived from the action code. In section B, any code except NEVR means
            ' True. In section N, only TERM means True, so for example EXCL sets it False there.
            ' Any other section value leaves it unchanged.
            If (Not String.IsNullOrWhiteSpace(infant.BFActionCd)) Then
                If (sectionheader.IsEqual("B")) Then
                    infant.BFEverIn = Not infant.BFActionCd.IsEqual("NEVR")

                End If
                If (sectionheader.IsEqual("N")) Then
                    infant.BFEverIn = infant.BFActionCd.IsEqual("TERM")


                End If
            End If
            ' In section B, an answered other-food code refreshes the current breastfeeding family
            ' alert, even when messages follow.
            If (sectionheader.IsEqual("B")) Then
                If Not String.IsNullOrWhiteSpace(infant.BreastMilkOtherCd) Then
                    UpdateFamilyAlerts(CSViewModule.Enumerations.FamilyAlertUpdateData.InterviewBfCurrentEntity)
                End If

            End If
            ''For Defect ID#:7224
            If infant.BreastMilkOtherIn Is Nothing Then
                tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {String.Concat("Has ", participant.FirstName, " received anything other than breast milk")}))
            ElseIf infant.BreastMilkOtherIn.GetValueOrDefault() Then
                ' Food and formula both blank or NOTH means no frequency was given at all.
                If (String.IsNullOrWhiteSpace(infant.BreastMilkOtherCd) OrElse infant.BreastMilkOtherCd.IsEqual("NOTH")) AndAlso (String.IsNullOrWhiteSpace(infant.FormulaAmountCd) OrElse infant.FormulaAmountCd.IsEqual("NOTH")) Then
                    tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {String.Concat("How often has ", participant.FirstName, " received other food and/or formula")}))
                Else
                    ' Either food week field answers the age question. The formula check below
                    ' likewise accepts either formula week field.
                    If (infant.BreastMilkOtherCd.IsEqual("RARE") OrElse infant.BreastMilkOtherCd.IsEqual("REG")) AndAlso infant.OtherIntroducedRegWeekNr Is Nothing AndAlso infant.OtherFoodIntroducedWeekNr Is Nothing Then
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {String.Concat("How old was ", participant.FirstName, " when he/she first received other foods")}))
                    End If
                    If (infant.FormulaAmountCd.IsEqual("RARE") OrElse infant.FormulaAmountCd.IsEqual("REG")) AndAlso infant.FormulaIntroducedWeekNr Is Nothing AndAlso infant.FormulaIntroducedRegWeekNr Is Nothing Then
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {String.Concat("How old was ", participant.FirstName, " when he/she first received formula")}))
                    End If
                End If
                ' Checked only when the answer above is True. In section B, a formula amount other
                ' than NOTH needs a reason, which is read from BFTermRsnCd.
                If sectionheader.IsEqual("B") AndAlso Not String.IsNullOrWhiteSpace(infant.FormulaAmountCd) AndAlso Not (infant.FormulaAmountCd.IsEqual("NOTH")) AndAlso (String.IsNullOrWhiteSpace(infant.BFTermRsnCd)) Then
                    tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {"The main reason for starting formula"}))

                End If
            End If

            ' All of these messages go into the text that blocks Save, whatever their type.
            ' Any of them therefore stops Save even when the returned value stays True.
            If tpStartPanelList.Count > 0 Then
                ' These messages also go into errorMessageList, so their box type counts toward
                ' the returned value as well.
                For Each tpStartPanel As Tuple(Of Integer, String()) In tpStartPanelList
                    Dim errorMessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(tpStartPanel.Item1)
                    errorMessage.PublicErrorDc = String.Format(errorMessage.PublicErrorDc, tpStartPanel.Item2)
                    errorMessageList.Add(errorMessage)
                    _strErrormsg.AppendLine(errorMessage.PublicErrorDc)
                Next
            End If

        Else

            ' With the panel active, no description messages are produced. Only BFEverIn is
            ' derived, by the same section rules as in the inactive branch.
            If (Not String.IsNullOrWhiteSpace(infant.BFActionCd)) Then
                If (sectionheader.IsEqual("B")) Then
                    infant.BFEverIn = Not infant.BFActionCd.IsEqual("NEVR")
                End If
                If (sectionheader.IsEqual("N")) Then
                    infant.BFEverIn = infant.BFActionCd.IsEqual("TERM")
                End If

            End If

        End If

        ' Each BMI is recomputed from current height and weight on every validation. It is set to
        ' Nothing when either input is missing, so an emptied field never leaves an old BMI
        ' behind.
        If infant.MomHeightInches.HasValue AndAlso infant.MomCurrentWeightLBS.HasValue Then
            infant.BioMotherCurrentBmi = infant.CalculateBMI(infant.MomHeightInches.Value, infant.MomCurrentWeightLBS.Value)
        Else
            infant.BioMotherCurrentBmi = Nothing
        End If
        If infant.DadHeightInches.HasValue AndAlso infant.DadWeightLBS.HasValue Then
            infant.BioFatherCurrentBmi = infant.CalculateBMI(infant.DadHeightInches.Value, infant.DadWeightLBS.Value)
        Else
            infant.BioFatherCurrentBmi = Nothing
        End If
        ' The pre-pregnancy BMI reuses the mother's current height with her pre-pregnancy weight.
        If infant.MomHeightInches.HasValue AndAlso infant.MomPrePregWeightLBS.HasValue Then
            infant.PrepregnancyBmi = infant.CalculateBMI(infant.MomHeightInches.Value, infant.MomPrePregWeightLBS.Value)
        Else
            infant.PrepregnancyBmi = Nothing
        End If
        ' GetParamsRisk("381") runs once for each risk in the list. A match adds message 4402,
        ' which is displayed but not added to the Save-blocking text, so it can affect only the
        ' returned value, through its box type.
        For Each infantrisk As ClinicServicesDataModule.Interface.BusinessEntities.cInfantInterviewRisk In infant.cInfantInterviewRiskList
            Dim multifetrisc As List(Of Guid) = GetParamsRisk("381")
            If multifetrisc.Count > 0 Then
                If multifetrisc.Contains(infantrisk.PRC_ID) Then
                    Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4402)
                    errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "Risk 381")
                    errorMessageList.Add(errormessage)
                End If
            End If
        Next
        ' Each checkbox entry whose text is blank or whitespace adds message 9014 naming the key.
        ' The message goes both to the display and to the Save-blocking text. A Nothing value
        ' throws at Trim.
        For Each key As String In riskcheckbox.Keys
            If String.IsNullOrEmpty(riskcheckbox.Item(key).Trim()) Then
                Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(9014)
                errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, key)
                errorMessageList.Add(errormessage)
                _strErrormsg.AppendLine(errormessage.PublicErrorDc)
            End If
        Next
        'Validation lines for DTap Immunizations and Shot record read
        'Defect # 8451 - DTaP Immunizations changes
        If infant.DTapNrValue.HasValue Then
            ' A count equal to DTapTotal is complete. Otherwise the band of
            ' participant.AgeInMonths sets the minimum count: 1 in band one, 2 in band two, 3 in
            ' band three, and exactly 4 from the fourth age on. With ages of, say, 2, 4, 6 and 15,
            ' a 5-month-old with 1 shot gets "Needs additional shots" and message 4414; with 2
            ' shots it gets "Up to Date".
            If infant.DTapNrValue.Value = DTapTotal Then
                View.BindDtaPtext("Series is Complete")
            Else
                If participant.AgeInMonths >= DTapCompletionAge1 AndAlso participant.AgeInMonths < DTapCompletionAge2 Then
                    If infant.DTapNrValue.Value = 0 Then
                        View.BindDtaPtext("Needs additional shots")
                        ' Message 4414 is displayed and counts toward the result by its box type,
                        ' but it is not added to the Save-blocking text.
                        Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4414)
                        errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "DTaP Immunizations")
                        errorMessageList.Add(errormessage)
                    Else
                        View.BindDtaPtext("Up to Date")
                    End If
                Else
                    If participant.AgeInMonths >= DTapCompletionAge2 AndAlso participant.AgeInMonths < DTapCompletionAge3 Then
                        If infant.DTapNrValue.Value = 0 OrElse infant.DTapNrValue.Value = 1 Then
                            View.BindDtaPtext("Needs additional shots")
                            Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4414)
                            errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "DTaP Immunizations")
                            errorMessageList.Add(errormessage)
                        Else
                            View.BindDtaPtext("Up to Date")
                        End If
                    Else
                        If participant.AgeInMonths >= DTapCompletionAge3 AndAlso participant.AgeInMonths < DTapCompletionAge4 Then
                            If infant.DTapNrValue.Value = 0 OrElse infant.DTapNrValue.Value = 1 OrElse infant.DTapNrValue.Value = 2 Then
                                View.BindDtaPtext("Needs additional shots")
                                Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4414)
                                errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "DTaP Immunizations")
                                errorMessageList.Add(errormessage)
                            Else
                                View.BindDtaPtext("Up to Date")
                            End If
                        Else
                            If participant.AgeInMonths >= DTapCompletionAge4 Then
                                ' From the fourth age on, only exactly 4 counts as up to date. Any
                                ' other count, higher or lower, adds message 4414.
                                If infant.DTapNrValue.Value = 4 Then
                                    View.BindDtaPtext("Up to Date")
                                Else
                                    View.BindDtaPtext("Needs additional shots")
                                    Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4414)
                                    errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "DTaP Immunizations")
                                    errorMessageList.Add(errormessage)
                                End If
                            Else
                                ' Younger than the first completion age: the status text is
                                ' cleared and no message is added.
                                View.BindDtaPtext("")
                            End If
                        End If
                    End If
                End If
            End If
        Else
            View.BindDtaPtext("")
        End If
        ' A viewed shot record needs a shot count. A missing count adds message 9001 both to the
        ' display and to the Save-blocking text.
        If infant.ShotRecordViewIn IsNot Nothing Then
            If infant.ShotRecordViewIn Then
                If Not infant.DTapNrValue.HasValue Then
                    Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(9001)
                    errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "# of DTaP immunizations")
                    errorMessageList.Add(errormessage)
                    _strErrormsg.AppendLine(errormessage.PublicErrorDc)
                End If
            End If
        End If

        ''Defect ID#:7650
        If infant.DTapNrValue.HasValue AndAlso infant.ShotRecordViewIn IsNot Nothing Then
            If infant.ShotRecordViewIn.Value Then
                ' The empty Then branch passes counts from 1 through DTapTotal. With the record
                ' viewed, 0 or anything above the total adds message 10036 and clears the status
                ' text. For example, with a total of 5, counts of 0 and 6 both fail.
                If infant.DTapNrValue.Value >= 1 AndAlso infant.DTapNrValue.Value <= DTapTotal Then
                Else
                    Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(10036)
                    errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "DTaP Immunization", DTapTotal)
                    errorMessageList.Add(errormessage)
                    _strErrormsg.AppendLine(errormessage.PublicErrorDc)
                    View.BindDtaPtext("")
                End If
            End If
        End If


        ' The result depends only on box type 16 across the collected messages. A list without
        ' type 16 still returns True, even while _strErrormsg holds text that blocks Save.
        For Each errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage In errorMessageList
            If errormessage.MessageBoxType.Value = 16 Then
                isValid = False
            End If
        Next
        ' Every message goes to the view, including those of other box types. An empty list leaves
        ' the view with nothing to show.
        DisplayErrorMessages(errorMessageList)
        Return isValid
    End Function

    ''' <summary>
    ''' Returns the earlier of two dates: today plus the future-termination days, or the
    ''' certification end date. Without a certification it returns the current time and ignores the
    ''' parameter. With 30 days and an end date 10 days away, the end date at midnight is returned;
    ''' with an end date 60 days away, the computed date is returned with the current time of day.
    ''' </summary>
    Public Function GetLatestDate(ByVal cert As ClinicServicesDataModule.Interface.BusinessEntities.cCertification) As Date
        Dim firstdate As Date = Date.Now
        Dim returndate As Date = Date.Now
        ' A missing parameter, or one without an integer value, means zero extra days.
        If Not _futureDateParm Is Nothing Then
            If _futureDateParm.IntegerValue.HasValue Then
                firstdate = firstdate.AddDays(_futureDateParm.IntegerValue.Value)
            End If
        End If
        If Not cert Is Nothing Then
            ' Equal dates favour the certification end date, because only a strictly earlier
            ' computed date is returned.
            If firstdate.Date < cert.CertificationEndDt.Date Then
                returndate = firstdate
            Else
                returndate = cert.CertificationEndDt.Date
            End If
        End If
        Return returndate
    End Function

    ''' <summary>
    ''' Starts at one year before today, then moves to the most recent pregnancy's actual delivery
    ''' date when one is set. It then moves again to any family member's birth date that is later
    ''' than the value so far. A loaded family is required, and every participant needs a
    ''' BirthDtDate value.
    ''' </summary>
    Public ReadOnly Property InfantBirthDate(ByVal part As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant) As Date
        Get
            ' DateAdd with a year interval of -1 on Today. Starting from a February 29, it lands
            ' on February 28.
            Dim returndate As Date = DateAdd(DateInterval.Year, -1, Today)
            If Not part.MostRecentPregnancy Is Nothing Then
                If part.MostRecentPregnancy.ActualDeliveryDt.HasValue Then
                    returndate = part.MostRecentPregnancy.ActualDeliveryDt.Value.DateTime
                End If
            End If
            For Each checkpart As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant In Data.AllParticipants
                If checkpart.BirthDtDate.Value > returndate.Date Then
                    returndate = checkpart.BirthDtDate.Value
                End If
            Next
            Return returndate
        End Get
    End Property

    ''' <summary>
    ''' validate the child information
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ValidateChild(ByVal child As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild,
                                    ByVal participant As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant,
                                    ByVal riskcheckbox As Dictionary(Of String, String)) As Boolean
        ' Runs the same kinds of checks as ValidateInfant, in a different order: entity validation
        ' after the ages are set, the BMIs, the 381 risk, blank checkboxes, the breastfeeding
        ' rules when the panel is inactive, and then the DTaP checks. Unlike the infant version,
        ' there is no section header and no pre-pregnancy BMI. The feeding questions apply only
        ' below 24 months.
        Dim isValid As Boolean = True
        'Initialize a string builder obejct
        _strErrormsg = New StringBuilder()
        Dim serviceError As ErrorMessageController.Interface.Services.IErrorMessageService = WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)()
        Dim errorMessageList As New Infrastructure.Interface.BusinessEntities.ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
        'Validate the child business entity and add the error message to the messagelist.
        child.AgeInWeeks = CType(participant.AgeInWeeks(child.RecordedDt.DateTime), Short)
        ' Age in months runs from the birth date to the recorded date, so BirthDtDate must have a
        ' value. Both ages are set before Validation.Validate runs.
        child.AgeInMonths = CType(participant.AgeInMonths(participant.BirthDtDate.Value, child.RecordedDt.DateTime), Short)
        'needs to verify age


        Dim results As Validation.ValidationResults = Validation.Validation.Validate(child)
        For Each result As Validation.ValidationResult In results
            Dim msg As Infrastructure.Interface.BusinessEntities.WICValidationResult = DirectCast(result, Infrastructure.Interface.BusinessEntities.WICValidationResult)
            Dim errorMessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(Convert.ToInt32(msg.Message))
            errorMessage.PublicErrorDc = String.Format(errorMessage.PublicErrorDc, msg.Parameters)

            errorMessageList.Add(errorMessage)
            'Add the message in the string builder if the message box type is ERR.
            If errorMessage.MessageBoxType = 16 Then
                _strErrormsg.AppendLine(errorMessage.PublicErrorDc) 'Only display the warning messages 16 is for error messages.
            End If
        Next



        If Not child.MomHeightInches Is Nothing AndAlso Not child.MomCurrentWeightLBS Is Nothing Then
            child.BioMotherCurrentBmi = child.CalculateBMI(child.MomHeightInches.Value, child.MomCurrentWeightLBS.Value)
        Else
            child.BioMotherCurrentBmi = Nothing
        End If
        If Not child.DadHeightInches Is Nothing AndAlso Not child.DadWeightLBS Is Nothing Then
            child.BioFatherCurrentBmi = child.CalculateBMI(child.DadHeightInches.Value, child.DadWeightLBS.Value)
        Else
            child.BioFatherCurrentBmi = Nothing
        End If
        ' As in the infant check, a 381 match adds message 4402 to the display only, not to the
        ' Save-blocking text.
        For Each childRisk As ClinicServicesDataModule.Interface.BusinessEntities.cChildInterviewRisk In child.cChildInterviewRiskList
            Dim multifetrisc As List(Of Guid) = GetParamsRisk("381")
            If multifetrisc.Count > 0 Then
                If multifetrisc.Contains(childRisk.PRC_ID) Then
                    Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4402)
                    errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "Risk 381")
                    errorMessageList.Add(errormessage)
                End If
            End If
        Next
        For Each key As String In riskcheckbox.Keys
            If String.IsNullOrEmpty(riskcheckbox.Item(key).Trim()) Then
                Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(9014)
                errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, key)
                errorMessageList.Add(errormessage)
                _strErrormsg.AppendLine(errormessage.PublicErrorDc)
            End If
        Next

        ' The empty Then branch means every rule below runs only when the breastfeeding panel is
        ' inactive.
        If IsBreastfeedingPanelActive Then
        Else
            Dim tpStartPanelList As New List(Of Tuple(Of Integer, String()))()
            ' Under 24 months by participant.AgeInMonths, the description and the
            ' other-than-breast-milk question are required. At 24 months or more, only the
            ' action-code checks further down apply.
            If participant.AgeInMonths < 24 Then
                If String.IsNullOrEmpty(child.BFActionCd) Then
                    tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {"Breastfeeding Description"}))
                End If
                If child.BreastMilkOtherIn Is Nothing Then
                    tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {String.Concat("Has ", participant.FirstName, " received anything other than breast milk")}))
                ElseIf child.BreastMilkOtherIn Is Nothing OrElse child.BreastMilkOtherIn.GetValueOrDefault() Then
                    If child.BFActionCd.IsEqual("NEVR") = False AndAlso child.BreastMilkOtherIn IsNot Nothing Then
                        If (String.IsNullOrWhiteSpace(child.BreastMilkOtherCd) OrElse child.BreastMilkOtherCd.IsEqual("NOTH")) AndAlso (String.IsNullOrWhiteSpace(child.FormulaAmountCd) OrElse child.FormulaAmountCd.IsEqual("NOTH")) Then
                            tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {String.Concat("How often has ", participant.FirstName, " received other food and/or formula")}))
                        Else
                            If (child.BreastMilkOtherCd.IsEqual("RARE") OrElse child.BreastMilkOtherCd.IsEqual("REG")) AndAlso child.OtherIntroducedRegWeekNr Is Nothing AndAlso child.OtherFoodIntroducedWeekNr Is Nothing Then
                                tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {String.Concat("How old was ", participant.FirstName, " when he/she first received other foods")}))
                            End If
                            If (child.FormulaAmountCd.IsEqual("RARE") OrElse child.FormulaAmountCd.IsEqual("REG")) AndAlso child.FormulaIntroducedWeekNr Is Nothing AndAlso child.FormulaIntroducedRegWeekNr Is Nothing Then
                                tpStartPanelList.Add(Tuple.Create(Of Integer, String())(9001, New String() {String.Concat("How old was ", participant.FirstName, " when he/she first received formula")}))
                            End If

                        End If

                    End If
                End If

            End If

            ' Any non-empty action except NEVR sets BFEverIn to True, without the section rules
            ' used for infants. NEVR sets it to False, and an empty code leaves it unchanged.
            If Not child.BFActionCd Is Nothing AndAlso Not String.IsNullOrEmpty(child.BFActionCd) Then
                child.BFEverIn = Not child.BFActionCd.IsEqual("NEVR")
            End If

            ' Only four codes are checked against the other-than-breast-milk answer, and each is
            ' flagged only when the answer is False. There is no Case Else, so any other code adds
            ' nothing here.
            Select Case If(child.BFActionCd, String.Empty).Trim()
                Case "EXCL"
                    If child.BreastMilkOtherIn = True Then
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Breastfeeding description Excl BF"}))
                    End If
                Case "NEVR"
                    '*********************************************************
                    If child.BreastMilkOtherIn = False Then
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Breastfeeding description Never BF"}))
                    End If
                Case "TERM"
                    If child.BreastMilkOtherIn = False Then
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Breastfeeding description No Longer BF"}))
                    End If
                Case "PART"
                    If child.BreastMilkOtherIn = False Then
                        tpStartPanelList.Add(Tuple.Create(Of Integer, String())(4400, New String() {"Breastfeeding description Part BF"}))
                    End If
            End Select
            If tpStartPanelList.Count > 0 Then
                For Each tpStartPanel As Tuple(Of Integer, String()) In tpStartPanelList
                    Dim errorMessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(tpStartPanel.Item1)
                    errorMessage.PublicErrorDc = String.Format(errorMessage.PublicErrorDc, tpStartPanel.Item2)
                    errorMessageList.Add(errorMessage)
                    _strErrormsg.AppendLine(errorMessage.PublicErrorDc)
                Next
            End If

        End If
        'here start the DTaP Cases
        If child.DTapNrValue.HasValue Then
            ' Same age bands and counts as in ValidateInfant. Message 4414 affects only the
            ' display and, through its box type, the returned value.
            If child.DTapNrValue.Value = DTapTotal Then
                View.BindDtaPtext("Series is Complete")
            Else
                If participant.AgeInMonths >= DTapCompletionAge1 AndAlso participant.AgeInMonths < DTapCompletionAge2 Then
                    If child.DTapNrValue.Value = 0 Then
                        View.BindDtaPtext("Needs additional shots")
                        Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4414)
                        errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "DTaP Immunizations")
                        errorMessageList.Add(errormessage)
                    Else
                        View.BindDtaPtext("Up to Date")
                    End If
                Else
                    If participant.AgeInMonths >= DTapCompletionAge2 AndAlso participant.AgeInMonths < DTapCompletionAge3 Then
                        If child.DTapNrValue.Value = 0 OrElse child.DTapNrValue.Value = 1 Then
                            View.BindDtaPtext("Needs additional shots")
                            Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4414)
                            errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "DTaP Immunizations")
                            errorMessageList.Add(errormessage)
                        Else
                            View.BindDtaPtext("Up to Date")
                        End If
                    Else
                        If participant.AgeInMonths >= DTapCompletionAge3 AndAlso participant.AgeInMonths < DTapCompletionAge4 Then
                            If child.DTapNrValue.Value = 0 OrElse child.DTapNrValue.Value = 1 OrElse child.DTapNrValue.Value = 2 Then
                                View.BindDtaPtext("Needs additional shots")
                                Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4414)
                                errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "DTaP Immunizations")
                                errorMessageList.Add(errormessage)
                            Else
                                View.BindDtaPtext("Up to Date")
                            End If
                        Else
                            If participant.AgeInMonths >= DTapCompletionAge4 Then
                                If child.DTapNrValue.Value = 4 Then
                                    View.BindDtaPtext("Up to Date")
                                Else
                                    View.BindDtaPtext("Needs additional shots")
                                    Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4414)
                                    errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "DTaP Immunizations")
                                    errorMessageList.Add(errormessage)
                                End If
                            Else
                                View.BindDtaPtext("")
                            End If
                        End If
                    End If
                End If
            End If
        Else
            View.BindDtaPtext("")
        End If
        ' A viewed shot record without a count adds message 9001 to the display and to the
        ' Save-blocking text.
        If child.ShotRecordViewIn IsNot Nothing Then
            If child.ShotRecordViewIn Then
                If Not child.DTapNrValue.HasValue Then

                    Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(9001)
                    errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "# of DTaP immunizations")
                    errorMessageList.Add(errormessage)
                    _strErrormsg.AppendLine(errormessage.PublicErrorDc)
                End If
            End If
        End If
        ''Defect ID#:7650
        If child.DTapNrValue.HasValue AndAlso child.ShotRecordViewIn IsNot Nothing Then
            If child.ShotRecordViewIn.Value Then
                ' The empty Then branch passes counts from 1 through DTapTotal. Anything else,
                ' with the record viewed, adds message 10036 and clears the status text.
                If child.DTapNrValue.Value >= 1 AndAlso child.DTapNrValue.Value <= DTapTotal Then
                Else
                    Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(10036)
                    errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "DTaP Immunization", DTapTotal)
                    errorMessageList.Add(errormessage)
                    _strErrormsg.AppendLine(errormessage.PublicErrorDc)
                    View.BindDtaPtext("")
                End If
            End If
        End If


        ' Only box type 16 turns the result False, so messages of other types are shown without
        ' failing validation.
        For Each errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage In errorMessageList
            If errormessage.MessageBoxType.Value = 16 Then
                isValid = False
            End If
        Next
        DisplayErrorMessages(errorMessageList)
        Return isValid
    End Function

    ''' <summary>
    ''' validate the pregnant information
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ValidatePregnant(ByVal pregnant As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant,
                                               ByVal participant As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant,
                                               ByVal riskcheckbox As Dictionary(Of String, String),
                                               ByVal textboxes As Dictionary(Of String, List(Of TextBox))) As Boolean
        'Initialize a string builder obejct
        _strErrormsg = New StringBuilder()
        ' Collects entity validation results, blank risk checkboxes and three specific checks: a
        ' first-pregnancy answer against the pregnancy list, care after 13 weeks against
        ' gestation, and drinks against the weekly limit. Unlike the infant and child checks, any
        ' message at all makes the result False, whatever its box type.
        Dim serviceError As ErrorMessageController.Interface.Services.IErrorMessageService = WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)()
        Dim errorMessageList As New Infrastructure.Interface.BusinessEntities.ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
        'Validate the pregnant business entity and add the error message to the messagelist.

        Dim results As Validation.ValidationResults = Validation.Validation.Validate(pregnant)
        For Each result As Validation.ValidationResult In results
            Dim msg As Infrastructure.Interface.BusinessEntities.WICValidationResult = DirectCast(result, Infrastructure.Interface.BusinessEntities.WICValidationResult)
            Dim errorMessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(Convert.ToInt32(msg.Message))
            errorMessage.PublicErrorDc = String.Format(errorMessage.PublicErrorDc, msg.Parameters)

            errorMessageList.Add(errorMessage)
            'Add the message in the string builder if the message box type is ERR.
            If errorMessage.MessageBoxType = 16 Then
                _strErrormsg.AppendLine(errorMessage.PublicErrorDc) 'Only display the warning messages 16 is for error messages.
            End If
        Next
        ' Blank checkbox entries add message 9014 naming the key, to both the display and the
        ' Save-blocking text.
        For Each key As String In riskcheckbox.Keys
            If String.IsNullOrEmpty(riskcheckbox.Item(key).Trim()) Then
                Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(9014)
                errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, key)
                errorMessageList.Add(errormessage)
                _strErrormsg.AppendLine(errormessage.PublicErrorDc)
            End If
        Next
        ' FirstPregnancyIn True is checked against a pregnancy list of two or more entries.
        ' Message 4416 is shown and fails the result, but it is not added to the Save-blocking
        ' text.
        If pregnant.FirstPregnancyIn Is Nothing Then
        Else
            If pregnant.FirstPregnancyIn.Value Then
                If participant.cPregnancyList.Count > 1 Then
                    Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4416)

                    errorMessageList.Add(errormessage)
                End If
            End If
        End If


        'Check if the latest pregnancy has a valid program participation type in the application data of the latest pregnancy.
        Dim currentapp As ClinicServicesDataModule.Interface.BusinessEntities.cApplication = participant.CurrentApplication
        If Not currentapp Is Nothing Then
            'Get the last pregnancy after the current application date
            Dim latestpregnancy As ClinicServicesDataModule.Interface.BusinessEntities.cPregnancy = participant.GetLatestPregnancyAfterADate(currentapp.ApplicationDt.DateTime)

        End If
        'Check if the not 13 weeks of pregnancy validation.
        If Not pregnant.CareAfter13WeekIn Is Nothing Then
            If (pregnant.CareAfter13WeekIn) Then
                ' WeeksGestation below 14 raises message 4417, so exactly 13 weeks is still
                ' flagged while 14 passes.
                If (participant.WeeksGestation < 14) Then
                    'Pregnant Interview has pregnancy with Start Date less than 13 weeks
                    Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4417)
                    errorMessageList.Add(errormessage)
                    _strErrormsg.AppendLine(errormessage.PublicErrorDc)
                End If
            End If
        End If
        If Not pregnant.DrinksPerWeekBeforeNr Is Nothing Then
            ' Only a count strictly above the limit is flagged. With MaxDrinksPerWeek at 7, 7
            ' drinks pass and 8 add message 4418 formatted with "past" and the limit. When the
            ' limit is unset it is 0, so any positive count is flagged.
            If pregnant.DrinksPerWeekBeforeNr.Value > MaxDrinksPerWeek Then
                Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4418)
                errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "past", MaxDrinksPerWeek.ToString())
                errorMessageList.Add(errormessage)
                _strErrormsg.AppendLine(errormessage.PublicErrorDc)
            End If

        End If

        If Not pregnant.DrinksPerWeekNowNr Is Nothing Then
            ' The current count uses the same limit and the same message, formatted with
            ' "current".
            If pregnant.DrinksPerWeekNowNr.Value > MaxDrinksPerWeek Then
                Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4418)
                errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "current", MaxDrinksPerWeek.ToString())
                errorMessageList.Add(errormessage)
                _strErrormsg.AppendLine(errormessage.PublicErrorDc)
            End If
        End If

        DisplayErrorMessages(errorMessageList)
        ' Success means no message of any kind, including non-blocking ones from entity
        ' validation.
        Return errorMessageList.Count = 0
    End Function
    Public Function ValidateSupplementControls(ByVal bfeeding As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPPBF,
                                               ByVal riskcheckbox As Dictionary(Of String, String)) As Boolean
        'Initialize a string builder obejct
        _strErrormsg = New StringBuilder()
        ' Checks a postpartum/breastfeeding interview for entity rules, drinks before or during
        ' pregnancy above the weekly limit, current drinking without any amount, blank risk
        ' checkboxes, and risks 363 and 343 selected together. Every message here also goes into
        ' the Save-blocking text. Any message makes the result False.
        Dim serviceError As ErrorMessageController.Interface.Services.IErrorMessageService = WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)()
        Dim errorMessageList As New Infrastructure.Interface.BusinessEntities.ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
        'Validate the business entity and add the error message to the messagelist.
        Dim havebeFI As Boolean = False 'has Be-Fi Group 
        Dim havemultifetal As Boolean = False 'has multifetal

        ' Both single-risk IDs are resolved once. If either code is missing or not status "A", its
        ' list is empty, and the pair check below is skipped.
        Dim risklistBE_fi As List(Of Guid) = GetParamsRisk("343")
        Dim risklistmultifetal As List(Of Guid) = GetParamsRisk("363")
        Dim results As Validation.ValidationResults = Validation.Validation.Validate(bfeeding)
        For Each result As Validation.ValidationResult In results
            Dim msg As Infrastructure.Interface.BusinessEntities.WICValidationResult = DirectCast(result, Infrastructure.Interface.BusinessEntities.WICValidationResult)
            Dim errorMessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(Convert.ToInt32(msg.Message))
            errorMessage.PublicErrorDc = String.Format(errorMessage.PublicErrorDc, msg.Parameters)
            ' Entity messages go into the Save-blocking text whatever their box type, unlike the
            ' other Validate methods, which keep only type 16 there.
            _strErrormsg.Append(errorMessage.PublicErrorDc & vbNewLine)
            errorMessageList.Add(errorMessage)
        Next
        If bfeeding IsNot Nothing AndAlso bfeeding.DrinksPerWeekBeforeNr IsNot Nothing Then
            ' Nullable comparison with the limit: Nothing is filtered out above, and only a count
            ' strictly greater than the limit triggers 4418 with "before pregnancy".
            If bfeeding.DrinksPerWeekBeforeNr > MaxDrinksPerWeek Then
                Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4418)
                errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "before pregnancy", MaxDrinksPerWeek.ToString())
                errorMessageList.Add(errormessage)
                _strErrormsg.AppendLine(errormessage.PublicErrorDc)
            End If

        End If

        If bfeeding IsNot Nothing AndAlso bfeeding.DrinksPerWeekDuringNr IsNot Nothing Then
            ' Same rule for drinks during pregnancy, formatted with "during pregnancy".
            If bfeeding.DrinksPerWeekDuringNr > MaxDrinksPerWeek Then
                Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4418)
                errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "during pregnancy", MaxDrinksPerWeek.ToString())
                errorMessageList.Add(errormessage)
                _strErrormsg.AppendLine(errormessage.PublicErrorDc)
            End If

        End If

        If bfeeding IsNot Nothing Then
            If bfeeding.DrinkingNowIn IsNot Nothing AndAlso bfeeding.DrinkingNowIn.Value Then
                ' When drinking now is True, at least one of the weekly count, the daily count or
                ' a True binge answer must be present. For example, binge True alone passes, while
                ' all three empty, or binge False, adds message 9001.
                If bfeeding.DrinksPerWeekNowNr Is Nothing AndAlso bfeeding.DrinksPerDayNowNr Is Nothing _
                    AndAlso (bfeeding.BingeDrinkingIn Is Nothing OrElse Not bfeeding.BingeDrinkingIn.Value) Then
                    Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(9001)
                    errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "Either Drinks/Wk, Drinks/Day or Binge Drinking")
                    errorMessageList.Add(errormessage)
                    _strErrormsg.AppendLine(errormessage.PublicErrorDc)
                End If
                ' The current weekly count is compared with the limit only while DrinkingNowIn is
                ' True, unlike the before and during counts above.
                If bfeeding.DrinksPerWeekNowNr IsNot Nothing AndAlso bfeeding.DrinksPerWeekNowNr.Value <> 0 _
                    AndAlso bfeeding.DrinksPerWeekNowNr > MaxDrinksPerWeek Then
                    Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4418)
                    errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, "current", MaxDrinksPerWeek.ToString())
                    errorMessageList.Add(errormessage)
                    _strErrormsg.AppendLine(errormessage.PublicErrorDc)
                End If
            End If
        End If
        For Each key As String In riskcheckbox.Keys
            If String.IsNullOrEmpty(riskcheckbox.Item(key).Trim()) Then
                Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(9014)
                errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, key)
                errorMessageList.Add(errormessage)
                _strErrormsg.AppendLine(errormessage.PublicErrorDc)
            End If
        Next
        '***************************Be-Fi Validation*************************

        If risklistBE_fi.Count > 0 AndAlso risklistmultifetal.Count > 0 Then
            For Each ppbfrisk As ClinicServicesDataModule.Interface.BusinessEntities.cPPBFInterviewRisk In bfeeding.cPPBFInterviewRiskList
                Dim objvalueSid As Guid = ppbfrisk.PRC_ID
                If objvalueSid.ToString.IsEqual(risklistBE_fi(0).ToString()) Then
                    havebeFI = True
                End If
                If objvalueSid.ToString.IsEqual(risklistmultifetal(0).ToString()) Then
                    havemultifetal = True
                End If
                If havebeFI AndAlso havemultifetal Then
                    Exit For
                End If
            Next
        End If
        ' Having both 363 and 343 adds message 4400 naming both risks.
        If havebeFI AndAlso havemultifetal Then
            Dim msg As String = "Risk 363 and Risk 343 both"
            Dim errormessage As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = serviceError.GetErrorMessage(4400)
            errormessage.PublicErrorDc = String.Format(errormessage.PublicErrorDc, msg)
            errorMessageList.Add(errormessage)
            _strErrormsg.AppendLine(errormessage.PublicErrorDc)
        End If
        DisplayErrorMessages(errorMessageList)
        Return errorMessageList.Count = 0
    End Function

    ''' <summary>
    ''' Replaces the builder so that old text no longer blocks Save, and passes an empty list to the
    ''' view's message display. Save calls this after a successful save.
    ''' </summary>
    Public Sub ClearAllMessages()
        'Clear the error message list and the error box in the view
        _strErrormsg = New StringBuilder()
        Dim errorMessageList As New Infrastructure.Interface.BusinessEntities.ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
        DisplayErrorMessages(errorMessageList)
    End Sub
    ''' <summary>
    ''' Returns FirstLastName from the BFPC service record for the ID. The record is used without a
    ''' Nothing check, so the ID must refer to an existing record.
    ''' </summary>
    Public Function GetBFPCName(ByVal BFPCId As Guid) As String
        Dim bfpc As BFPCController.Interface.BusinessEntities.cBFPC = _BFPCservice.GetBFPC(BFPCId)
        Return bfpc.FirstLastName
    End Function

    ''' <summary>
    ''' Check if BFPC is checked or not.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBFPCChecked() As Boolean
        ' Returns False when no family is loaded or when the local agency's BFPCIn has no value;
        ' otherwise it returns the stored flag. The agency is fetched by the family's
        ' LocalAgencyId on every call.
        Dim returnvalue As Boolean = False
        Dim lAgency As LAClinicCountiesController.Interface.BusinessEntities.cLocalAgency = Nothing
        If Not Data Is Nothing Then
            lAgency = _codelocalagencyService.GetLocalAgency(Data.LocalAgencyId)
            If lAgency.BFPCIn.HasValue Then
                returnvalue = lAgency.BFPCIn.Value
            End If
        End If

        Return returnvalue


    End Function

    ''' <summary>
    ''' Forwards both arguments to the base implementation unchanged, giving the view a method on
    ''' this presenter to call.
    ''' </summary>
    Public Function DetermineInterviewType11MonthOld(ByVal theDate As Date, ByVal participant As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant) As Byte

        Return MyBase.DetermineInterviewType11MonthOld(theDate, participant)

    End Function

    ''' <summary>
    ''' Assign previous actual Deliverydate if found from pregnancy records for Pregnantn interviews
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AssignPreviousActualDeliveryDateForMom()
        ' For every pregnant interview in the family, finds the application covering its recorded
        ' date and copies the latest saved actual delivery date from before that application into
        ' LastADD. This is the same rule CreatePregnant applies to a new interview. An interview
        ' with no application, no earlier pregnancy or no saved date keeps its current LastADD
        ' rather than having it cleared.
        If Not Data Is Nothing Then
            For Each participant As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant In Data.AllParticipants

                For Each pregnancy As ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant In participant.cInterviewPregnantList
                    Dim applrecord As ClinicServicesDataModule.Interface.BusinessEntities.cApplication = participant.GetApplication(pregnancy.RecordedDt.DateTime)
                    If Not applrecord Is Nothing Then
                        ' One day before the application date. For example, an application on day
                        ' D searches pregnancies up to day D minus 1.
                        Dim appldate As Date = applrecord.ApplicationDt.DateTime.AddDays(-1)
                        Dim prepregnancyrecord As ClinicServicesDataModule.Interface.BusinessEntities.cPregnancy = participant.GetLatestPregnancy(appldate)
                        If Not prepregnancyrecord Is Nothing Then
                            If prepregnancyrecord.ActualDeliveryDtAsSaved.HasValue Then
                                ' Runs on view ready, on family refresh and after each successful
                                ' save, so LastADD is refreshed at each of those points.
                                pregnancy.LastADD = prepregnancyrecord.ActualDeliveryDtAsSaved.Value.DateTime
                            End If
                        End If
                    End If
                Next
            Next
        End If
    End Sub

#End Region

End Class
