Imports System.Reflection
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface.Constants
Imports TALMEBEX.Interview
Imports Screen = TALMEBEX.Interview.Interview

''' <summary>
''' The presenter's own rules the jobs rest on, each through the presenter of an opened screen.
''' </summary>
Public Class InterviewPresenterTests

    ''' <summary>
    ''' Shared by every test and left empty, so validations given it see no risk whose condition
    ''' must be picked. Adding to it would leak into the other tests.
    ''' </summary>
    Private Shared ReadOnly NoRisks As New Dictionary(Of String, String)
    ''' <summary>
    ''' The DTaP status texts that DtapStatus reads from the panel's label.
    ''' </summary>
    Private Const Needs As String = "Needs additional shots", UpToDate As String = "Up to Date"
    ''' <summary>
    ''' Shown in the list box exactly when the status is Needs, as the DTaP test asserts for every
    ''' band.
    ''' </summary>
    Private Const ShotsReminder As String = "DTaP Immunizations: the participant needs additional shots."

    ''' <summary>
    ''' Builds a fixed Guid whose last twelve hex digits are the code padded with zeros, so "342"
    ''' gives e7a10000-0000-4000-8000-000000000342. Rows reads the code back from the last three
    ''' characters, so codes must be hex digits, and Rows shows only three of them.
    ''' </summary>
    Private Shared Function RiskId(ByVal code As String) As Guid
        Return New Guid("e7a10000-0000-4000-8000-" & code.PadLeft(12, "0"c))
    End Function

    ''' <summary>
    ''' Gives a previous interview a risk that is carried over (342, with its code) and one that is not (357).
    ''' </summary>
    Private Shared Function WithRisks(Of T As InterviewRisk)(ByVal interview As InterviewEvaluation, ByVal risks As IList(Of T)) As InterviewEvaluation
        For Each code As String In {"342", "357"}
            ' The risk is built by reflection with the same three arguments the tests pass to the
            ' concrete risk constructors: a flag, the owning interview's ID and the risk ID. T
            ' needs a public constructor of that shape, or CreateInstance throws.
            Dim risk As T = DirectCast(Activator.CreateInstance(GetType(T), False, interview.ID, RiskId(code)), T)
            ' The codes and list names are derived from the code, so Rows can tell a carried row
            ' from a dropped one.
            risk.RiskCd = "CD" & code
            risk.RiskList = "Risk" & code
            ' The list passed in is the interview's own risk list in every call here, so the
            ' interview itself gains both rows.
            risks.Add(risk)
        Next
        ' Returning the same interview lets it be used inline in an array literal, as the first
        ' test does.
        Return interview
    End Function

    ''' <summary>
    ''' The risk rows as "code RiskCd RiskList"; a row tied to another interview is marked.
    ''' </summary>
    Private Shared Function Rows(ByVal copy As InterviewEvaluation, ByVal risks As IEnumerable(Of InterviewRisk)) As String()
        ' Nothing concatenates as empty and Trim removes the trailing spaces, so a row with no
        ' codes shows only its code, such as "335". A row still tied to the previous interview
        ' gets "other ", so it would fail an equality assert.
        Return risks.Select(Function(r) If(r.Interview_ID = copy.ID, "", "other ") & (r.PRC_ID.ToString().Substring(33).TrimStart("0"c) & " " & r.RiskCd & " " & r.RiskList).Trim()).ToArray()
    End Function

    ''' <summary>
    ''' Action|term week|term reason|other than breast milk|other foods rare|formula rare|formula week|condition|DTaP.
    ''' </summary>
    Private Shared Function Feeding(ByVal e As InfantChildEvaluation) As String
        ' String.Join writes Nothing as an empty field, so "||" marks unset answers. The asserts
        ' show a RARE code read as True and REG as False in the two RareorReg fields.
        Return String.Join("|", e.BFActionCd, e.BFTermWeekNr, e.BFTermRsnCd, e.BreastMilkOtherIn, e.BreastMilkOtherRareorReg, e.FormulaAmountRareorReg, e.FormulaIntroducedWeekNr, e.MedicalConditionIn, e.DTapNrValue)
    End Function

    Private Shared Function Shown(ByVal screen As Screen) As String()
        ' Each item is cast to String, so a non-string item in the list box would throw.
        Return ModuleHarness.Find(Of ListBox)(screen).Items.Cast(Of String)().ToArray()
    End Function

    Private Shared Function DtapStatus(ByVal screen As Screen) As String
        ' Reads the private label by reflection. If the field is renamed, GetField returns Nothing
        ' and the call throws a NullReferenceException.
        Return DirectCast(GetType(EvaluationPanel).GetField("_dtapLabel", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(ModuleHarness.Find(Of EvaluationPanel)(screen)), Label).Text
    End Function

    ''' <summary>
    ''' The texts a Save shows when it is refused; empty when it saves.
    ''' </summary>
    Private Shared Function SaveRefusal(ByVal harness As ModuleHarness) As String
        ' The texts are joined with no separator, so several refusals run together. That is why
        ' the child test checks them with Contains.
        Return String.Join("", ModuleHarness.Answer(DialogResult.OK, Sub() harness.Fire(EventTopicNames.Save))).Trim()
    End Function

    <Fact>
    Public Sub ANewMotherInterviewTakesCarriedRisksAndAnAnsweredConditionFromAnyEarlierInterview()
        Using harness As New ModuleHarness()
            Dim presenter As InterviewViewPresenter = ModuleHarness.Presenter(harness.Open("Ana"))
            Dim id As Guid = harness.Participant("Ana").ID
            Dim pregnant As New cInterviewPregnant(False, id), ppbf As New cInterviewPPBF(False, id, "B"), child As New cInterviewChild(False, id), infant As New cInterviewInfant(False, id)
            ' Each kind of previous interview gets risk 342, which is carried, and risk 357, which
            ' is not. The same objects are reused in both rounds, and only MedicalConditionIn
            ' changes between them.
            For Each previous As InterviewEvaluation In {WithRisks(pregnant, pregnant.cPregnantInterviewRiskList), WithRisks(ppbf, ppbf.cPPBFInterviewRiskList), WithRisks(child, child.cChildInterviewRiskList), WithRisks(infant, infant.cInfantInterviewRiskList)}
                ' True is not tried, because the new interviews already hold True and a carried
                ' True could not be told from a kept one.
                For Each answered As Boolean? In New Boolean?() {Nothing, False}
                    previous.MedicalConditionIn = answered
                    ' The unanswered round also has a multifetal pregnancy, which adds 335 first.
                    Dim pregnancy As cPregnancy = If(answered.HasValue, Nothing, New cPregnancy With {.MultifetalIn = True})
                    ' Only 342 survives the copy, and 357 is dropped in every round. The generated
                    ' 335 has no code or list, so it shows as its bare code.
                    Dim expected As String() = If(answered.HasValue, {"342 CD342 Risk342"}, {"335", "342 CD342 Risk342"})
                    Dim toPregnant As cInterviewPregnant = presenter.CopyPreviousToPregnant(New cInterviewPregnant(True, id) With {.MedicalConditionIn = True}, previous, pregnancy)
                    Dim toBF As cInterviewPPBF = presenter.CopyPreviousToBF(New cInterviewPPBF(True, id, "B") With {.MedicalConditionIn = True}, previous, pregnancy)
                    Assert.Equal(expected, Rows(toPregnant, toPregnant.cPregnantInterviewRiskList))
                    Assert.Equal(expected, Rows(toBF, toBF.cPPBFInterviewRiskList))
                    ' The two-argument If gives the carried False when answered, and gives True,
                    ' the new interview's own value, when the earlier answer is Nothing.
                    Assert.Equal(If(answered, True), toPregnant.MedicalConditionIn)
                    Assert.Equal(If(answered, True), toBF.MedicalConditionIn)
                    ' The condition answer and the multifetal pregnancy change together between
                    ' rounds. This assert therefore fixes ComplicationsIn as True only for their
                    ' combination.
                    Assert.Equal(If(answered.HasValue, CType(Nothing, Boolean?), True), toBF.ComplicationsIn)
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub InfantAndChildCopiesCarryEndedFeedingAndTheFlagsOfWhatWasGiven()
        Using harness As New ModuleHarness()
            Dim presenter As InterviewViewPresenter = ModuleHarness.Presenter(harness.Open("Lily"))
            Dim id As Guid = harness.Participant("Lily").ID
            ' An ended feeding with condition and DTaP left unanswered, so the new interview's
            ' values for those must survive.
            Dim ended As New cInterviewInfant(False, id) With {.BFActionCd = "TERM", .BFTermWeekNr = 12, .BFTermRsnCd = "WORK", .BreastMilkOtherIn = True, .BreastMilkOtherCd = "RARE", .FormulaAmountCd = "REG", .FormulaIntroducedWeekNr = 14}
            ' A partial feeding with every other answer given, used to show what an action other
            ' than TERM or NEVR drops.
            Dim partly As New cInterviewInfant(False, id) With {.BFActionCd = "PART", .BFTermWeekNr = 12, .BreastMilkOtherIn = False, .BreastMilkOtherCd = "RARE", .FormulaAmountCd = "REG", .FormulaIntroducedWeekNr = 14, .MedicalConditionIn = False, .DTapNrValue = 2}
            WithRisks(ended, ended.cInfantInterviewRiskList)
            ' The panel is inactive: only TERM or NEVR is carried, with its week and reason; other
            ' than breast milk only when True; an unanswered condition or DTaP count keeps the new value.
            Dim infant As cInterviewInfant = presenter.CopyInfantToInfant(New cInterviewInfant(True, id) With {.MedicalConditionIn = True, .DTapNrValue = 1}, ended.cInfantInterviewRiskList, ended)
            ' Trace: TERM, 12 and WORK are carried, other-than-breast-milk True is carried, RARE
            ' gives True, REG gives False and week 14 is carried. The unanswered condition and
            ' DTaP keep the new True and 1.
            Assert.Equal("TERM|12|WORK|True|True|False|14|True|1", Feeding(infant))
            Assert.Equal("RARE", infant.BreastMilkOtherCd)
            Assert.Equal({"342 CD342 Risk342"}, Rows(infant, infant.cInfantInterviewRiskList))
            ' PART is not carried, so action, week and reason are empty. The False flag and both
            ' rare/regular fields are dropped, while formula week 14, condition False and DTaP 2
            ' come across.
            Assert.Equal("||||||14|False|2", Feeding(presenter.CopyInfantToInfant(New cInterviewInfant(True, id), partly.cInfantInterviewRiskList, partly)))
            Dim child As cInterviewChild = presenter.CopyInfantToChild(New cInterviewChild(True, id) With {.MedicalConditionIn = True, .DTapNrValue = 1}, ended.cInfantInterviewRiskList, ended)
            Assert.Equal("TERM|12|WORK|True|True|False|14|True|1", Feeding(child))
            Assert.Equal({"342 CD342 Risk342"}, Rows(child, child.cChildInterviewRiskList))
            ' Unlike the infant copy, the child copy of the partial feeding keeps week 12 and the
            ' False flag, and still drops PART and both rare/regular fields.
            Assert.Equal("|12||False|||14|False|2", Feeding(presenter.CopyInfantToChild(New cInterviewChild(True, id), partly.cInfantInterviewRiskList, partly)))
            ' A child copy carries any action; food and formula details only when something else was given.
            Dim given As New cInterviewChild(False, id) With {.BFActionCd = "PART", .BFTermWeekNr = 12, .BFTermRsnCd = "WORK", .BreastMilkOtherIn = True, .BreastMilkOtherCd = "REG", .FormulaAmountCd = "RARE", .FormulaIntroducedWeekNr = 30, .MedicalConditionIn = False, .DTapNrValue = 4}
            WithRisks(given, given.cChildInterviewRiskList)
            child = presenter.CopyChildToChild(New cInterviewChild(True, id) With {.MedicalConditionIn = True, .DTapNrValue = 1}, given.cChildInterviewRiskList, given)
            ' Something else was given, so every field is carried, including week 30, REG as False
            ' and RARE as True.
            Assert.Equal("PART|12|WORK|True|False|True|30|False|4", Feeding(child))
            Assert.Equal({"342 CD342 Risk342"}, Rows(child, child.cChildInterviewRiskList))
            given.BreastMilkOtherIn = False
            given.MedicalConditionIn = Nothing
            given.BFActionCd = Nothing
            ' The risk list is passed as Nothing, so this copy must not depend on a list.
            child = presenter.CopyChildToChild(New cInterviewChild(True, id) With {.MedicalConditionIn = True}, Nothing, given)
            ' The action is now unanswered, so it stays empty. Week 12 and WORK are carried.
            ' Nothing else was given, so formula week 30 and both rare/regular fields are dropped.
            ' The new condition True is kept and DTaP 4 is carried.
            Assert.Equal("|12|WORK|False||||True|4", Feeding(child))
            Assert.Null(child.BreastMilkOtherCd)
        End Using
    End Sub

    <Fact>
    Public Sub InfantValidationPassesWarningsAndRefusesSaveOnErrors()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Lily")
            Dim presenter As InterviewViewPresenter = ModuleHarness.Presenter(screen)
            Dim lily As cParticipant = harness.Participant("Lily")
            ' A six-month-old with two shots gets the shot reminder, which is a warning and not an
            ' error.
            lily.BirthDtDate = Date.Today.AddMonths(-6)
            Dim infant As cInterviewInfant = lily.CurrentInterviewInfant
            ' The risk is added to the participant's current infant interview, which is the
            ' interview the screen holds.
            infant.cInfantInterviewRiskList.Add(New cInfantInterviewRisk(True, infant.ID, RiskId("381")))
            ' Two shots at 6 months (4414) and risk 381 (4402) are warnings: shown, True, Save goes on.
            Assert.True(presenter.ValidateInfant(infant, lily, "B", NoRisks))
            Assert.Equal({"Risk 381: refer the participant to a dentist.", ShotsReminder}, Shown(screen))
            Assert.Equal("", SaveRefusal(harness))
            ' A ticked risk with no condition picked is an error: False, and Save shows it.
            Assert.False(presenter.ValidateInfant(infant, lily, "B", New Dictionary(Of String, String) From {{"Risk342", " "}}))
            Assert.Equal("Choose a condition for Risk342.", SaveRefusal(harness))
        End Using
    End Sub

    <Fact>
    Public Sub DTaPStatusFollowsTheBandsOfTheCompletionAges()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Lily")
            ModuleHarness.Click(screen, "btnInfImmunization")
            Dim presenter As InterviewViewPresenter = ModuleHarness.Presenter(screen)
            Dim lily As cParticipant = harness.Participant("Lily")
            ' The feeding answers are filled so that every band validates True and only the DTaP
            ' result varies.
            Dim infant As New cInterviewInfant(True, lily.ID) With {.RecordedDt = DateTimeOffset.Now, .BFActionCd = "EXCL", .BreastMilkOtherIn = False}
            ' Completion ages 2, 4, 6 and 15 months, 5 shots in all: each edge with the count that is enough just below it.
            For Each band In {(1, 0, ""), (2, 0, Needs), (3, 1, UpToDate), (4, 1, Needs), (5, 2, UpToDate), (6, 2, Needs), (14, 3, UpToDate), (15, 3, Needs), (15, 4, UpToDate), (1, 5, "Series is Complete")}
                ' AddMonths(-n) makes the child exactly n months old today, which lands on each
                ' edge.
                lily.BirthDtDate = Date.Today.AddMonths(-band.Item1)
                infant.DTapNrValue = band.Item2
                Assert.True(presenter.ValidateInfant(infant, lily, "B", NoRisks))
                Assert.Equal(band.Item3, DtapStatus(screen))
                Assert.Equal(band.Item3 = Needs, Shown(screen).Contains(ShotsReminder))
            Next
            ' A viewed shot record needs 1 to 5 shots: the status is cleared and it is an error.
            infant.ShotRecordViewIn = True
            infant.DTapNrValue = 0
            Assert.False(presenter.ValidateInfant(infant, lily, "B", NoRisks))
            Assert.Equal("", DtapStatus(screen))
            Assert.Contains("DTaP Immunization must be between 1 and 5.", Shown(screen))
        End Using
    End Sub

    <Fact>
    Public Sub ChildFeedingQuestionsAreRequiredUnderTwoYears()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Mateo")
            ModuleHarness.Click(screen, "btnchildImmunization")
            Dim presenter As InterviewViewPresenter = ModuleHarness.Presenter(screen)
            Dim mateo As cParticipant = harness.Participant("Mateo")
            Dim child As New cInterviewChild(True, mateo.ID) With {.RecordedDt = DateTimeOffset.Now, .DTapNrValue = 3}
            ' At 24 months the feeding questions are not required, so validation passes. Three
            ' shots past 15 months is still Needs, which raises the reminder.
            mateo.BirthDtDate = Date.Today.AddMonths(-24)
            Assert.True(presenter.ValidateChild(child, mateo, NoRisks))
            Assert.Equal({ShotsReminder}, Shown(screen))
            Assert.Equal(Needs, DtapStatus(screen))
            ' One month younger, the unanswered feeding questions become errors. The question text
            ' uses the participant's name.
            mateo.BirthDtDate = Date.Today.AddMonths(-23)
            Assert.False(presenter.ValidateChild(child, mateo, NoRisks))
            Dim refused As String = SaveRefusal(harness)
            Assert.Contains("Breastfeeding Description is required.", refused)
            Assert.Contains("Has Mateo received anything other than breast milk is required.", refused)
        End Using
    End Sub

    <Fact>
    Public Sub PregnantValidationFailsOnAnyMessageWhileSaveIsRefusedOnlyByItsText()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Ana")
            Dim presenter As InterviewViewPresenter = ModuleHarness.Presenter(screen)
            Dim ana As cParticipant = harness.Participant("Ana")
            Dim pregnant As cInterviewPregnant = ana.CurrentInterviewPregnant
            Dim boxes As New Dictionary(Of String, List(Of TextBox))
            ' Ana has two pregnancies recorded, so a first pregnancy raises 4416: False, but Save goes on.
            pregnant.FirstPregnancyIn = True
            ' The message alone makes the result False, yet Save is not refused by it.
            Assert.False(presenter.ValidatePregnant(pregnant, ana, NoRisks, boxes))
            Assert.Equal({"First pregnancy is answered Yes, but more than one pregnancy is recorded."}, Shown(screen))
            Assert.Equal("", SaveRefusal(harness))
            ' The weekly limit is 3: three drinks before the pregnancy pass, four refuse Save.
            pregnant.FirstPregnancyIn = False
            ' Exactly 3 is allowed; only a count above 3 is refused.
            pregnant.DrinksPerWeekBeforeNr = 3
            Assert.True(presenter.ValidatePregnant(pregnant, ana, NoRisks, boxes))
            pregnant.DrinksPerWeekBeforeNr = 4
            Assert.False(presenter.ValidatePregnant(pregnant, ana, NoRisks, boxes))
            Assert.Equal("Drinks per week (past) are more than 3; record the reason.", SaveRefusal(harness))
        End Using
    End Sub

    <Fact>
    Public Sub BreastfeedingValidationRefusesDiabetesWithPreDiabetesAndDrinkingWithNoAmount()
        Using harness As New ModuleHarness()
            Dim screen As Screen = harness.Open("Maria")
            Dim presenter As InterviewViewPresenter = ModuleHarness.Presenter(screen)
            Dim ppbf As New cInterviewPPBF(True, harness.Participant("Maria").ID, "B")
            ' Risk 343 alone passes.
            ppbf.cPPBFInterviewRiskList.Add(New cPPBFInterviewRisk(True, ppbf.ID, RiskId("343")))
            Assert.True(presenter.ValidateSupplementControls(ppbf, NoRisks))
            ' Adding 363 alongside 343 is the conflict that refuses Save.
            ppbf.cPPBFInterviewRiskList.Add(New cPPBFInterviewRisk(True, ppbf.ID, RiskId("363")))
            Assert.False(presenter.ValidateSupplementControls(ppbf, NoRisks))
            Assert.Equal("These answers conflict: Risk 363 and Risk 343 both.", SaveRefusal(harness))
            ' Removes 363, leaving 343, so the next failure comes from drinking alone.
            ppbf.cPPBFInterviewRiskList.RemoveAt(1)
            ppbf.DrinkingNowIn = True
            Assert.False(presenter.ValidateSupplementControls(ppbf, NoRisks))
            Assert.Equal({"Either Drinks/Wk, Drinks/Day or Binge Drinking is required."}, Shown(screen))
            ' Any one of the three drinking answers is enough; binge drinking is used here.
            ppbf.BingeDrinkingIn = True
            Assert.True(presenter.ValidateSupplementControls(ppbf, NoRisks))
        End Using
    End Sub

    <Fact>
    Public Sub LatestDateIsTodayPlusTheTerminationDaysCappedAtTheCertificationEnd()
        Using harness As New ModuleHarness()
            Dim presenter As InterviewViewPresenter = ModuleHarness.Presenter(harness.Open("Lily"))
            ' With no certification the result is today, compared by date only since it may carry
            ' a time.
            Assert.Equal(Date.Today, presenter.GetLatestDate(Nothing).Date)
            ' An end date 10 days out is below the 30-day limit, so the end date itself is
            ' returned.
            Assert.Equal(Date.Today.AddDays(10), presenter.GetLatestDate(New cCertification With {.CertificationEndDt = Date.Today.AddDays(10)}))
            ' An end date 60 days out is capped at today plus 30 days.
            Assert.Equal(Date.Today.AddDays(30), presenter.GetLatestDate(New cCertification With {.CertificationEndDt = Date.Today.AddDays(60)}).Date)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingReplacesTheRecordsOfChangedInterviewsAndKeepsTheOthers()
        Using harness As New ModuleHarness()
            ' Only Ana's screen is opened, yet Close acts on Lily's and Noah's interviews too.
            harness.Open("Ana")
            Dim lily As cParticipant = harness.Participant("Lily"), noah As cParticipant = harness.Participant("Noah"), mateo As cParticipant = harness.Participant("Mateo")
            ' ToList snapshots each record list before Close, so the later asserts compare against
            ' the lists as they were.
            Dim lilyOld As List(Of cBreastfeeding) = lily.cBreastfeedingList.ToList(), noahOld As List(Of cBreastfeeding) = noah.cBreastfeedingList.ToList(), mateoOld As List(Of cBreastfeeding) = mateo.cBreastfeedingList.ToList()
            lily.CurrentInterviewInfant.FormulaIntroducedWeekNr = 10
            noah.CurrentInterviewInfant.OtherFoodIntroducedWeekNr = 20
            harness.Fire(EventTopicNames.Close)
            ' Lily's changed interview replaces its one record in place; her earlier one keeps its record.
            Assert.Equal(10, lily.cBreastfeedingList(0).FormulaIntroducedWeekNr)
            Assert.Equal(lilyOld.Skip(1), lily.cBreastfeedingList.Skip(1))
            ' Noah's holds both weeks: the old formula-only record takes the formula part, the old
            ' other-food-only record the other-food part.
            Assert.Equal({"0|", "|20"}, noah.cBreastfeedingList.Take(2).Select(Function(bf) bf.FormulaIntroducedWeekNr & "|" & bf.OtherFoodIntroducedWeekNr))
            Assert.Equal(noahOld.Skip(2), noah.cBreastfeedingList.Skip(2))
            ' Mateo's interviews are unchanged: nothing is added or replaced.
            Assert.Equal(mateoOld, mateo.cBreastfeedingList)
        End Using
    End Sub

End Class
