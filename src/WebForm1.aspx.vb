Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class WebForm1
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' One connection per page instance, shared by the queries in VerificaUtente, which opens and
    ''' closes it within each call.
    ''' </summary>
    Private connessione As New SqlConnection(StringaConnessione)
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Masks the password box and makes Enter submit the login button.
        txtPassword.TextMode = TextBoxMode.Password

        Form.DefaultButton = btnAccedi.UniqueID
    End Sub
    Protected Sub btnAccedi_Click(sender As Object, e As EventArgs) Handles btnAccedi.Click
        lblErrori.ForeColor = Color.Red
        ' Paging and column counters kept in session are reset to their start values on every
        ' login attempt, even a failed one.
        Session("i") = 0
        Session("Colonne") = 0
        Session("ColonneUtente") = 0
        Session("ColonneAltriUtenti") = 0
        Session("pagina") = 1
        Session("paginaAltri") = 1
        Session("iAltri") = 0
        Session("ColonneStorico") = 0
        Session("Istorico") = 0
        Session("PaginaStorico") = 1
        Session("RimuoviDate") = 0
        Session("ColonneExcel") = 0
        If txtPassword.Text = "" Or txtUtente.Text = "" Then
                lblErrori.Visible = True
                lblErrori.Text = "ERRORE INSERIMENTO CREDENZIALI"
                lblErrori.ForeColor = Color.Red

        Else
            Session("NomeUt") = txtUtente.Text
            lblIp.Text = Session("NomeUt")

            ' VerificaUtente returns its initial value "1" on success and a longer error text
            ' otherwise, so a length of 1 means the credentials matched; for example, "Password
            ' errata" has length 15.
            If VerificaUtente(txtPassword.Text).Length = 1 Then
                ' Issues a persistent authentication cookie under the entered name before moving
                ' on to the welcome page.
                FormsAuthentication.RedirectFromLoginPage(Session("NomeUt"), True)
                Response.Redirect("Benvenuto.aspx")
            Else
                lblErrori.Text = "Nome utente o pasword errati!"
            End If
        End If

    End Sub
    Private Function VerificaUtente(password As String)
        Dim comando As New SqlCommand
        comando.Connection = connessione
        comando.CommandType = CommandType.Text
        ' Assigning the integer 1 stores the string "1", the success marker that the caller tests
        ' by length.
        Dim errore As String = 1
        comando.CommandText = "SELECT COUNT(*) FROM tblUtenti WHERE Utente = @Utente"
        comando.Parameters.AddWithValue("@Utente", Session("NomeUt"))
        Try
            connessione.Open()
            ' Only an exact single match goes on; zero or duplicate user rows stop here with
            ' "Errore utente".
            If CInt(comando.ExecuteScalar) <> 1 Then
                errore = "Errore utente"
                connessione.Close()
                Return errore
            End If
            comando.CommandText = "SELECT Password FROM tblUtenti WHERE Utente = @Utente"

            Dim esito As String = comando.ExecuteScalar
            If Not VerificaPassword(password, esito) Then
                errore = "Password errata"
            Else
                comando.CommandText = "SELECT count(*) FROM tblUtenti WHERE Utente = @Utente and admin = 1"
                ' Because exactly one row matched, this count is 1 for an admin and 0 otherwise;
                ' WebForm2 routes on this value.
                Session("IsAdmin") = comando.ExecuteScalar()
            End If
            connessione.Close()
            Return errore
        Catch ex As Exception
            ' On any database error, its message is shown on the page and the connection is closed
            ' if still open.
            errore = "Errore accesso"
            lblErrori.Visible = True
            lblErrori.Text = ex.Message
            If Not connessione.State = ConnectionState.Closed Then
                connessione.Close()
            End If
        End Try
        Return errore
    End Function
End Class
