Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

Namespace Handlers
    ''' <summary>
    ''' Child version of the participant-type handler. It follows the infant handler's rules for
    ''' the feeding, immunization and medical-condition answers a child interview keeps, and it
    ''' tracks which risks are selected.
    ''' </summary>
    Public Class HandleParticipantTypeForChild
        Implements IHandleParticipantType

#Region "Public Methods..."

        ''' <summary>
        ''' Enables the controls whose answers apply and clears the values of those that no longer
        ''' apply. In edit mode this always runs; otherwise only once the child entity has changed.
        ''' </summary>
        Public Sub DisableRiskControl(ByVal interview As InterviewEvaluation, ByVal pnlMain As EvaluationPanel, ByVal risks As Dictionary(Of String, List(Of Guid)), ByVal inEditMode As Boolean) Implements IHandleParticipantType.DisableRiskControl
            Dim child = DirectCast(interview, cInterviewChild)
            If child Is Nothing OrElse Not (inEditMode OrElse child.CheckIfChanged) Then Exit Sub

            For Each key As String In pnlMain.TextBoxes.Keys
                For Each txtBox As TextBox In pnlMain.TextBoxes(key)
                    Select Case txtBox.Name
                        Case "BFTermWeekNr"
                            If Not Me.EnableWeekControl(txtBox, child.BFActionCd.IsEqual("TERM"), pnlMain) Then child.BFTermWeekNr = Nothing
                        Case "OtherIntroducedWeekNr"
                            If Not Me.EnableWeekControl(txtBox, child.BreastMilkOtherCd.IsEqual("REG") OrElse child.BreastMilkOtherCd.IsEqual("RARE"), pnlMain) Then child.OtherIntroducedWeekNr = Nothing
                        Case "OtherIntroducedRegWeekNr"
                            If Not Me.EnableWeekControl(txtBox, child.BreastMilkOtherCd.IsEqual("REG"), pnlMain) Then child.OtherIntroducedRegWeekNr = Nothing
                        Case "FormulaIntroducedWeekNr"
                            If Not Me.EnableWeekControl(txtBox, child.FormulaAmountCd.IsEqual("REG") OrElse child.FormulaAmountCd.IsEqual("RARE"), pnlMain) Then child.FormulaIntroducedWeekNr = Nothing
                        Case "FormulaIntroducedRegWeekNr"
                            If Not Me.EnableWeekControl(txtBox, child.FormulaAmountCd.IsEqual("REG"), pnlMain) Then child.FormulaIntroducedRegWeekNr = Nothing
                        Case "DTapNrValue"
                            ' DTaP is editable only while the shot record was viewed; otherwise the
                            ' count and its status text are cleared.
                            txtBox.Enabled = child.ShotRecordViewIn.GetValueOrDefault()
                            If Not txtBox.Enabled Then
                                child.DTapNrValue = Nothing
                                pnlMain.DTAPText(String.Empty)
                            End If
                    End Select
                    If Not txtBox.Enabled AndAlso txtBox.DataBindings.Count > 0 Then
                        txtBox.DataBindings.Item(0).ReadValue()
                    End If
                Next
            Next

            For Each key As String In pnlMain.ComboBoxes.Keys
                For Each cmbBox As WICComboBox In pnlMain.ComboBoxes(key)
                    If cmbBox.Name.Equals("FormulaAmountCd") Then
                        ' Formula frequency applies once some other food is given.
                        cmbBox.Enabled = Not (String.IsNullOrWhiteSpace(child.BreastMilkOtherCd) OrElse child.BreastMilkOtherCd.IsEqual("NOTH"))
                        If Not cmbBox.Enabled Then child.FormulaAmountCd = String.Empty
                    ElseIf cmbBox.Name.Equals("BFTermRsnCd") AndAlso Not child.BreastFeedingPanelActive Then
                        ' The reason for stopping applies only to a child who stopped breastfeeding.
                        cmbBox.Enabled = child.BFActionCd.IsEqual("TERM")
                        If Not cmbBox.Enabled Then child.BFTermRsnCd = String.Empty
                    Else
                        Continue For
                    End If
                    If Not cmbBox.Enabled AndAlso cmbBox.DataBindings.Count > 0 Then
                        cmbBox.DataBindings.Item(0).ReadValue()
                    End If
                Next
            Next

            For Each key As String In pnlMain.YesNoControls.Keys
                Dim yesNoComp As YesNoType = pnlMain.YesNoControls(key)
                Select Case yesNoComp.Name
                    Case "MedicalConditionIn"
                        ' Unanswered gives (False, False), Yes (True, True) and No (False, True).
                        pnlMain.DisableMedicalConditionControls(child.MedicalConditionIn.GetValueOrDefault(), child.MedicalConditionIn.HasValue)
                    Case "ShotRecordDiscussIn"
                        ' Discussing the shot record comes before viewing it.
                        If Not child.ShotRecordDiscussIn.GetValueOrDefault() Then child.ShotRecordViewIn = Nothing
                        pnlMain.DisableChildData(child.ShotRecordDiscussIn.GetValueOrDefault())
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Applies the edit defaults once; when DefaultValues already holds entries they stay.
        ''' </summary>
        Public Sub SetDefaultValuesOnEdit(ByVal interview As InterviewEvaluation) Implements IHandleParticipantType.SetDefaultValuesOnEdit
            Dim child = DirectCast(interview, cInterviewChild)
            If child.DefaultValues.Count <= 0 Then
                child.SetDefaultValuesOnEdit()
            End If
        End Sub

        ''' <summary>
        ''' Adds or removes the child risk row for riskId and keeps RiskCheckBoxControl in step. An
        ''' unselected row waits in the deleted list, so selecting it again restores the same row.
        ''' </summary>
        Public Sub AddRemoveRisk(ByVal riskSelected As Boolean, ByVal interview As InterviewEvaluation, ByVal riskId As Guid, ByRef interviewRisk As Object, ByVal cBox As ToggleCheckBox, ByVal participant As cParticipant, ByVal presenter As InterviewViewPresenter, ByVal pnlMain As EvaluationPanel) Implements IHandleParticipantType.AddRemoveRisk
            Dim child = DirectCast(interview, cInterviewChild)
            If riskSelected Then
                Dim risk As cChildInterviewRisk = child.cChildInterviewRiskDeletedList.FirstOrDefault(Function(r) r.PRC_ID.Equals(riskId))
                If risk IsNot Nothing Then
                    child.cChildInterviewRiskDeletedList.Remove(risk)
                    child.cChildInterviewRiskList.Add(risk)
                    interviewRisk = risk
                ElseIf Not child.cChildInterviewRiskList.Any(Function(r) r.PRC_ID.Equals(riskId)) Then
                    risk = New cChildInterviewRisk(True, child.ID, riskId)
                    child.cChildInterviewRiskList.Add(risk)
                    interviewRisk = risk
                End If
                ' As for infants, risks 381 and 353 and the medical-condition risks mean a medical
                ' condition.
                If cBox.Text.Contains("381") OrElse cBox.Text.Contains("353") OrElse pnlMain.CheckRiskInMedicalCondition(riskId) Then
                    child.MedicalConditionIn = True
                End If
                If Not pnlMain.RiskCheckBoxControl.ContainsKey(cBox.Text) AndAlso cBox.ChildControl IsNot Nothing Then
                    pnlMain.RiskCheckBoxControl.Add(cBox.Text, cBox.ChildControl.Text)
                End If
            Else
                Dim risk As cChildInterviewRisk = child.cChildInterviewRiskList.FirstOrDefault(Function(r) r.PRC_ID.Equals(riskId))
                If risk IsNot Nothing Then
                    child.cChildInterviewRiskDeletedList.Add(risk)
                    child.cChildInterviewRiskList.Remove(risk)
                End If
                pnlMain.RiskCheckBoxControl.Remove(cBox.Text)
            End If
        End Sub

#End Region

#Region "Private Method..."

        ''' <summary>
        ''' Enables a week-number box and its date picker, or disables both and empties the picker.
        ''' Returns the state so the caller clears the entity value of a disabled box.
        ''' </summary>
        Private Function EnableWeekControl(ByVal txtBox As TextBox, ByVal enable As Boolean, ByVal pnlMain As EvaluationPanel) As Boolean
            txtBox.Enabled = enable
            Dim ctl As Control = pnlMain.ReverseSupplementControls(txtBox)
            If ctl IsNot Nothing Then
                ctl.Enabled = enable
                If Not enable AndAlso TypeOf ctl Is WICDateTimePicker Then
                    CType(ctl, WICDateTimePicker).NullableValue = Nothing
                End If
            End If
            Return enable
        End Function

#End Region

    End Class
End Namespace
