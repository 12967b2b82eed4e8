' Enables, disables and clears the controls of an infant interview evaluation panel according to
' the answers held in the infant interview entity, and keeps the entity's selected and deleted
' risk lists in step with risk check boxes. DisableRiskControl is the entry point for control
' state. It first calls DisableOtherControls to walk the panel's text boxes, combo boxes,
' multi-line text boxes and yes/no controls, then sets two specific risk check boxes that it finds
' through the risks dictionary. When a field is turned off, the matching entity property is
' cleared first and the control's first data binding is then re-read, so the screen shows the
' cleared value. AddRemoveRisk moves risk records between the active and deleted lists as boxes
' are toggled, and SetDefaultValuesOnEdit asks the entity to fill its defaults only while it has
' none.
Imports System.Windows.Forms
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports System.Linq.Enumerable
Imports TALMEBEX.ClinicServicesDataModule.Interface
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

Namespace Handlers
    ''' <summary>
    ''' Keeps no fields, so every call works only on the interview entity and panel passed in, and
    ''' calls can be repeated to bring the panel back in line with the entity.
    ''' </summary>
    Public Class HandleParticipantTypeForInfant
        Implements IHandleParticipantType

#Region "Public Methods..."

        ''' <summary>
        ''' Method to Disable the Risk Control
        ''' </summary>
        ''' <param name="interview">Interview Entity</param>
        ''' <param name="pnlMain">Comtrol Reference</param>
        ''' <remarks></remarks>
        Public Sub DisableRiskControl(ByVal interview As InterviewEvaluation, ByVal pnlMain As EvaluationPanel, ByVal risks As Dictionary(Of String, List(Of Guid)), ByVal inEditMode As Boolean) Implements IHandleParticipantType.DisableRiskControl
            ' DirectCast raises InvalidCastException for an interview of another type, so the
            ' Nothing check below only guards against a Nothing interview being passed in.
            Dim infant = DirectCast(interview, cInterviewInfant)
            If infant IsNot Nothing Then
                ' In edit mode with an unchanged entity, DisableOtherControls does nothing because
                ' it checks CheckIfChanged again itself, so only the two risk check boxes below
                ' are updated.
                If inEditMode OrElse infant.CheckIfChanged Then
                    Me.DisableOtherControls(infant, Nothing, pnlMain)
                    ' First pass over every risk check box list: the only box touched is the one
                    ' whose Tag string equals the first Guid in the "411G" entry, and every other
                    ' box keeps its state.
                    For Each key As Guid In pnlMain.RiskCheckBoxes.Keys
                        Dim ChkList As List(Of ToggleCheckBox)
                        ChkList = pnlMain.RiskCheckBoxes(key)
                        For Each checkBox As ToggleCheckBox In ChkList
                            ' The risks dictionary must contain the "411G" key, or the indexer
                            ' raises KeyNotFoundException; an empty list for that key leaves the
                            ' box exactly as it was.
                            If risks("411G").Count > 0 Then
                                If checkBox.Tag.ToString.Equals(risks("411G")(0).ToString) Then
                                    If (Not infant.BFActionCd Is Nothing) Then
                                        ' The box stays usable only for these three BFActionCd
                                        ' codes; any other code, or no code at all, disables it
                                        ' and unselects it, so a risk picked earlier is dropped
                                        ' from the screen.
                                        If (infant.BFActionCd.IsEqual("EXCL") Or infant.BFActionCd.IsEqual("PRIM") Or infant.BFActionCd.IsEqual("COMP")) Then
                                            checkBox.Enabled = True
                                        Else
                                            checkBox.Enabled = False
                                            checkBox.Selected = False
                                        End If
                                    Else
                                        checkBox.Enabled = False
                                        checkBox.Selected = False
                                    End If
                                End If
                            End If

                        Next
                    Next
                    ' Second pass uses the same Tag-to-first-Guid matching for the "701" entry,
                    ' and that key must also be present in the dictionary.
                    For Each key As Guid In pnlMain.RiskCheckBoxes.Keys
                        Dim ChkList As List(Of ToggleCheckBox)
                        ChkList = pnlMain.RiskCheckBoxes(key)
                        For Each checkBox As ToggleCheckBox In ChkList
                            If risks("701").Count > 0 Then
                                If checkBox.Tag.ToString.Equals(risks("701")(0).ToString) Then
                                    ' Three cases on the nullable flag: True gives a box that is
                                    ' enabled, read-only and selected, so it shows as checked but
                                    ' cannot be cleared; False or no value gives a box that is
                                    ' disabled and unselected. For example, MomEligibleWICIn =
                                    ' Nothing ends with Enabled = False and Selected = False.
                                    If infant.MomEligibleWICIn.HasValue Then
                                        If infant.MomEligibleWICIn.Value Then
                                            checkBox.Enabled = True
                                            checkBox.ReadOnly = True
                                            checkBox.Selected = True
                                        Else
                                            checkBox.Enabled = False
                                            checkBox.Selected = False
                                        End If
                                    Else
                                        checkBox.Enabled = False
                                        checkBox.Selected = False
                                    End If
                                End If
                            End If

                        Next
                    Next
                End If
            End If
        End Sub

