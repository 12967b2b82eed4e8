' Stand-in for the host's risk code service, which reads the participant risk codes from the
' clinic database server (not to be had here): they are looked up by code in data\risks.xml.
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports TALMEBEX.RiskController.Interface.BusinessEntities
Imports TALMEBEX.RiskController.Interface.Services

''' <summary>
''' The risk codes, each a Risk element (ID, Code, Name, Status) holding a Priority element
''' (ParticipantTypeCd, Status) for each participant type with its own status.
''' </summary>
Public Class RiskService
    Implements IRiskService

    Private ReadOnly _risks As XElement

    Public Sub New(ByVal riskFile As String)
        Me._risks = XElement.Load(riskFile)
    End Sub

    ''' <summary>
    ''' A new copy of the risk code with its priority rows; Nothing for an unknown code.
    ''' </summary>
    Public Function GetRisk(ByVal participantRiskCd As String) As cParticipantRiskCode Implements IRiskService.GetRisk
        Dim found As XElement = Me._risks.<Risk>.FirstOrDefault(Function(r As XElement) r.@Code.IsEqual(participantRiskCd))
        If found Is Nothing Then Return Nothing
        Dim risk As New cParticipantRiskCode With {
            .ID = CType(found.Attribute("ID"), Guid),
            .ParticipantRiskCd = found.@Code,
            .Name = found.@Name,
            .Status = found.@Status}
        For Each priority As XElement In found.<Priority>
            risk.cParticipantRiskCodePriorityList.Add(New cParticipantRiskCodePriority With {
                .ParticipantTypeCd = priority.@ParticipantTypeCd,
                .Status = priority.@Status})
        Next
        Return risk
    End Function

End Class
