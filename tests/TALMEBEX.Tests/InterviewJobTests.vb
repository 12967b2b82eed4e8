Imports TALMEBEX.ClinicServicesDataModule
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface.Constants
Imports TALMEBEX.Interview
Imports Screen = TALMEBEX.Interview.Interview

''' <summary>
''' One test per job of the screen, run through the module as the shell joins it.
''' </summary>
Public Class InterviewJobTests

    <Fact>
    Public Sub LoadingTheModuleMakesTheMenuShowTheScreen()
        Using harness As New ModuleHarness()
            ' The workspace stays empty until the interview topic fires; then the screen is its
            ' first control.
            Assert.Empty(harness.Workspace.Controls)
            harness.Fire(EventTopicNames.NutritionInterview)
            Assert.IsType(Of Screen)(harness.Workspace.Controls(0))
        End Using
    End Sub

    <Fact>
    Public Sub OpeningShowsTheFamilyAndTheCurrentSummary()
        Using harness As New ModuleHarness()
            ' Opening the pregnant participant selects her in the header, starts on Current
            ' Summary, shows the pregnant panel and a starter prompt, and already has
            ' MedicalConditionIn, since the summary builds the other sections as well.
            Dim screen As Screen = harness.Open("Ana")
            Assert.Equal("Ana", screen.CurrentParticipantData.FirstName)
            Assert.Equal("Current Summary", ModuleHarness.Find(Of Label)(screen, "lblSectionHeader").Text)
            Assert.True(ModuleHarness.Find(Of Panel)(screen, "pnlPreg").Visible)
            Assert.NotEmpty(ModuleHarness.Find(Of TextBox)(screen, "txtStarterPromts").Text)
            Assert.NotNull(ModuleHarness.Find(Of YesNoType)(screen, "MedicalConditionIn"))
        End Using
    End Sub

    <Fact>
    Public Sub BrowsingFollowsTheParticipantTheRecordAndTheRights()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Ana")
            ' Picking the infant swaps the panels and rebinds the provider box to her record,
            ' while the mother's pregnant record keeps its own provider.
            ModuleHarness.Pick(screen, "Lily")
            Assert.True(ModuleHarness.Find(Of Panel)(screen, "PnlInfant").Visible)
            Assert.False(ModuleHarness.Find(Of Panel)(screen, "pnlPreg").Visible)
            Assert.Equal("Dr. Omar Haddad", ModuleHarness.Find(Of TextBox)(screen, "txtHealthCareProvider").Text)
            Assert.Equal("Dr. Helen Park", harness.Participant("Ana").cInterviewPregnantList(0).HealthCareProvider)
            ' hpHelp is not public, so it is read through reflection; its keyword follows the
            ' category shown.
            Dim help As HelpProvider = DirectCast(GetType(Screen).GetProperty("hpHelp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(screen), HelpProvider)
            Assert.Contains("Infant_Interview", help.GetHelpKeyword(screen))
            Dim navigator As RecordNavigator = ModuleHarness.Find(Of RecordNavigator)(screen)
            Assert.Equal(0, navigator.BindingSource.Position)
            ' ">" moves to the second record, enables Edit, and the provider box's binding now
            ' points at the current record itself.
            ModuleHarness.Click(screen, ">")
            Assert.Equal(1, navigator.BindingSource.Position)
            Assert.True(navigator.NavigatorEditIsEnabled)
            Assert.Same(navigator.BindingSource.Current, ModuleHarness.Find(Of TextBox)(screen, "txtHealthCareProvider").DataBindings(0).DataSource)
            ' A section button builds that section's questions on demand.
            ModuleHarness.Click(screen, "btnInfImmunization")
            Assert.NotNull(ModuleHarness.Find(Of YesNoType)(screen, "ShotRecordDiscussIn"))
            ' Another participant opens on the newest record, also after > and after Add.
            ModuleHarness.Pick(screen, "Ana")
            ' InterviewList(0) is the newest record, so neither moving with ">" nor adding on one
            ' participant carries a position over to the next one picked.
            Assert.Same(harness.Participant("Ana").InterviewList(0), navigator.BindingSource.Current)
            ModuleHarness.Pick(screen, "Lily")
            ModuleHarness.Click(screen, "Add")
            ModuleHarness.Pick(screen, "Maria")
            Assert.Same(harness.Participant("Maria").InterviewList(0), navigator.BindingSource.Current)
            ' Each of her records shows its own category's questions (breastfeeding, then pregnant),
            ' read-only until Edit.
            Assert.EndsWith("BFInterview.xml", ModuleHarness.Find(Of EvaluationPanel)(screen).QuestionSource)
            ModuleHarness.Click(screen, ">")
            ' Without Edit the answers stay read-only after moving to the next record.
            Assert.True(ModuleHarness.Find(Of YesNoType)(screen, "MedicalConditionIn").ReadOnly)
            ModuleHarness.Click(screen, "btnBfPreparation")
            ' The section binds to the pregnant record held in the participant's list, not to a
            ' copy.
            Assert.Same(harness.Participant("Maria").cInterviewPregnantList(0), ModuleHarness.Find(Of YesNoType)(screen, "BFPreviousIn").DataBindings(0).DataSource)
        End Using
    End Sub

    <Fact>
    Public Sub ASectionShowsItsQuestionsCodesRisksAndStarter()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Ana")
            ModuleHarness.Click(screen, "btnHealthMedical")
            ' The starter prompt follows the section chosen, and the ticked risk box shows its
            ' code's description.
            Assert.Equal("How have you been feeling? Tell me about any health problems or care you are getting.", ModuleHarness.Find(Of TextBox)(screen, "txtStarterPromts").Text)
            Dim risk342 As ToggleCheckBox = ModuleHarness.Find(Of EvaluationPanel)(screen).RiskCheckBoxes.Values.SelectMany(Function(l) l).First(Function(b) b.Text.StartsWith("342"))
            Assert.True(risk342.Checked)
            Assert.Equal("Gastroesophageal reflux disease", risk342.ChildControl.Text)
            ModuleHarness.Click(screen, "btnNutPractices")
            ' The nutrition practices prompt is built from the programs the family takes part in.
            Assert.StartsWith("Participates in the following nutrition programs: SNAP", ModuleHarness.Find(Of TextBox)(screen, "txtStarterPromts").Text)
        End Using
    End Sub

    <Fact>
    Public Sub AddingBuildsANewInterviewFromTheLatestOne()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Ana")
            ' Add builds a new pregnant interview from the latest one and makes it the navigator's
            ' current record, with earlier answers carried over.
            ModuleHarness.Click(screen, "Add")
            Dim ana As cParticipant = harness.Participant("Ana")
            Assert.Equal(2, ana.cInterviewPregnantList.Count)
            Dim added As cInterviewPregnant = ana.cInterviewPregnantList.Single(Function(i) i.isNew)
            Assert.Same(added, ModuleHarness.Find(Of RecordNavigator)(screen).BindingSource.Current)
            Assert.True(added.MedicalConditionIn)
            ' 335 comes from the multifetal pregnancy, 342 and 345 are carried over.
            Assert.Equal({"335", "342", "345"}, added.cPregnantInterviewRiskList.Select(Function(r) r.PRC_ID.ToString().Substring(33).TrimStart("0"c)).OrderBy(Function(c) c))
            ' The carried-over risk keeps its code; the Substring above reads the last three
            ' digits of the fixture IDs, which hold the risk number.
            Assert.Equal("GERD", added.cPregnantInterviewRiskList.Single(Function(r) r.RiskList = "Risk342").RiskCd)
            ' An infant past 11 months gets a child interview, shown with the child questions.
            ModuleHarness.Pick(screen, "Noah")
            ModuleHarness.Click(screen, "Add")
            ' The new current record is a child interview, and the panel loads the child question
            ' file.
            Assert.IsType(Of cInterviewChild)(ModuleHarness.Find(Of RecordNavigator)(screen).BindingSource.Current)
            Assert.EndsWith("Child.xml", ModuleHarness.Find(Of EvaluationPanel)(screen).QuestionSource)
        End Using
    End Sub

    <Fact>
    Public Sub EditingClearsDependentAnswersAndValidatesEachChange()
        Using harness As New ModuleHarness()
            ' ">" and Edit open the second record, the pregnant one, for editing.
            Dim screen As Screen = harness.Open("Maria")
            ModuleHarness.Click(screen, ">")
            ModuleHarness.Click(screen, "Edit")
            Dim pregnant As cInterviewPregnant = harness.Participant("Maria").cInterviewPregnantList(0)
            ' The answers are set on the record before the section is built, so the section shows
            ' them and the test can watch them being cleared.
            pregnant.FirstPregnancyIn = False
            pregnant.PreviousPregnancyNr = 2
            pregnant.LastPregnancyEndDt = New Date(2024, 3, 10)
            ModuleHarness.Click(screen, "btnHealthMedical")
            ModuleHarness.Find(Of YesNoType)(screen, "FirstPregnancyIn").NullableValue = True
            ' DoEvents lets the queued window messages run before the checks.
            Application.DoEvents()
            ' Answering first pregnancy disables the count and clears both dependent answers, in
            ' the record and on screen.
            Assert.False(ModuleHarness.Find(Of TextBox)(screen, "PreviousPregnancyNr").Enabled)
            Assert.Null(pregnant.PreviousPregnancyNr)
            ' The cleared answers are no longer shown.
            Assert.Equal("", ModuleHarness.Find(Of TextBox)(screen, "PreviousPregnancyNr").Text)
            Assert.Null(ModuleHarness.Find(Of WICDateTimePicker)(screen, "LastPregnancyEndDt").NullableValue)
            ModuleHarness.Click(screen, "btnBfPreparation")
            ModuleHarness.Find(Of YesNoType)(screen, "BFPreviousIn").NullableValue = True
            ModuleHarness.Find(Of TextBox)(screen, "BFMonthNr").Text = "6"
            ModuleHarness.Find(Of WICComboBox)(screen, "BFTermReasonCd").NullableValue = "WORK"
            ' Turning previous breastfeeding back to no clears both its months and its termination
            ' reason.
            ModuleHarness.Find(Of YesNoType)(screen, "BFPreviousIn").NullableValue = False
            Application.DoEvents()
            Assert.Null(pregnant.BFMonthNr)
            Assert.Equal("", ModuleHarness.Find(Of TextBox)(screen, "BFMonthNr").Text)
            Assert.Null(ModuleHarness.Find(Of WICComboBox)(screen, "BFTermReasonCd").NullableValue)
            ModuleHarness.Click(screen, "btnLifeStyle")
            ModuleHarness.Find(Of TextBox)(screen, "DrinksPerWeekNowNr").Text = "5"
            Application.DoEvents()
            ' More than 3 drinks a week is still stored, but navigation is locked and the error
            ' list asks for a reason.
            Assert.Equal(5, pregnant.DrinksPerWeekNowNr)
            Assert.False(ModuleHarness.Find(Of RecordNavigator)(screen).EnableNavigation)
            Assert.Contains("Drinks per week (current) are more than 3; record the reason.", ModuleHarness.Find(Of ListBox)(screen).Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub TickingTheMultifetalRiskMarksThePregnancy()
        Using harness As New ModuleHarness()
            ' Her latest record holds no risk, so the new one starts without any.
            DirectCast(harness.Participant("Maria").InterviewList(0), cInterviewPPBF).cPPBFInterviewRiskList.Clear()
            Dim screen As Screen = harness.Open("Maria")
            ModuleHarness.Click(screen, "Add")
            ModuleHarness.Click(screen, "btnbfHealthMedical")
            ModuleHarness.Find(Of YesNoType)(screen, "ComplicationsIn").NullableValue = True
            Application.DoEvents()
            Dim risk335 As ToggleCheckBox = ModuleHarness.Find(Of EvaluationPanel)(screen).RiskCheckBoxes.Values.SelectMany(Function(l) l).First(Function(b) b.Text.StartsWith("335"))
            ' Answer replies OK to each message shown during the action and returns their texts;
            ' ticking 335 shows one message and marks the latest pregnancy multifetal.
            Dim shown As List(Of String) = ModuleHarness.Answer(DialogResult.OK, Sub() risk335.Checked = True)
            Assert.Equal({"Interview: The pregnancy is now marked as multifetal."}, shown)
            Dim maria As cParticipant = harness.Participant("Maria")
            Assert.True(maria.LatestPregnancyRecord.MultifetalIn)
            Dim added As cInterviewPPBF = maria.cInterviewPPBFList.Single(Function(i) i.isNew)
            ' The new risk row's PRC_ID equals the box's Tag.
            Assert.Contains(added.cPPBFInterviewRiskList, Function(r) r.PRC_ID = CType(risk335.Tag, Guid))
            ' Unticked and ticked again, the only risk is one record again.
            ModuleHarness.Answer(DialogResult.OK, Sub() risk335.Checked = False)
            ModuleHarness.Answer(DialogResult.OK, Sub() risk335.Checked = True)
            ' Unticking and ticking again restores the same row instead of adding a second one or
            ' leaving one in the deleted list.
            Assert.Single(added.cPPBFInterviewRiskList)
            Assert.Empty(added.cPPBFInterviewRiskDeletedList)
            DirectCast(harness.Participant("Lily").InterviewList(0), cInterviewInfant).cInfantInterviewRiskList.Clear()
            ModuleHarness.Pick(screen, "Lily")
            ModuleHarness.Click(screen, "Add")
            ModuleHarness.Click(screen, "btnInfHealthMedical")
            Dim infant As cInterviewInfant = harness.Participant("Lily").cInterviewInfantList.Single(Function(i) i.isNew)
            Dim risk342 As ToggleCheckBox = ModuleHarness.Find(Of EvaluationPanel)(screen).RiskCheckBoxes.Values.SelectMany(Function(l) l).First(Function(b) b.Text.StartsWith("342"))
            ' The infant risk is ticked with no message to answer, and unticking then ticking
            ' again also leaves a single row.
            risk342.Checked = True
            risk342.Checked = False
            risk342.Checked = True
            Assert.Single(infant.cInfantInterviewRiskList)
            Assert.Empty(infant.cInfantInterviewRiskDeletedList)
        End Using
    End Sub

    <Fact>
    Public Sub AnInfantNoLongerBreastfedTerminatesTheMotherWhenAsked()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Lily")
            ModuleHarness.Click(screen, "Add")
            ' Answering yes to the change-info question first switches the new interview's
            ' category.
            ModuleHarness.Answer(DialogResult.Yes, Sub() ModuleHarness.Click(screen, "btnInfChangeInfo"))
            ModuleHarness.Click(screen, "btnInfNutPractice")
            Dim action As WICComboBox = ModuleHarness.Find(Of WICComboBox)(screen, "BFActionCd")
            ' Choosing TERM then asks once about terminating the mother; yes gives her a T status
            ' at index 0 and a new termination record.
            Dim shown As List(Of String) = ModuleHarness.Answer(DialogResult.Yes, Sub() action.NullableValue = "TERM")
            Assert.Single(shown)
            Assert.Contains("Terminate the mother", shown(0))
            Dim maria As cParticipant = harness.Participant("Maria")
            Assert.Equal("T", maria.cParticipantStatusList(0).StatusCd)
            Assert.True(maria.cCertificationTerminationList(0).isNew)
        End Using
        ' A record without breastfeeding answers has no category yet: choosing an action asks nothing.
        Using harness As New ModuleHarness()
            Dim older As cInterviewInfant = harness.Participant("Lily").InterviewList(1)
            older.CategoryType = Nothing
            older.BFActionCd = Nothing
            Dim screen As Screen = harness.Open("Lily")
            ' ">" moves to that older record before Edit.
            ModuleHarness.Click(screen, ">")
            ModuleHarness.Click(screen, "Edit")
            ModuleHarness.Click(screen, "btnInfNutPractice")
            Assert.Empty(ModuleHarness.Answer(DialogResult.Yes, Sub() ModuleHarness.Find(Of WICComboBox)(screen, "BFActionCd").NullableValue = "TERM"))
            Assert.Equal("TERM", older.BFActionCd)
        End Using
    End Sub

    <Fact>
    Public Sub ChangeBFInfoSwitchesTheInfantInterviewCategory()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Lily")
            ModuleHarness.Click(screen, "Add")
            Dim added As cInterviewInfant = harness.Participant("Lily").cInterviewInfantList.Single(Function(i) i.isNew)
            ' A new infant interview starts in category B; answering No to change info keeps it,
            ' Yes switches it to N.
            Assert.Equal("B", added.CategoryType)
            ModuleHarness.Answer(DialogResult.No, Sub() ModuleHarness.Click(screen, "btnInfChangeInfo"))
            Assert.Equal("B", added.CategoryType)
            ModuleHarness.Answer(DialogResult.Yes, Sub() ModuleHarness.Click(screen, "btnInfChangeInfo"))
            Assert.Equal("N", added.CategoryType)
        End Using
    End Sub

    <Fact>
    Public Sub SaveIsRefusedWhileErrorsStandAndThenWritesTheFamily()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Maria")
            ModuleHarness.Click(screen, ">")
            ModuleHarness.Click(screen, "Edit")
            ModuleHarness.Click(screen, "btnLifeStyle")
            Dim drinks As TextBox = ModuleHarness.Find(Of TextBox)(screen, "DrinksPerWeekNowNr")
            drinks.Text = "5"
            Application.DoEvents()
            ' While the drinks error stands, Save shows one message and the screen stays editable.
            Dim shown As List(Of String) = ModuleHarness.Answer(DialogResult.OK, Sub() harness.Fire(EventTopicNames.Save))
            Assert.Single(shown)
            Assert.False(drinks.ReadOnly)
            drinks.Text = "2"
            Application.DoEvents()
            ' With 2 drinks Save shows nothing, makes the fields read-only and writes family.xml
            ' in the data folder.
            Assert.Empty(ModuleHarness.Answer(DialogResult.OK, Sub() harness.Fire(EventTopicNames.Save)))
            Assert.True(ModuleHarness.Find(Of TextBox)(screen, "DrinksPerWeekNowNr").ReadOnly)
            ' A fresh data service reading that file back shows the saved value on the edited
            ' participant, who sits at index 1.
            Dim saved As New StandInServices.FamilyDataService(IO.Path.Combine(harness.DataFolder, "family.xml"))
            Assert.Equal(2, saved.BenefitFamily.AllParticipants(1).cInterviewPregnantList(0).DrinksPerWeekNowNr)
        End Using
    End Sub

    <Fact>
    Public Sub DeletingAnInterviewAsksFirst()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Lily")
            Dim lily As cParticipant = harness.Participant("Lily")
            ModuleHarness.Click(screen, ">")
            ' No keeps both records; Yes moves the current one to the deleted list, and the
            ' navigator is left with one.
            ModuleHarness.Answer(DialogResult.No, Sub() ModuleHarness.Click(screen, "Delete"))
            Assert.Equal(2, lily.cInterviewInfantList.Count)
            ModuleHarness.Answer(DialogResult.Yes, Sub() ModuleHarness.Click(screen, "Delete"))
            Assert.Equal(1, lily.cInterviewInfantList.Count)
            Assert.Single(lily.cInterviewInfantDeletedList)
            Assert.Equal(1, ModuleHarness.Find(Of RecordNavigator)(screen).BindingSource.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTurnsNewInfantInterviewsIntoBreastfeedingRecords()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Lily")
            ModuleHarness.Click(screen, "Add")
            Dim lily As cParticipant = harness.Participant("Lily")
            Dim added As cInterviewInfant = lily.cInterviewInfantList.Single(Function(i) i.isNew)
            ' Close removes the screen and adds a breastfeeding record for the new infant
            ' interview, with the same ID and action.
            harness.Fire(EventTopicNames.Close)
            Assert.Empty(harness.Workspace.Controls)
            Assert.Contains(lily.cBreastfeedingList, Function(bf) bf.ID = added.ID AndAlso bf.BFActionCd = added.BFActionCd)
        End Using
    End Sub

    <Fact>
    Public Sub TheHIEPickFillsTheHealthCareProvider()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Ana")
            Dim interview As cInterviewPregnant = harness.Participant("Ana").cInterviewPregnantList(0)
            interview.HealthCareProvider = Nothing
            interview.NoHCPIn = True
            ' With no provider and NoHCPIn set, the HIE pick fills the provider, clears NoHCPIn
            ' and shows the name in the box.
            ModuleHarness.Answer(DialogResult.OK, Sub() ModuleHarness.Click(screen, "HIE"))
            Assert.Equal("Dr. Helen Park", interview.HealthCareProvider)
            Assert.False(interview.NoHCPIn)
            Assert.Equal("Dr. Helen Park", ModuleHarness.Find(Of TextBox)(screen, "txtHealthCareProvider").Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheFamilyTopicsRebindTheScreen()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Ana")
            ' The header's participant combo, whose item count tracks which members are listed.
            Dim picker As ComboBox = ModuleHarness.Find(Of PrimaryNavigator)(screen).Controls.OfType(Of ComboBox)().First()
            harness.Participant("Noah").cParticipantStatusList.Insert(0, New cParticipantStatus(True) With {.StatusCd = "T", .StatusReasonCd = "DECD", .EffectiveDt = Date.Today})
            harness.Fire(EventTopicNames.ShowOverAgeAndDeceased, New Infrastructure.Interface.EventArgs(Of Boolean)(False))
            ' With one member now deceased, hiding the over-age and deceased leaves 5 entries, and
            ' showing them gives 6.
            Assert.Equal(5, picker.Items.Count)
            harness.Fire(EventTopicNames.ShowOverAgeAndDeceased, New Infrastructure.Interface.EventArgs(Of Boolean)(True))
            Assert.Equal(6, picker.Items.Count)
            harness.Participant("Ana").cInterviewPregnantList.Add(New cInterviewPregnant(True, harness.Participant("Ana").ID) With {.RecordedDt = New DateTimeOffset(2026, 12, 1, 9, 0, 0, TimeSpan.Zero)})
            ' An interview added straight to the list shows in the navigator only after
            ' FamilyRefreshed rebinds the screen.
            harness.Fire(EventTopicNames.FamilyRefreshed)
            Assert.Equal(2, ModuleHarness.Find(Of RecordNavigator)(screen).BindingSource.Count)
        End Using
    End Sub

End Class
