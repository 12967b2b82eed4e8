' Handles the interview form's section buttons. Each click switches the panel to one section, sets
' read-only or edit state, and re-enables the current record's category buttons except the one
' clicked. Every handler runs the same steps in order: compute _validate, rebuild the header,
' store the section name in pnlMain.SectionName and btnname, build starter text, apply edit state,
' adjust for a new record, update buttons, set focus. The bf and Nbf buttons delegate to shared
' handlers, so one handler serves several categories and picks buttons by the record's Category,
' not by the sender.
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

Partial Class Interview
    Inherits TALMEBEX.ClinicServicesDataModule.BaseClass_ParticipantHeader_HIE_Navigator_Form

    ''' <summary>
    ''' Opens the health and medical section for whichever category the current record has. The bf
    ''' and Nbf health buttons also land here, so every category branch below can be reached from
    ''' this one handler.
    ''' </summary>
    Private Sub btnHealthMedical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHealthMedical.Click
        ' _validate is true only when the user may edit and the position has changed. It gates the
        ' new-record block further down. Example: _canEdit True and poschanged False gives False,
        ' so a new record keeps the navigator state set by the If/Else below.
        _validate = (_canEdit AndAlso poschanged)
        CreateSectionHeader(String.Empty)
        ' The button's Tag supplies the section name and is also stored in btnname and passed to
        ' CreateStarterText, so all three always agree. Assigning the Object Tag to a String
        ' relies on implicit conversion.
        Me.pnlMain.SectionName = btnHealthMedical.Tag
        CreateStarterText(btnHealthMedical.Tag)
        btnname = btnHealthMedical.Tag
        ' With edit mode off, the fields go read-only and the navigator's edit button is enabled
        ' so the user can start editing. With edit mode on, the edit button is disabled while
        ' editing, the risk control is turned off and the supplement controls are turned on.
        If Not _enablededit Then
            MakeReadOnly(True)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        Else
            MakeReadOnly(False)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            DisableRiskControl()
            Me.pnlMain.EnableSupplementControls()
        End If

        ' Reads bsInterview at its Position, so a current item must exist; on an empty source
        ' Position is -1 and the indexer throws. A new record reached by a position change gets
        ' the editing layout even when edit mode is off.
        If (CType(bsInterview.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).isNew AndAlso _validate) Then
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            Me.pnlMain.EnableSupplementControls()
            DisableRiskControl()
        End If


        ' Category is trimmed before matching, so a padded code such as "P " still selects its
        ' branch. Only buttons of the matching category are touched; buttons of other categories
        ' keep whatever state they had. Any other code matches no case and leaves the buttons
        ' alone.
        Select Case (CType(bsInterview.List.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).Category.Trim)
            ' The clicked section's button is disabled to mark it as active, and its siblings are
            ' enabled so the user can move to them. Example: category "P" at Position 0 disables
            ' btnHealthMedical and enables NutPractices, LifeStyle, BfPreparation,
            ' SocialEnvironment and Currentsummary.
            Case "B"
                btnbfHealthMedical.Enabled = False
                btnbfBreastfeedingSupport.Enabled = True
                btnbfNutPractices.Enabled = True
                btnbfLifeStyle.Enabled = True
                btnbfSocialEnvironment.Enabled = True
                ' The current-summary button is only ever enabled, never disabled, and only for
                ' the first record in the list. At Position 2 it keeps the state it already had.
                If bsInterview.Position = 0 Then
                    btnbfCurrentsummary.Enabled = True
                End If
            Case "P"
                btnHealthMedical.Enabled = False
                btnNutPractices.Enabled = True
                btnLifeStyle.Enabled = True
                btnBfPreparation.Enabled = True
                btnSocialEnvironment.Enabled = True
                If bsInterview.Position = 0 Then
                    btnCurrentsummary.Enabled = True
                End If
            Case "N"
                btnNbfHealthMedical.Enabled = False
                btnNbfNutPractices.Enabled = True
                btnNbfLifeStyle.Enabled = True
                btnNbfSocialEnvironment.Enabled = True
                If bsInterview.Position = 0 Then
                    btnNbfCurrentsummary.Enabled = True
                End If
            Case "I"
                btnInfHealthMedical.Enabled = False
                btnInfNutPractice.Enabled = True
                btnInfImmunization.Enabled = True
                btnInfOralHealth.Enabled = True
                btnInfLifeStyle.Enabled = True
                btnInfMom.Enabled = True
                If bsInterview.Position = 0 Then
                    btnInfCurrSummary.Enabled = True
                End If
            Case "C"
                btnchildHealthMedical.Enabled = False
                btnchildNutPractice.Enabled = True
                btnchildImmunization.Enabled = True
                btnchildOralHealth.Enabled = True
                btnchildLifeStyle.Enabled = True
                btnchildSocialEnvironment.Enabled = True
                If bsInterview.Position = 0 Then
                    btnchildCurrSummary.Enabled = True
                End If

        End Select
        If Not _enablededit AndAlso _canEdit Then Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        ' In edit mode focus goes to the first field of the section. When the provider textbox is
        ' disabled, focus falls back to the no-provider checkbox so that some control still gets
        ' it.
        If _enablededit Then
            If txtHealthCareProvider.Enabled Then
                txtHealthCareProvider.Focus()
            Else
                chkNoHCP.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Like the other section handlers, except the section name can differ from the button's Tag
    ''' for infant records. The bf and Nbf nutrition buttons reuse this handler.
    ''' </summary>
    Private Sub btnNutPractices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNutPractices.Click
        _validate = (_canEdit AndAlso poschanged)
        ' The record for the label comes from the panel's data source Current. The later isNew and
        ' Category checks read bsInterview at its Position instead.
        Dim objEval As InterviewEvaluation = CType(Me.pnlMain.DataSource.Current, TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation)
        Dim sName As String = Me.btnNutPractices.Tag
        ' Compared with "=" and without Trim, so only the exact code "I" picks an infant label.
        ' The Select Case below trims, so a padded "I " skips the label here but still matches
        ' case "I" there.
        If (objEval.Category = "I") Then
            ' Implicit narrowing cast. It succeeds only when the object really is a
            ' cInterviewInfant; any other type of record with category "I" raises
            ' InvalidCastException.
            Dim ivBaby As cInterviewInfant = objEval
            ' The Nothing check keeps the comparison from running on a missing value. Any
            ' CategoryType other than "N", including Nothing, yields the breastfeeding label.
            If Not ivBaby.CategoryType Is Nothing AndAlso ivBaby.CategoryType = "N" Then
                sName = "Nutrition Practices (Not Breastfeeding)"
            Else
                sName = "Nutrition Practices (Breastfeeding)"
            End If
        End If
        ' From here on sName is used instead of the Tag, so the header, btnname and starter text
        ' all carry the infant-specific label when one was chosen.
        CreateSectionHeader(String.Empty)
        Me.pnlMain.SectionName = sName
        btnname = sName
        CreateStarterText(sName)

        If Not _enablededit Then
            MakeReadOnly(True)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        Else
            MakeReadOnly(False)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            DisableRiskControl()
            Me.pnlMain.EnableSupplementControls()

        End If

        ' Same new-record override as in the health handler. Since _validate was computed at the
        ' top, this block only runs when the user can edit and the position changed.
        If (CType(bsInterview.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).isNew AndAlso _validate) Then

            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            Me.pnlMain.EnableSupplementControls()
            DisableRiskControl()

        End If


        ' Same pattern as in the health handler, with the nutrition button of the matching
        ' category disabled as the active section.
        Select Case (CType(bsInterview.List.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).Category.Trim)
            Case "B"
                btnbfHealthMedical.Enabled = True
                btnbfBreastfeedingSupport.Enabled = True
                btnbfNutPractices.Enabled = False
                btnbfLifeStyle.Enabled = True
                btnbfSocialEnvironment.Enabled = True
                If bsInterview.Position = 0 Then
                    btnbfCurrentsummary.Enabled = True
                End If
            Case "P"
                btnHealthMedical.Enabled = True
                btnNutPractices.Enabled = False
                btnLifeStyle.Enabled = True
                btnBfPreparation.Enabled = True
                btnSocialEnvironment.Enabled = True
                If bsInterview.Position = 0 Then
                    btnCurrentsummary.Enabled = True
                End If
            Case "N"
                btnNbfHealthMedical.Enabled = True
                btnNbfNutPractices.Enabled = False
                btnNbfLifeStyle.Enabled = True
                btnNbfSocialEnvironment.Enabled = True
                If bsInterview.Position = 0 Then
                    btnNbfCurrentsummary.Enabled = True
                End If
            Case "I"
                btnInfHealthMedical.Enabled = True
                btnInfNutPractice.Enabled = False
                btnInfImmunization.Enabled = True
                btnInfOralHealth.Enabled = True
                btnInfLifeStyle.Enabled = True
                btnInfMom.Enabled = True
                If bsInterview.Position = 0 Then
                    btnInfCurrSummary.Enabled = True
                End If
            Case "C"
                btnchildHealthMedical.Enabled = True
                btnchildNutPractice.Enabled = False
                btnchildImmunization.Enabled = True
                btnchildOralHealth.Enabled = True
                btnchildLifeStyle.Enabled = True
                btnchildSocialEnvironment.Enabled = True
                If bsInterview.Position = 0 Then
                    btnchildCurrSummary.Enabled = True
                End If
        End Select

        ' Restores the edit button for users who may edit but are not editing yet, overriding the
        ' new-record block above.
        If Not _enablededit AndAlso _canEdit Then Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        If _enablededit Then
            If txtHealthCareProvider.Enabled Then
                txtHealthCareProvider.Focus()
            Else
                chkNoHCP.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the lifestyle section; the bf and Nbf lifestyle buttons also route here. Section name,
    ''' btnname and starter text all come from this button's Tag.
    ''' </summary>
    Private Sub btnLifeStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLifeStyle.Click
        _validate = (_canEdit AndAlso poschanged)
        CreateSectionHeader(String.Empty)
        Me.pnlMain.SectionName = btnLifeStyle.Tag
        btnname = btnLifeStyle.Tag
        CreateStarterText(btnLifeStyle.Tag)
        If Not _enablededit Then
            MakeReadOnly(True)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        Else
            MakeReadOnly(False)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            DisableRiskControl()
            Me.pnlMain.EnableSupplementControls()
        End If
        ' Same new-record adjustment as the other handlers: the edit button is disabled and the
        ' supplement controls enabled when a new record was reached by a position change.
        If (CType(bsInterview.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).isNew AndAlso _validate) Then
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            Me.pnlMain.EnableSupplementControls()
            DisableRiskControl()
        End If

        ' Trimmed category selects the branch; in each branch the lifestyle button is the one
        ' disabled. Example: category "I" at Position 0 disables btnInfLifeStyle and enables the
        ' other five infant buttons plus btnInfCurrSummary.
        Select Case (CType(bsInterview.List.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).Category.Trim)
            Case "B"
                btnbfHealthMedical.Enabled = True
                btnbfBreastfeedingSupport.Enabled = True
                btnbfNutPractices.Enabled = True
                btnbfLifeStyle.Enabled = False
                btnbfSocialEnvironment.Enabled = True

                If bsInterview.Position = 0 Then
                    btnbfCurrentsummary.Enabled = True
                End If
            Case "P"
                btnHealthMedical.Enabled = True
                btnNutPractices.Enabled = True
                btnLifeStyle.Enabled = False
                btnBfPreparation.Enabled = True
                btnSocialEnvironment.Enabled = True
                If bsInterview.Position = 0 Then
                    btnCurrentsummary.Enabled = True
                End If
            Case "N"
                btnNbfHealthMedical.Enabled = True
                btnNbfNutPractices.Enabled = True
                btnNbfLifeStyle.Enabled = False
                btnNbfSocialEnvironment.Enabled = True
                If bsInterview.Position = 0 Then
                    btnNbfCurrentsummary.Enabled = True
                End If
            Case "I"

                btnInfHealthMedical.Enabled = True
                btnInfNutPractice.Enabled = True
                btnInfImmunization.Enabled = True
                btnInfOralHealth.Enabled = True
                btnInfLifeStyle.Enabled = False
                btnInfMom.Enabled = True
                If bsInterview.Position = 0 Then
                    btnInfCurrSummary.Enabled = True
                End If
            Case "C"
                btnchildHealthMedical.Enabled = True
                btnchildNutPractice.Enabled = True
                btnchildImmunization.Enabled = True
                btnchildOralHealth.Enabled = True
                btnchildLifeStyle.Enabled = False
                btnchildSocialEnvironment.Enabled = True
                If bsInterview.Position = 0 Then
                    btnchildCurrSummary.Enabled = True
                End If

        End Select
        ' Final edit-button rule, applied after the category buttons are set and overriding the
        ' new-record block.
        If Not _enablededit AndAlso _canEdit Then Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        If _enablededit Then
            If txtHealthCareProvider.Enabled Then
                txtHealthCareProvider.Focus()
            Else
                chkNoHCP.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the breastfeeding-preparation section, whose buttons exist only for category "P".
    ''' </summary>
    Private Sub btnBfPreparation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBfPreparation.Click
        _validate = (_canEdit AndAlso poschanged)
        CreateSectionHeader(String.Empty)
        Me.pnlMain.SectionName = btnBfPreparation.Tag
        btnname = btnBfPreparation.Tag
        CreateStarterText(btnBfPreparation.Tag)
        If Not _enablededit Then
            MakeReadOnly(True)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        Else
            MakeReadOnly(False)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            DisableRiskControl()
            Me.pnlMain.EnableSupplementControls()
        End If
        If (CType(bsInterview.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).isNew AndAlso _validate) Then
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            Me.pnlMain.EnableSupplementControls()
            DisableRiskControl()
        End If
        ' Runs after the edit-state and new-record blocks. Whatever it sets is not touched again
        ' by the remaining steps of this handler, which only change buttons and focus.
        DisableBFPCIntrestIn()

        ' Uses Equals without Trim, so only an exact "P" updates the buttons. For any other
        ' category the buttons keep their current state.
        If (CType(bsInterview.List.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).Category.Equals("P")) Then
            btnHealthMedical.Enabled = True
            btnNutPractices.Enabled = True
            btnLifeStyle.Enabled = True
            btnBfPreparation.Enabled = False
            btnSocialEnvironment.Enabled = True
            If bsInterview.Position = 0 Then
                btnCurrentsummary.Enabled = True
            End If
        End If
        If Not _enablededit AndAlso _canEdit Then Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        If _enablededit Then
            If txtHealthCareProvider.Enabled Then
                txtHealthCareProvider.Focus()
            Else
                chkNoHCP.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the social-environment section; the bf and Nbf social buttons also route here.
    ''' </summary>
    Private Sub btnSocialEnvironment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSocialEnvironment.Click
        _validate = (_canEdit AndAlso poschanged)
        CreateSectionHeader(String.Empty)
        Me.pnlMain.SectionName = btnSocialEnvironment.Tag
        btnname = btnSocialEnvironment.Tag
        CreateStarterText(btnSocialEnvironment.Tag)
        If Not _enablededit Then
            MakeReadOnly(True)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        Else
            MakeReadOnly(False)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            DisableRiskControl()
            Me.pnlMain.EnableSupplementControls()
        End If
        If (CType(bsInterview.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).isNew AndAlso _validate) Then
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            Me.pnlMain.EnableSupplementControls()
            DisableRiskControl()
        End If

        ' Category is not trimmed here, unlike in the health, nutrition and lifestyle handlers, so
        ' a padded code matches no case and the buttons stay as they were. Infant records have no
        ' branch in this Select.
        Select Case (CType(bsInterview.List.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).Category)
            Case "B"
                btnbfHealthMedical.Enabled = True
                btnbfBreastfeedingSupport.Enabled = True
                btnbfNutPractices.Enabled = True
                btnbfLifeStyle.Enabled = True
                btnbfSocialEnvironment.Enabled = False
                If bsInterview.Position = 0 Then
                    btnbfCurrentsummary.Enabled = True
                End If
            Case "P"
                btnHealthMedical.Enabled = True
                btnNutPractices.Enabled = True
                btnLifeStyle.Enabled = True
                btnBfPreparation.Enabled = True
                btnSocialEnvironment.Enabled = False
                If bsInterview.Position = 0 Then
                    btnCurrentsummary.Enabled = True
                End If
            Case "N"

                btnNbfHealthMedical.Enabled = True
                btnNbfNutPractices.Enabled = True
                btnNbfLifeStyle.Enabled = True
                btnNbfSocialEnvironment.Enabled = False
                If bsInterview.Position = 0 Then
                    btnNbfCurrentsummary.Enabled = True
                End If
            Case "C"

                btnchildHealthMedical.Enabled = True
                btnchildNutPractice.Enabled = True
                btnchildImmunization.Enabled = True
                btnchildOralHealth.Enabled = True
                btnchildLifeStyle.Enabled = True
                btnchildSocialEnvironment.Enabled = False
                If bsInterview.Position = 0 Then
                    btnchildCurrSummary.Enabled = True
                End If

        End Select
        If Not _enablededit AndAlso _canEdit Then Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        If _enablededit Then
            If txtHealthCareProvider.Enabled Then
                txtHealthCareProvider.Focus()
            Else
                chkNoHCP.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the breastfeeding-support section, which exists only for category "B" and has no
    ''' shared P or N counterpart.
    ''' </summary>
    Private Sub btnbfBreastfeedingSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbfBreastfeedingSupport.Click
        _validate = (_canEdit AndAlso poschanged)
        CreateSectionHeader(String.Empty)
        Me.pnlMain.SectionName = btnbfBreastfeedingSupport.Tag
        btnname = btnbfBreastfeedingSupport.Tag
        CreateStarterText(btnbfBreastfeedingSupport.Tag)
        If Not _enablededit Then
            MakeReadOnly(True)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        Else
            MakeReadOnly(False)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            DisableRiskControl()
            Me.pnlMain.EnableSupplementControls()
        End If
        If (CType(bsInterview.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).isNew AndAlso _validate) Then
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            Me.pnlMain.EnableSupplementControls()
            DisableRiskControl()
        End If

        ' As in the preparation handler, this runs after the edit state is settled, so later steps
        ' here do not undo its changes.
        DisableBFPCIntrestIn()

        ' Exact match on "B" only; other categories leave the buttons unchanged.
        If (CType(bsInterview.List.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).Category.Equals("B")) Then
            btnbfHealthMedical.Enabled = True
            btnbfBreastfeedingSupport.Enabled = False
            btnbfNutPractices.Enabled = True
            btnbfLifeStyle.Enabled = True
            btnbfSocialEnvironment.Enabled = True
            If bsInterview.Position = 0 Then
                btnbfCurrentsummary.Enabled = True
            End If
        End If

        If Not _enablededit AndAlso _canEdit Then Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        If _enablededit Then
            If txtHealthCareProvider.Enabled Then
                txtHealthCareProvider.Focus()
            Else
                chkNoHCP.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the immunization section, shared by infant and child records. The If/ElseIf below
    ''' picks the button set by category.
    ''' </summary>
    Private Sub btnInfImmunization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfImmunization.Click
        _validate = (_canEdit AndAlso poschanged)
        CreateSectionHeader(String.Empty)
        Me.pnlMain.SectionName = btnInfImmunization.Tag
        btnname = btnInfImmunization.Tag
        CreateStarterText(btnInfImmunization.Tag)
        If Not _enablededit Then
            MakeReadOnly(True)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        Else
            MakeReadOnly(False)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            DisableRiskControl()
            Me.pnlMain.EnableSupplementControls()

        End If
        If (CType(bsInterview.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).isNew AndAlso _validate) Then
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            Me.pnlMain.EnableSupplementControls()
            DisableRiskControl()
        End If

        ' The current record is read once and reused for both category tests, through the same
        ' List lookup by Position as the Select Case handlers.
        Dim iv As InterviewEvaluation = CType(bsInterview.List(bsInterview.Position), InterviewEvaluation)
        ' Equals without Trim: "I" updates the infant buttons, "C" the child buttons, and any
        ' other value changes none.
        If (iv.Category.Equals("I")) Then
            btnInfHealthMedical.Enabled = True
            btnInfNutPractice.Enabled = True
            btnInfImmunization.Enabled = False
            btnInfOralHealth.Enabled = True
            btnInfLifeStyle.Enabled = True
            btnInfMom.Enabled = True
            If bsInterview.Position = 0 Then
                btnInfCurrSummary.Enabled = True
            End If
        ElseIf (iv.Category.Equals("C")) Then
            btnchildHealthMedical.Enabled = True
            btnchildNutPractice.Enabled = True
            btnchildImmunization.Enabled = False
            btnchildOralHealth.Enabled = True
            btnchildLifeStyle.Enabled = True
            btnchildSocialEnvironment.Enabled = True
            If bsInterview.Position = 0 Then
                btnchildCurrSummary.Enabled = True
            End If
        End If
        If Not _enablededit AndAlso _canEdit Then Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        If _enablededit Then
            If txtHealthCareProvider.Enabled Then
                txtHealthCareProvider.Focus()
            Else
                chkNoHCP.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the oral-health section for infant or child records, following the same structure as
    ''' the immunization handler.
    ''' </summary>
    Private Sub btnInfOralHealth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfOralHealth.Click
        _validate = (_canEdit AndAlso poschanged)
        CreateSectionHeader(String.Empty)
        Me.pnlMain.SectionName = btnInfOralHealth.Tag
        btnname = btnInfOralHealth.Tag
        CreateStarterText(btnInfOralHealth.Tag)
        If Not _enablededit Then
            MakeReadOnly(True)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        Else
            MakeReadOnly(False)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            DisableRiskControl()
            Me.pnlMain.EnableSupplementControls()

        End If
        If (CType(bsInterview.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).isNew AndAlso _validate) Then
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            Me.pnlMain.EnableSupplementControls()
            DisableRiskControl()
        End If

        ' Same category split as immunization, with the oral-health button disabled as the active
        ' section.
        Dim iv As InterviewEvaluation = CType(bsInterview.List(bsInterview.Position), InterviewEvaluation)
        If (iv.Category.Equals("I")) Then
            btnInfHealthMedical.Enabled = True
            btnInfNutPractice.Enabled = True
            btnInfImmunization.Enabled = True
            btnInfOralHealth.Enabled = False
            btnInfLifeStyle.Enabled = True
            btnInfMom.Enabled = True
            If bsInterview.Position = 0 Then
                btnInfCurrSummary.Enabled = True
            End If
        ElseIf (iv.Category.Equals("C")) Then
            btnchildHealthMedical.Enabled = True
            btnchildNutPractice.Enabled = True
            btnchildImmunization.Enabled = True
            btnchildOralHealth.Enabled = False
            btnchildLifeStyle.Enabled = True
            btnchildSocialEnvironment.Enabled = True
            If bsInterview.Position = 0 Then
                btnchildCurrSummary.Enabled = True
            End If
        End If
        If Not _enablededit AndAlso _canEdit Then Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        If _enablededit Then
            If txtHealthCareProvider.Enabled Then
                txtHealthCareProvider.Focus()
            Else
                chkNoHCP.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the mother section, which has a button only for infant records.
    ''' </summary>
    Private Sub btnInfMom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfMom.Click
        _validate = (_canEdit AndAlso poschanged)
        CreateSectionHeader(String.Empty)
        Me.pnlMain.SectionName = btnInfMom.Tag
        btnname = btnInfMom.Tag
        CreateStarterText(btnInfMom.Tag)
        If Not _enablededit Then
            MakeReadOnly(True)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        Else
            MakeReadOnly(False)
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            DisableRiskControl()
            Me.pnlMain.EnableSupplementControls()

        End If
        If (CType(bsInterview.Item(bsInterview.Position), TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.InterviewEvaluation).isNew AndAlso _validate) Then
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
            Me.pnlMain.EnableSupplementControls()
            DisableRiskControl()
        End If
        ' Only the exact code "I" updates buttons; any other category leaves them unchanged.
        Dim iv As InterviewEvaluation = CType(bsInterview.List(bsInterview.Position), InterviewEvaluation)
        If (iv.Category.Equals("I")) Then
            btnInfHealthMedical.Enabled = True
            btnInfNutPractice.Enabled = True
            btnInfImmunization.Enabled = True
            btnInfOralHealth.Enabled = True
            btnInfLifeStyle.Enabled = True
            btnInfMom.Enabled = False
            If bsInterview.Position = 0 Then
                btnInfCurrSummary.Enabled = True
            End If
        End If
        If Not _enablededit AndAlso _canEdit Then Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
        If _enablededit Then
            If txtHealthCareProvider.Enabled Then
                txtHealthCareProvider.Focus()
            Else
                chkNoHCP.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delegates to the shared current-summary routine, the same one the Nbf summary button uses.
    ''' </summary>
    Private Sub btnbfCurrentsummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbfCurrentsummary.Click
        CurrentSummaryClick()
    End Sub
    ''' <summary>
    ''' Reuses the P handler. The sender is passed along but never read; the Category branch, not
    ''' the clicked button, decides which buttons change, so a "B" record disables
    ''' btnbfHealthMedical.
    ''' </summary>
    Private Sub btnbfHealthMedical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbfHealthMedical.Click
        btnHealthMedical_Click(sender, e)
    End Sub
    ''' <summary>
    ''' The shared nutrition handler only swaps in a special label for category "I", so a "B" record
    ''' gets this button's Tag as its section name.
    ''' </summary>
    Private Sub btnbfNutPractices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbfNutPractices.Click
        btnNutPractices_Click(sender, e)
    End Sub
    Private Sub btnbfLifeStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbfLifeStyle.Click
        btnLifeStyle_Click(sender, e)

    End Sub
    ''' <summary>
    ''' Routes to the shared social handler, whose untrimmed Select needs an exact "B" to update the
    ''' bf buttons.
    ''' </summary>
    Private Sub btnbfSocialEnvironment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbfSocialEnvironment.Click
        btnSocialEnvironment_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Same shared summary routine as the bf summary button.
    ''' </summary>
    Private Sub btnNbfCurrentsummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNbfCurrentsummary.Click
        CurrentSummaryClick()
    End Sub
    ''' <summary>
    ''' Non-breastfeeding buttons reuse the shared handlers, and the "N" branches inside them choose
    ''' which Nbf button to disable.
    ''' </summary>
    Private Sub btnNbfHealthMedical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNbfHealthMedical.Click
        btnHealthMedical_Click(sender, e)
    End Sub
    Private Sub btnNbfNutPractices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNbfNutPractices.Click
        btnNutPractices_Click(sender, e)
    End Sub
    Private Sub btnNbfLifeStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNbfLifeStyle.Click
        btnLifeStyle_Click(sender, e)
    End Sub
    ''' <summary>
    ''' The shared social handler matches "N" without Trim, so a padded code leaves the Nbf buttons
    ''' unchanged.
    ''' </summary>
    Private Sub btnNbfSocialEnvironment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNbfSocialEnvironment.Click
        btnSocialEnvironment_Click(sender, e)

    End Sub

End Class
