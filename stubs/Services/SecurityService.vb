' Stand-in for the host's security service, which reads the staff members' rights from the
' clinic database server (not to be had here): the signed-in member's rights per unit are read
' from data\staff.xml.
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.WICExtensions

''' <summary>
''' The rights of the signed-in staff member (the Staff element's SignedIn), each a Unit element
''' (Name, CanAdd, CanEdit, CanDelete) of the member's Member element (ID, Name).
''' </summary>
Public Class SecurityService
    Implements ISecurityService

    Private ReadOnly _staff As XElement

    Public Sub New(ByVal staffFile As String)
        Me._staff = XElement.Load(staffFile)
    End Sub

    ''' <summary>
    ''' The rights on the unit, the same for records of any date; Nothing for an unknown unit.
    ''' </summary>
    Public Function GetUnitAccess(ByVal unitName As String, ByVal dataDate As Date) As IUnitAccess Implements ISecurityService.GetUnitAccess
        Dim signedIn As Guid = CType(Me._staff.Attribute("SignedIn"), Guid)
        Dim found As XElement = Me._staff.<Member>.Where(Function(m As XElement) CType(m.Attribute("ID"), Guid) = signedIn).<Unit>.
            FirstOrDefault(Function(u As XElement) u.@Name.IsEqual(unitName))
        If found Is Nothing Then Return Nothing
        Return New UnitAccess(CBool(found.@CanAdd), CBool(found.@CanEdit), CBool(found.@CanDelete))
    End Function

End Class

''' <summary>
''' The rights on one unit.
''' </summary>
Public Class UnitAccess
    Implements IUnitAccess

    Public Sub New(ByVal canAdd As Boolean, ByVal canEdit As Boolean, ByVal canDelete As Boolean)
        Me.CanAdd = canAdd
        Me.CanEdit = canEdit
        Me.CanDelete = canDelete
    End Sub

    Public ReadOnly Property CanAdd As Boolean Implements IUnitAccess.CanAdd
    Public ReadOnly Property CanEdit As Boolean Implements IUnitAccess.CanEdit
    Public ReadOnly Property CanDelete As Boolean Implements IUnitAccess.CanDelete

End Class
