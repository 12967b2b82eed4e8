Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.ClinicServicesDataModule
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Constants
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.SystemParameterController.Interface.Services

Namespace CSViewModule

    ''' <summary>
    ''' Base of the clinic-services presenters. The shell's Save, Close and family-refreshed
    ''' actions reach it as work-item event topics and run its overridable steps; it also holds
    ''' what the screens share: rights, system parameters, messages, family alerts and HIE data.
    ''' The view's base form is reached by casting the view.
    ''' </summary>
    Public Class ClinicServicePresenter(Of TView)

#Region "Fields"

        Private Const BreastfeedingPanelParameter As String = "ClinicServices.BreastfeedingPanelActive"
        Private Const ChildInterviewAgeInMonths As Integer = 11
        Private _isRefreshFamily As Boolean

#End Region

#Region "Properties"

        Public Property View As TView

        <ServiceDependency()>
        Public Property WorkItem As WorkItem

        ''' <summary>
        ''' True once the shell has refreshed the family while this screen was open.
        ''' </summary>
        Protected ReadOnly Property IsRefreshFamily As Boolean
            Get
                Return Me._isRefreshFamily
            End Get
        End Property

        ''' <summary>
        ''' True when the system parameter ClinicServices.BreastfeedingPanelActive is "Y".
        ''' </summary>
        Public ReadOnly Property IsBreastfeedingPanelActive As Boolean
            Get
                Dim parameter = Me.WorkItem.Services.Get(Of ISystemParameterService)(True).GetSystemParameter(BreastfeedingPanelParameter)
                Return parameter IsNot Nothing AndAlso parameter.CharacterValue.IsEqual("Y")
            End Get
        End Property

        Private ReadOnly Property BaseForm As BaseClass_ParticipantHeader_HIE_Navigator_Form
            Get
                Return TryCast(CObj(Me.View), BaseClass_ParticipantHeader_HIE_Navigator_Form)
            End Get
        End Property

#End Region

