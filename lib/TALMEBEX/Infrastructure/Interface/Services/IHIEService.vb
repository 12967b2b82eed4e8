Namespace Infrastructure.Interface.Services

    ''' <summary>
    ''' The health information exchange (HIE) server, reached through the host.
    ''' </summary>
    Public Interface IHIEService
        ''' <summary>
        ''' The participant's HIE provider records as an XML document: a root element holding one
        ''' element per record, each record's fields as child elements.
        ''' </summary>
        Function GetParticipantHIEData(ByVal participantId As Guid) As String
    End Interface

End Namespace
