' Binds a participant's interview evaluations to the form and turns section buttons on or off
' according to the interview category code ("I", "C", "P", "B" or "N"). An injected presenter is
' linked back to the view. OnLoad registers one handler per category, notifies the presenter, and
' leaves every field read-only. BindData chains bsInterview to the current participant's interview
' list, configures the record navigator, and always returns the display to the current summary
' section. The EnableButtons overloads read the category of the selected record to decide which
' button group a click or rebind makes available.
Imports System.Runtime.InteropServices
Imports TALMEBEX.Interview.Handlers
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Control.Enums
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports Microsoft.Practices.ObjectBuilder
Partial Public Class Interview
    Inherits ClinicServicesDataModule.BaseClass_ParticipantHeader_HIE_Navigator_Form
    Implements IInterviewView

#Region "Constructor"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.bngPrimary.MychildNavigator = MyBase.baseNavigatorUserControl

        ' With TopLevel set to False, WinForms allows the form to be added as a child control of
        ' another container instead of opening as its own window.
        Me.TopLevel = False
    End Sub

#Region "Presenter"
    ''' <summary>
    ''' The ObjectBuilder CreateNew attribute makes the builder create a fresh presenter and inject
    ''' it through this setter when the view is built.
    ''' </summary>
    <CreateNew()> _
    Public WriteOnly Property Presenter() As InterviewViewPresenter
        Set(ByVal value As InterviewViewPresenter)
            Me._presenter = value

            ' The back-reference must exist before OnLoad runs, because OnLoad reads
            ' _presenter.IsBreastfeedingPanelActive and calls OnViewReady.
            Me._presenter.View = Me
        End Set
    End Property
#End Region

#End Region

#Region "Overrides"
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Call MyBase.OnLoad(e)
        ' Only a participant whose current type code is neither "C" nor "I" gets
        ' OverrideHIETask(True); with no current participant the call is skipped entirely.
        If MyBase.CurrentParticipant IsNot Nothing Then
            Dim PType As cParticipantType = MyBase.CurrentParticipant.CurrentParticipantType
            If Not PType.ParticipantTypeCD.IsEqual("C") AndAlso Not PType.ParticipantTypeCD.IsEqual("I") Then
                OverrideHIETask(True)
            End If
        End If

        ' Handlers are keyed by the same category codes that the interview records carry, and "B"
        ' and "N" each get their own PPBF handler instance. Dictionary.Add throws on a key that is
        ' already present, so this registration can run only once per form instance.
        _handleParticipantType.Add("I", New HandleParticipantTypeForInfant)
        _handleParticipantType.Add("C", New HandleParticipantTypeForChild)
        _handleParticipantType.Add("P", New HandleParticipantTypeForPregnant)
        _handleParticipantType.Add("B", New HandleParticipantTypeForPPBF)
        _handleParticipantType.Add("N", New HandleParticipantTypeForPPBF)

        chkNoHCP.ChildControls.Add(Me.yntHealthPersmission)
        ' When the breastfeeding panel is active, the infant change-info button is hidden here
        ' before the presenter is notified.
        If _presenter.IsBreastfeedingPanelActive Then
            btnInfChangeInfo.Visible = False
        End If
        ' The presenter is told the view is ready only after the handlers and the child-control
        ' link are in place, so anything it triggers on the view finds them set up.
        _presenter.OnViewReady()
        ' Whatever OnViewReady did, the form ends loading locked, and the edit flag that
        ' CurrentSummaryClick checks before moving focus is cleared.
        MakeReadOnly(True)
        _enablededit = False

    End Sub

#End Region

