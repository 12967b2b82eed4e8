Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' What the infant and the child interviews share: the feeding answers that become
    ''' breastfeeding records, the parents' height and weight with their BMI, and the DTaP
    ''' immunizations.
    ''' </summary>
    Public MustInherit Class InfantChildEvaluation
        Inherits InterviewEvaluation

#Region "Construction"

        Protected Sub New(ByVal category As String)
            MyBase.New(category)
        End Sub

        Protected Sub New(ByVal isNew As Boolean, ByVal participantId As Guid, ByVal category As String)
            MyBase.New(isNew, participantId, category)
        End Sub

#End Region

#Region "Screen values"

        ''' <summary>
        ''' The question file the screen shows the record with.
        ''' </summary>
        <XmlIgnore()>
        Public Property XMLFileName As String

        ''' <summary>
        ''' Age at the record date, set before validation.
        ''' </summary>
        <XmlIgnore()>
        Public Property AgeInWeeks As Short

        ''' <summary>
        ''' Parents' BMI, worked out from the heights and weights each time the record is shown.
        ''' </summary>
        <XmlIgnore()>
        Public Property BioMotherCurrentBmi As String
        <XmlIgnore()>
        Public Property BioFatherCurrentBmi As String

#End Region

#Region "Answers"

        Public Property BreastFeedingPanelActive As Boolean
        Public Property FromBF As Boolean
        Public Property BFActionCd As String
        Public Property BFEverIn As Boolean?
        Public Property BFTermWeekNr As Integer?
        Public Property BFTermRsnCd As String
        Public Property BreastMilkOtherIn As Boolean?
        Public Property BreastMilkOtherCd As String
        Public Property BreastMilkOtherRareorReg As Boolean?
        Public Property OtherIntroducedWeekNr As Integer?
        Public Property OtherFoodIntroducedWeekNr As Integer?
        Public Property OtherIntroducedRegWeekNr As Integer?
        Public Property FormulaAmountCd As String
        Public Property FormulaAmountRareorReg As Boolean?
        Public Property FormulaIntroducedWeekNr As Integer?
        Public Property FormulaIntroducedRegWeekNr As Integer?
        Public Property MomHeightInches As Decimal?
        Public Property MomCurrentWeightLBS As Decimal?
        Public Property DadHeightInches As Decimal?
        Public Property DadWeightLBS As Decimal?
        Public Property ShotRecordDiscussIn As Boolean?
        Public Property ShotRecordViewIn As Boolean?
        Public Property DTapNrValue As Integer?

#End Region

#Region "Methods"

        ''' <summary>
        ''' Body mass index (703 x pounds / inches squared) as text with one decimal, e.g. "24.0";
        ''' Nothing without a height.
        ''' </summary>
        Public Function CalculateBMI(ByVal inches As Decimal, ByVal pounds As Decimal) As String
            If inches <= 0 Then Return Nothing
            Return Math.Round(703D * pounds / (inches * inches), 1, MidpointRounding.AwayFromZero).ToString("0.0")
        End Function

        ''' <summary>
        ''' A new breastfeeding record with this interview's ID, date and feeding answers.
        ''' </summary>
        Public ReadOnly Property ConvertToBreastfeeding As cBreastfeeding
            Get
                Return New cBreastfeeding(True) With {
                    .ID = Me.ID,
                    .RecordedDt = Me.RecordDtDate,
                    .BFActionCd = Me.BFActionCd,
                    .BFEverIn = Me.BFEverIn,
                    .BFTermWeekNr = Me.BFTermWeekNr,
                    .BFTermRsnCd = Me.BFTermRsnCd,
                    .BreastMilkOtherCd = Me.BreastMilkOtherCd,
                    .FormulaAmountCd = Me.FormulaAmountCd,
                    .OtherFoodIntroducedWeekNr = Me.OtherFoodIntroducedWeekNr,
                    .OtherIntroducedRegWeekNr = Me.OtherIntroducedRegWeekNr,
                    .FormulaIntroducedWeekNr = Me.FormulaIntroducedWeekNr,
                    .FormulaIntroducedRegWeekNr = Me.FormulaIntroducedRegWeekNr}
            End Get
        End Property

#End Region

    End Class

End Namespace
