' Contract for handling risk controls by participant type on the interview's evaluation panel.
' Implementations disable risk controls using a map from strings to lists of risk IDs, taking edit
' mode into account. They set default values when an interview is edited, and add or remove a risk
' when its toggle checkbox changes.
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

Namespace Handlers
Public Interface IHandleParticipantType

	Sub DisableRiskControl(ByVal interview As InterviewEvaluation, ByVal pnlMain As Infrastructure.Control.EvaluationPanel, ByVal risks As Dictionary(Of String, List(Of Guid)), ByVal inEditMode As Boolean)
	Sub SetDefaultValuesOnEdit(ByVal interview As InterviewEvaluation)
    ''' <summary>
    ''' interviewRisk is passed ByRef, so an implementation can replace the caller's reference, not
    ''' just change the object.
    ''' </summary>
    Sub AddRemoveRisk(ByVal riskSelected As Boolean, ByVal interview As InterviewEvaluation, _
                             ByVal riskId As Guid, ByRef interviewRisk As Object, ByVal cBox As Infrastructure.Control.ToggleCheckBox, _
                             ByVal participant As cParticipant, ByVal presenter As InterviewViewPresenter, ByVal pnlMain As Infrastructure.Control.EvaluationPanel)

End Interface
End Namespace
