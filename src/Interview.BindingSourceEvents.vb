' Drives the interview form from its interview binding source. When the current record, the
' position or the participant changes, these handlers pick the question XML file and section for
' pnlMain, rebind the health care provider controls to the current record, rebuild the mother's
' weight and height line, and reapply access rights and navigator buttons. Adding a record builds
' an interview whose kind follows the participant type, seeds it from the participant's latest
' interview, and adds it to the participant's list. The handlers share the flags _validate,
' _enablededit, _bdataBind and bindingsourceset, which decide whether Edit is enabled, whether
' access is recalculated and whether the panel still needs its first binding.
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports System.ComponentModel
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports TALMEBEX.ClinicServicesDataModule

Partial Public Class Interview
    Inherits TALMEBEX.ClinicServicesDataModule.BaseClass_ParticipantHeader_HIE_Navigator_Form
    Implements IInterviewView


    Private Sub SetBindingSource(ByVal sectionName As String, binddatacall As Boolean)

        ' A Nothing Current gives Nothing here and skips all the work below; a Current of any type
        ' other than InterviewEvaluation makes CType throw.
        Dim interviewdata As InterviewEvaluation = CType(bsInterview.Current, InterviewEvaluation)
        If interviewdata IsNot Nothing Then
            DisplayInfantBioMother()
            GetSmokeData()
            pnlMain.BFPC = IsBFPCChecked()
            pnlMain.BFPCDesignated = IsBFPCDesignated()
            Select Case interviewdata.Category
                Case "B"
                    pnlMain.SectionName = sectionName
                    pnlMain.QuestionSource = apppath + "\BFInterview.xml"
                Case "N"
                    pnlMain.SectionName = sectionName
                    pnlMain.QuestionSource = apppath + "\NonBFInterview.xml"
                Case "P"
                    pnlMain.SectionName = sectionName
                    pnlMain.QuestionSource = apppath + "\Pregnancy.xml"
                Case "I"

                    Dim infantinterview As cInterviewInfant = CType(interviewdata, cInterviewInfant)
                    ' An infant record without a CategoryType gets one from BFActionCd: TERM or
                    ' NEVR give N, and any other code gives B. When both are Nothing, CategoryType
                    ' stays Nothing. CallSecurity, ChangeInfant and OnShown repeat this same rule.
                    If infantinterview.CategoryType Is Nothing AndAlso Not infantinterview.BFActionCd Is Nothing Then
                        If infantinterview.BFActionCd.Equals("TERM") Or infantinterview.BFActionCd.Equals("NEVR") Then
                            infantinterview.CategoryType = "N"

                        Else
                            infantinterview.CategoryType = "B"

                        End If
                    End If
                    ' Example: binddatacall False with CategoryType N sets the section to
                    ' Nutrition Practices (Not Breastfeeding), whatever sectionName was passed in.
                    If Not binddatacall Then
                        If infantinterview.CategoryType.IsEqual("N") Then
                            sectionName = "Nutrition Practices (Not Breastfeeding)"
                        Else
                            sectionName = "Nutrition Practices (Breastfeeding)"
                        End If


                    Else
                        sectionName = "Current Summary"
                        ' The list is cleared first so that a section hidden for the previous
                        ' infant does not stay hidden after switching between a breastfeeding and
                        ' a non-breastfeeding record.
                        pnlMain.SectionsToIgnore.Clear()
                        If infantinterview.CategoryType.IsEqual("N") Then
                            pnlMain.SectionsToIgnore.Add("Nutrition Practices (Breastfeeding)")
                        Else
                            pnlMain.SectionsToIgnore.Add("Nutrition Practices (Not Breastfeeding)")
                        End If


                    End If
                    pnlMain.SectionName = sectionName
                    pnlMain.ParticipantName = CurrentParticipant.FirstName
                    ' For infants and children the question file depends on the presenter's
                    ' breastfeeding panel flag, not on CategoryType.
                    If _presenter.IsBreastfeedingPanelActive Then
                        pnlMain.QuestionSource = apppath & "\InfantBF.xml"
                    Else
                        pnlMain.QuestionSource = apppath & "\Infant.xml"
                    End If
                Case "C"
                    pnlMain.SectionName = sectionName
                    pnlMain.ParticipantName = CurrentParticipant.FirstName
                    If _presenter.IsBreastfeedingPanelActive Then
                        pnlMain.QuestionSource = apppath & "\ChildBF.xml"
                    Else
                        pnlMain.QuestionSource = apppath & "\Child.xml"
                    End If
                Case Else
            End Select
            pnlMain.DataSource = bsInterview
            ' This flag stops bsInterview_PositionChanged from calling this method again with
            ' Current Summary.
            bindingsourceset = True
            EnableDisablePanels(bsInterview.Position)
            SetHealthCareProviders()
        End If

    End Sub

    ''' <summary>
    ''' Rebinds the three provider controls to whatever record is Current now. Each binding holds
    ''' the record object it was created with, so old bindings are cleared first. Otherwise they
    ''' would keep editing the previous record, and WinForms does not allow a second binding on the
    ''' same control property.
    ''' </summary>
    Private Sub SetHealthCareProviders()
        If txtHealthCareProvider.DataBindings.Count > 0 Then
            txtHealthCareProvider.DataBindings.Clear()
        End If
        If yntHealthPersmission.DataBindings.Count > 0 Then
            yntHealthPersmission.DataBindings.Clear()
        End If
        If chkNoHCP.DataBindings.Count > 0 Then
            chkNoHCP.DataBindings.Clear()
        End If
        If Not (bsInterview.Current Is Nothing) Then
            txtHealthCareProvider.DataBindings.Add(New WicBinding("Text", bsInterview.Current, "HealthCareProvider", True))
            yntHealthPersmission.DataBindings.Add(New WicBinding("NullableValue", bsInterview.Current, "HealthCareProviderIn", True))
            chkNoHCP.DataBindings.Add(New WicBinding("Selected", bsInterview.Current, "NoHCPIn", True))
        Else
            ' With no record there is no binding to reset these controls, so they are blanked
            ' directly.
            txtHealthCareProvider.Text = String.Empty
            yntHealthPersmission.NullableValue = Nothing
            chkNoHCP.Selected = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Builds pnlMain.CurrentHeightandWeight from CurrentPregnancyRecord and CurrentAnthroRecord.
    ''' The pre-pregnancy weight is shown only for an infant interview at the current position.
    ''' Weight and height are then appended, each with two leading spaces. Example: pre-pregnancy
    ''' 140.4, weight 150.6 and height 64 give "Last Recorded Pre-Pregnancy Weight: 140 lbs  Last
    ''' Recorded Weight: 151 lbs  Last Recorded Height: 64 in".
    ''' </summary>
    Private Sub DisplayInfantBioMother()

        Dim biomotheranthro As cAnthro = CurrentAnthroRecord()
        Dim biomotherpregnancy As cPregnancy = CurrentPregnancyRecord()
        pnlMain.CurrentHeightandWeight = String.Empty
        ' Position is -1 when the list is empty, and this check keeps that value from being used
        ' as an index into List.
        If bsInterview.Position >= 0 Then
            Dim positioninterview = CType(bsInterview.List(bsInterview.Position), InterviewEvaluation)
            If Not positioninterview Is Nothing Then
                Select Case positioninterview.Category
                    Case "I"
                        Dim infantInterview As cInterviewInfant = CType(positioninterview, cInterviewInfant)
                        If Not infantInterview Is Nothing Then
                            If Not biomotherpregnancy Is Nothing Then
                                If biomotherpregnancy.PrepregnancyWtLB.HasValue Then
                                    ' Convert.ToInt32 rounds any fraction to the nearest whole
                                    ' number, with halves going to the even number, so 140.5 shows
                                    ' as 140 and 141.5 as 142.
                                    pnlMain.CurrentHeightandWeight = "Last Recorded Pre-Pregnancy Weight: " & Convert.ToInt32(biomotherpregnancy.PrepregnancyWtLB).ToString & " lbs"
                                End If
                            End If
                        End If

                End Select
            End If
        End If

        If Not biomotheranthro Is Nothing Then
            If biomotheranthro.WeightLBS.HasValue Then
                pnlMain.CurrentHeightandWeight &= "  Last Recorded Weight: " & Convert.ToInt32(biomotheranthro.WeightLBS).ToString & " lbs"
            End If
            If biomotheranthro.HeightInches.HasValue Then
                pnlMain.CurrentHeightandWeight &= "  Last Recorded Height: " & Convert.ToInt32(biomotheranthro.HeightInches).ToString & " in"
            End If
        Else
            ' Without an anthro record the whole text is cleared, which also drops any
            ' pre-pregnancy weight set above.
            pnlMain.CurrentHeightandWeight = String.Empty
        End If

    End Sub

    ''' <summary>
    ''' Supplies the object that bsInterview.AddNew inserts. It empties the panel's control lists,
    ''' finds the participant's most recent interview of any kind, and has the presenter create a
    ''' record that matches the participant type and copy the earlier data into it. The new record
    ''' goes into e.NewObject and into the participant's matching list. It is also added to
    ''' bsInterview directly, but only while the source is empty. blninfant and blnchild record
    ''' whether the new record is an infant or a child interview.
    ''' </summary>
    Private Sub bsInterview_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles bsInterview.AddingNew
        _validate = True
        poschanged = True
        _enablededit = True
        Dim checkingdate As Date = Date.Now
        Dim PregnancyRisks As Object

        ' These lists track the controls built for the previous record, so they are emptied before
        ' the new record is shown.
        pnlMain.RiskCheckBoxControl.Clear()
        pnlMain.RiskCheckBoxes.Clear()
        pnlMain.RiskCheckBoxesMedConditions.Clear()
        pnlMain.RiskBfNbfComplications.Clear()
        pnlMain.RiskCheckBoxesPregnancy.Clear()
        pnlMain.TextBoxes.Clear()
        pnlMain.MultiLineTextBoxes.Clear()
        pnlMain.ComboBoxes.Clear()
        pnlMain.YesNoControls.Clear()
        pnlMain.DateTimePickers.Clear()
        pnlMain.Labels.Clear()
        pnlMain.SupplementControls.Clear()
        pnlMain.ReverseSupplementControls.Clear()
        ' Item(0) requires lblBFDescriptionData to have at least one binding; ReadValue pulls the
        ' bound value into the label again.
        lblBFDescriptionData.DataBindings.Item(0).ReadValue()

        Dim interviewChild As cInterviewChild
        Dim interviewinfant As cInterviewInfant
        Dim pregnancy As cPregnancy = Nothing

        With CurrentParticipant
            ' The pregnancy is looked up with GetPregnancyUsingLMP against today's date, and only
            ' when the participant has any pregnancies.
            If (.cPregnancyList).Count > 0 Then
                pregnancy = .GetPregnancyUsingLMP(checkingdate)
            Else
                pregnancy = Nothing
            End If

            Dim particpanttype As cParticipantType = .CurrentParticipantType
            Dim pregnantInterviewAvailable As cInterviewPregnant = .CurrentInterviewPregnant
            Dim PPBFInterviewAvailable As cInterviewPPBF = .CurrentInterviewPPBF
            Dim InfantInterviewAvailable As cInterviewInfant = .CurrentInterviewInfant
            Dim ChildInterviewAvailable As cInterviewChild = .CurrentInterviewChild

            Dim latestinterview As InterviewEvaluation = Nothing
            ' latestRecordedDt starts at DateTimeOffset.MinValue, so the first interview found
            ' always wins. On equal RecordedDt the later check wins, in this order: pregnant, PPBF,
            ' child, infant. With no interviews, latestinterview stays Nothing.
            Dim latestRecordedDt As DateTimeOffset
            If Not pregnantInterviewAvailable Is Nothing Then
                latestinterview = pregnantInterviewAvailable
                latestRecordedDt = pregnantInterviewAvailable.RecordedDt
            End If

            If Not PPBFInterviewAvailable Is Nothing Then
                If PPBFInterviewAvailable.RecordedDt >= latestRecordedDt Then
                    latestinterview = PPBFInterviewAvailable
                    latestRecordedDt = PPBFInterviewAvailable.RecordedDt

                End If

            End If
            If Not ChildInterviewAvailable Is Nothing Then
                If ChildInterviewAvailable.RecordedDt >= latestRecordedDt Then
                    latestinterview = ChildInterviewAvailable
                    latestRecordedDt = ChildInterviewAvailable.RecordedDt
                End If
            End If
            If Not InfantInterviewAvailable Is Nothing Then
                If InfantInterviewAvailable.RecordedDt >= latestRecordedDt Then
                    latestinterview = InfantInterviewAvailable
                    latestRecordedDt = InfantInterviewAvailable.RecordedDt
                End If
            End If

            ' PregnancyRisks takes the pregnant values first and then the PPBF values, so the PPBF
            ' ones win when both lists have entries. In each case a non-Nothing MedicalConditionIn
            ' replaces the risk list.
            If (.cInterviewPregnantList).Count > 0 Then
                PregnancyRisks = pregnantInterviewAvailable.cPregnantInterviewRiskList

                If Not pregnantInterviewAvailable.MedicalConditionIn Is Nothing Then
                    PregnancyRisks = pregnantInterviewAvailable.MedicalConditionIn
                End If

            End If

            If (.cInterviewPPBFList).Count > 0 Then
                PregnancyRisks = PPBFInterviewAvailable.cPPBFInterviewRiskList
                If Not PPBFInterviewAvailable.MedicalConditionIn Is Nothing Then
                    PregnancyRisks = PPBFInterviewAvailable.MedicalConditionIn
                End If

            End If
            DisplayInfantBioMother()
            pnlMain.BFPC = IsBFPCChecked()
            pnlMain.BFPCDesignated = IsBFPCDesignated()
            pnlMain.ValueAdded = True

            ' Trim and ToUpper make the match ignore padding and case, so " b " takes the
            ' breastfeeding branch. Any other code leaves e.NewObject unset.
            Select Case particpanttype.ParticipantTypeCD.Trim.ToUpper
                Case "B", "N"
                    ' The code passed to the presenter is trimmed but not upper-cased.
                    e.NewObject = _presenter.CreateBreastfeeding(.ID, particpanttype.ParticipantTypeCD.Trim)
                    Dim ppbfnew As cInterviewPPBF = _presenter.CopyPreviousToBF(e.NewObject, latestinterview, pregnancy)
                    GetSmokeData()
                    .cInterviewPPBFList.Add(ppbfnew)
                    If bsInterview.Count = 0 Then
                        bsInterview.Add(ppbfnew)
                    End If
                    blninfant = False
                    blnchild = False
                Case "P"
                    e.NewObject = _presenter.CreatePregnant(.ID)
                    Dim pregnantInterview As cInterviewPregnant = _presenter.CopyPreviousToPregnant(e.NewObject, latestinterview, pregnancy)
                    .cInterviewPregnantList.Add(pregnantInterview)
                    If bsInterview.Count = 0 Then
                        bsInterview.Add(pregnantInterview)
                    End If
                    blninfant = False
                    blnchild = False
                Case "I"
                    blnnewinfant = False
                    ' The presenter's result picks the kind of record: 0 gives an infant interview
                    ' with CategoryType B, 1 gives an infant interview with CategoryType N, and
                    ' any other value gives a child interview.
                    Dim newinterviewtype As Byte = _presenter.DetermineInterviewType11MonthOld(checkingdate, CurrentParticipant)
                    Select Case newinterviewtype
                        Case 0
                            interviewinfant = _presenter.CreateInfant(.ID, checkingdate)
                            Dim previousinfantInterview As InterviewEvaluation = .GetLatestInterviewForInfant(checkingdate)
                            If Not previousinfantInterview Is Nothing Then
                                ' Only an infant predecessor is copied into a new infant record;
                                ' any other kind leaves the new record as CreateInfant built it.
                                If TypeOf previousinfantInterview Is cInterviewInfant Then
                                    interviewinfant = _presenter.CopyInfantToInfant(interviewinfant, CType(previousinfantInterview, cInterviewInfant).cInfantInterviewRiskList, CType(previousinfantInterview, cInterviewInfant))
                                End If
                            End If
                            interviewinfant.CategoryType = "B"
                            e.NewObject = interviewinfant
                            .cInterviewInfantList.Add(interviewinfant)
                            If bsInterview.Count = 0 Then
                                bsInterview.Add(interviewinfant)
                            End If
                            blninfant = True
                            blnchild = False
                        Case 1
                            interviewinfant = _presenter.CreateInfant(.ID, checkingdate)
                            Dim previousinfantInterview As InterviewEvaluation = .GetLatestInterviewForInfant(checkingdate)
                            If Not previousinfantInterview Is Nothing Then
                                If TypeOf previousinfantInterview Is cInterviewInfant Then
                                    interviewinfant = _presenter.CopyInfantToInfant(interviewinfant, CType(previousinfantInterview, cInterviewInfant).cInfantInterviewRiskList, CType(previousinfantInterview, cInterviewInfant))
                                End If
                            End If
                            interviewinfant.CategoryType = "N"
                            e.NewObject = interviewinfant
                            .cInterviewInfantList.Add(interviewinfant)
                            If bsInterview.Count = 0 Then
                                bsInterview.Add(interviewinfant)
                            End If
                            blninfant = True
                            blnchild = False
                        Case Else
                            interviewChild = _presenter.CreateChild(.ID, checkingdate)
                            Dim PreviousInterview = .GetLatestInterviewForInfant(checkingdate)
                            If Not PreviousInterview Is Nothing Then
                                ' Any predecessor that is not an infant interview is cast to
                                ' cInterviewChild, so that CType throws if
                                ' GetLatestInterviewForInfant returns some other kind.
                                If TypeOf PreviousInterview Is cInterviewInfant Then
                                    interviewChild = _presenter.CopyInfantToChild(interviewChild, CType(PreviousInterview, cInterviewInfant).cInfantInterviewRiskList, CType(PreviousInterview, cInterviewInfant))
                                Else
                                    interviewChild = _presenter.CopyChildToChild(interviewChild, CType(PreviousInterview, cInterviewChild).cChildInterviewRiskList, CType(PreviousInterview, cInterviewChild))
                                End If
                            End If
                            e.NewObject = interviewChild
                            .cInterviewChildList.Add(interviewChild)
                            If bsInterview.Count = 0 Then
                                bsInterview.Add(interviewChild)
                            End If
                            blninfant = False
                            blnchild = True
                    End Select
                Case "C"
                    Dim childInterview As cInterviewChild = _presenter.CreateChild(.ID)
                    ' The lookup uses the new record's own RecordedDt rather than today's date,
                    ' which the infant branch uses.
                    Dim PreviousInterview = .GetLatestInterviewForInfant(childInterview.RecordedDt.DateTime)
                    If Not PreviousInterview Is Nothing Then
                        If TypeOf PreviousInterview Is cInterviewInfant Then
                            childInterview = _presenter.CopyInfantToChild(childInterview, CType(PreviousInterview, cInterviewInfant).cInfantInterviewRiskList, CType(PreviousInterview, cInterviewInfant))
                        Else
                            childInterview = _presenter.CopyChildToChild(childInterview, CType(PreviousInterview, cInterviewChild).cChildInterviewRiskList, CType(PreviousInterview, cInterviewChild))
                        End If
                    End If
                    e.NewObject = childInterview
                    .cInterviewChildList.Add(childInterview)
                    If bsInterview.Count = 0 Then
                        bsInterview.Add(childInterview)
                    End If
                    blninfant = False
                    blnchild = True
                Case Else

            End Select


        End With
        _validate = True
        ' Once built, the new record is made editable and the buttons are refreshed for it.
        MakeReadOnly(False)
        EnableButtons()
        ' Panels are set from the position here only when the new record is the only item in the
        ' source.
        If bsInterview.Count = 1 Then
            EnableDisablePanels(bsInterview.Position)
        End If
        ' Focus goes to the provider text box, or to the no-provider check box when the text box
        ' is disabled.
        If txtHealthCareProvider.Enabled Then
            txtHealthCareProvider.Focus()
        Else
            chkNoHCP.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the mother's measurements and smoke data for the record that just became current.
    ''' A new record also gets its risk controls disabled while _enableValidate is set.
    ''' </summary>
    Private Sub bsInterview_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsInterview.CurrentChanged
        If Not Currentinterview Is Nothing Then
            If Currentinterview.isNew AndAlso _enableValidate Then
                DisableRiskControl()
            End If

            pnlMain.CurrentHeightandWeight = String.Empty
            DisplayInfantBioMother()
            GetSmokeData()
        End If
        ' The provider fields are bound to the current record itself, so they follow it here.
        SetHealthCareProviders()
    End Sub

    ''' <summary>
    ''' CurrentItemChanged also fires when a property of the current record changes, so the
    ''' certification category follows edits as well as moves.
    ''' </summary>
    Private Sub bsInterview_CurrentItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsInterview.CurrentItemChanged
        DisplayCertificationCategory()

    End Sub


    ''' <summary>
    ''' Does its main work only while _bdataBind is set; the focus handling at the end runs in every
    ''' case. On the first call it binds the panel on Current Summary. It then sets Edit and Delete
    ''' for the new position, refreshes the measurements and BFPC flags, and recalculates access
    ''' through CallSecurity.
    ''' </summary>
    Private Sub bsInterview_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsInterview.PositionChanged


        If _bdataBind Then

            _listChanged = False
            ' An empty panel while bindingsourceset is still False means SetBindingSource has not
            ' run yet, so this binding happens once.
            If pnlMain.Controls.Count = 0 AndAlso Not bindingsourceset Then
                _presenter.ClearAllMessages()
                SetBindingSource("Current Summary", False)
            End If
            ' With no current record, panels are set as for position 0, and Edit and Delete are
            ' turned off.
            If bsInterview.Current Is Nothing Then
                _presenter.ClearAllMessages()
                EnableDisablePanels(0)

                baseNavigatorUserControl.NavigatorEditIsEnabled = False
                baseNavigatorUserControl.NavigatorDeleteIsEnabled = False
            ElseIf Not _listChanged Then
                baseNavigatorUserControl.NavigatorDeleteIsEnabled = True
                EnableButtons(bsInterview.Position)
                EnableDisablePanels(bsInterview.Position)

            End If
            DisplayInfantBioMother()
            pnlMain.BFPC = IsBFPCChecked()
            pnlMain.BFPCDesignated = IsBFPCDesignated()
            If Not bsInterview.Current Is Nothing Then
                ' A saved record, or a new one that has already been changed, clears _validate.
                ' Edit availability below then follows the position, and CallSecurity checks
                ' access.
                If (Not Currentinterview.isNew OrElse Currentinterview.isChanged) Then
                    _validate = False
                End If
            End If
            If Not _validate Then
                ' Example: position 0 disables Edit and position 2 enables it; a position of -1
                ' leaves Edit as it was.
                If bsInterview.Position = 0 Then
                    baseNavigatorUserControl.NavigatorEditIsEnabled = False
                ElseIf bsInterview.Position >= 1 Then
                    baseNavigatorUserControl.NavigatorEditIsEnabled = True
                End If
            End If

            SetupHelp()
            CallSecurity()

        End If
        ' An editable form puts the cursor in the provider fields; a read-only form puts it on
        ' txtFocus.
        If txtHealthCareProvider.ReadOnly = False Then
            If txtHealthCareProvider.Enabled Then
                txtHealthCareProvider.Focus()
            Else
                chkNoHCP.Focus()
            End If

        Else
            txtFocus.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Recalculates access from the record shown in pnlMain, but only while _validate is False. For
    ''' an infant record it also fills a missing CategoryType, as SetBindingSource does. Categories
    ''' other than I, C, P, B and N leave access unchanged. pnlMain.DataSource must be set before
    ''' this is called, because Current is read from it without a check;
    ''' bsParticpant_PositionChanged checks this before calling.
    ''' </summary>
    Private Sub CallSecurity()
        Dim iev As InterviewEvaluation = CType(pnlMain.DataSource.Current, InterviewEvaluation)


        If Not iev Is Nothing Then
            If Not _validate Then
                Select Case iev.Category
                    Case "I"
                        Dim interviewitem As cInterviewInfant = CType(iev, cInterviewInfant)
                        SetAccess(interviewitem.InsertDt.ToLocalTime)
                        If interviewitem.CategoryType Is Nothing AndAlso Not interviewitem.BFActionCd Is Nothing Then
                            If interviewitem.BFActionCd.Equals("TERM") Or interviewitem.BFActionCd.Equals("NEVR") Then
                                interviewitem.CategoryType = "N"

                            Else
                                interviewitem.CategoryType = "B"

                            End If
                        End If

                    Case "C"
                        Dim interviewitem As cInterviewChild = CType(iev, cInterviewChild)
                        SetAccess(interviewitem.InsertDt.ToLocalTime)

                    Case "P"
                        Dim interviewitem As cInterviewPregnant = CType(iev, cInterviewPregnant)
                        SetAccess(interviewitem.InsertDt.ToLocalTime)

                    Case "B", "N"
                        Dim interviewitem As cInterviewPPBF = CType(iev, cInterviewPPBF)
                        SetAccess(interviewitem.InsertDt.ToLocalTime)
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Resets the form for the newly selected participant. Buttons and panels go to their
    ''' position-0 state and the form becomes read-only before access is recalculated. The health
    ''' permission question is then reworded with the participant's first name.
    ''' </summary>
    Private Sub bsParticpant_PositionChanged(sender As Object, e As System.EventArgs) Handles bsParticipant.PositionChanged
        SetupHelp()
        pnlMain.RiskCheckBoxControl.Clear()
        baseNavigatorUserControl.NavigatorEditIsEnabled = False
        baseNavigatorUserControl.NavigatorDeleteIsEnabled = False
        EnableButtons(0)

        EnableDisablePanels(0)
        MakeReadOnly(True)
        If Not (pnlMain.DataSource Is Nothing) Then

            CallSecurity()
        End If
        If bsParticipant.Position >= 0 AndAlso Not CurrentParticipant Is Nothing Then
            lblHealthPermission.Text = String.Format("Do you give WIC permission to share {0}'s WIC information with this health care provider?", CurrentParticipant.FirstName)
        End If
        ' The new participant's interviews may take another question file, so the panel is bound
        ' again on the current summary.
        SetBindingSource(CStr(Me.btnCurrentsummary.Tag), True)
        ' SetBindingSource calls this only when there is a current interview. This call covers the
        ' case where there is none, so the provider controls are cleared.
        SetHealthCareProviders()
    End Sub

    ''' <summary>
    ''' Exposed through IInterviewView; clearing _validate makes later PositionChanged and
    ''' CallSecurity calls treat the record as an existing one.
    ''' </summary>
    Private Sub SetValidate() Implements IInterviewView.SetValidate
        _validate = False
    End Sub

    ''' <summary>
    ''' Called through IInterviewView. For an infant record it derives a missing CategoryType from
    ''' BFActionCd and then refreshes the change-info button. Category is read late-bound from
    ''' Current, so the source's current object must have that member.
    ''' </summary>
    Private Sub ChangeInfant() Implements IInterviewView.ChangeInfant
        If Not pnlMain.DataSource Is Nothing AndAlso Not pnlMain.DataSource.Current Is Nothing AndAlso pnlMain.DataSource.Current.Category = "I" Then
            Dim cifc As cInterviewInfant = CType(pnlMain.DataSource.Current, cInterviewInfant)
            If cifc.CategoryType Is Nothing AndAlso Not cifc.BFActionCd Is Nothing Then
                If cifc.BFActionCd.Equals("TERM") Or cifc.BFActionCd.Equals("NEVR") Then
                    cifc.CategoryType = "N"
                Else
                    cifc.CategoryType = "B"
                End If
            End If
            EnableChangeInfoButton()
        End If
    End Sub

    Protected Overrides Sub ParticipantHeaderCurrentChanged()
        MyBase.ParticipantHeaderCurrentChanged()
        If CurrentParticipant IsNot Nothing Then
            Dim PT As cParticipantType = CurrentParticipant.CurrentParticipantType
            If PT.ParticipantTypeCD.IsEqual("C") OrElse PT.ParticipantTypeCD.IsEqual("I") Then

            Else
                OverrideHIETask(True)
            End If

        End If
        If CurrentParticipant IsNot Nothing Then
            pnlMain.ValueAdded = False
            _validate = False
            GetSmokeData()
            pnlMain.BFPC = IsBFPCChecked()
            pnlMain.BFPCDesignated = IsBFPCDesignated()
            _enablededit = False
        End If
    End Sub

    ''' <summary>
    ''' Sets access before the base OnShown runs, choosing the record type from the current record's
    ''' Category. With no data source, or no current record, SetAccess(False) applies the unit's
    ''' rights. After the form is shown, Edit is disabled while the first interview is current.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        If Not pnlMain.DataSource Is Nothing Then
            If Not pnlMain.DataSource.Current Is Nothing Then
                Select Case pnlMain.DataSource.Current.Category
                    Case "I"
                        Dim interviewitem As cInterviewInfant = CType(pnlMain.DataSource.Current, cInterviewInfant)
                        SetAccess(interviewitem.InsertDt.ToLocalTime)
                        If interviewitem.CategoryType Is Nothing AndAlso Not interviewitem.BFActionCd Is Nothing Then
                            If interviewitem.BFActionCd.Equals("TERM") Or interviewitem.BFActionCd.Equals("NEVR") Then
                                interviewitem.CategoryType = "N"
                            Else
                                interviewitem.CategoryType = "B"
                            End If
                        End If
                    Case "C"
                        Dim interviewitem As cInterviewChild = CType(pnlMain.DataSource.Current, cInterviewChild)
                        SetAccess(interviewitem.InsertDt.ToLocalTime)
                    Case "P"
                        Dim interviewitem As cInterviewPregnant = CType(pnlMain.DataSource.Current, cInterviewPregnant)
                        SetAccess(interviewitem.InsertDt.ToLocalTime)
                    Case "B", "N"
                        Dim interviewitem As cInterviewPPBF = CType(pnlMain.DataSource.Current, cInterviewPPBF)
                        SetAccess(interviewitem.InsertDt.ToLocalTime)
                End Select
            Else
                SetAccess(False)
            End If
        Else
            SetAccess(False)
        End If

        MyBase.OnShown(e)

        If _presenter.Data.CurrentParticipants.Count > 0 AndAlso
            bsInterview.List.Count > 0 AndAlso
            bsInterview.Position = 0 Then

            baseNavigatorUserControl.NavigatorEditIsEnabled = False

        End If

    End Sub

    ''' <summary>
    ''' With value False, it reads the rights for "AS Nutrition Interview" and grants each one only
    ''' while a participant is selected. Example: CanEdit True with no participant gives _canEdit
    ''' False. A missing unit denies all three rights. With value True, it grants all three and
    ''' calls SetSecurity without arguments. In both cases the change-info button is refreshed
    ''' afterwards.
    ''' </summary>
    Private Sub SetAccess(value As Boolean)
        If Not value Then
            Dim unit As IUnitAccess = _presenter.GetAccess("AS Nutrition Interview")
            If unit IsNot Nothing Then
                _canAdd = unit.CanAdd AndAlso CurrentParticipant IsNot Nothing
                _canEdit = unit.CanEdit AndAlso CurrentParticipant IsNot Nothing
                _canDelete = unit.CanDelete AndAlso CurrentParticipant IsNot Nothing
            Else
                _canAdd = False
                _canEdit = False
                _canDelete = False
            End If
            baseNavigatorUserControl.SetSecurity(_canAdd, _canEdit, _canDelete)
        Else
            _canAdd = True
            _canEdit = True
            _canDelete = True
            baseNavigatorUserControl.SetSecurity()
        End If

        EnableChangeInfoButton()

    End Sub

End Class
