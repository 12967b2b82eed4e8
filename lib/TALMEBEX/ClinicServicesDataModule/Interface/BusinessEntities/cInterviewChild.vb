Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' Nutrition interview of a child (category "C").
    ''' </summary>
    Public Class cInterviewChild
        Inherits InfantChildEvaluation

#Region "Construction"

        Public Sub New()
            MyBase.New("C")
        End Sub

        Public Sub New(ByVal isNew As Boolean, ByVal participantId As Guid)
            MyBase.New(isNew, participantId, "C")
        End Sub

#End Region

#Region "Answers"

        ''' <summary>
        ''' Age at the record date, set before validation.
        ''' </summary>
        <XmlIgnore()>
        Public Property AgeInMonths As Short

        Public ReadOnly Property cChildInterviewRiskList As New ClientList(Of cChildInterviewRisk)
        <XmlIgnore()>
        Public ReadOnly Property cChildInterviewRiskDeletedList As New ClientList(Of cChildInterviewRisk)

#End Region

    End Class

End Namespace