#Region "Shell actions"

        ''' <summary>
        ''' The shell's Save: saves, then ends the save with the result.
        ''' </summary>
        <EventSubscription(EventTopicNames.Save, Thread:=ThreadOption.UserInterface)>
        Public Sub OnSaveRequested(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.EndSave(Me.Save())
        End Sub

        ''' <summary>
        ''' The shell's Close: the last edits are taken, the data is prepared, then the view closes.
        ''' </summary>
        <EventSubscription(EventTopicNames.Close, Thread:=ThreadOption.UserInterface)>
        Public Sub OnCloseRequested(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.ProcessPreClose()
            Me.PrepareToClose()
            Me.OnCloseView()
        End Sub

        ''' <summary>
        ''' The family was read again: the participant header is rebound, then the screen.
        ''' </summary>
        <EventSubscription(EventTopicNames.FamilyRefreshed, Thread:=ThreadOption.UserInterface)>
        Public Sub OnFamilyRefreshed(ByVal sender As Object, ByVal e As System.EventArgs)
            Me._isRefreshFamily = True
            If Me.BaseForm IsNot Nothing Then Me.BaseForm.BindParticipantData()
            Me.OnRefreshFamily()
        End Sub

#End Region

#Region "Overridable steps"

        ''' <summary>
        ''' The view has loaded and is ready for its data.
        ''' </summary>
        Public Overridable Sub OnViewReady()
        End Sub

        ''' <summary>
        ''' Closes the view; the view and the presenter leave the work item, which ends their
        ''' event subscriptions.
        ''' </summary>
        Public Overridable Sub OnCloseView()
            Me.WorkItem.Items.Remove(Me)
            Me.WorkItem.Items.Remove(Me.View)
            Dim form As Form = TryCast(CObj(Me.View), Form)
            If form IsNot Nothing Then form.Close()
        End Sub

        Protected Overridable Sub OnRefreshFamily()
        End Sub

        ''' <summary>
        ''' Saves the screen's data; True when saved.
        ''' </summary>
        Protected Overridable Function Save() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Runs after Save with its result.
        ''' </summary>
        Protected Overridable Sub EndSave(ByVal isDone As Boolean)
        End Sub

        ''' <summary>
        ''' Prepares the data before the view closes.
        ''' </summary>
        Protected Overridable Sub PrepareToClose()
        End Sub

        ''' <summary>
        ''' Runs first on close, while the view is still whole.
        ''' </summary>
        Protected Overridable Sub ProcessPreClose()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Tells the shell that family data behind its alerts has changed.
        ''' </summary>
        Protected Sub UpdateFamilyAlerts(ByVal data As Enumerations.FamilyAlertUpdateData)
            Me.WorkItem.EventTopics(EventTopicNames.FamilyAlertsUpdated).Fire(Me, New EventArgs(Of Enumerations.FamilyAlertUpdateData)(data))
        End Sub

        ''' <summary>
        ''' Shows the messages in the screen's message list; an empty list clears it.
        ''' </summary>
        Protected Sub DisplayErrorMessages(ByVal messages As ClientList(Of cErrorMessage))
            If Me.BaseForm IsNot Nothing Then Me.BaseForm.DisplayErrorMessages(messages)
        End Sub

        ''' <summary>
        ''' Which interview a new record of an infant gets at the date: 0 an infant interview of
        ''' category B, 1 an infant interview of category N, 2 a child interview. From 11 months of
        ''' age it is a child interview; before, N when the latest interview is N or records that
        ''' breastfeeding ended (TERM) or never began (NEVR), else B.
        ''' </summary>
        Public Function DetermineInterviewType11MonthOld(ByVal theDate As Date, ByVal participant As cParticipant) As Byte
            If participant.AgeInMonths(Nothing, theDate) >= ChildInterviewAgeInMonths Then Return 2
            Dim latest As InfantChildEvaluation = TryCast(participant.GetLatestInterviewForInfant(theDate), InfantChildEvaluation)
            If latest Is Nothing Then Return 0
            Dim infant As cInterviewInfant = TryCast(latest, cInterviewInfant)
            If (infant IsNot Nothing AndAlso infant.CategoryType.IsEqual("N")) OrElse latest.BFActionCd.IsEqual("TERM") OrElse latest.BFActionCd.IsEqual("NEVR") Then Return 1
            Return 0
        End Function

        ''' <summary>
        ''' The signed-in staff member's rights on the unit for a record of the date (today when
        ''' no date is given).
        ''' </summary>
        Public Function GetAccess(ByVal unitName As String, Optional ByVal dataDate As Date = Nothing) As IUnitAccess
            If dataDate = Nothing Then dataDate = Date.Today
            Return Me.WorkItem.Services.Get(Of ISecurityService)(True).GetUnitAccess(unitName, dataDate)
        End Function

        ''' <summary>
        ''' The HIE provider records (XML) of the screen's current participant; Nothing without one.
        ''' </summary>
        Public Function GetParticipantHIEData() As String
            Dim participant As cParticipant = If(Me.BaseForm Is Nothing, Nothing, Me.BaseForm.CurrentParticipant)
            If participant Is Nothing Then Return Nothing
            Return Me.WorkItem.Services.Get(Of IHIEService)(True).GetParticipantHIEData(participant.ID)
        End Function

        ''' <summary>
        ''' Puts the provider of the picked HIE record into the current interview. The type tells
        ''' which screen picked it (5 an infant interview, 6 the others); both take the provider name.
        ''' </summary>
        Public Sub DisplayHIEData(ByVal type As Integer, ByVal table As DataTable)
            If Me.BaseForm Is Nothing OrElse table Is Nothing OrElse table.Rows.Count = 0 Then Return
            Dim interview As InterviewEvaluation = TryCast(Me.BaseForm.baseNavigatorUserControl.BindingSource.Current, InterviewEvaluation)
            If interview Is Nothing Then Return
            interview.HealthCareProvider = Convert.ToString(table.Rows(0)("ProviderName"))
            interview.NoHCPIn = False
        End Sub

#End Region

    End Class

End Namespace
