Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

''' <summary>
''' The entity rules the interview jobs rest on: ages, dated look-ups, change tracking, BMI and
''' the breastfeeding records.
''' </summary>
Public Class EntityTests

    ''' <summary>
    ''' Builds a participant born on the given day whose only type record, with the given code,
    ''' takes effect at birth; that type drives IsInfant and the current-participant rules below.
    ''' </summary>
    Private Shared Function Participant(ByVal typeCd As String, ByVal birth As Date) As cParticipant
        Dim p As New cParticipant With {.ID = Guid.NewGuid(), .BirthDtDate = birth}
        p.cParticipantTypeList.Add(New cParticipantType With {.ParticipantTypeCD = typeCd, .EffectiveDt = birth})
        Return p
    End Function

    <Fact>
    Public Sub AgesCountWholeWeeksAndMonthsWithShortMonthEnds()
        ' Birth falls on the 31st, so the month tests below have to handle months shorter than the
        ' birth day.
        Dim p As cParticipant = Participant("I", #1/31/2023#)
        ' AgeInWeeks counts whole weeks: 13 days after birth is still week 1, 14 days make week 2.
        Assert.Equal(1, p.AgeInWeeks(#2/13/2023#))
        Assert.Equal(2, p.AgeInWeeks(#2/14/2023#))
        ' Counted from a 31st, a month is reached on the 28th of a 28-day February, the last day
        ' of that month, but not on the 28th of a 29-day February, whose month end is the 29th.
        Assert.Equal(0, p.AgeInMonths(Nothing, #2/27/2023#))
        Assert.Equal(1, p.AgeInMonths(Nothing, #2/28/2023#))
        Assert.Equal(0, p.AgeInMonths(#1/31/2024#, #2/28/2024#))
        ' A new participant with nothing set gives 0 months rather than throwing.
        Assert.Equal(0, New cParticipant().AgeInMonths())
        ' 100 days since the last menstrual period give 14 whole weeks of gestation, as 14 × 7 =
        ' 98 and 15 × 7 = 105.
        p.cPregnancyList.Add(New cPregnancy With {.LMPDt = Date.Today.AddDays(-100)})
        Assert.Equal(14, p.WeeksGestation)
    End Sub

    <Fact>
    Public Sub DatedRecordsAreFoundInForceOnADayOrLatest()
        Dim p As cParticipant = Participant("I", #3/1/2024#)
        ' A later type that takes effect in 10 days is not yet in force, so the infant type still
        ' holds.
        p.cParticipantTypeList.Add(New cParticipantType With {.ParticipantTypeCD = "C", .EffectiveDt = Date.Today.AddDays(10)})
        Assert.True(p.IsInfant)
        p.cApplicationList.Add(New cApplication With {.ApplicationDt = New DateTimeOffset(#1/5/2024 3:00:00 PM#)})
        p.cApplicationList.Add(New cApplication With {.ApplicationDt = New DateTimeOffset(#6/1/2024 3:00:00 PM#)})
        ' GetApplication takes the latest application on or before the given day; the applications
        ' carry an afternoon time, yet the one made later on the asked day still counts, so only
        ' the date part is compared, while the day before returns the earlier application.
        Assert.Equal(#1/5/2024#, p.GetApplication(#5/31/2024#).ApplicationDt.Date)
        Assert.Equal(#6/1/2024#, p.GetApplication(#6/1/2024 8:00:00 AM#).ApplicationDt.Date)
        ' The pregnancies are added newest first, so the look-ups below cannot rest on list order.
        Dim older As New cPregnancy With {.RecordedDt = #1/1/2022#, .LMPDt = #6/1/2021#}
        Dim newer As New cPregnancy With {.RecordedDt = #1/5/2024#, .LMPDt = #10/1/2023#}
        p.cPregnancyList.Add(newer)
        p.cPregnancyList.Add(older)
        ' GetLatestPregnancy picks the latest record on or before the day: one day before the
        ' newer record date, only the older one qualifies.
        Assert.Same(older, p.GetLatestPregnancy(#1/4/2024#))
        ' GetLatestPregnancyAfterADate returns the latest pregnancy recorded after the day, and
        ' Nothing when none is.
        Assert.Same(newer, p.GetLatestPregnancyAfterADate(#1/1/2023#))
        Assert.Null(p.GetLatestPregnancyAfterADate(#1/6/2024#))
        ' GetPregnancyUsingLMP chooses by LMP date instead: a day before the newer LMP gives the
        ' older pregnancy, a day after it the newer one.
        Assert.Same(older, p.GetPregnancyUsingLMP(#9/30/2023#))
        Assert.Same(newer, p.GetPregnancyUsingLMP(#6/1/2024#))
        Assert.Same(newer, p.MostRecentPregnancy)
        ' The certification covers one year, and its end day still counts: the category shows on
        ' that day and is Nothing the day after.
        p.cCertificationList.Add(New cCertification With {.CertificationStartDt = #3/1/2024#, .CertificationEndDt = #2/28/2025#, .CertificationCategory = "Infant"})
        Assert.Equal("Infant", p.DisplayCertificationCategory(#2/28/2025#))
        Assert.Null(p.DisplayCertificationCategory(#3/1/2025#))
    End Sub

    <Fact>
    Public Sub InterviewsAreListedNewestFirstAndTheInfantLookupTakesTheDay()
        Dim p As cParticipant = Participant("C", #3/1/2024#)
        p.cInterviewInfantList.Add(New cInterviewInfant(False, p.ID) With {.RecordedDt = New DateTimeOffset(#5/1/2024#), .BFActionCd = "EXCL"})
        p.cInterviewChildList.Add(New cInterviewChild(False, p.ID) With {.RecordedDt = New DateTimeOffset(#3/1/2025 4:00:00 PM#), .BFActionCd = "TERM"})
        p.cInterviewPregnantList.Add(New cInterviewPregnant(False, p.ID) With {.RecordedDt = New DateTimeOffset(#1/1/2025#)})
        ' InterviewList merges the infant, child and pregnant lists and orders them by RecordedDt,
        ' newest first, which gives child, pregnant, infant.
        Assert.Equal({"C", "P", "I"}, p.InterviewList.Select(Function(i) i.Category))
        ' GetLatestInterviewForInfant compares whole days: the child interview recorded in the
        ' afternoon is found when asked for the morning of that same day, but not the day before.
        Assert.Equal("I", p.GetLatestInterviewForInfant(#2/28/2025#).Category)
        Assert.Equal("C", p.GetLatestInterviewForInfant(#3/1/2025 8:00:00 AM#).Category)
        ' BFDescription follows the newest interview, the child one with TERM.
        Assert.Equal("TERM", p.BFDescription)
        ' The code given to the constructor is trimmed of its blanks to form the category.
        Assert.Equal("B", New cInterviewPPBF(True, p.ID, " B ").Category)
    End Sub

    <Fact>
    Public Sub CurrentParticipantsLeaveOutTheOverAgeAndTheDeceased()
        ' Of the three members only the infant is current: the child at 60 months is left out, and
        ' so is the mother, terminated with reason DECD from today.
        Dim family As New cBenefitFamily()
        Dim child As cParticipant = Participant("C", Date.Today.AddMonths(-60))
        Dim infant As cParticipant = Participant("I", Date.Today.AddMonths(-2))
        Dim mom As cParticipant = Participant("B", #1/1/1990#)
        mom.cParticipantStatusList.Add(New cParticipantStatus With {.StatusCd = "T", .StatusReasonCd = "DECD", .EffectiveDt = Date.Today})
        family.AllParticipants.Add(child)
        family.AllParticipants.Add(infant)
        family.AllParticipants.Add(mom)
        Assert.Equal({infant}, family.CurrentParticipants)
    End Sub

    <Fact>
    Public Sub RecordsMadeOnTheScreenChangeTheStatusAndTypeInForce()
        Dim mom As cParticipant = Participant("B", #1/1/1990#)
        mom.cParticipantStatusList.Add(New cParticipantStatus With {.StatusCd = "A", .EffectiveDt = #1/1/2024#})
        Dim certification As New cCertification With {.ID = Guid.NewGuid(), .CertificationStartDt = #1/5/2024#}
        mom.cCertificationList.Add(certification)
        Assert.True(mom.IsActiveStatus)
        Dim staff As Guid = Guid.NewGuid()
        ' The termination takes effect in 5 days and is linked through Cert_ID to the
        ' certification in force.
        Dim termination As cCertificationTermination = mom.CreateTermination(mom, "NBF ", Date.Today.AddDays(5), staff)
        ' The terminating status goes in at index 0 and carries the termination's ID; since it
        ' only takes effect in 5 days, the active status stays in force.
        mom.CreateParticipantStatus(mom, "T", "NBF", termination.EffectiveDt, termination.ID, staff)
        Assert.Equal(certification.ID, termination.Cert_ID)
        Assert.Equal(termination.ID, mom.cParticipantStatusList(0).CertTerm_ID)
        Assert.True(mom.IsActiveStatus)
        ' A pending status effective now is in force at once.
        mom.CreateParticipantStatus(mom, "P", "NBF", Date.Now, staff)
        Assert.True(mom.IsPendingStatus)
        ' The new type code is stored with its trailing blanks, and the N type means she is no
        ' longer breastfeeding.
        mom.CreateParticipantType(mom, "N   ", staff)
        Assert.False(mom.IsBreastfeeding)
        Assert.Equal("N   ", mom.CurrentParticipantType.ParticipantTypeCD)
    End Sub

    <Fact>
    Public Sub ChangesAreStoredValuesThatDifferFromTheLoadedOnes()
        ' AcceptChanges on the family reaches every participant's lists, and the deleted list is
        ' emptied.
        Dim family As New cBenefitFamily()
        Dim p As cParticipant = Participant("I", #3/1/2024#)
        Dim loaded As New cInterviewInfant With {.BFActionCd = "TERM", .RecordedDt = New DateTimeOffset(#5/1/2024#)}
        p.cInterviewInfantList.Add(loaded)
        p.cInterviewInfantDeletedList.Add(New cInterviewInfant())
        family.AllParticipants.Add(p)
        family.AcceptChanges()
        Assert.Empty(p.cInterviewInfantDeletedList)
        ' None of these three assignments counts as a change, so isChanged stays False.
        loaded.XMLFileName = "Infant.xml"
        loaded.BioMotherCurrentBmi = "24.0"
        loaded.NutritionPracticesTextbox2 = String.Empty
        Assert.False(loaded.isChanged)
        loaded.BFActionCd = "EXCL"
        ' CheckIfChanged sees the new action while OriginalValues still holds the loaded TERM;
        ' only AcceptChanges makes EXCL the original.
        Assert.True(loaded.CheckIfChanged)
        Assert.Equal("TERM", loaded.OriginalValues("BFActionCd"))
        loaded.AcceptChanges()
        Assert.False(loaded.isChanged)
        Assert.Equal("EXCL", loaded.OriginalValues("BFActionCd"))

        ' A new record whose defaults have just been set counts as new but not changed; only a
        ' later edit, here moving RecordedDt back a day, marks it changed.
        Dim created As New cInterviewInfant(True, p.ID) With {.BFActionCd = "TERM"}
        created.SetDefaultValues()
        Assert.True(created.isNew)
        Assert.False(created.isChanged)
        created.RecordedDt = created.RecordedDt.AddDays(-1)
        Assert.True(created.isChanged)
    End Sub

    <Fact>
    Public Sub DefaultsOnEditFillOnlyEmptyValuesAndAreRecorded()
        ' An older record with NoHCPIn unset: SetDefaultValuesOnEdit sets it to False, records it
        ' once in DefaultValues and marks the record changed, keeping Nothing as the original
        ' value.
        Dim older As New cInterviewPPBF With {.RecordedDt = New DateTimeOffset(#5/1/2024#)}
        older.AcceptChanges()
        older.SetDefaultValuesOnEdit()
        Assert.False(older.NoHCPIn.Value)
        Assert.Equal(1, older.DefaultValues.Count)
        Assert.True(older.isChanged)
        Assert.Null(older.OriginalValues("NoHCPIn"))
        ' An answered value is left alone, so no default is recorded and the record stays
        ' unchanged.
        Dim answered As New cInterviewPPBF With {.RecordedDt = New DateTimeOffset(#5/1/2024#), .NoHCPIn = True}
        answered.SetDefaultValuesOnEdit()
        Assert.Equal(0, answered.DefaultValues.Count)
        Assert.False(answered.isChanged)
    End Sub

    <Fact>
    Public Sub BmiIsTextWithOneDecimalAndMonthEndIsTheLastDay()
        Dim infant As New cInterviewInfant()
        ' The expected texts fit 703 × 140 / 64² ≈ 24.03 and 703 × 200 / 70² ≈ 28.69 rounded to
        ' one decimal, formatted in the current culture; a zero first argument gives Nothing
        ' rather than a division by zero.
        Assert.Equal((24.0).ToString("0.0"), infant.CalculateBMI(64, 140))
        Assert.Equal((28.7).ToString("0.0"), infant.CalculateBMI(70, 200))
        Assert.Null(infant.CalculateBMI(0, 140))
        Dim certification As New cCertification()
        ' GetMonthLastDay returns the last day of the given day's month, the 29th in a leap
        ' February, and a month-end day as itself.
        Assert.Equal(#2/29/2024#, certification.GetMonthLastDay(#2/10/2024#))
        Assert.Equal(#12/31/2024#, certification.GetMonthLastDay(#12/31/2024#))
    End Sub

    <Fact>
    Public Sub BreastfeedingRecordIsSplitWhenItHoldsOtherFoodAndFormulaWeeks()
        Dim baby As cParticipant = Participant("I", #1/1/2024#)
        Dim infant As New cInterviewInfant(True, baby.ID) With {.RecordedDt = New DateTimeOffset(#4/1/2024#), .BFActionCd = "PART",
            .OtherFoodIntroducedWeekNr = 6, .OtherIntroducedRegWeekNr = 8, .FormulaIntroducedWeekNr = 10}
        ' The converted record keeps the interview's ID and needs its participant before ages and
        ' start dates can be derived from the birth date.
        Dim formula As cBreastfeeding = infant.ConvertToBreastfeeding
        formula.ParticipantRef = baby
        ' SplitRecordIfNeeded moves the other-food weeks into a new record with the same ID and
        ' leaves the formula weeks in the original; a second call finds nothing to split and
        ' returns Nothing.
        Dim otherFood As cBreastfeeding = formula.SplitRecordIfNeeded()
        formula.InitializeAgeAndStartDate()
        otherFood.InitializeAgeAndStartDate()
        Assert.Equal(infant.ID, formula.ID)
        Assert.Equal(infant.ID, otherFood.ID)
        Assert.Equal(New Integer?() {Nothing, Nothing, 10, Nothing}, New Integer?() {formula.OtherFoodIntroducedWeekNr, formula.OtherIntroducedRegWeekNr, formula.FormulaIntroducedWeekNr, formula.FormulaIntroducedRegWeekNr})
        Assert.Equal(New Integer?() {6, 8, Nothing, Nothing}, New Integer?() {otherFood.OtherFoodIntroducedWeekNr, otherFood.OtherIntroducedRegWeekNr, otherFood.FormulaIntroducedWeekNr, otherFood.FormulaIntroducedRegWeekNr})
        ' Birth to interview is 91 days, 13 weeks; StartDt is birth plus the record's week number
        ' in weeks, 10 weeks or 70 days for the formula record, and 6 weeks or 42 days for the
        ' other-food record.
        Assert.Equal(13, formula.AgeInWeeks.Value)
        Assert.Equal(#3/11/2024#, formula.StartDt.Value)
        Assert.Equal(#2/12/2024#, otherFood.StartDt.Value)
        ' The split-off record is new but not changed.
        Assert.True(otherFood.isNew AndAlso Not otherFood.isChanged)
        Assert.Null(formula.SplitRecordIfNeeded())
    End Sub

End Class
