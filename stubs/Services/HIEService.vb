' Stand-in for the health information exchange (HIE) server, which cannot be had here: the
' participants' provider records are read from data\hie.xml.
Imports TALMEBEX.Infrastructure.Interface.Services

''' <summary>
''' The provider records, each a Provider element (attribute Part_ID: the participant) whose child
''' elements are its fields (ProviderName, Specialty, Phone, LastVisitDt).
''' </summary>
Public Class HIEService
    Implements IHIEService

    Private ReadOnly _records As XElement

    Public Sub New(ByVal hieFile As String)
        Me._records = XElement.Load(hieFile)
    End Sub

    ''' <summary>
    ''' The server's response: a root element holding the participant's provider records, each
    ''' with its fields as child elements (the root alone when there are none).
    ''' </summary>
    Public Function GetParticipantHIEData(ByVal participantId As Guid) As String Implements IHIEService.GetParticipantHIEData
        Dim response As New XElement(Me._records.Name)
        For Each record As XElement In Me._records.<Provider>
            If CType(record.Attribute("Part_ID"), Guid) = participantId Then response.Add(New XElement(record.Name, record.Elements()))
        Next
        Return response.ToString()
    End Function

End Class
