Imports System.Web.Configuration
Imports System.Web.Security
Imports System.Web.UI
Public Class Site1
    Inherits System.Web.UI.MasterPage
    Public Utente As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


    End Sub

    ''' <summary>
    ''' Signing out clears the forms-authentication ticket, then the user is sent back to the login
    ''' page to enter credentials again.
    ''' </summary>
    Protected Sub btnLogout_Click(sender As Object, e As EventArgs) Handles btnLogout.Click
        FormsAuthentication.SignOut()
        Response.Redirect("WebForm1.aspx")
    End Sub
End Class
