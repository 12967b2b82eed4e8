Imports TALMEBEX.RiskController.Interface.BusinessEntities

Namespace RiskController.Interface.Services

    ''' <summary>
    ''' The participant risk codes, by code (e.g. "335"); Nothing for an unknown code.
    ''' </summary>
    Public Interface IRiskService
        Function GetRisk(ByVal participantRiskCd As String) As cParticipantRiskCode
    End Interface

End Namespace
