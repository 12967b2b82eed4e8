Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' The breastfeeding record an infant or child interview gives (its ID is the interview's
    ''' ID): how the participant is fed and when other foods and formula came in (age in weeks).
    ''' </summary>
    Public Class cBreastfeeding
        Inherits cWICBusinessObject

#Region "Construction"

        Public Sub New()
        End Sub

        Public Sub New(ByVal isNew As Boolean)
            MyBase.New(isNew)
        End Sub

#End Region

#Region "Properties"

        Public Property RecordedDt As Date
        Public Property BFActionCd As String
        Public Property BFEverIn As Boolean?
        Public Property BFTermWeekNr As Integer?
        Public Property BFTermRsnCd As String
        Public Property BreastMilkOtherCd As String
        Public Property FormulaAmountCd As String
        Public Property OtherFoodIntroducedWeekNr As Integer?
        Public Property OtherIntroducedRegWeekNr As Integer?
        Public Property FormulaIntroducedWeekNr As Integer?
        Public Property FormulaIntroducedRegWeekNr As Integer?

        ''' <summary>
        ''' Age in weeks at RecordedDt, and the day the recorded practice started.
        ''' </summary>
        Public Property AgeInWeeks As Integer?
        Public Property StartDt As Date?

        ''' <summary>
        ''' The participant the record belongs to.
        ''' </summary>
        <XmlIgnore()>
        Public Property ParticipantRef As cParticipant

#End Region

#Region "Methods"

        ''' <summary>
        ''' A record that holds both other-food and formula introduction weeks is split in two:
        ''' this record keeps the formula weeks, the returned one (same ID) the other-food weeks.
        ''' Returns Nothing when one record is enough.
        ''' </summary>
        Public Function SplitRecordIfNeeded() As cBreastfeeding
            Dim hasOtherFood As Boolean = Me.OtherFoodIntroducedWeekNr.HasValue OrElse Me.OtherIntroducedRegWeekNr.HasValue
            Dim hasFormula As Boolean = Me.FormulaIntroducedWeekNr.HasValue OrElse Me.FormulaIntroducedRegWeekNr.HasValue
            If Not (hasOtherFood AndAlso hasFormula) Then Return Nothing
            Dim otherFood As cBreastfeeding = DirectCast(Me.CloneAsNew(), cBreastfeeding)
            otherFood.FormulaIntroducedWeekNr = Nothing
            otherFood.FormulaIntroducedRegWeekNr = Nothing
            Me.OtherFoodIntroducedWeekNr = Nothing
            Me.OtherIntroducedRegWeekNr = Nothing
            Return otherFood
        End Function

        ''' <summary>
        ''' Sets the age at RecordedDt from the participant's birth date, and the start date: the
        ''' birth date plus the record's first introduction week (other food, else formula), else
        ''' plus the week breastfeeding ended; RecordedDt when the record has no week or the
        ''' participant no birth date.
        ''' </summary>
        Public Sub InitializeAgeAndStartDate()
            Dim birth As Date? = If(Me.ParticipantRef Is Nothing, Nothing, Me.ParticipantRef.BirthDtDate)
            Dim week As Integer? = If(Me.OtherFoodIntroducedWeekNr, If(Me.OtherIntroducedRegWeekNr,
                If(Me.FormulaIntroducedWeekNr, If(Me.FormulaIntroducedRegWeekNr, Me.BFTermWeekNr))))
            Me.StartDt = Me.RecordedDt.Date
            Me.AgeInWeeks = Nothing
            If birth.HasValue Then
                Me.AgeInWeeks = Me.ParticipantRef.AgeInWeeks(Me.RecordedDt)
                If week.HasValue Then Me.StartDt = birth.Value.Date.AddDays(7 * week.Value)
            End If
        End Sub

#End Region

    End Class

End Namespace
