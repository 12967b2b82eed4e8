Namespace Infrastructure.Interface.Services

    ''' <summary>
    ''' The signed-in staff member's rights per security unit; the host registers it.
    ''' </summary>
    Public Interface ISecurityService
        ''' <summary>
        ''' The rights on the unit for a record of the given date, or Nothing for an unknown unit.
        ''' </summary>
        Function GetUnitAccess(ByVal unitName As String, ByVal dataDate As Date) As IUnitAccess
    End Interface

End Namespace
