Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' Nutrition interview of a pregnant woman (category "P").
    ''' </summary>
    Public Class cInterviewPregnant
        Inherits InterviewEvaluation

#Region "Construction"

        Public Sub New()
            MyBase.New("P")
        End Sub

        Public Sub New(ByVal isNew As Boolean, ByVal participantId As Guid)
            MyBase.New(isNew, participantId, "P")
        End Sub

#End Region

#Region "Screen values"

        ''' <summary>
        ''' The question file the screen shows the record with.
        ''' </summary>
        Public ReadOnly Property XMLFileName As String = "Pregnancy.xml"

#End Region

#Region "Answers"

        Public Property PrenatalCareBeganIn As Boolean?
        Public Property CareAfter13WeekIn As Boolean?
        Public Property BabyNr As Integer?
        Public Property FirstPregnancyIn As Boolean?
        Public Property PreviousPregnancyNr As Integer?
        Public Property PreviousLiveBirthNr As Integer?
        Public Property Pregnancy20WeekNr As Integer?
        Public Property LastPregnancyEndDt As Date?

        ''' <summary>
        ''' Actual delivery date of the pregnancy before this one (last ADD).
        ''' </summary>
        Public Property LastADD As Date?
        Public Property BFPreviousIn As Boolean?
        Public Property BFMonthNr As Integer?
        Public Property BFTermReasonCd As String
        Public Property BFPreparationTextbox3 As String
        Public Property DrinksPerWeekBeforeNr As Integer?
        Public Property DrinksPerWeekNowNr As Integer?
        Public Property BFPCInterestIn As Boolean?

        ''' <summary>
        ''' PRAMS answers, asked while the PRAMS display parameter allows it.
        ''' </summary>
        Public Property PregnancyFeelingCd As String
        Public Property PregnancyPlannedCd As String
        Public Property VitaminBeforePregnantCd As String

        Public ReadOnly Property cPregnantInterviewRiskList As New ClientList(Of cPregnantInterviewRisk)
        <XmlIgnore()>
        Public ReadOnly Property cPregnantInterviewRiskDeletedList As New ClientList(Of cPregnantInterviewRisk)

#End Region

    End Class

End Namespace
