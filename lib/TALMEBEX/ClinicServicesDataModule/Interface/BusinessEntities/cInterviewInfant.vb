Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' Nutrition interview of an infant (category "I"). CategoryType is "B" while the infant is
    ''' breastfed and "N" when not.
    ''' </summary>
    Public Class cInterviewInfant
        Inherits InfantChildEvaluation

#Region "Construction"

        Public Sub New()
            MyBase.New("I")
        End Sub

        Public Sub New(ByVal isNew As Boolean, ByVal participantId As Guid)
            MyBase.New(isNew, participantId, "I")
        End Sub

#End Region

#Region "Answers"

        Public Property CategoryType As String
        Public Property MomOnWICIn As Boolean?
        Public Property MomEligibleWICIn As Boolean?
        Public Property MomPrePregWeightLBS As Decimal?
        Public Property NutritionPracticesTextbox2 As String
        Public Property NutritionPracticesTextbox3 As String
        Public Property OtherIntroducedWeekNrSup As Integer?
        Public Property OtherFormulaWeekNrSup As Integer?

        ''' <summary>
        ''' The mother's pre-pregnancy BMI, worked out each time the record is shown.
        ''' </summary>
        <XmlIgnore()>
        Public Property PrepregnancyBmi As String

        Public ReadOnly Property cInfantInterviewRiskList As New ClientList(Of cInfantInterviewRisk)
        <XmlIgnore()>
        Public ReadOnly Property cInfantInterviewRiskDeletedList As New ClientList(Of cInfantInterviewRisk)

#End Region

    End Class

End Namespace
