Namespace LAClinicCountiesController.Interface.BusinessEntities

    ''' <summary>
    ''' A local agency; BFPCIn tells whether it runs breastfeeding peer counseling.
    ''' </summary>
    Public Class cLocalAgency
        Public Property BFPCIn As Boolean?
    End Class

    ''' <summary>
    ''' A clinic of a local agency.
    ''' </summary>
    Public Class cClinicList
    End Class

End Namespace