#End Region

#Region "Private Method..."

        ''' <summary>
        ''' Method to disable other controls except Risk Control
        ''' </summary>
        ''' <param name="infant">infant Interview Entity</param>
        ''' <param name="child">Child Interview Entity</param>
        ''' <param name="pnlMain">Control Reference</param>
        ''' <remarks></remarks>
        Private Sub DisableOtherControls(ByVal infant As cInterviewInfant, ByVal child As cInterviewChild, ByVal pnlMain As EvaluationPanel)
            ' All of the following runs only for a non-Nothing infant whose entity reports a
            ' change; otherwise the call returns with no control touched.
            If Not infant Is Nothing AndAlso infant.CheckIfChanged Then

                ' This pass handles only BFTermWeekNr, which is open for input only when
                ' BFActionCd is "TERM".
                For Each key As String In pnlMain.TextBoxes.Keys  'key is the section name.
                    Dim txtList As List(Of TextBox)
                    txtList = pnlMain.TextBoxes(key)
                    For Each txtBox As TextBox In txtList
                        If txtBox.Name IsNot Nothing Or txtBox.Name.Equals(String.Empty) Then
                            If txtBox.Name.Equals("BFTermWeekNr") Then
                                ' The companion control for the text box may be Nothing, so every
                                ' use below checks for it first.
                                Dim ctl = pnlMain.ReverseSupplementControls(txtBox)
                                If (Not infant.BFActionCd Is Nothing) Then
                                    ' For any code other than "TERM", the week box and its
                                    ' companion are disabled, a companion date picker is blanked,
                                    ' the entity value is cleared, and then the binding is
                                    ' re-read. Clearing the entity before ReadValue is what makes
                                    ' the box show empty; in the reverse order it would keep stale
                                    ' text.
                                    If Not infant.BFActionCd.IsEqual("TERM") Then
                                        txtBox.Enabled = False
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = False
                                            If TypeOf ctl Is WICDateTimePicker Then
                                                CType(ctl, WICDateTimePicker).NullableValue = Nothing
                                            End If
                                        End If
                                        infant.BFTermWeekNr = Nothing
                                        If txtBox.DataBindings.Count > 0 Then
                                            txtBox.DataBindings.Item(0).ReadValue()
                                        End If
                                    Else
                                        ' Only "TERM" turns the box and its companion back on; the
                                        ' entity value the user typed is left as it is.
                                        txtBox.Enabled = True
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = True
                                        End If
                                    End If
                                Else
                                    ' A Nothing BFActionCd is handled exactly like a code other
                                    ' than "TERM": everything is disabled and BFTermWeekNr is
                                    ' cleared.
                                    txtBox.Enabled = False
                                    If ctl IsNot Nothing Then
                                        ctl.Enabled = False
                                        If TypeOf ctl Is WICDateTimePicker Then
                                            CType(ctl, WICDateTimePicker).NullableValue = Nothing
                                        End If
                                    End If
                                    infant.BFTermWeekNr = Nothing
                                    If txtBox.DataBindings.Count > 0 Then
                                        txtBox.DataBindings.Item(0).ReadValue()
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next

                ' The breastfeeding block runs when the category is "B" or when the panel's
                ' section name matches. It is not exclusive with the not-breastfeeding block
                ' below, so a panel can meet both conditions and then pass through both blocks.
                If infant.CategoryType.IsEqual("B") OrElse pnlMain.SectionName.IsEqual("Nutrition Practices (Breastfeeding)") Then
                    ' BFTermRsnCd is handled here only while the breastfeeding panel is not
                    ' active; in this block the combo depends on FormulaAmountCd, not on
                    ' BFActionCd.
                    If Not infant.BreastFeedingPanelActive Then
                        For Each key As String In pnlMain.ComboBoxes.Keys
                            Dim cmbList As List(Of WICComboBox)
                            cmbList = pnlMain.ComboBoxes(key)
                            For Each cmbBox As WICComboBox In cmbList
                                If cmbBox.Name IsNot Nothing Or cmbBox.Name.Equals(String.Empty) Then
                                    If cmbBox.Name.Equals("BFTermRsnCd") Then
                                        ' Worked case: FormulaAmountCd = "REG" enables the combo;
                                        ' an empty value or "NOTH" disables it and sets
                                        ' BFTermRsnCd to String.Empty before the binding is
                                        ' re-read.
                                        If String.IsNullOrEmpty(infant.FormulaAmountCd) OrElse infant.FormulaAmountCd.IsEqual("NOTH") Then
                                            cmbBox.Enabled = False
                                            infant.BFTermRsnCd = String.Empty
                                            If cmbBox.DataBindings.Count > 0 Then
                                                cmbBox.DataBindings.Item(0).ReadValue()
                                            End If
                                        Else
                                            cmbBox.Enabled = True
                                        End If
                                    End If
                                End If

                            Next
                        Next
                    End If
                    ' FormulaAmountCd is gated by BreastMilkOtherCd. When this pass clears
                    ' FormulaAmountCd to String.Empty, the text box and multi-line passes that
                    ' follow read the cleared value, so the formula week boxes and note boxes are
                    ' disabled in the same call.
                    For Each key As String In pnlMain.ComboBoxes.Keys
                        Dim cmbList As List(Of WICComboBox)
                        cmbList = pnlMain.ComboBoxes(key)
                        For Each cmbBox As WICComboBox In cmbList
                            If cmbBox.Name.Equals("FormulaAmountCd") Then
                                ' IsNullOrWhiteSpace is used here, so a value of only spaces
                                ' counts as blank and also clears FormulaAmountCd.
                                If String.IsNullOrWhiteSpace(infant.BreastMilkOtherCd) OrElse infant.BreastMilkOtherCd.IsEqual("NOTH") Then
                                    cmbBox.Enabled = False
                                    infant.FormulaAmountCd = String.Empty
                                    If cmbBox.DataBindings.Count > 0 Then
                                        cmbBox.DataBindings.Item(0).ReadValue()
                                    End If
                                Else
                                    cmbBox.Enabled = True
                                End If
                            End If
                        Next
                    Next

                    ' The week-number boxes are opened or closed from the two amount codes. Each
                    ' box that is closed has its companion picker blanked, its entity value
                    ' cleared and its binding re-read.
                    For Each key As String In pnlMain.TextBoxes.Keys
                        Dim txtList As List(Of TextBox)
                        txtList = pnlMain.TextBoxes(key)
                        For Each txtBox As TextBox In txtList
                            If txtBox.Name IsNot Nothing Or txtBox.Name.Equals(String.Empty) Then
                                If txtBox.Name.Equals("OtherIntroducedWeekNr") Then
                                    Dim ctl = pnlMain.ReverseSupplementControls(txtBox)
                                    ' OtherIntroducedWeekNr accepts "REG" or "RARE", while
                                    ' OtherIntroducedRegWeekNr below accepts only "REG". For
                                    ' example, BreastMilkOtherCd = "RARE" enables the first box
                                    ' and disables and clears the second.
                                    If infant.BreastMilkOtherCd.IsEqual("REG") OrElse infant.BreastMilkOtherCd.IsEqual("RARE") Then
                                        txtBox.Enabled = True
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = True
                                        End If
                                    Else
                                        txtBox.Enabled = False
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = False
                                            If TypeOf ctl Is WICDateTimePicker Then
                                                CType(ctl, WICDateTimePicker).NullableValue = Nothing
                                            End If
                                        End If
                                        infant.OtherIntroducedWeekNr = Nothing
                                        If txtBox.DataBindings.Count > 0 Then
                                            txtBox.DataBindings.Item(0).ReadValue()
                                        End If
                                    End If
                                End If
                                If txtBox.Name.Equals("OtherIntroducedRegWeekNr") Then
                                    Dim ctl = pnlMain.ReverseSupplementControls(txtBox)
                                    If infant.BreastMilkOtherCd.IsEqual("REG") Then
                                        txtBox.Enabled = True
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = True
                                        End If
                                    Else
                                        txtBox.Enabled = False
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = False
                                            If TypeOf ctl Is WICDateTimePicker Then
                                                CType(ctl, WICDateTimePicker).NullableValue = Nothing
                                            End If
                                        End If
                                        infant.OtherIntroducedRegWeekNr = Nothing
                                        If txtBox.DataBindings.Count > 0 Then
                                            txtBox.DataBindings.Item(0).ReadValue()
                                        End If
                                    End If
                                End If

                                ' The formula boxes follow the same two-level rule on
                                ' FormulaAmountCd. If the combo pass above just set it to
                                ' String.Empty, both boxes end up disabled and their week values
                                ' cleared.
                                If txtBox.Name.Equals("FormulaIntroducedWeekNr") Then
                                    Dim ctl = pnlMain.ReverseSupplementControls(txtBox)
                                    If infant.FormulaAmountCd.IsEqual("REG") OrElse infant.FormulaAmountCd.IsEqual("RARE") Then
                                        txtBox.Enabled = True
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = True
                                        End If
                                    Else
                                        txtBox.Enabled = False
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = False
                                            If TypeOf ctl Is WICDateTimePicker Then
                                                CType(ctl, WICDateTimePicker).NullableValue = Nothing
                                            End If
                                        End If
                                        infant.FormulaIntroducedWeekNr = Nothing
                                        If txtBox.DataBindings.Count > 0 Then
                                            txtBox.DataBindings.Item(0).ReadValue()
                                        End If
                                    End If
                                End If
                                If txtBox.Name.Equals("FormulaIntroducedRegWeekNr") Then
                                    Dim ctl = pnlMain.ReverseSupplementControls(txtBox)
                                    If infant.FormulaAmountCd.IsEqual("REG") Then
                                        txtBox.Enabled = True
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = True
                                        End If
                                    Else
                                        txtBox.Enabled = False
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = False
                                            If TypeOf ctl Is WICDateTimePicker Then
                                                CType(ctl, WICDateTimePicker).NullableValue = Nothing
                                            End If
                                        End If
                                        infant.FormulaIntroducedRegWeekNr = Nothing
                                        If txtBox.DataBindings.Count > 0 Then
                                            txtBox.DataBindings.Item(0).ReadValue()
                                        End If
                                    End If
                                End If

                            End If
                        Next
                    Next
                    ' Note box 2 opens for any formula amount that is set and not "NOTH", while
                    ' note box 3 below opens only for "REG". For example, "RARE" enables box 2 and
                    ' disables box 3 and clears its text.
                    For Each key As String In pnlMain.MultiLineTextBoxes.Keys
                        Dim txtList As List(Of TextBox)
                        txtList = pnlMain.MultiLineTextBoxes(key)
                        For Each txtBox As TextBox In txtList
                            If txtBox.Name IsNot Nothing Or txtBox.Name.Equals(String.Empty) Then
                                If txtBox.Name.Equals("NutritionPracticesTextbox2") Then
                                    If Not String.IsNullOrEmpty(infant.FormulaAmountCd) AndAlso Not infant.FormulaAmountCd.IsEqual("NOTH") Then
                                        txtBox.Enabled = True
                                    Else
                                        txtBox.Enabled = False
                                        infant.NutritionPracticesTextbox2 = Nothing
                                        If txtBox.DataBindings.Count > 0 Then
                                            txtBox.DataBindings.Item(0).ReadValue()
                                        End If
                                    End If
                                End If
                                If txtBox.Name.IsEqual("NutritionPracticesTextbox3") Then
                                    If infant.FormulaAmountCd.IsEqual("REG") Then
                                        txtBox.Enabled = True
                                    Else
                                        txtBox.Enabled = False
                                        infant.NutritionPracticesTextbox3 = Nothing
                                        If txtBox.DataBindings.Count > 0 Then
                                            txtBox.DataBindings.Item(0).ReadValue()
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If

                ' The not-breastfeeding block runs when the category is "N" or the section name
                ' matches. Because it runs after the breastfeeding block, its settings are the
                ' ones that remain when both blocks apply.
                If infant.CategoryType.IsEqual("N") OrElse pnlMain.SectionName.IsEqual("Nutrition Practices (Not Breastfeeding)") Then

                    ' In this block BFTermRsnCd follows BFActionCd "TERM", the same rule as
                    ' BFTermWeekNr, instead of FormulaAmountCd. When both blocks run, this result
                    ' replaces the combo state set above.
                    If Not infant.BreastFeedingPanelActive Then
                        For Each key As String In pnlMain.ComboBoxes.Keys
                            Dim cmbList As List(Of WICComboBox)
                            cmbList = pnlMain.ComboBoxes(key)
                            For Each cmbBox As WICComboBox In cmbList
                                If cmbBox.Name IsNot Nothing Or cmbBox.Name.Equals(String.Empty) Then
                                    If cmbBox.Name.Equals("BFTermRsnCd") Then

                                        If (Not infant.BFActionCd Is Nothing) Then
                                            If Not infant.BFActionCd.IsEqual("TERM") Then
                                                cmbBox.Enabled = False
                                                infant.BFTermRsnCd = String.Empty
                                                If cmbBox.DataBindings.Count > 0 Then
                                                    cmbBox.DataBindings.Item(0).ReadValue()
                                                End If
                                            Else
                                                cmbBox.Enabled = True
                                            End If
                                        Else
                                            cmbBox.Enabled = False
                                            infant.BFTermRsnCd = String.Empty
                                            If cmbBox.DataBindings.Count > 0 Then
                                                cmbBox.DataBindings.Item(0).ReadValue()
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        Next
                    End If

                    ' Only note box 2 is handled for this category, with the same
                    ' set-and-not-"NOTH" rule; note box 3 is left as it is.
                    For Each key As String In pnlMain.MultiLineTextBoxes.Keys
                        Dim txtList As List(Of TextBox)
                        txtList = pnlMain.MultiLineTextBoxes(key)
                        For Each txtBox As TextBox In txtList
                            If txtBox.Name IsNot Nothing Or txtBox.Name.Equals(String.Empty) Then
                                If txtBox.Name.Equals("NutritionPracticesTextbox2") Then
                                    If Not String.IsNullOrEmpty(infant.FormulaAmountCd) AndAlso Not infant.FormulaAmountCd.IsEqual("NOTH") Then
                                        txtBox.Enabled = True
                                    Else
                                        txtBox.Enabled = False
                                        infant.NutritionPracticesTextbox2 = Nothing
                                        If txtBox.DataBindings.Count > 0 Then
                                            txtBox.DataBindings.Item(0).ReadValue()
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                    ' These are the same formula week rules as in the breastfeeding block, but
                    ' blank or whitespace-only names are skipped first with IsNullOrWhiteSpace.
                    For Each key As String In pnlMain.TextBoxes.Keys
                        Dim txtList As List(Of TextBox)
                        txtList = pnlMain.TextBoxes(key)
                        For Each txtBox As TextBox In txtList
                            If Not String.IsNullOrWhiteSpace(txtBox.Name) Then
                                If txtBox.Name.Equals("FormulaIntroducedWeekNr") Then
                                    Dim ctl = pnlMain.ReverseSupplementControls(txtBox)
                                    If infant.FormulaAmountCd.IsEqual("REG") OrElse infant.FormulaAmountCd.IsEqual("RARE") Then
                                        txtBox.Enabled = True
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = True
                                        End If
                                    Else
                                        txtBox.Enabled = False
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = False
                                            If TypeOf ctl Is WICDateTimePicker Then
                                                CType(ctl, WICDateTimePicker).NullableValue = Nothing
                                            End If
                                        End If
                                        infant.FormulaIntroducedWeekNr = Nothing
                                        If txtBox.DataBindings.Count > 0 Then
                                            txtBox.DataBindings.Item(0).ReadValue()
                                        End If
                                    End If
                                End If
                                If txtBox.Name.Equals("FormulaIntroducedRegWeekNr") Then
                                    Dim ctl = pnlMain.ReverseSupplementControls(txtBox)
                                    If infant.FormulaAmountCd.IsEqual("REG") Then
                                        txtBox.Enabled = True
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = True
                                        End If
                                    Else
                                        txtBox.Enabled = False
                                        If ctl IsNot Nothing Then
                                            ctl.Enabled = False
                                            If TypeOf ctl Is WICDateTimePicker Then
                                                CType(ctl, WICDateTimePicker).NullableValue = Nothing
                                            End If
                                        End If
                                        infant.FormulaIntroducedRegWeekNr = Nothing
                                        If txtBox.DataBindings.Count > 0 Then
                                            txtBox.DataBindings.Item(0).ReadValue()
                                        End If
                                    End If
                                End If
                            End If

                        Next
                    Next
                End If

                ' The MedicalConditionIn yes/no control maps to panel calls as follows: no value
                ' gives (False, False), True gives (True, True) and False gives (False, True).
                For Each key As String In pnlMain.YesNoControls.Keys
                    Dim yesNoComp As YesNoType
                    yesNoComp = pnlMain.YesNoControls(key)
                    If yesNoComp.Name IsNot Nothing Or yesNoComp.Name.Equals(String.Empty) Then
                        If yesNoComp.Name.Equals("MedicalConditionIn") Then


                            If Not infant.MedicalConditionIn.HasValue Then

                                pnlMain.DisableMedicalConditionControls(False, False)
                            Else
                                ' Re-reading the binding brings the control up to date with the
                                ' entity value. AddRemoveRisk can set that value to True when a
                                ' medical-condition risk is selected, without going through the
                                ' control.
                                If yesNoComp.DataBindings.Count > 0 Then
                                    yesNoComp.DataBindings.Item(0).ReadValue()
                                End If
                                If infant.MedicalConditionIn.Value Then

                                    pnlMain.DisableMedicalConditionControls(True, True)
                                Else
                                    pnlMain.DisableMedicalConditionControls(False, True)
                                End If
                            End If
                        End If
                    End If
                Next

                ' One loop over the yes/no controls handles three names. Each name check is
                ' separate, so a control matches at most one of them.
                For Each key As String In pnlMain.YesNoControls.Keys
                    Dim yesNoComp As YesNoType
                    yesNoComp = pnlMain.YesNoControls(key)
                    If yesNoComp.Name IsNot Nothing Or yesNoComp.Name.Equals(String.Empty) Then
                        If yesNoComp.Name.Equals("ShotRecordDiscussIn") Then
                            ' Any answer other than an explicit True clears ShotRecordViewIn and
                            ' calls DisableChildData(False); only True calls
                            ' DisableChildData(True).
                            If Not infant.ShotRecordDiscussIn.HasValue Then

                                infant.ShotRecordViewIn = Nothing
                                pnlMain.DisableChildData(False)
                            Else
                                If infant.ShotRecordDiscussIn.Value Then
                                    pnlMain.DisableChildData(True)
                                Else
                                    infant.ShotRecordViewIn = Nothing
                                    pnlMain.DisableChildData(False)
                                End If
                            End If

                        End If
                        If yesNoComp.Name IsNot Nothing Or yesNoComp.Name.Equals(String.Empty) Then
                            If yesNoComp.Name.Equals("MomOnWICIn") Then
                                ' Only an explicit False calls DisableMomEligible(True). No value
                                ' or True clears MomEligibleWICIn, and because this method runs
                                ' before the "701" pass in DisableRiskControl, that risk box is
                                ' disabled and unselected in the same call.
                                If Not infant.MomOnWICIn.HasValue Then
                                    infant.MomEligibleWICIn = Nothing
                                    pnlMain.DisableMomEligible(False)
                                Else
                                    If infant.MomOnWICIn.Value = False Then
                                        pnlMain.DisableMomEligible(True)
                                    Else
                                        infant.MomEligibleWICIn = Nothing
                                        pnlMain.DisableMomEligible(False)
                                    End If
                                End If
                            End If
                        End If
                        If yesNoComp.Name IsNot Nothing Or yesNoComp.Name.Equals(String.Empty) Then
                            ' The DTapNrValue text box is opened only from the ShotRecordViewIn
                            ' yes/no control, and the control's own Enabled state counts as well
                            ' as the entity answer.
                            If yesNoComp.Name.Equals("ShotRecordViewIn") Then
                                For Each sKey As String In pnlMain.TextBoxes.Keys
                                    Dim txtList As List(Of TextBox)
                                    txtList = pnlMain.TextBoxes(sKey)
                                    For Each txtBox As TextBox In txtList
                                        If txtBox.Name IsNot Nothing Or txtBox.Name.Equals(String.Empty) Then
                                            If txtBox.Name.Equals("DTapNrValue") Then
                                                If infant.ShotRecordViewIn.HasValue Then
                                                    ' Both True and an enabled control are required. If
                                                    ' either one fails, the box is disabled and
                                                    ' DTapNrValue is cleared on the entity.
                                                    If infant.ShotRecordViewIn.Value AndAlso yesNoComp.Enabled Then
                                                        txtBox.Enabled = True
                                                    Else
                                                        txtBox.Enabled = False
                                                        infant.DTapNrValue = Nothing
                                                    End If
                                                Else
                                                    ' With no answer at all, the panel's DTAP text is
                                                    ' also blanked through DTAPText and the binding is
                                                    ' re-read, so the box shows the cleared value.
                                                    infant.DTapNrValue = Nothing
                                                    txtBox.Enabled = False
                                                    pnlMain.DTAPText(String.Empty)
                                                    If txtBox.DataBindings.Count > 0 Then
                                                        txtBox.DataBindings.Item(0).ReadValue()
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next

                                Next
                            End If

                        End If
                    End If
                Next

            End If
        End Sub

#End Region

#Region "Public Method..."
        ''' <summary>
        ''' Method to Set Default Date For Infant Risk
        ''' </summary>
        ''' <param name="interview">Interview Entity</param>
        ''' <remarks></remarks>
        Public Sub SetDefaultValuesOnEdit(ByVal interview As TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation) Implements IHandleParticipantType.SetDefaultValuesOnEdit
            ' DirectCast raises InvalidCastException for an interview of another type; there is no
            ' Nothing check on this path.
            Dim infant = DirectCast(interview, TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant)
            ' The entity's default setup runs only while DefaultValues has no entries, so later
            ' calls during the same edit skip it once defaults exist.
            If infant.DefaultValues.Count <= 0 Then
                infant.SetDefaultValuesOnEdit()
            End If
        End Sub

