Imports System.Web.UI
Public Class WebForm2
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Routes by the admin flag stored at login: the value 1 goes to event management, and any
        ' other value, including a missing flag, goes to the user page.
        If Session("IsAdmin") = 1 Then
            btnEventi.Visible = True
            btnUtenti.Visible = True
            Response.Redirect("gestioneeventi.aspx")
        Else
            btnEventi.Visible = False
            btnUtenti.Visible = False
            Response.Redirect("PaginaUtente.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Each button handler only navigates, using a path relative to this page's folder.
    ''' </summary>
    Protected Sub btnUtenti_Click(sender As Object, e As EventArgs) Handles btnUtenti.Click
        Response.Redirect("utenti.aspx")
    End Sub
    Protected Sub btnEventi_Click(sender As Object, e As EventArgs) Handles btnEventi.Click
        Response.Redirect("GestioneEventi.aspx")
    End Sub

    Protected Sub btnCreaEvento_Click(sender As Object, e As EventArgs) Handles btnCreaEvento.Click
        Response.Redirect("CreaEvento.aspx")

    End Sub
End Class
