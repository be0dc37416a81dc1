' Stand-in for the site's sign-in, which is not part of this project: it signs in the login name
' typed into it with Forms authentication (no password) and goes on to step 2.
Imports System.Web.Security
Imports System.Web.UI.WebControls

Public Class mobile_cydetec_Login
    Inherits System.Web.UI.Page

    Protected txtLoginName As TextBox

    Protected Sub btnSignIn_Click(sender As Object, e As EventArgs)
        If txtLoginName.Text.Trim() <> String.Empty Then
            FormsAuthentication.SetAuthCookie(txtLoginName.Text.Trim(), False)
            Response.Redirect("~/step2.aspx")
        End If
    End Sub

End Class
