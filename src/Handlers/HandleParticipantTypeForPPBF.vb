' Applies PPBF-specific behaviour to an evaluation interview and its panel. It fills default
' values once when editing starts, enables or disables dependent input controls from the
' interview's yes/no answers, and keeps the interview's active and deleted risk lists in step with
' the risk check boxes. Every method casts the generic InterviewEvaluation to cInterviewPPBF, so
' callers must pass an interview of that type. DisableRiskControl reads answers from the interview
' object and, when a question is unanswered or negative, also clears dependent fields on that
' object. AddRemoveRisk can set MedicalConditionIn, which the medical-condition pass of
' DisableRiskControl then reflects on the panel.
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control

Namespace Handlers

    ''' <summary>
    ''' If a participant is of type PPBF this class is used to handle interactivity and display related to risk
    ''' </summary>
    Public Class HandleParticipantTypeForPPBF
        Implements IHandleParticipantType


#Region "IHandleParticipantType"

        ''' <summary>
        ''' In edit mode this method sets the default values on edit 
        ''' </summary>
        Public Sub SetDefaultValuesOnEdit(ByVal interview As InterviewEvaluation) Implements IHandleParticipantType.SetDefaultValuesOnEdit
            ' The cast throws InvalidCastException for any other interview type. Defaults are
            ' filled only when the DefaultValues collection is empty, so calling this again on the
            ' same interview does not refill them.
            Dim ppbfInterview = DirectCast(interview, cInterviewPPBF)
            If ppbfInterview.DefaultValues.Count <= 0 Then
                ppbfInterview.SetDefaultValuesOnEdit()
            End If
        End Sub

        ''' <summary>
        ''' Disables/enables risk (check boxes &amp; their related controls)
        ''' </summary>
        Public Sub DisableRiskControl(ByVal interview As InterviewEvaluation,
                                      ByVal pnlMain As EvaluationPanel,
                                      ByVal risks As System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.List(Of System.Guid)),
                                      ByVal inEditMode As Boolean) Implements IHandleParticipantType.DisableRiskControl

            ' DirectCast throws on a mismatched type rather than returning Nothing, so the
            ' following check only guards against a Nothing interview.
            Dim ppbfInterview As cInterviewPPBF = DirectCast(interview, cInterviewPPBF)
            If ppbfInterview IsNot Nothing Then

                'Disable Medical Condition controls if Medical Condition = false
                For Each item As String In pnlMain.YesNoControls.Keys
                    ' Four independent passes follow, each scanning every yes/no control for one
                    ' name and skipping entries without a name: medical condition, drinking now,
                    ' first pregnancy, then complications.
                    Dim yesNoControl As YesNoType = pnlMain.YesNoControls(item)
                    If (yesNoControl.Name Is Nothing) Or (yesNoControl.Name.Equals(String.Empty)) Then Continue For
                    ' MedicalConditionIn has three states. Nothing (unanswered) passes (False,
                    ' False), True passes (True, True) and False passes (False, True) to
                    ' DisableMedicalConditionControls.
                    If yesNoControl.Name.Equals("MedicalConditionIn") Then
                        If ppbfInterview.MedicalConditionIn Is Nothing Then
                            pnlMain.DisableMedicalConditionControls(False, False)
                        Else
                            ' The control's first binding re-reads the interview value before the
                            ' answer is applied, so the displayed yes/no matches the object after
                            ' AddRemoveRisk may have set MedicalConditionIn to True.
                            If yesNoControl.DataBindings.Count > 0 Then
                                yesNoControl.DataBindings(0).ReadValue()
                            End If
                            If ppbfInterview.MedicalConditionIn Then
                                pnlMain.DisableMedicalConditionControls(True, True)
                            Else
                                pnlMain.DisableMedicalConditionControls(False, True)
                            End If
                        End If
                    End If
                Next

                For Each item As String In pnlMain.YesNoControls.Keys
                    Dim yesNoControl As YesNoType = pnlMain.YesNoControls(item)
                    If (yesNoControl.Name Is Nothing) Or (yesNoControl.Name.Equals(String.Empty)) Then Continue For
                    ' The drinking answer drives the two drink-count text boxes, found by name
                    ' across every text box list in the panel. The branch runs once per matching
                    ' box, so the fields are cleared and DisableBingeDrinking is called once for
                    ' each box.
                    If yesNoControl.Name.Equals("DrinkingNowIn") Then
                        For Each textItem As String In pnlMain.TextBoxes.Keys
                            For Each txtBox As TextBox In pnlMain.TextBoxes(textItem)
                                If (txtBox.Name Is Nothing) Or (txtBox.Name.Equals(String.Empty)) Then Continue For
                                If txtBox.Name.Equals("DrinksPerWeekNowNr") OrElse txtBox.Name.Equals("DrinksPerDayNowNr") Then
                                    ' When the question is unanswered, the box is disabled and
                                    ' binge drinking is switched off. The binge answer and both
                                    ' drink counts are set back to Nothing, and the binding is
                                    ' re-read so the box shows the cleared value.
                                    If ppbfInterview.DrinkingNowIn Is Nothing Then
                                        txtBox.Enabled = False
                                        pnlMain.DisableBingeDrinking(pnlMain, False)
                                        ppbfInterview.BingeDrinkingIn = Nothing
                                        ppbfInterview.DrinksPerWeekNowNr = Nothing
                                        ppbfInterview.DrinksPerDayNowNr = Nothing
                                        If txtBox.DataBindings.Count > 0 Then
                                            txtBox.DataBindings(0).ReadValue()
                                        End If
                                    Else
                                        ' Yes enables the count box and binge drinking. No
                                        ' disables both and clears the same three fields as the
                                        ' unanswered case.
                                        If ppbfInterview.DrinkingNowIn Then
                                            txtBox.Enabled = True
                                            pnlMain.DisableBingeDrinking(pnlMain, True)
                                        Else
                                            pnlMain.DisableBingeDrinking(pnlMain, False)
                                            txtBox.Enabled = False
                                            ppbfInterview.DrinksPerWeekNowNr = Nothing
                                            ppbfInterview.DrinksPerDayNowNr = Nothing
                                            ppbfInterview.BingeDrinkingIn = Nothing
                                        End If
                                    End If
                                End If
                            Next

                        Next

                    End If
                Next

                For Each item As String In pnlMain.YesNoControls.Keys
                    Dim yesNoControl As YesNoType = pnlMain.YesNoControls(item)
                    If (yesNoControl.Name Is Nothing) Or (yesNoControl.Name.Equals(String.Empty)) Then Continue For
                    ' A Yes answer and an unanswered question are handled alike. Both disable the
                    ' three history boxes and set the previous-pregnancy, live-birth and 20-week
                    ' counts to Nothing; only an explicit No enables the boxes.
                    If yesNoControl.Name.Equals("FirstPregnancyIn") Then
                        For Each textItem As String In pnlMain.TextBoxes.Keys
                            For Each txtBox As TextBox In pnlMain.TextBoxes(textItem)
                                If (txtBox.Name Is Nothing) Or (txtBox.Name.Equals(String.Empty)) Then Continue For
                                ' Matching is by exact control name, so a box whose name differs
                                ' from these three is left out of this rule.
                                If txtBox.Name.Equals("PreviousPregnancyNr") Or txtBox.Name.Equals("PreviousLiveBirthNr") Or txtBox.Name.Equals("Pregnancy20WeekNr") Then
                                    If ppbfInterview.FirstPregnancyIn IsNot Nothing Then
                                        If ppbfInterview.FirstPregnancyIn Then
                                            txtBox.Enabled = False
                                            ppbfInterview.PreviousPregnancyNr = Nothing
                                            ppbfInterview.PreviousLiveBirthNr = Nothing
                                            ppbfInterview.Pregnancy20WeekNr = Nothing
                                            ' Re-reading the binding pushes the cleared interview
                                            ' value back into the box.
                                            If txtBox.DataBindings.Count > 0 Then
                                                txtBox.DataBindings(0).ReadValue()
                                            End If
                                        Else
                                            txtBox.Enabled = True
                                        End If
                                    Else
                                        txtBox.Enabled = False
                                        ppbfInterview.PreviousPregnancyNr = Nothing
                                        ppbfInterview.PreviousLiveBirthNr = Nothing
                                        ppbfInterview.Pregnancy20WeekNr = Nothing
                                        If txtBox.DataBindings.Count > 0 Then
                                            txtBox.DataBindings(0).ReadValue()
                                        End If
                                    End If
                                End If
                            Next

                        Next

                    End If
                Next

                For Each item As String In pnlMain.YesNoControls.Keys
                    Dim yesNoControl As YesNoType = pnlMain.YesNoControls(item)
                    If (yesNoControl.Name Is Nothing) Or (yesNoControl.Name.Equals(String.Empty)) Then Continue For
                    ' Complications follow the same three-state mapping as the medical condition.
                    ' Nothing gives (False, False), True gives (True, True) and False gives
                    ' (False, True) to DisableBfNbfComplications; no interview fields are cleared
                    ' in this pass.
                    If yesNoControl.Name.Equals("ComplicationsIn") Then
                        If ppbfInterview.ComplicationsIn Is Nothing Then
                            pnlMain.DisableBfNbfComplications(False, False)
                        Else
                            If ppbfInterview.ComplicationsIn Then
                                pnlMain.DisableBfNbfComplications(True, True)
                            Else
                                pnlMain.DisableBfNbfComplications(False, True)
                            End If
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Add Risk if risk selected else remove risk. 
        ''' Add/Remove in 2 (common) collections those of the interview and those of the participant
        ''' </summary>
        Public Sub AddRemoveRisk(ByVal riskSelected As Boolean, ByVal interview As InterviewEvaluation, ByVal riskId As System.Guid, ByRef interviewRisk As Object, ByVal cBox As ToggleCheckBox, ByVal participant As cParticipant, ByVal presenter As InterviewViewPresenter, ByVal pnlMain As EvaluationPanel) Implements IHandleParticipantType.AddRemoveRisk
            ' Selecting a risk makes it active in cPPBFInterviewRiskList, and clearing it moves
            ' its record to cPPBFInterviewRiskDeletedList. Toggling a box therefore shifts one
            ' record between the two lists, and a deselected record can be restored instead of
            ' recreated.
            If riskSelected Then
                Dim ppbfInterview = DirectCast(interview, cInterviewPPBF)
                ' When the box text contains 335, the pregnancy covering the interview's recorded
                ' date (found by LMP) gets its multifetal flag set, with a message, only if the
                ' flag was not already set. With no such pregnancy a message is shown and the risk
                ' is still added.
                If cBox.Text.Contains("335") Then
                    Dim pregnancyOnInterview = participant.GetPregnancyUsingLMP(ppbfInterview.RecordedDt.DateTime)
                    If pregnancyOnInterview IsNot Nothing Then
                        If Not pregnancyOnInterview.MultifetalIn Then
                            presenter.ShowRisk335Message(CStr(10060))
                            pregnancyOnInterview.MultifetalIn = True
                        End If
                    Else
                        presenter.ShowNoPregnancyMessage()
                    End If
                End If

                ' When both lists are empty, a new risk object is created.
                If ppbfInterview.cPPBFInterviewRiskList.Count > 0 OrElse ppbfInterview.cPPBFInterviewRiskDeletedList.Count > 0 Then
                    ' A previously deselected record for the same id is moved back and returned
                    ' through interviewRisk, so that object is reused instead of adding a second
                    ' record for the id.
                    Dim deletedRisk = ppbfInterview.cPPBFInterviewRiskDeletedList.FirstOrDefault(Function(risk) risk.PRC_ID.Equals(riskId))
                    If deletedRisk IsNot Nothing Then
                        ppbfInterview.cPPBFInterviewRiskList.Add(deletedRisk)
                        ppbfInterview.cPPBFInterviewRiskDeletedList.Remove(deletedRisk)
                        interviewRisk = deletedRisk
                    Else
                        ' If the id is already active, nothing is added and interviewRisk keeps
                        ' whatever value the caller passed in.
                        Dim filteredRisk = ppbfInterview.cPPBFInterviewRiskList.FirstOrDefault(Function(risk) risk.PRC_ID.Equals(riskId))
                        If filteredRisk Is Nothing Then
                            Dim newInterviewRisk = New cPPBFInterviewRisk(True, ppbfInterview.ID, riskId)
                            ppbfInterview.cPPBFInterviewRiskList.Add(newInterviewRisk)
                            interviewRisk = newInterviewRisk
                        End If
                    End If
                Else
                    ' With both lists empty there is nothing to reuse, so a new record for this
                    ' interview and risk id is added directly.
                    Dim newInterviewRisk = New cPPBFInterviewRisk(True, ppbfInterview.ID, riskId)
                    ppbfInterview.cPPBFInterviewRiskList.Add(newInterviewRisk)
                    interviewRisk = newInterviewRisk
                End If

                ' The panel stores the child control's text keyed by the check box text. A box
                ' without a child control is not recorded, and an existing key is never
                ' overwritten.
                If Not pnlMain.RiskCheckBoxControl.ContainsKey(cBox.Text) Then
                    Dim childControl As Windows.Forms.Control = cBox.ChildControl
                    If childControl IsNot Nothing Then
                        pnlMain.RiskCheckBoxControl.Add(cBox.Text, childControl.Text)
                    End If
                End If

                ' Box text containing 361, 353 or 901, or a risk id the panel reports through
                ' CheckRiskInMedicalCondition, sets MedicalConditionIn to True. Deselection does
                ' not set it back to False.
                If cBox.Text.Contains("361") OrElse cBox.Text.Contains("353") OrElse cBox.Text.Contains("901") Then
                    ppbfInterview.MedicalConditionIn = True
                End If

                If pnlMain.CheckRiskInMedicalCondition(riskId) Then
                    ppbfInterview.MedicalConditionIn = True
                End If

            Else
                Dim ppbfInterview = DirectCast(interview, cInterviewPPBF)
                ' Deselecting the 335 risk clears the pregnancy's multifetal flag, with a message,
                ' only when the flag was set. Without a matching pregnancy nothing is shown.
                If cBox.Text.Contains("335") Then
                    Dim pregnancyOnInterview = participant.GetPregnancyUsingLMP(ppbfInterview.RecordedDt.DateTime)
                    If pregnancyOnInterview IsNot Nothing Then
                        If pregnancyOnInterview.MultifetalIn Then
                            presenter.ShowRisk335Message(CStr(10058))
                            pregnancyOnInterview.MultifetalIn = False
                        End If
                    End If
                End If

                ' The active record, if any, moves to the deleted list so a later selection can
                ' restore it. An id that is not in the active list is ignored.
                Dim filteredRisk = ppbfInterview.cPPBFInterviewRiskList.FirstOrDefault(Function(risk) risk.PRC_ID.Equals(riskId))
                If filteredRisk IsNot Nothing Then
                    ppbfInterview.cPPBFInterviewRiskDeletedList.Add(filteredRisk)
                    ppbfInterview.cPPBFInterviewRiskList.Remove(filteredRisk)
                End If

                ' Removing the text mapping mirrors the entry added on selection, so reselecting
                ' the box records it again.
                If pnlMain.RiskCheckBoxControl.ContainsKey(cBox.Text) Then
                    pnlMain.RiskCheckBoxControl.Remove(cBox.Text)
                End If
            End If
        End Sub

#End Region

    End Class
End Namespace
