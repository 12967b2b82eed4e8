' Drives editing and record navigation for a participant's interview evaluations, held in
' bsInterview and bound to pnlMain. Each record's Category letter picks its entity type, its
' visible panel, its handler from _handleParticipantType and the presenter validation it runs.
' Entering edit sets _validate, unlocks controls, applies defaults and risk-control rules, and
' then ListChangedonEdit runs validation; the result turns navigation on or off. Moving, selecting
' or deleting a record clears _validate, _enablededit, poschanged and the risk checkbox map.
' EnableButtons and EnableDisablePanels then refresh the form for the new position, and RebindData
' recomputes BMI values on infant and child records.
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Layout
Imports TALMEBEX.ClinicServicesDataModule
Imports System.Linq
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Interview.Handlers
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports TALMEBEX.ClinicServicesDataModule.Interface

Partial Public Class Interview
    Inherits BaseClass_ParticipantHeader_HIE_Navigator_Form
    Implements IInterviewView

#Region "Members"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Recomputes the derived BMI properties of the current record from its stored heights and
    ''' weights, then asks pnlMain to refresh its labels. Only categories "I" (cInterviewInfant) and
    ''' "C" (cInterviewChild) carry BMI fields, so every other category falls straight through to
    ''' the label refresh.
    ''' </summary>
    Public Sub RebindData()
        ' Does nothing when the binding source has no current record.
        Dim pi As InterviewEvaluation = pnlMain.DataSource.Current

        If pi IsNot Nothing Then
            Select Case pi.Category
                Case "I"
                    Dim pf As cInterviewInfant
                    pf = pi
                    'Rebind Mother heigt Weight 
                    'Set xml file name depending on whether BF panel is active
                    If _presenter.IsBreastfeedingPanelActive Then
                        pf.XMLFileName = "InfantBF.xml"
                    Else
                        pf.XMLFileName = "Infant.xml"
                    End If
                    If pf IsNot Nothing Then
                        ' A BMI is computed only when both of its inputs are present; if either is
                        ' missing, the stored BMI is cleared to Nothing rather than left at an old
                        ' value.
                        If pf.MomHeightInches IsNot Nothing AndAlso pf.MomCurrentWeightLBS IsNot Nothing Then
                            pf.BioMotherCurrentBmi = pf.CalculateBMI(pf.MomHeightInches, pf.MomCurrentWeightLBS)
                        Else
                            pf.BioMotherCurrentBmi = Nothing
                        End If
                        If pf.DadHeightInches IsNot Nothing AndAlso pf.DadWeightLBS IsNot Nothing Then
                            pf.BioFatherCurrentBmi = pf.CalculateBMI(pf.DadHeightInches, pf.DadWeightLBS)
                        Else
                            pf.BioFatherCurrentBmi = Nothing
                        End If
                        ' The pre-pregnancy BMI reuses the mother's height with her pre-pregnancy
                        ' weight, so clearing either field also clears this value.
                        If pf.MomHeightInches IsNot Nothing AndAlso pf.MomPrePregWeightLBS IsNot Nothing Then
                            pf.PrepregnancyBmi = pf.CalculateBMI(pf.MomHeightInches, pf.MomPrePregWeightLBS)
                        Else
                            pf.PrepregnancyBmi = Nothing
                        End If
                    End If
                Case "C"
                    Dim pc As cInterviewChild
                    pc = pi
                    'Rebind Mother heigt Weight 
                    'Set xml file name depending on whether BF panel is active

                    If _presenter.IsBreastfeedingPanelActive Then
                        pc.XMLFileName = "ChildBF.xml"
                    Else
                        pc.XMLFileName = "Child.xml"
                    End If

                    If pc IsNot Nothing Then
                        If pc.MomHeightInches IsNot Nothing AndAlso pc.MomCurrentWeightLBS IsNot Nothing Then
                            pc.BioMotherCurrentBmi = pc.CalculateBMI(pc.MomHeightInches, pc.MomCurrentWeightLBS)
                        Else
                            pc.BioMotherCurrentBmi = Nothing
                        End If
                        If pc.DadHeightInches IsNot Nothing AndAlso pc.DadWeightLBS IsNot Nothing Then
                            pc.BioFatherCurrentBmi = pc.CalculateBMI(pc.DadHeightInches, pc.DadWeightLBS)
                        Else
                            pc.BioFatherCurrentBmi = Nothing
                        End If
                    End If
                Case Else
            End Select
            ' Runs for every category with a current record, so the labels show the values just
            ' recomputed above.
            Me.pnlMain.RebindLabelData()
        End If
    End Sub
