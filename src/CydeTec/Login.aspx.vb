' Stand-in for the program's sign-in, which is not part of this code: it checks the user name and
' password against the credentials in web.config.
Imports System.Web.Security
Imports System.Web.UI.WebControls

Public Class CydeTec_Login
    Inherits System.Web.UI.Page

    Protected WithEvents Login1 As Login

    Protected Sub Login1_Authenticate(ByVal sender As Object, ByVal e As AuthenticateEventArgs) Handles Login1.Authenticate
        e.Authenticated = FormsAuthentication.Authenticate(Login1.UserName, Login1.Password)
    End Sub

End Class
