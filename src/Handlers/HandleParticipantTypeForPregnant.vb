' Implements the pregnant-participant handling for an interview's evaluation panel, keeping the
' panel's controls in step with a cInterviewPregnant record and keeping that record's risk lists
' in step with the risk check boxes. DisableRiskControl runs only when the interview reports a
' change. It finds controls in the panel's dictionaries by Name, enables or disables dependent
' inputs from yes/no answers and checked risks, and clears the model fields behind disabled
' inputs. It then calls ReadValue on each binding so the control shows the cleared value.
' AddRemoveRisk moves risk records between the active and deleted lists as a box is checked or
' unchecked, and also updates the pregnancy's MultifetalIn flag and the panel's
' RiskCheckBoxControl map. SetDefaultValuesOnEdit fills default values only once.
Imports System
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Layout
Imports TALMEBEX.ClinicServicesDataModule.Interface
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.CommonData
Imports System.Windows.Forms
Imports TALMEBEX.Infrastructure.Interface


Namespace Handlers

    ''' <summary>
    ''' Holds no fields, so every method works only on the interview, panel and participant objects
    ''' passed to it, and it changes those objects directly.
    ''' </summary>
    Public Class HandleParticipantTypeForPregnant

        Implements IHandleParticipantType

        ''' <summary>
        ''' Applies a fixed sequence of control rules: the "335" risk and the BabyNr boxes, medical
        ''' condition and prenatal care, first pregnancy, previous breastfeeding, and finally the
        ''' "338" risk. The risks dictionary must contain the keys "335" and "338" whenever the
        ''' panel has risk check boxes, because both keys are indexed directly and a missing key
        ''' raises KeyNotFoundException.
        ''' </summary>
        Public Sub DisableRiskControl(interview As InterviewEvaluation, pnlMain As EvaluationPanel, risks As Dictionary(Of String, List(Of Guid)), inEditMode As Boolean) Implements IHandleParticipantType.DisableRiskControl
            ' CType raises InvalidCastException for any interview that is not a
            ' cInterviewPregnant, so the Nothing check below only catches a null interview.
            Dim pregInterview As cInterviewPregnant = CType(interview, cInterviewPregnant)
            If Not pregInterview Is Nothing Then
                ' When CheckIfChanged is false, nothing below runs and every control keeps its
                ' current Enabled state.
                If pregInterview.CheckIfChanged Then
                    ' multifetalRiskChecked turns true when a checked risk box's Tag matches the first
                    ' Guid listed under "335". Only that first entry is compared, and both loops stop
                    ' at the first match.
                    Dim multifetalRiskChecked As Boolean = False
                    For Each ID As Guid In pnlMain.RiskCheckBoxes.Keys
                        Dim ChBoxList As List(Of ToggleCheckBox) = pnlMain.RiskCheckBoxes.Item(ID)
                        For Each chbox As ToggleCheckBox In ChBoxList
                            ' The Tag is compared as a string with the Guid's ToString form, so
                            ' each risk box needs a non-null Tag holding that Guid text. The Count
                            ' guard avoids indexing an empty list.
                            If risks("335").Count > 0 AndAlso chbox.Tag.ToString.Equals((risks("335")(0)).ToString) AndAlso chbox.Checked = True Then
                                multifetalRiskChecked = True
                                Exit For
                            End If
                        Next
                        If multifetalRiskChecked Then Exit For
                    Next

                    ' Each BabyNr box is enabled when the multifetal risk is checked and disabled
                    ' when it is not. Its model value is not cleared here. Exit For only leaves
                    ' the current list, so BabyNr boxes under other keys are still visited.
                    For Each nr As String In pnlMain.TextBoxes.Keys
                        Dim txtBox As List(Of TextBox) = pnlMain.TextBoxes.Item(nr)
                        For Each nrChControl As TextBox In txtBox
                            If nrChControl.Name.Equals("BabyNr") Then
                                If multifetalRiskChecked Then
                                    nrChControl.Enabled = True
                                    Exit For
                                Else
                                    nrChControl.Enabled = False

                                End If
                            End If
                        Next
                    Next
                    ' This second pass pushes the model value back into every bound BabyNr box
                    ' only after the Enabled states have all been set, so each box shows what the
                    ' interview currently holds.
                    For Each nr As String In pnlMain.TextBoxes.Keys
                        Dim txtBox As List(Of TextBox) = pnlMain.TextBoxes.Item(nr)
                        For Each nrChControl As TextBox In txtBox
                            If nrChControl.Name.Equals("BabyNr") Then
                                If Not nrChControl.DataBindings.Count = 0 Then
                                    nrChControl.DataBindings.Item(0).ReadValue()
                                End If
                            End If
                        Next
                    Next
                    ' Looks up the yes/no controls by Name and handles MedicalConditionIn and
                    ' PrenatalCareBeganIn within the same pass.
                    For Each nr As String In pnlMain.YesNoControls.Keys
                        Dim yesNoControl As YesNoType = pnlMain.YesNoControls.Item(nr)
                        If yesNoControl.Name IsNot Nothing Or yesNoControl.Name.Equals(String.Empty) Then
                            If yesNoControl.Name.Equals("MedicalConditionIn") Then
                                ' Maps the three-state answer to the panel call: unanswered
                                ' (Nothing) gives DisableMedicalConditionControls(False, False),
                                ' Yes gives (True, True), and No gives (False, True).
                                If pregInterview.MedicalConditionIn Is Nothing Then
                                    pnlMain.DisableMedicalConditionControls(False, False)
                                Else
                                    ' Refreshes the yes/no control from the model before the panel
                                    ' call, and only when an answer exists.
                                    If yesNoControl.DataBindings.Count > 0 Then
                                        yesNoControl.DataBindings.Item(0).ReadValue()
                                    End If
                                    If pregInterview.MedicalConditionIn Then
                                        pnlMain.DisableMedicalConditionControls(True, True)
                                    Else

                                        pnlMain.DisableMedicalConditionControls(False, True)
                                    End If
                                End If
                            End If
                        End If
                        If yesNoControl.Name IsNot Nothing Or yesNoControl.Name.Equals(String.Empty) Then
                            If yesNoControl.Name.Equals("PrenatalCareBeganIn") Then
                                ' An unanswered or No value for PrenatalCareBeganIn clears
                                ' CareAfter13WeekIn and disables its input. A Yes value enables
                                ' the input and leaves any stored value as it is.
                                If pregInterview.PrenatalCareBeganIn Is Nothing Then
                                    pregInterview.CareAfter13WeekIn = Nothing
                                    pnlMain.DisableCareAfter13WeekIn(False)
                                Else
                                    If pregInterview.PrenatalCareBeganIn = True Then
                                        pnlMain.DisableCareAfter13WeekIn(True)
                                    Else

                                        pregInterview.CareAfter13WeekIn = Nothing
                                        pnlMain.DisableCareAfter13WeekIn(False)
                                    End If
                                End If
                            End If
                        End If
                    Next
                    For Each nr As String In pnlMain.YesNoControls.Keys
                        Dim yesNoControl As YesNoType = pnlMain.YesNoControls.Item(nr)
                        If yesNoControl.Name IsNot Nothing Or yesNoControl.Name.Equals(String.Empty) Then
                            ' FirstPregnancyIn controls three count boxes and the
                            ' LastPregnancyEndDt picker. These inputs are enabled only for No. For
                            ' Nothing or Yes they are disabled, and all four model fields are
                            ' cleared before ReadValue, so the bound boxes show the cleared
                            ' values.
                            If yesNoControl.Name.Equals("FirstPregnancyIn") Then
                                For Each nr2 As String In pnlMain.TextBoxes.Keys
                                    Dim txtCtrl As List(Of TextBox) = pnlMain.TextBoxes.Item(nr2)
                                    For Each txtChControl As TextBox In txtCtrl
                                        If txtChControl.Name IsNot Nothing Or txtChControl.Name.Equals(String.Empty) Then
                                            If txtChControl.Name.Equals("PreviousPregnancyNr") Or txtChControl.Name.Equals("PreviousLiveBirthNr") Or txtChControl.Name.Equals("Pregnancy20WeekNr") Then
                                                ' The four fields are cleared once for each matching
                                                ' box. The ReadValue call comes after the clearing
                                                ' so the binding pulls the new value rather than the
                                                ' old one.
                                                If pregInterview.FirstPregnancyIn Is Nothing Then
                                                    txtChControl.Enabled = False
                                                    pregInterview.PreviousPregnancyNr = Nothing
                                                    pregInterview.PreviousLiveBirthNr = Nothing
                                                    pregInterview.Pregnancy20WeekNr = Nothing
                                                    pregInterview.LastPregnancyEndDt = Nothing
                                                    If txtChControl.DataBindings.Count > 0 Then
                                                        txtChControl.DataBindings.Item(0).ReadValue()
                                                    End If
                                                Else
                                                    If pregInterview.FirstPregnancyIn Then
                                                        txtChControl.Enabled = False
                                                        pregInterview.PreviousPregnancyNr = Nothing
                                                        pregInterview.PreviousLiveBirthNr = Nothing
                                                        pregInterview.Pregnancy20WeekNr = Nothing
                                                        pregInterview.LastPregnancyEndDt = Nothing
                                                        If txtChControl.DataBindings.Count > 0 Then
                                                            txtChControl.DataBindings.Item(0).ReadValue()
                                                        End If
                                                    Else
                                                        txtChControl.Enabled = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                Next
                                ' The picker branch only disables the picker and refreshes it. It
                                ' relies on the text-box loop above to have cleared
                                ' LastPregnancyEndDt, which happens only if at least one of the
                                ' three count boxes exists.
                                For Each datePk As String In pnlMain.DateTimePickers.Keys
                                    Dim datePkr As WICDateTimePicker = pnlMain.DateTimePickers.Item(datePk)
                                    If datePkr.Name IsNot Nothing Or datePkr.Name.Equals(String.Empty) Then
                                        If datePkr.Name.Equals("LastPregnancyEndDt") Then
                                            If pregInterview.FirstPregnancyIn Is Nothing Then
                                                datePkr.Enabled = False
                                                If datePkr.DataBindings.Count > 0 Then
                                                    datePkr.DataBindings.Item(0).ReadValue()
                                                End If
                                            Else
                                                If pregInterview.FirstPregnancyIn Then
                                                    datePkr.Enabled = False
                                                    If datePkr.DataBindings.Count > 0 Then
                                                        datePkr.DataBindings.Item(0).ReadValue()
                                                    End If
                                                Else
                                                    datePkr.Enabled = True
                                                End If

                                            End If
                                        End If
                                    End If
                                Next
                                ' Maps the answer to DisablePregnancyControls: Nothing gives
                                ' (False, False), Yes gives (False, True), and No gives (True,
                                ' True). For Yes, the first argument is the opposite of the
                                ' medical-condition mapping.
                                If pregInterview.FirstPregnancyIn Is Nothing Then
                                    pnlMain.DisablePregnancyControls(False, False)
                                Else
                                    If pregInterview.FirstPregnancyIn Then
                                        pnlMain.DisablePregnancyControls(False, True)
                                    Else
                                        pnlMain.DisablePregnancyControls(True, True)
                                    End If
                                End If
                            End If
                        End If
                    Next
                    For Each nr As String In pnlMain.YesNoControls.Keys
                        Dim yesNoControl As YesNoType = pnlMain.YesNoControls.Item(nr)
                        If yesNoControl.Name IsNot Nothing Or yesNoControl.Name.Equals(String.Empty) Then
                            ' BFPreviousIn controls both BFMonthNr and BFTermReasonCd. Yes enables
                            ' both. Nothing or No disables both, resets BFMonthNr to Nothing and
                            ' BFTermReasonCd to String.Empty, and then refreshes their bindings.
                            If yesNoControl.Name.Equals("BFPreviousIn") Then
                                For Each nr2 As String In pnlMain.TextBoxes.Keys
                                    Dim txtCtrl As List(Of TextBox) = pnlMain.TextBoxes.Item(nr2)
                                    For Each txtChControl As TextBox In txtCtrl
                                        If txtChControl.Name IsNot Nothing Or txtChControl.Name.Equals(String.Empty) Then
                                            If txtChControl.Name.Equals("BFMonthNr") Then
                                                If pregInterview.BFPreviousIn Is Nothing Then
                                                    txtChControl.Enabled = False
                                                    pregInterview.BFMonthNr = Nothing
                                                    If txtChControl.DataBindings.Count > 0 Then
                                                        txtChControl.DataBindings.Item(0).ReadValue()
                                                    End If
                                                Else
                                                    If pregInterview.BFPreviousIn Then
                                                        txtChControl.Enabled = True
                                                    Else
                                                        txtChControl.Enabled = False
                                                        pregInterview.BFMonthNr = Nothing
                                                        If txtChControl.DataBindings.Count > 0 Then
                                                            txtChControl.DataBindings.Item(0).ReadValue()
                                                        End If
                                                    End If

                                                End If
                                            End If
                                        End If
                                    Next
                                Next
                                For Each nr2 As String In pnlMain.ComboBoxes.Keys
                                    Dim comboBox As List(Of WICComboBox) = pnlMain.ComboBoxes.Item(nr2)
                                    For Each combo As WICComboBox In comboBox
                                        If combo.Name IsNot Nothing Or combo.Name.Equals(String.Empty) Then
                                            If combo.Name.Equals("BFTermReasonCd") Then
                                                If pregInterview.BFPreviousIn Is Nothing Then
                                                    combo.Enabled = False
                                                    ' The reason code is reset to String.Empty rather
                                                    ' than Nothing, so after the refresh the combo's
                                                    ' bound value is an empty string.
                                                    pregInterview.BFTermReasonCd = String.Empty
                                                    If combo.DataBindings.Count > 0 Then
                                                        combo.DataBindings.Item(0).ReadValue()
                                                    End If
                                                Else
                                                    If pregInterview.BFPreviousIn Then
                                                        combo.Enabled = True
                                                    Else
                                                        combo.Enabled = False
                                                        pregInterview.BFTermReasonCd = String.Empty
                                                        If combo.DataBindings.Count > 0 Then
                                                            combo.DataBindings.Item(0).ReadValue()
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                Next
                            End If
                        End If
                    Next

                    ' Each box whose Tag matches the first Guid under "338" drives the
                    ' breastfeeding complications controls. When checked, it calls (True, True)
                    ' and enables BFPreparationTextbox3. When unchecked, it calls (False, False),
                    ' disables that box and clears its model field. This scan does not stop at the
                    ' first match, so every matching box reapplies its own state.
                    For Each id As Guid In pnlMain.RiskCheckBoxes.Keys
                        Dim ChBoxList As List(Of ToggleCheckBox) = pnlMain.RiskCheckBoxes.Item(id)
                        For Each chBox As ToggleCheckBox In ChBoxList

                            If risks("338").Count > 0 AndAlso chBox.Tag.ToString.Equals((risks("338")(0)).ToString) Then
                                If chBox.Checked = True Then
                                    pnlMain.DisableBFComplicationsControls(True, True)
                                    For Each nr As String In pnlMain.MultiLineTextBoxes.Keys
                                        Dim txtBox As List(Of TextBox) = pnlMain.MultiLineTextBoxes.Item(nr)
                                        For Each txtChControl As TextBox In txtBox
                                            If txtChControl.Name IsNot Nothing Or txtChControl.Name.Equals(String.Empty) Then
                                                If txtChControl.Name.Equals("BFPreparationTextbox3") Then
                                                    txtChControl.Enabled = True

                                                End If
                                                ' ReadValue runs for every bound multi-line text
                                                ' box, not only BFPreparationTextbox3, so all of
                                                ' them are refreshed from the model on each matching
                                                ' risk box.
                                                If txtChControl.DataBindings.Count > 0 Then
                                                    txtChControl.DataBindings.Item(0).ReadValue()
                                                End If
                                            End If
                                        Next
                                    Next
                                ElseIf chBox.Checked = False Then
                                    pnlMain.DisableBFComplicationsControls(False, False)
                                    For Each nr As String In pnlMain.MultiLineTextBoxes.Keys
                                        Dim txtBox As List(Of TextBox) = pnlMain.MultiLineTextBoxes.Item(nr)
                                        For Each txtChControl As TextBox In txtBox
                                            If txtChControl.Name IsNot Nothing Or txtChControl.Name.Equals(String.Empty) Then
                                                If txtChControl.Name.Equals("BFPreparationTextbox3") Then
                                                    txtChControl.Enabled = False
                                                    ' The model field is cleared before the ReadValue
                                                    ' call that follows, so the disabled box shows it as
                                                    ' empty.
                                                    pregInterview.BFPreparationTextbox3 = Nothing
                                                End If
                                                If txtChControl.DataBindings.Count > 0 Then
                                                    txtChControl.DataBindings.Item(0).ReadValue()
                                                End If
                                            End If
                                        Next
                                    Next
                                End If

                            End If
                        Next
                    Next
                End If

            End If

        End Sub

        ''' <summary>
        ''' Defaults are filled only while DefaultValues is empty, so repeated calls during an edit
        ''' keep the first set and do not overwrite it.
        ''' </summary>
        Public Sub SetDefaultValuesOnEdit(interview As InterviewEvaluation) Implements IHandleParticipantType.SetDefaultValuesOnEdit
            Dim pregInterview As cInterviewPregnant = CType(interview, cInterviewPregnant)
            If pregInterview.DefaultValues.Count <= 0 Then
                pregInterview.SetDefaultValuesOnEdit()
            End If
        End Sub

        ''' <summary>
        ''' A checked box (riskSelected True) adds or restores the risk record whose PRC_ID equals
        ''' riskId, and an unchecked box moves that record to the deleted list. interviewRisk
        ''' receives the record only when one is added or restored. It is left unchanged when the
        ''' record is already active and whenever a risk is removed.
        ''' </summary>
        Public Sub AddRemoveRisk(riskSelected As Boolean, interview As InterviewEvaluation, riskId As Guid, ByRef interviewRisk As Object, cBox As ToggleCheckBox, participant As cParticipant, presenter As InterviewViewPresenter, pnlMain As EvaluationPanel) Implements IHandleParticipantType.AddRemoveRisk
            If riskSelected Then
                Dim pregInterview As cInterviewPregnant = CType(interview, cInterviewPregnant)
                ' Risk codes are matched by substring on the box's Text, so any box whose text
                ' contains "335" anywhere takes this branch.
                If cBox.Text.Contains("335") Then
                    ' The pregnancy is found from the interview's RecordedDt. Message 10060 is
                    ' shown and MultifetalIn is set only when the flag is not already set, so
                    ' checking the box again does not repeat the message.
                    Dim pregnacy As cPregnancy = participant.GetPregnancyUsingLMP(pregInterview.RecordedDt.DateTime)
                    If Not pregnacy Is Nothing Then
                        If Not pregnacy.MultifetalIn Then
                            presenter.ShowRisk335Message(10060)
                            pregnacy.MultifetalIn = True
                        End If
                    Else
                        ' When no pregnancy is found, only the message is shown, and the risk
                        ' record is still added below.
                        presenter.ShowNoPregnancyMessage()
                    End If
                End If

                ' When both lists are empty, a new record is created.
                If pregInterview.cPregnantInterviewRiskList.Count > 0 OrElse pregInterview.cPregnantInterviewRiskDeletedList.Count > 0 Then
                    ' A record removed earlier is preferred and moved back, so the same object is
                    ' reused. For example, checking risk R creates a record, unchecking it moves
                    ' that record to the deleted list, and checking it again restores the same
                    ' object. If R is already in the active list, nothing is added.
                    Dim retrievedRisk As cPregnantInterviewRisk = pregInterview.cPregnantInterviewRiskDeletedList.FirstOrDefault(Function(risk As cPregnantInterviewRisk) risk.PRC_ID.Equals(riskId))
                    If Not retrievedRisk Is Nothing Then
                        pregInterview.cPregnantInterviewRiskList.Add(retrievedRisk)
                        pregInterview.cPregnantInterviewRiskDeletedList.Remove(retrievedRisk)
                        interviewRisk = retrievedRisk
                    Else
                        retrievedRisk = pregInterview.cPregnantInterviewRiskList.FirstOrDefault(Function(risk As cPregnantInterviewRisk) risk.PRC_ID.Equals(riskId))
                        If retrievedRisk Is Nothing Then
                            Dim newRisk As New cPregnantInterviewRisk(True, pregInterview.ID, riskId)
                            pregInterview.cPregnantInterviewRiskList.Add(newRisk)
                            interviewRisk = newRisk
                        End If
                    End If
                Else
                    Dim newRisk As New cPregnantInterviewRisk(True, pregInterview.ID, riskId)

                    pregInterview.cPregnantInterviewRiskList.Add(newRisk)
                    interviewRisk = newRisk
                End If
                ' MedicalConditionIn is set to True by codes "901" or "353" in the text, or by the
                ' panel's medical-condition check. Unchecking a box never sets it back to False.
                If cBox.Text.Contains("901") OrElse cBox.Text.Contains("353") Then
                    pregInterview.MedicalConditionIn = True
                End If
                If pnlMain.CheckRiskInMedicalCondition(riskId) Then
                    pregInterview.MedicalConditionIn = True
                End If
                ' RiskCheckBoxControl maps a box's text to its child control's text. An entry is
                ' added once per box text, and only when the box has a child control.
                If Not pnlMain.RiskCheckBoxControl.ContainsKey(cBox.Text) Then
                    Dim CBChildControl As Control
                    CBChildControl = cBox.ChildControl
                    If Not CBChildControl Is Nothing Then
                        pnlMain.RiskCheckBoxControl.Add(cBox.Text, CBChildControl.Text)
                    End If
                End If
            Else
                Dim pregInterview As cInterviewPregnant = CType(interview, cInterviewPregnant)

                ' Unchecking "335" clears MultifetalIn and shows message 10058 only when the flag
                ' was set. No message appears when no pregnancy is found.
                If cBox.Text.Contains("335") Then

                    Dim pregnacy As cPregnancy = participant.GetPregnancyUsingLMP(pregInterview.RecordedDt.DateTime)
                    If Not pregnacy Is Nothing Then
                        If pregnacy.MultifetalIn Then
                            presenter.ShowRisk335Message(10058)
                            pregnacy.MultifetalIn = False
                        End If
                    End If
                End If
                ' The active record is moved to the deleted list so a later check can restore it.
                ' If no record is active for this riskId, neither list changes.
                Dim rsk = pregInterview.cPregnantInterviewRiskList.FirstOrDefault(Function(risk As cPregnantInterviewRisk) risk.PRC_ID.Equals(riskId))
                If Not rsk Is Nothing Then
                    pregInterview.cPregnantInterviewRiskDeletedList.Add(rsk)
                    pregInterview.cPregnantInterviewRiskList.Remove(rsk)
                End If
                ' The map entry is removed by box text, so a later check can add it again with the
                ' current child text.
                If pnlMain.RiskCheckBoxControl.ContainsKey(cBox.Text) Then
                    pnlMain.RiskCheckBoxControl.Remove(cBox.Text)
                End If
            End If
        End Sub

    End Class

End Namespace