#End Region

#Region "READ DATES.."
        ''' <summary>
        ''' Method to Add/Remove Risks to Interview
        ''' </summary>
        ''' <param name="riskSelected">Flag to Identify Checked /Unchecked</param>
        ''' <param name="interview">Interview Entity</param>
        ''' <param name="riskId">Risk Identifier</param>
        ''' <remarks></remarks>
        Public Sub AddRemoveRisk(ByVal riskSelected As Boolean, ByVal interview As TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation, ByVal riskId As Guid, ByRef interviewRisk As Object, ByVal cBox As ToggleCheckBox, ByVal participant As TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cParticipant, ByVal presenter As InterviewViewPresenter, ByVal pnlMain As EvaluationPanel) Implements IHandleParticipantType.AddRemoveRisk
            ' Selecting a risk ensures exactly one active record for riskId through three cases:
            ' restore it from the deleted list, leave an existing active one in place, or create a
            ' new one.
            If riskSelected Then
                Dim interviewInfant = DirectCast(interview, cInterviewInfant)
                ' When both lists are empty, a new risk record is created for riskId.
                If interviewInfant.cInfantInterviewRiskList.Count > 0 OrElse interviewInfant.cInfantInterviewRiskDeletedList.Count > 0 Then
                    ' A record deleted earlier is moved back to the active list as the same
                    ' object, rather than a second record being built for the same riskId.
                    Dim deletedRisk As cInfantInterviewRisk = interviewInfant.cInfantInterviewRiskDeletedList.FirstOrDefault(Function(risk) risk.PRC_ID.Equals(riskId))
                    If deletedRisk IsNot Nothing Then
                        interviewInfant.cInfantInterviewRiskList.Add(deletedRisk)
                        interviewInfant.cInfantInterviewRiskDeletedList.Remove(deletedRisk)
                        interviewRisk = deletedRisk
                    Else
                        ' If the risk is already active, nothing is added and interviewRisk keeps
                        ' whatever value the caller passed in ByRef.
                        Dim existingRisk = interviewInfant.cInfantInterviewRiskList.FirstOrDefault(Function(risk) risk.PRC_ID.Equals(riskId))
                        If existingRisk Is Nothing Then
                            Dim newRisk As New cInfantInterviewRisk(True, interviewInfant.ID, riskId)
                            interviewInfant.cInfantInterviewRiskList.Add(newRisk)
                            interviewRisk = newRisk
                        End If
                    End If
                Else
                    Dim newRisk As New cInfantInterviewRisk(True, interviewInfant.ID, riskId)
                    interviewInfant.cInfantInterviewRiskList.Add(newRisk)
                    interviewRisk = newRisk
                End If
                'DE6404: Need  to Set medicalConditionIn flag to true if 381,353 risks are Selected
                If cBox.Text.Contains("381") OrElse cBox.Text.Contains("353") Then
                    interviewInfant.MedicalConditionIn = True
                End If

                ' The panel's own lookup by riskId is a second trigger for the flag. Neither
                ' trigger ever sets MedicalConditionIn back to False, and deselecting a risk
                ' leaves it unchanged.
                If pnlMain.CheckRiskInMedicalCondition(riskId) Then
                    interviewInfant.MedicalConditionIn = True
                End If
                ' The child control's text is stored under the check box text only the first time.
                ' While the key is present, later selections keep the earlier text, and a Nothing
                ' child control stores nothing.
                If Not pnlMain.RiskCheckBoxControl.ContainsKey(cBox.Text) Then
                    Dim childControl As Control = cBox.ChildControl
                    If childControl IsNot Nothing Then
                        pnlMain.RiskCheckBoxControl.Add(cBox.Text, childControl.Text)
                    End If
                End If
            Else
                ' Deselecting moves the active record to the deleted list, so a later reselect
                ' restores the same record in the branch above; if no active record exists, the
                ' lists are not changed.
                Dim interviewInfant = DirectCast(interview, cInterviewInfant)
                Dim deletedRisk As cInfantInterviewRisk = interviewInfant.cInfantInterviewRiskList.FirstOrDefault(Function(risk) risk.PRC_ID.Equals(riskId))
                If deletedRisk IsNot Nothing Then
                    interviewInfant.cInfantInterviewRiskDeletedList.Add(deletedRisk)
                    interviewInfant.cInfantInterviewRiskList.Remove(deletedRisk)
                End If
                ' Removing the entry means the next selection stores the child control's current
                ' text again, not the text kept from the earlier selection.
                If pnlMain.RiskCheckBoxControl.ContainsKey(cBox.Text) Then
                    pnlMain.RiskCheckBoxControl.Remove(cBox.Text)
                End If
            End If
        End Sub

#End Region

    End Class
End Namespace