#End Region

#Region "Methods"
#Region "Binding Related Methods"
    ''' <summary>
    ''' Re-validates the current record after an edit and sets the navigator's EnableNavigation from
    ''' the presenter's validation result. It does nothing unless _validate is True, which
    ''' OnEditItemClick sets and the navigation and delete handlers reset.
    ''' </summary>
    Private Sub ListChangedonEdit()
        ' _listChanged is set even when no validation follows, because pe is Nothing or _validate
        ' is False.
        _listChanged = True
        Dim pe As InterviewEvaluation = pnlMain.DataSource.Current
        _presenter.ClearAllMessages()
        ' The risk checkbox map and textbox map are read here so the same snapshot is handed to
        ' the presenter's validation call below.
        Dim RiskCheckBoxes As Dictionary(Of String, String) = pnlMain.RiskCheckBoxControl
        Dim TextBoxes As Dictionary(Of String, List(Of TextBox)) = pnlMain.TextBoxes
        If pe IsNot Nothing Then

            If _validate Then
                Select Case pe.Category
                    Case "I"
                        ' pnlMain.ListChanged is held False while labels and risk controls are
                        ' refreshed, set True just before SetAccess and validation, and set back
                        ' to False afterwards. Every branch keeps this order.
                        pnlMain.ListChanged = False
                        Dim pi As cInterviewInfant = pe
                        ' Rereads the bound description labels so they reflect the record's
                        ' current values before validation runs.
                        lblBFDescriptionData.DataBindings(0).ReadValue()
                        ' The "Last4BFDecriptions" binding is read only when the form has
                        ' bindings; the lookup by name would fail if that binding were missing.
                        If Me.DataBindings.Count > 0 Then
                            Me.DataBindings("Last4BFDecriptions").ReadValue()
                        End If
                        DisableRiskControl()
                        BindInfantLabelControls()
                        pnlMain.ListChanged = True

                        'SET ACCESS here means disbaling / compnents mamanged by local eNabled event
                        SetAccess(True)
                        Me.baseNavigatorUserControl.EnableNavigation = _presenter.ValidateInfant(pi, CurrentParticipant, pi.CategoryType, RiskCheckBoxes)

                        pnlMain.ListChanged = False
                    Case "C"                      'BFPC validations
                        pnlMain.ListChanged = False
                        Dim pc As cInterviewChild = pe
                        ' The child entity is told whether the breastfeeding panel is active
                        ' before validation, because ValidateChild receives only the entity, the
                        ' participant and the checkbox map.
                        If _presenter IsNot Nothing Then pc.BreastFeedingPanelActive = _presenter.IsBreastfeedingPanelActive
                        lblBFDescriptionData.DataBindings(0).ReadValue()
                        If Me.DataBindings.Count > 0 Then
                            Me.DataBindings("Last4BFDecriptions").ReadValue()
                        End If
                        DisableRiskControl()
                        BindChildLabelControls()


                        pnlMain.ListChanged = True

                        'SET ACCESS here means disbaling / compnents mamanged by local eNabled event
                        SetAccess(True)
                        Me.baseNavigatorUserControl.EnableNavigation = _presenter.ValidateChild(pc, CurrentParticipant, RiskCheckBoxes)
                        pnlMain.ListChanged = False

                    ' Categories "P", "B" and "N" skip the label rereads and BMI label binding and
                    ' only refresh risk controls before validating.
                    Case "P"
                        pnlMain.ListChanged = False
                        Dim pp As cInterviewPregnant = pe
                        DisableRiskControl()
                        pnlMain.ListChanged = True
                        SetAccess(True)
                        Me.baseNavigatorUserControl.EnableNavigation = _presenter.ValidatePregnant(pp, CurrentParticipant, RiskCheckBoxes, TextBoxes)
                        pnlMain.ListChanged = False
                    ' "B" and "N" both cast to cInterviewPPBF and share the same
                    ' supplement-control validation.
                    Case "B"        'Added as Part of BF Story
                        pnlMain.ListChanged = False
                        Dim ppBf As cInterviewPPBF = pe
                        DisableRiskControl()
                        pnlMain.ListChanged = True
                        SetAccess(True)
                        Me.baseNavigatorUserControl.EnableNavigation = _presenter.ValidateSupplementControls(ppBf, RiskCheckBoxes)
                        pnlMain.ListChanged = False
                    Case "N"        'Added as Part of BF Story
                        pnlMain.ListChanged = False

                        Dim ppBf As cInterviewPPBF = pe
                        DisableRiskControl()
                        pnlMain.ListChanged = True
                        SetAccess(True)
                        Me.baseNavigatorUserControl.EnableNavigation = _presenter.ValidateSupplementControls(ppBf, RiskCheckBoxes)
                        pnlMain.ListChanged = False
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both the question-source and section-name change events, and either event
    ''' refreshes the health care provider fields.
    ''' </summary>
    Private Sub pnlMain_QuestionSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMain.QuestionSourceChanged, pnlMain.SectionNameChanged
        SetHealthCareProviders()
    End Sub

    ''' <summary>
    ''' Fills the BMI labels of a child record. pnlMain.Labels is keyed by property name, and only
    ''' the two BMI keys are touched. Example: with mother height and weight set but
    ''' BioMotherCurrentBmi still Nothing, the label is blanked, not set to a stale number.
    ''' </summary>
    Private Sub BindChildLabelControls()
        ' Assumes the current record is a cInterviewChild; the only call site is the "C" branch of
        ' ListChangedonEdit.
        Dim cI As cInterviewChild = pnlMain.DataSource.Current
        For Each p As String In pnlMain.Labels.Keys
            Dim l As Label = pnlMain.Labels(p)
            Select Case p
                Case "BioMotherCurrentBmi"

                    If cI.MomHeightInches IsNot Nothing AndAlso cI.MomCurrentWeightLBS IsNot Nothing AndAlso _
                                Not cI.BioMotherCurrentBmi Is Nothing Then
                        l.Text = cI.BioMotherCurrentBmi
                    Else
                        l.Text = String.Empty
                    End If
                Case "BioFatherCurrentBmi"

                    If cI.DadHeightInches IsNot Nothing AndAlso cI.DadWeightLBS IsNot Nothing AndAlso _
                        Not cI.BioFatherCurrentBmi Is Nothing Then
                        l.Text = cI.BioFatherCurrentBmi
                    Else
                        l.Text = String.Empty
                    End If

            End Select
        Next
    End Sub
    ''' <summary>
    ''' Infant version of the label binding, which also handles the pre-pregnancy BMI label. A label
    ''' shows a value only when both inputs and the computed BMI exist, matching the rules
    ''' RebindData uses to set or clear those values.
    ''' </summary>
    Private Sub BindInfantLabelControls()
        Dim cI As cInterviewInfant = pnlMain.DataSource.Current
        For Each p As String In pnlMain.Labels.Keys
            Dim l As Label = pnlMain.Labels(p)
            Select Case p
                Case "BioMotherCurrentBmi"

                    If cI.MomHeightInches IsNot Nothing AndAlso cI.MomCurrentWeightLBS IsNot Nothing AndAlso _
                        cI.BioMotherCurrentBmi IsNot Nothing Then
                        l.Text = cI.BioMotherCurrentBmi
                    Else
                        l.Text = String.Empty
                    End If
                Case "BioFatherCurrentBmi"

                    If cI.DadHeightInches IsNot Nothing AndAlso cI.DadWeightLBS IsNot Nothing AndAlso _
                        cI.BioFatherCurrentBmi IsNot Nothing Then
                        l.Text = cI.BioFatherCurrentBmi
                    Else
                        l.Text = String.Empty
                    End If

                Case "PrepregnancyBmi"

                    If cI.MomHeightInches IsNot Nothing AndAlso _
                        cI.MomPrePregWeightLBS IsNot Nothing AndAlso _
                        cI.PrepregnancyBmi IsNot Nothing Then
                        l.Text = cI.PrepregnancyBmi
                    Else
                        l.Text = String.Empty
                    End If
            End Select
        Next
    End Sub
#End Region

#Region "Risk Control Related Functions"

    ''' <summary>
    ''' Gathers the risk parameter lists the presenter returns for four fixed keys and hands them to
    ''' the category handler, which decides which risk controls are disabled on pnlMain for the
    ''' current record. The handler also receives _validate, so its behaviour can differ between
    ''' viewing and editing.
    ''' </summary>
    Private Sub DisableRiskControl()
        If pnlMain.DataSource IsNot Nothing Then
            ' Requires a current record whenever DataSource exists, because pi.Category is read
            ' without a null check.
            Dim pi As InterviewEvaluation = pnlMain.DataSource.Current
            Dim frmlist As New Dictionary(Of String, List(Of Guid))
            frmlist.Add("411G", _presenter.GetParamsRisk("411G"))
            frmlist.Add("338", _presenter.GetParamsRisk("338"))
            frmlist.Add("701", _presenter.GetParamsRisk("701"))
            frmlist.Add("335", _presenter.GetParamsRisk("335"))
            _handleParticipantType(pi.Category).DisableRiskControl(pi, pnlMain, frmlist, _validate)

            'Implemented to enable / disable BFPC control 
            If pi.Category.IsEqual("B") OrElse pi.Category.IsEqual("P") Then
                DisableBFPCIntrestIn()
            End If
        End If
    End Sub
#End Region
#End Region

#Region "Methods"
    ''' <summary>
    ''' Reads whether BFPC is checked from the presenter, then lets a fresh HandleBFPC apply that
    ''' state to pnlMain's interest controls.
    ''' </summary>
    Public Sub DisableBFPCIntrestIn()
        Dim bfpc As Boolean
        bfpc = _presenter.GetBFPCChecked()
        Dim bfpcHandler As New HandleBFPC
        bfpcHandler.DisableBFPCInterest(bfpc, pnlMain)
    End Sub


    Protected Overrides Sub OnAddNewItemClick()


        MyBase.OnAddNewItemClick()

    End Sub

    ''' <summary>
    ''' Puts the current record into edit mode. The base edit runs first, then _validate is set so
    ''' that the risk-control pass and ListChangedonEdit act in edit mode.
    ''' </summary>
    Protected Overrides Sub OnEditItemClick()

        MyBase.OnEditItemClick()
        _validate = True
        MakeReadOnly(False)
        pnlMain.EnableSupplementControls()
        ' Defaults are applied before DisableRiskControl and ListChangedonEdit so that validation
        ' sees the defaulted values.
        SetDefaultValuesOnEdit()
        Dim frmlist As New Dictionary(Of String, List(Of Guid))
        frmlist.Add("411G", _presenter.GetParamsRisk("411G"))
        frmlist.Add("338", _presenter.GetParamsRisk("338"))
        frmlist.Add("701", _presenter.GetParamsRisk("701"))
        frmlist.Add("335", _presenter.GetParamsRisk("335"))
        DisableRiskControl()
        ' The navigator's edit button is turned off while editing, and _enablededit and poschanged
        ' record the edit state for EnableDisablePanels and the navigation handlers.
        Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
        _enablededit = True
        Me.poschanged = True

        ' Validation runs once on entry, so EnableNavigation reflects the record as it stands
        ' before the user changes anything.
        ListChangedonEdit()
        ' Current-summary buttons stay usable only on the first record; at any later position all
        ' four are disabled.
        If bsInterview.Position > 0 Then
            btnbfCurrentsummary.Enabled = False
            btnNbfCurrentsummary.Enabled = False
            btnInfCurrSummary.Enabled = False
            btnchildCurrSummary.Enabled = False
        End If

        ' Focus goes to the provider textbox when it is enabled; otherwise it goes to the
        ' no-provider checkbox.
        If txtHealthCareProvider.Enabled = True Then
            txtHealthCareProvider.Focus()
        Else
            chkNoHCP.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Delegates default values to the category handler and does nothing when there is no current
    ''' interview.
    ''' </summary>
    Private Sub SetDefaultValuesOnEdit()
        If Currentinterview IsNot Nothing Then
            _handleParticipantType(Currentinterview.Category).SetDefaultValuesOnEdit(Currentinterview)

        End If

    End Sub

    ''' <summary>
    ''' The panel's MakeReadonly receives Not value, so a True read-only request passes False to it,
    ''' while the three standalone controls take value directly.
    ''' </summary>
    Protected Overloads Overrides Sub MakeReadOnly(ByVal value As Boolean)

        pnlMain.MakeReadonly(pnlMain, Not value)
        txtHealthCareProvider.ReadOnly = value
        yntHealthPersmission.ReadOnly = value
        chkNoHCP.ReadOnly = value

    End Sub

    ''' <summary>
    ''' An empty override, so calling SetSecurity on this form runs no base security logic.
    ''' </summary>
    Protected Overloads Overrides Sub SetSecurity()
    End Sub

    ''' <summary>
    ''' After the base move, edit and validation state is cleared so the next record starts in view
    ''' mode with an empty risk checkbox map.
    ''' </summary>
    Protected Overloads Overrides Sub OnMoveNextItemClick()
        MyBase.OnMoveNextItemClick()


        Me.pnlMain.ValueAdded = False
        Me.pnlMain.RiskCheckBoxControl.Clear()
        _validate = False
        poschanged = False
        _enablededit = False

        ' UI refresh targets Position + 1 and is skipped when Position is already the last index.
        ' Example: Count 3 and Position 1 refresh index 2; Position 2 gives 3 = 2 + 1, so nothing
        ' is refreshed.
        If bsInterview.List.Count <> bsInterview.Position + 1 Then
            EnableButtons(bsInterview.Position + 1)
            EnableDisablePanels(bsInterview.Position + 1)
        End If
    End Sub

    Protected Overloads Overrides Sub OnMovePreviousItemClick()
        MyBase.OnMovePreviousItemClick()

        Me.pnlMain.ValueAdded = False
        Me.pnlMain.RiskCheckBoxControl.Clear()
        poschanged = False
        _validate = False
        _enablededit = False
        ' Mirror of the move-next logic: index Position - 1 is refreshed only when it is not
        ' negative, so Position 0 skips the refresh.
        If bsInterview.Position - 1 >= 0 Then


            EnableButtons(bsInterview.Position - 1)
            EnableDisablePanels(bsInterview.Position - 1)


        End If
    End Sub

    Protected Overloads Overrides Sub OnCboNavigatorSelectedIndexChanged()

        MyBase.OnCboNavigatorSelectedIndexChanged()

        Me.pnlMain.RiskCheckBoxControl.Clear()
        poschanged = False
        _validate = False
        _enablededit = False

        ' The range check keeps an empty list (Position -1) or an out-of-range selection from
        ' reaching EnableDisablePanels, which indexes bsInterview.List directly.
        If bsInterview.Position >= 0 AndAlso bsInterview.Position < bsInterview.List.Count Then

            EnableButtons(bsInterview.Position)
            EnableDisablePanels(bsInterview.Position)
        End If
    End Sub

    Protected Overrides Sub OverrideSecurity()
        ChangeSetSecurity()
    End Sub

    ''' <summary>
    ''' Removes the current record after the presenter confirms, and returns that confirmation to
    ''' the caller. A declined confirmation leaves every state and list untouched.
    ''' </summary>
    Protected Overrides Function DeleteItem() As Boolean
        Dim confirmation As Boolean = _presenter.GetDeleteConfirmation
        If confirmation Then
            _validate = False
            _enablededit = False
            poschanged = False
            _enableValidate = False
            pnlMain.ValueAdded = False
            Me.pnlMain.RiskCheckBoxControl.Clear()


            Dim ie As InterviewEvaluation
            ' The removal path is chosen by category; each branch casts to its own entity type and
            ' edits the matching participant lists.
            ie = bsInterview.List(bsInterview.Position)
            If ie.Category.Equals("B") Or ie.Category.Equals("N") Then 'BF history and non-BFPC
                ' A record that was not new is put on the participant's deleted list before it is
                ' removed; a new record is dropped from the live list and the binding source only.
                If CType(ie, TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPPBF).isNew = False Then
                    CurrentParticipant.cInterviewPPBFDeletedList.Add(CType(ie, TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPPBF))
                End If
                CurrentParticipant.cInterviewPPBFList.Remove(ie)
                bsInterview.Remove(ie)

            ElseIf ie.Category.Equals("P") Then
                If CType(ie, TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant).isNew = False Then
                    CurrentParticipant.cInterviewPregnantDeletedList.Add(CType(ie, TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cInterviewPregnant))
                End If
                CurrentParticipant.cInterviewPregnantList.Remove(ie)
                bsInterview.Remove(ie)
            ElseIf ie.Category.Equals("I") Then
                If CType(ie, TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant).isNew = False Then
                    CurrentParticipant.cInterviewInfantDeletedList.Add(CType(ie, TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant))
                End If
                CurrentParticipant.cInterviewInfantList.Remove(ie)
                bsInterview.Remove(ie)
            ElseIf ie.Category.Equals("C") Then
                If CType(ie, TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild).isNew = False Then
                    CurrentParticipant.cInterviewChildDeletedList.Add(CType(ie, TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cInterviewChild))
                End If
                CurrentParticipant.cInterviewChildList.Remove(ie)
                bsInterview.Remove(ie)
            End If

            ' After removal the form goes back to read-only, and buttons are refreshed only when
            ' the binding source still has a position. An empty source reports -1, so that refresh
            ' is skipped.
            _presenter.ClearAllMessages()

            MakeReadOnly(True)
            If bsInterview.Position >= 0 Then
                EnableButtons(bsInterview.Position)
            End If
            ' Description labels and provider fields are reread because the current record
            ' changed; focus then moves to txtFocus.
            lblBFDescriptionData.DataBindings(0).ReadValue()
            If DataBindings.Count > 0 Then
                DataBindings("Last4BFDecriptions").ReadValue()
            End If
            SetHealthCareProviders()
            CallSecurity()
            txtFocus.Focus()
        End If
        Return confirmation
    End Function

    ''' <summary>
    ''' Shows exactly one of the five category panels for the record at position and brings it to
    ''' the front, then sets the starter text. Past the first record the starter text is the Tag of
    ''' a section button. At position 0 it is "Current Summary" unless _enablededit is True.
    ''' Example: position 0 in view mode shows "Current Summary"; the same record in edit shows the
    ''' section text.
    ''' </summary>
    Private Sub EnableDisablePanels(ByVal position As Integer)

        If bsInterview.List.Count > 0 Then
            Dim ie As InterviewEvaluation
            ' position must be a valid index whenever the list is not empty; the callers check the
            ' range before calling.
            ie = bsInterview.List(position)
            If ie.Category.Equals("B") Then
                pnlPreg.Visible = False
                pnlBf.Visible = True
                pnlNonBf.Visible = False
                PnlInfant.Visible = False
                PnlChild.Visible = False
                pnlPreg.SendToBack()
                pnlBf.BringToFront()
                pnlNonBf.SendToBack()
                PnlInfant.SendToBack()
                PnlChild.SendToBack()
                If position > 0 Then
                    CreateStarterText(btnbfBreastfeedingSupport.Tag)
                Else
                    If Not _enablededit Then
                        CreateStarterText("Current Summary")
                    Else
                        CreateStarterText(btnbfBreastfeedingSupport.Tag)
                    End If
                End If
                ' A new record being validated has its first section button disabled.
                If ie.isNew AndAlso _validate Then
                    btnbfBreastfeedingSupport.Enabled = False
                End If
            ElseIf ie.Category.Equals("P") Then
                pnlPreg.Visible = True
                pnlBf.Visible = False
                pnlNonBf.Visible = False
                PnlInfant.Visible = False
                PnlChild.Visible = False
                pnlPreg.BringToFront()
                pnlBf.SendToBack()
                pnlNonBf.SendToBack()
                PnlInfant.SendToBack()
                PnlChild.SendToBack()
                If position > 0 Then
                    CreateStarterText(btnHealthMedical.Tag)
                Else
                    If Not _enablededit Then
                        CreateStarterText("Current Summary")
                    Else
                        CreateStarterText(btnHealthMedical.Tag)
                    End If
                End If
                If ie.isNew AndAlso _validate Then
                    btnHealthMedical.Enabled = False
                End If

            ElseIf ie.Category.Equals("N") Then
                pnlPreg.Visible = False
                pnlBf.Visible = False
                pnlNonBf.Visible = True
                PnlInfant.Visible = False
                PnlChild.Visible = False
                pnlPreg.SendToBack()
                pnlBf.SendToBack()
                pnlNonBf.BringToFront()
                PnlInfant.SendToBack()
                PnlChild.SendToBack()
                If position > 0 Then
                    CreateStarterText(btnHealthMedical.Tag)
                Else
                    If Not _enablededit Then
                        CreateStarterText("Current Summary")
                    Else
                        CreateStarterText(btnHealthMedical.Tag)
                    End If
                End If
                If ie.isNew AndAlso _validate Then
                    btnNbfHealthMedical.Enabled = False
                End If

            ElseIf ie.Category.Equals("I") Then
                ' Infant and child panels also pass the participant's first name to pnlMain and
                ' recompute BMI values through RebindData.
                pnlMain.ParticipantName = Me.CurrentParticipant.FirstName
                pnlPreg.Visible = False
                pnlBf.Visible = False
                pnlNonBf.Visible = False
                PnlInfant.Visible = True
                PnlChild.Visible = False
                pnlPreg.SendToBack()
                pnlBf.SendToBack()
                pnlNonBf.SendToBack()
                PnlInfant.BringToFront()
                PnlChild.SendToBack()
                If position > 0 Then
                    CreateStarterText(btnNutPractices.Tag)
                Else
                    If Not _enablededit Then
                        CreateStarterText("Current Summary")
                    Else
                        CreateStarterText(btnNutPractices.Tag)
                    End If
                End If
                If ie.isNew AndAlso _validate Then
                    btnInfNutPractice.Enabled = False
                End If
                RebindData()


            ElseIf ie.Category.Equals("C") Then
                pnlMain.ParticipantName = Me.CurrentParticipant.FirstName
                pnlPreg.Visible = False
                pnlBf.Visible = False
                pnlNonBf.Visible = False
                PnlInfant.Visible = False
                PnlChild.Visible = True
                pnlPreg.SendToBack()
                pnlBf.SendToBack()
                pnlNonBf.SendToBack()
                PnlInfant.SendToBack()
                PnlChild.BringToFront()
                If position > 0 Then
                    CreateStarterText(btnHealthMedical.Tag)
                Else
                    If Not _enablededit Then
                        CreateStarterText("Current Summary")
                    Else
                        CreateStarterText(btnHealthMedical.Tag)
                    End If
                End If

                If ie.isNew AndAlso _validate Then
                    btnchildHealthMedical.Enabled = False
                End If
                RebindData()

            End If
            ' All five current-summary buttons are disabled after any non-empty refresh, whatever
            ' the category.
            btnbfCurrentsummary.Enabled = False
            btnNbfCurrentsummary.Enabled = False
            btnInfCurrSummary.Enabled = False
            btnchildCurrSummary.Enabled = False
            btnCurrentsummary.Enabled = False

            '.. For each participant type add the current summary button as disabled
        Else
            ' With no records, every panel is hidden and the starter and header text are cleared.
            Me.pnlPreg.Visible = False
            Me.PnlInfant.Visible = False
            Me.PnlChild.Visible = False
            Me.pnlBf.Visible = False
            Me.pnlNonBf.Visible = False
            txtStarterPromts.Text = String.Empty
            lblSectionHeader.Text = String.Empty

        End If
        ' On the first record the navigator's edit button is always turned off, and supplement
        ' controls are re-enabled on every call.
        If position = 0 Then Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
        pnlMain.EnableSupplementControls()
    End Sub


#End Region
End Class
