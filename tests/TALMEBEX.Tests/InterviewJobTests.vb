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
            Assert.Empty(harness.Workspace.Controls)
            harness.Fire(EventTopicNames.NutritionInterview)
            Assert.IsType(Of Screen)(harness.Workspace.Controls(0))
        End Using
    End Sub

    <Fact>
    Public Sub OpeningShowsTheFamilyAndTheCurrentSummary()
        Using harness As New ModuleHarness()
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
            Dim picker As ComboBox = ModuleHarness.Find(Of PrimaryNavigator)(screen).Controls.OfType(Of ComboBox)().First()
            picker.SelectedIndex = screen.Participants.FindIndex(Function(p) p.FirstName = "Lily")
            Application.DoEvents()
            Assert.True(ModuleHarness.Find(Of Panel)(screen, "PnlInfant").Visible)
            Assert.False(ModuleHarness.Find(Of Panel)(screen, "pnlPreg").Visible)
            Dim help As HelpProvider = DirectCast(GetType(Screen).GetProperty("hpHelp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(screen), HelpProvider)
            Assert.Contains("Infant_Interview", help.GetHelpKeyword(screen))
            Dim navigator As RecordNavigator = ModuleHarness.Find(Of RecordNavigator)(screen)
            Assert.Equal(0, navigator.BindingSource.Position)
            ModuleHarness.Click(screen, ">")
            Assert.Equal(1, navigator.BindingSource.Position)
            Assert.True(navigator.NavigatorEditIsEnabled)
            ModuleHarness.Click(screen, "btnInfImmunization")
            Assert.NotNull(ModuleHarness.Find(Of YesNoType)(screen, "ShotRecordDiscussIn"))
        End Using
    End Sub

    <Fact>
    Public Sub ASectionShowsItsQuestionsCodesRisksAndStarter()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Ana")
            ModuleHarness.Click(screen, "btnHealthMedical")
            Assert.Equal("How have you been feeling? Tell me about any health problems or care you are getting.", ModuleHarness.Find(Of TextBox)(screen, "txtStarterPromts").Text)
            Dim risk342 As ToggleCheckBox = ModuleHarness.Find(Of EvaluationPanel)(screen).RiskCheckBoxes.Values.SelectMany(Function(l) l).First(Function(b) b.Text.StartsWith("342"))
            Assert.True(risk342.Checked)
            Assert.Equal("Gastroesophageal reflux disease", risk342.ChildControl.Text)
            ModuleHarness.Click(screen, "btnNutPractices")
            Assert.StartsWith("Participates in the following nutrition programs: SNAP", ModuleHarness.Find(Of TextBox)(screen, "txtStarterPromts").Text)
        End Using
    End Sub

    <Fact>
    Public Sub AddingBuildsANewInterviewFromTheLatestOne()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Ana")
            ModuleHarness.Click(screen, "Add")
            Dim ana As cParticipant = harness.Participant("Ana")
            Assert.Equal(2, ana.cInterviewPregnantList.Count)
            Dim added As cInterviewPregnant = ana.cInterviewPregnantList.Single(Function(i) i.isNew)
            Assert.Same(added, ModuleHarness.Find(Of RecordNavigator)(screen).BindingSource.Current)
            Assert.True(added.MedicalConditionIn)
            ' 335 comes from the multifetal pregnancy, 342 and 345 are carried over.
            Assert.Equal({"335", "342", "345"}, added.cPregnantInterviewRiskList.Select(Function(r) r.PRC_ID.ToString().Substring(33).TrimStart("0"c)).OrderBy(Function(c) c))
            Assert.Equal("GERD", added.cPregnantInterviewRiskList.Single(Function(r) r.RiskList = "Risk342").RiskCd)
        End Using
    End Sub

End Class
