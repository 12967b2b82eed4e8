Namespace LoginController.Interface.Services

    ''' <summary>
    ''' The signed-in user.
    ''' </summary>
    Public Interface ILoginService

        ''' <summary>
        ''' The staff person ID of the signed-in user.
        ''' </summary>
        ReadOnly Property GetStfpID As Guid

    End Interface

End Namespace
