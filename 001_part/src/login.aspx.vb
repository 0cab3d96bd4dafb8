' Checks the login form against forms authentication credentials, then issues a non-persistent
' ticket and redirects back from the login page on success, while Page_Load puts the cursor in the
' username box.
Imports System.Web.UI.WebControls
Imports System.Web.Security

Partial Class login
    Inherits System.Web.UI.Page

    Protected Sub Login1_Authenticate(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.AuthenticateEventArgs) Handles Login1.Authenticate
        'check if username/pwd valid
        If FormsAuthentication.Authenticate(Login1.UserName, Login1.Password) Then
            e.Authenticated = True
            FormsAuthentication.RedirectFromLoginPage(Login1.UserName, False)
        Else
            e.Authenticated = False
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The box sits inside the Login control's template, so it must be found by ID.
        Dim txtUserName As TextBox = CType(Login1.FindControl("UserName"), TextBox)
        txtUserName.Focus()
    End Sub
End Class
