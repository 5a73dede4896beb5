' Stand-in for the program's own sign-in page: signs in the name typed, with no password,
' and returns to the ReturnUrl.
Public Class Obsalia_Login
    Inherits System.Web.UI.Page

    Protected Sub Obsalia_Login_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Request.HttpMethod = "POST" Then
            FormsAuthentication.RedirectFromLoginPage(Request.Form("UserName"), False)
        End If
    End Sub

End Class