#Region "Property"


    Private Property xmlsource() As String
    Private Property DtSource() As InterviewEvaluation
        Get
            Return _dtsource
        End Get
        Set(ByVal value As InterviewEvaluation)
            _dtsource = value
        End Set
    End Property
    ''' <summary>
    ''' Captured once, when the form instance is constructed.
    ''' </summary>
    Dim apppath As String = Application.StartupPath
    Dim btnname As String = String.Empty
    ''' <summary>
    ''' Read only by CurrentSummaryClick, where it must be True together with _canEdit for _validate
    ''' to be set.
    ''' </summary>
    Dim poschanged As Boolean = False
    Dim blnbreastfeeding As Boolean = False
    Dim blnpregnant As Boolean = False
    Dim blninfant As Boolean = False
    Dim blnchild As Boolean = False
    Dim blnnewinfant As Boolean = False
    ''' <summary>
    ''' Cleared while BindData swaps the interview list and raised again once the bindings are
    ''' settled.
    ''' </summary>
    Private _bdataBind As Boolean = False
    Dim bindingsourceset As Boolean = False

#Region "Participant Data"
    ''' <summary>
    ''' CType returns Nothing when bsParticipant has no DataSource, and it throws
    ''' InvalidCastException if the DataSource is a different list type.
    ''' </summary>
    Public ReadOnly Property Participants() As ClientList(Of cParticipant) Implements IInterviewView.Participants
        Get
            Return CType(Me.bsParticipant.DataSource, ClientList(Of cParticipant))
        End Get
    End Property


#End Region

#Region "Current Interview"

    ''' <summary>
    ''' Returns Nothing rather than throwing when the binding source has been released (see
    ''' PrepareToClose) or has no current row.
    ''' </summary>
    Public ReadOnly Property Currentinterview() As InterviewEvaluation
        Get

            Dim item As InterviewEvaluation = Nothing
            If Me.bsInterview IsNot Nothing AndAlso Me.bsInterview.Current IsNot Nothing Then
                item = CType(Me.bsInterview.Current, InterviewEvaluation)
            End If
            Return item


        End Get
    End Property

    ''' <summary>
    ''' Reads the record through pnlMain's data source, not bsInterview, and casts it to the
    ''' concrete type for its category to reach ID. For example, category "N" is cast to
    ''' cInterviewPPBF. A category outside the five codes, including one with trailing spaces since
    ''' it is not trimmed here, leaves the result at Guid.Empty.
    ''' </summary>
    Public Function CurrentinterviewId() As Guid Implements IInterviewView.CurrentinterviewId
        Dim retId As Guid = Guid.Empty

        If Me.pnlMain.DataSource IsNot Nothing Then

            Dim item As InterviewEvaluation = CType(pnlMain.DataSource.Current, InterviewEvaluation)
            If item IsNot Nothing Then
                Select Case item.Category
                    Case "I"
                        retId = CType(item, cInterviewInfant).ID
                    Case "C"
                        retId = CType(item, cInterviewChild).ID
                    Case "P"
                        retId = CType(item, cInterviewPregnant).ID
                    Case "B", "N"
                        retId = CType(item, cInterviewPPBF).ID
                End Select
            End If
        End If

        Return retId
    End Function
    
    Public Function CurrentParticipantData() As cParticipant Implements IInterviewView.CurrentParticipantData
        Return MyBase.CurrentParticipant
    End Function

#End Region

#End Region

#Region "IView Functions"

    Sub BindData() Implements IInterviewView.BindData
        ' The navigator's current record is reset before the interview list underneath it is
        ' replaced.
        Me.baseNavigatorUserControl.ResetCurrent()

        If Not MyBase.CurrentParticipant Is Nothing Then
            pnlMain.ParticipantName = MyBase.CurrentParticipant.FirstName
            pnlMain.BirthDate = MyBase.CurrentParticipant.BirthDtDate
        End If

        pnlMain.PramsDisplay = Me._presenter.PRAMSDisplay
        pnlMain.Risk335 = _presenter("335").ID

        ' Position changes while the list is swapped are not handled: Mono reports them before
        ' the new list has a current record. BindData sets the flag again at the end.
        _bdataBind = False
        ' Clearing DataSource first lets DataMember be set without a schema to resolve it
        ' against. Swapping DataSource to bsParticipant keeps that member, so bsInterview follows
        ' the current participant's interview list.
        Me.bsInterview.DataSource = Nothing
        Me.bsInterview.DataMember = "InterviewList"
        Me.bsInterview.DataSource = Me.bsParticipant
        ' The navigator shows each record's RecordDtString and keys records by RecordId, which is
        ' the same value that BindData(newid) searches for.
        Me.baseNavigatorUserControl.DisplayMember = "RecordDtString"
        Me.baseNavigatorUserControl.ValueMember = "RecordId"
        Me.baseNavigatorUserControl.EnableNavigation = True
        ' Both calls use the current summary button's Tag, so every rebind lands on the current
        ' summary section no matter which section was open.
        Call SetBindingSource(CStr(Me.btnCurrentsummary.Tag), True)
        Call CreateSectionHeader(CStr(Me.btnCurrentsummary.Tag))


        MakeReadOnly(True)

        Call EnableDisablePanels(0)
        ' Raised only after the binding source, section header, read-only state and panels are all
        ' set, so handlers that check the flag ignore the intermediate states above.
        _bdataBind = True
        SetupHelp()
    End Sub

    ''' <summary>
    ''' Rebinds, then scans the interview list linearly for the record whose RecordId equals newid.
    ''' If there is no match, Position stays where BindData left it. Editing is enabled only for a
    ''' match past the first row. For example, newid at row 2 sets Position 2 and enables edit,
    ''' while a match at row 0 behaves like no match.
    ''' </summary>
    Public Sub BindData(ByVal newid As Guid) Implements IInterviewView.BindData
        Dim rowpos As Integer = 0
        Me.BindData()

        For rowno As Integer = 0 To Me.bsInterview.Count - 1
            If (CType(bsInterview(rowno), InterviewEvaluation)).RecordId = newid Then
                bsInterview.Position = rowno
                rowpos = rowno
                Exit For
            End If
        Next

        If rowpos > 0 Then
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        End If

    End Sub

    Private Sub bsParticipant_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsParticipant.PositionChanged

        ' Access is only ever withdrawn here, when the main panel has no data source or no current
        ' record; this handler never grants access back.
        If (pnlMain.DataSource Is Nothing) OrElse (pnlMain.DataSource.Current Is Nothing) Then
            Me.SetAccess(False)
        End If
    End Sub

    Public Sub BindParticipantHeaderData() Implements IInterviewView.BindParticipantHeaderData


        ' Fields are locked before the base class rebinds the header, so they do not stay editable
        ' while the participant changes.
        MakeReadOnly(True)

        MyBase.BindParticipantData()
        
    End Sub

    Private Sub PrepareToClose() Implements IInterviewView.PrepareToClose
        If Not Me.bsInterview Is Nothing Then
            ' List-change events are stopped before the reference is dropped, so no binding reacts
            ' to the release. After this call bsInterview is Nothing, and the EnableButtons
            ' overloads, which dereference it without a check, must not be called.
            Me.bsInterview.RaiseListChangedEvents = False
            Me.bsInterview = Nothing
        End If
    End Sub

    Private Sub ProcessPreClose() Implements IInterviewView.ProcessPreClose
        ' Moving focus away from the active control raises its Leave and Validating events, so
        ' pending edits are processed before the form closes.
        Me.txtFocus.Focus()
    End Sub

    Public Sub SetFocus() Implements IInterviewView.SetFocus
        Me.txtFocus.Focus()
    End Sub

    Sub MakeControlsReadonly() Implements IInterviewView.MakeControlsReadonly
        MakeReadOnly(True)
    End Sub

    ''' <summary>
    ''' Only enables buttons, never disables them, and chooses the group from the current record's
    ''' untrimmed category. A Position of -1 (no current record) or an unknown category changes
    ''' nothing.
    ''' </summary>
    Sub EnableButtons() Implements IInterviewView.EnableButtons
        If  Me.bsInterview.Position <> -1 Then
            Select Case CType(Me.bsInterview.List.Item(bsInterview.Position), InterviewEvaluation).Category
                Case "B"
                    btnbfHealthMedical.Enabled = True
                    btnbfBreastfeedingSupport.Enabled = True
                    btnbfNutPractices.Enabled = True
                    btnbfLifeStyle.Enabled = True
                    btnbfSocialEnvironment.Enabled = True
                Case "P"
                    Me.btnHealthMedical.Enabled = True
                    Me.btnNutPractices.Enabled = True
                    Me.btnLifeStyle.Enabled = True
                    Me.btnBfPreparation.Enabled = True
                    Me.btnSocialEnvironment.Enabled = True

                Case "N"
                    Me.btnNbfHealthMedical.Enabled = True
                    Me.btnNbfNutPractices.Enabled = True
                    Me.btnNbfLifeStyle.Enabled = True
                    Me.btnNbfSocialEnvironment.Enabled = True

                Case "I"
                    Me.btnInfHealthMedical.Enabled = True
                    Me.btnInfNutPractice.Enabled = True
                    Me.btnInfImmunization.Enabled = True
                    Me.btnInfOralHealth.Enabled = True
                    Me.btnInfLifeStyle.Enabled = True
                    Me.btnInfMom.Enabled = True
                    ' Only the infant group also re-evaluates the change-info button.
                    EnableChangeInfoButton()
                Case "C"
                    Me.btnchildHealthMedical.Enabled = True
                    Me.btnchildNutPractice.Enabled = True
                    Me.btnchildImmunization.Enabled = True
                    Me.btnchildOralHealth.Enabled = True
                    Me.btnchildLifeStyle.Enabled = True
                    Me.btnchildSocialEnvironment.Enabled = True

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Tests bsInterview.Position for -1 but reads the record at the given index, and trims the
    ''' category first. It enables the whole group for that category. For positions above 0 it then
    ''' disables the button whose section is currently shown in pnlMain. For example, category "C",
    ''' position 2 and section "Oral Health" leaves five child buttons enabled and
    ''' btnchildOralHealth disabled, while at position 0 all six stay enabled.
    ''' </summary>
    Private Sub EnableButtons(ByVal position As Integer)
        If Me.bsInterview.Position <> -1 Then
            Select Case CType(Me.bsInterview.List.Item(position), InterviewEvaluation).Category.Trim()
                Case "B"
                    btnbfHealthMedical.Enabled = True
                    btnbfBreastfeedingSupport.Enabled = True
                    btnbfNutPractices.Enabled = True
                    btnbfLifeStyle.Enabled = True
                    btnbfSocialEnvironment.Enabled = True
                    If position > 0 Then

                        Select Case Me.pnlMain.SectionName
                            Case "Breastfeeding Support"
                                btnbfBreastfeedingSupport.Enabled = False
                            Case "Health/Medical"
                                btnbfHealthMedical.Enabled = False
                            Case "Nutrition Practices"
                                btnbfNutPractices.Enabled = False
                            Case "Life Style"
                                btnbfLifeStyle.Enabled = False
                            Case "Social Environment"
                                btnbfSocialEnvironment.Enabled = False
                        End Select
                    End If
                Case "P"
                    Me.btnHealthMedical.Enabled = True
                    Me.btnNutPractices.Enabled = True
                    Me.btnLifeStyle.Enabled = True
                    Me.btnBfPreparation.Enabled = True
                    Me.btnSocialEnvironment.Enabled = True
                    If position > 0 Then
                        Select Case Me.pnlMain.SectionName
                            Case "Health/Medical"
                                Me.btnHealthMedical.Enabled = False
                            Case "Nutrition Practices"
                                Me.btnNutPractices.Enabled = False
                            Case "Life Style"
                                Me.btnLifeStyle.Enabled = False
                            Case "BF Preparation"
                                Me.btnBfPreparation.Enabled = False
                            Case "Social Environment"
                                Me.btnSocialEnvironment.Enabled = False
                        End Select
                    End If
                Case "N"
                    Me.btnNbfHealthMedical.Enabled = True
                    Me.btnNbfNutPractices.Enabled = True
                    Me.btnNbfLifeStyle.Enabled = True
                    Me.btnNbfSocialEnvironment.Enabled = True
                    If position > 0 Then
                        Select Case Me.pnlMain.SectionName
                            Case "Health/Medical"
                                Me.btnNbfHealthMedical.Enabled = False
                            Case "Nutrition Practices"
                                Me.btnNbfNutPractices.Enabled = False
                            Case "Life Style"
                                Me.btnNbfLifeStyle.Enabled = False
                            Case "Social Environment"
                                Me.btnNbfSocialEnvironment.Enabled = False
                        End Select
                    End If
                Case "I"
                    Me.btnInfHealthMedical.Enabled = True
                    Me.btnInfNutPractice.Enabled = True
                    Me.btnInfImmunization.Enabled = True
                    Me.btnInfOralHealth.Enabled = True
                    Me.btnInfLifeStyle.Enabled = True
                    Me.btnInfMom.Enabled = True
                    EnableChangeInfoButton()
                    If position > 0 Then
                        Select Case Me.pnlMain.SectionName
                            ' All three infant nutrition section titles map to the single
                            ' nutrition practice button.
                            Case "Nutrition Practices (Breastfeeding)", "Nutrition Practices (Not Breastfeeding)", "Nutrition Practices"
                                Me.btnInfNutPractice.Enabled = False
                            Case "Health/Medical"
                                Me.btnInfHealthMedical.Enabled = False
                            Case "Immunizations"
                                Me.btnInfImmunization.Enabled = False
                            Case "Oral Health"
                                Me.btnInfOralHealth.Enabled = False
                            Case "Life Style"
                                Me.btnInfLifeStyle.Enabled = False
                            Case "Mom's WIC Participation"
                                Me.btnInfMom.Enabled = False
                        End Select
                    End If
                Case "C"

                    Me.btnchildHealthMedical.Enabled = True
                    Me.btnchildNutPractice.Enabled = True
                    Me.btnchildImmunization.Enabled = True
                    Me.btnchildOralHealth.Enabled = True
                    Me.btnchildLifeStyle.Enabled = True
                    Me.btnchildSocialEnvironment.Enabled = True
                    If position > 0 Then
                        Select Case Me.pnlMain.SectionName
                            Case "Health/Medical"
                                Me.btnchildHealthMedical.Enabled = False
                            Case "Immunizations"
                                Me.btnchildImmunization.Enabled = False
                            Case "Oral Health"
                                Me.btnchildOralHealth.Enabled = False
                            Case "Life Style"
                                Me.btnchildLifeStyle.Enabled = False
                            Case "Nutrition Practices"
                                Me.btnchildNutPractice.Enabled = False
                            Case "Social Environment"
                                Me.btnchildSocialEnvironment.Enabled = False
                        End Select
                    End If
            End Select
        End If

    End Sub

#End Region

#Region "Current Summary"

    Private Sub btnCurrentsummary_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCurrentsummary.Click
        Call Me.CurrentSummaryClick()
    End Sub

#End Region

#Region "Section CurrentSummary"
    ''' <summary>
    ''' Validation is armed only when editing is allowed and the position has changed. The current
    ''' summary button of every category group is disabled, since they share one section.
    ''' EnableButtons then re-enables the other section buttons for the current record's category.
    ''' </summary>
    Private Sub CurrentSummaryClick()

        _validate = _canEdit AndAlso poschanged
        CreateSectionHeader(CStr(Me.btnCurrentsummary.Tag))
        Call CreateStarterText(CStr(Me.btnCurrentsummary.Tag))
        btnname = CStr(Me.btnCurrentsummary.Tag)
        Me.pnlMain.SectionName = CStr(Me.btnCurrentsummary.Tag)
        MakeReadOnly(True)
        btnbfCurrentsummary.Enabled = False
        btnNbfCurrentsummary.Enabled = False
        btnInfCurrSummary.Enabled = False
        btnchildCurrSummary.Enabled = False
        btnCurrentsummary.Enabled = False


        Call EnableButtons()

        ' CType on a Nothing Current yields Nothing, which the following test handles.
        Dim currentItem As InterviewEvaluation = CType(Me.bsInterview.Current, InterviewEvaluation)
        If currentItem IsNot Nothing AndAlso currentItem.isNew Then
            Call MakeReadOnly(True)

        End If

        ' Navigator editing is switched off whenever the current summary section is shown.
        Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False

        ' Focus moves only when editing has been enabled. It goes to the provider text box if that
        ' box is usable, otherwise to the no-provider checkbox.
        If _enablededit Then
            If txtHealthCareProvider.Enabled Then
                txtHealthCareProvider.Focus()
            Else
                chkNoHCP.Focus()
            End If
        End If


    End Sub

#End Region

#Region "Declares"

    Private _listChanged As Boolean = False
    ''' <summary>
    ''' Cleared at the end of OnLoad; CurrentSummaryClick reads it to decide whether to move focus
    ''' into the summary fields.
    ''' </summary>
    Private _enablededit As Boolean = False
    Private _validate As Boolean = False
    Private _currentItemdate As Date = Date.MinValue
    Private _sectionName As String = String.Empty
    Private sectioncode As String = String.Empty

    ''' <summary>
    ''' Filled in OnLoad with one entry per category code, where "B" and "N" both map to PPBF
    ''' handlers.
    ''' </summary>
    Private _handleParticipantType As New Dictionary(Of String, IHandleParticipantType)

#End Region
End Class
