Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' Nutrition interview of a postpartum woman: category "B" breastfeeding or "N" not
    ''' breastfeeding, the participant type it was made for.
    ''' </summary>
    Public Class cInterviewPPBF
        Inherits InterviewEvaluation

#Region "Construction"

        ''' <summary>
        ''' Category stays Nothing until it is set, so XMLFileName gives "BFInterview.xml" until
        ''' then.
        ''' </summary>
        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        Public Sub New(ByVal isNew As Boolean, ByVal participantId As Guid, ByVal type As String)
            ' A Nothing type becomes empty and padding is trimmed, so a code given as "N " still
            ' matches "N" in XMLFileName.
            MyBase.New(isNew, participantId, If(type, String.Empty).Trim())
        End Sub

#End Region

#Region "Screen values"

        ''' <summary>
        ''' The question file the screen shows the record with.
        ''' </summary>
        Public ReadOnly Property XMLFileName As String
            Get
                ' Only exactly "N" picks the non-breastfeeding file; "B", empty, Nothing or
                ' lower-case "n" all fall to the breastfeeding file.
                Return If(Me.Category = "N", "NonBFInterview.xml", "BFInterview.xml")
            End Get
        End Property

#End Region

#Region "Answers"

        Public Property FirstPregnancyIn As Boolean?
        Public Property PreviousPregnancyNr As Integer?
        Public Property PreviousLiveBirthNr As Integer?
        Public Property Pregnancy20WeekNr As Integer?
        Public Property ComplicationsIn As Boolean?
        Public Property DrinksPerWeekBeforeNr As Integer?
        Public Property DrinksPerWeekDuringNr As Integer?
        Public Property DrinkingNowIn As Boolean?
        Public Property DrinksPerWeekNowNr As Integer?
        Public Property DrinksPerDayNowNr As Integer?
        Public Property BingeDrinkingIn As Boolean?
        Public Property BFPCInterestIn As Boolean?

        ''' <summary>
        ''' The risks ticked on this interview, each tied back to it by Interview_ID.
        ''' </summary>
        Public ReadOnly Property cPPBFInterviewRiskList As New ClientList(Of cPPBFInterviewRisk)
        ''' <summary>
        ''' XmlIgnore keeps removed risks out of the stored XML, so this list lives only in memory.
        ''' </summary>
        <XmlIgnore()>
        Public ReadOnly Property cPPBFInterviewRiskDeletedList As New ClientList(Of cPPBFInterviewRisk)

#End Region

    End Class

End Namespace
