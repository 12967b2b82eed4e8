' Contract the interview form exposes to its presenter: binding data (optionally to a new record
' ID), setting focus and button state, switching to read-only, running close steps, and returning
' the current participant and interview ID.
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

Public Interface IInterviewView
    Sub BindData()
    Sub BindData(ByVal newid As System.Guid)
    Sub SetFocus()
    ReadOnly Property Participants() As Infrastructure.Interface.BusinessEntities.ClientList(Of cParticipant)
    Sub BindParticipantHeaderData()
    Sub EnableButtons()
    Sub EnableChangeInfoButton()
    Sub BindDtaPtext(ByVal value As String)
    Sub ChangeInfant()
    Sub SetValidate()
    Sub MakeControlsReadonly()
    Sub PrepareToClose()
    Sub ProcessPreClose()
    Function CurrentParticipantData() As cParticipant
    Function CurrentinterviewId() As System.Guid
End Interface
