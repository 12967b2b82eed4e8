' Stand-in for the host's local agency service, which reads the local agencies from the clinic
' database server (not to be had here): they are looked up by ID in data\agencies.xml.
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.Services

''' <summary>
''' The local agencies, each an Agency element (ID, Name, BFPCIn: whether it runs breastfeeding
''' peer counseling).
''' </summary>
Public Class LocalAgencyService
    Implements ILocalAgencyService

    Private ReadOnly _agencies As XElement

    Public Sub New(ByVal agencyFile As String)
        Me._agencies = XElement.Load(agencyFile)
    End Sub

    ''' <summary>
    ''' The agency with that ID; Nothing when there is none.
    ''' </summary>
    Public Function GetLocalAgency(ByVal localAgencyId As Guid) As cLocalAgency Implements ILocalAgencyService.GetLocalAgency
        Dim found As XElement = Me._agencies.<Agency>.FirstOrDefault(Function(a As XElement) CType(a.Attribute("ID"), Guid) = localAgencyId)
        If found Is Nothing Then Return Nothing
        Return New cLocalAgency With {.BFPCIn = CType(found.Attribute("BFPCIn"), Boolean?)}
    End Function

End Class
