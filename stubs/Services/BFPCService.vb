' Stand-in for the host's breastfeeding peer counselor service, which reads the counselors from
' the clinic database server (not to be had here): they are looked up by ID in
' data\counselors.xml.
Imports TALMEBEX.BFPCController.Interface.BusinessEntities
Imports TALMEBEX.BFPCController.Interface.Services

''' <summary>
''' The breastfeeding peer counselors, each a Counselor element (ID, FirstLastName).
''' </summary>
Public Class BFPCService
    Implements IBFPCService

    Private ReadOnly _counselors As XElement

    Public Sub New(ByVal counselorFile As String)
        Me._counselors = XElement.Load(counselorFile)
    End Sub

    ''' <summary>
    ''' The counselor with that ID; Nothing when there is none.
    ''' </summary>
    Public Function GetBFPC(ByVal bfpcId As Guid) As cBFPC Implements IBFPCService.GetBFPC
        Dim found As XElement = Me._counselors.<Counselor>.FirstOrDefault(Function(c As XElement) CType(c.Attribute("ID"), Guid) = bfpcId)
        If found Is Nothing Then Return Nothing
        Return New cBFPC With {.FirstLastName = found.@FirstLastName}
    End Function

End Class
