Namespace Infrastructure.Interface

    ''' <summary>
    ''' The rights the signed-in staff member holds on one security unit (a screen).
    ''' </summary>
    Public Interface IUnitAccess
        ReadOnly Property CanAdd As Boolean
        ReadOnly Property CanEdit As Boolean
        ReadOnly Property CanDelete As Boolean
    End Interface

End Namespace
