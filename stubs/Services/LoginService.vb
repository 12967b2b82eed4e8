' Stand-in for the host's sign-in, which is not rebuilt here: the signed-in staff member is the
' one that data\staff.xml names.
Imports TALMEBEX.LoginController.Interface.Services

''' <summary>
''' The signed-in staff member: the SignedIn attribute of the Staff element.
''' </summary>
Public Class LoginService
    Implements ILoginService

    Private ReadOnly _staff As XElement

    Public Sub New(ByVal staffFile As String)
        Me._staff = XElement.Load(staffFile)
    End Sub

    Public ReadOnly Property GetStfpID As Guid Implements ILoginService.GetStfpID
        Get
            Return CType(Me._staff.Attribute("SignedIn"), Guid)
        End Get
    End Property

End Class
