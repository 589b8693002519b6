Imports System.Web
Imports System.Web.Security
Imports System.Web.UI

Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

''' <summary>
''' Creates users, and links between two usernames, through the stored procedure sp_Utenti on the
''' shared connection field. Each save handler checks its text boxes, writes the first failing
''' message to its own error label and stops. Otherwise it calls SalvaUtente with a command code: 1
''' for a user, 3 for a link. SalvaUtente returns "1" or an exception message, and the handler tells
''' these apart by length. Navigation buttons redirect to Utenti.aspx or GestioneEventi.aspx.
''' </summary>
Public Class WebForm3
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' A new page instance is built for each request, so this connection lives for one postback;
    ''' SalvaUtente and ChiudiConnessione both use it.
    ''' </summary>
    Dim connessione As SqlConnection = New SqlConnection(VG.StringaConnessione)

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Protected Sub cbxAdmin_CheckedChanged(sender As Object, e As EventArgs) Handles cbxAdmin.CheckedChanged

    End Sub

    Protected Sub btnSalvaUtente_Click(sender As Object, e As EventArgs) Handles btnSalvaUtente.Click
        Dim res As String = ""
        Dim utente As String = ""
        ' The checks run in order, and only the first failure is reported, so the user fixes one
        ' problem per postback.
        If txtCognome.Text = "" Or txtNome.Text = "" Then
            lblErrori.Text = "Nome o cognome errati"
            Return
        End If
        If txtPassword.Text = "" Or txtPasswordC.Text = "" Then
            lblErrori.Text = "Campi password errati"
            Return
        End If
        If txtPassword.Text.Equals(txtPasswordC.Text) = False Then
            lblErrori.Text = "Le password non corrispondono"
            Return
        End If

        If txtUtente.Text = "" Then
            ' With no username given, it is surname then name with no separator, e.g. "Verdi" and
            ' "Anna" give "VerdiAnna".
            utente = txtCognome.Text + txtNome.Text
        Else
            utente = txtUtente.Text
        End If

        ' Empty last argument because a plain user has no @UtenteFiglio value.
        res = SalvaUtente(1, utente, txtCognome.Text, txtNome.Text, HashPassword(txtPassword.Text), cbxAdmin.Checked, "")
        ' Success returns "1" (length 1); any exception message longer than one character counts
        ' as an error.
        If res.Length > 1 Then
            lblErrori.Text = res
            lblErrori.ForeColor = Drawing.Color.Red
            Return
        Else
            Response.Redirect("Utenti.aspx")
            lblErrori.Text = "utente creato correttamente"
            lblErrori.ForeColor = Drawing.Color.Green
        End If
    End Sub

    ''' <summary>
    ''' Every call sends all seven parameters, so sp_Utenti always receives the same parameter set
    ''' whatever CMD is.
    ''' </summary>
    Private Function SalvaUtente(ByVal CMD As Integer, ByVal NomeUtente As String, ByVal cognome As String, ByVal nome As String, ByVal password As String, ByVal admin As Boolean, ByVal UtenteFiglio As String)
        ' The Integer 1 becomes the string "1", the success marker the callers test by length.
        Dim res As String = 1
        Dim Command As SqlCommand = New SqlCommand()
        Command.Connection = connessione
        Command.CommandType = CommandType.StoredProcedure
        Command.CommandText = "sp_Utenti"
        Command.Parameters.AddWithValue("@CMD", CMD)
        Command.Parameters.AddWithValue("@NomeUtente", NomeUtente)
        Command.Parameters.AddWithValue("@cognome", cognome)
        Command.Parameters.AddWithValue("@nome", nome)
        Command.Parameters.AddWithValue("@password", password)
        Command.Parameters.AddWithValue("@admin", admin)
        Command.Parameters.AddWithValue("@UtenteFiglio", UtenteFiglio)
        Try
            connessione.Open()
            Command.ExecuteNonQuery()
            connessione.Close()
        Catch ex As Exception
            res = ex.Message
            ' The exception may come after Open succeeded, so the connection is closed here too.
            ChiudiConnessione()
        End Try
        Return res
    End Function

    Private Sub ChiudiConnessione()
        ' The state check lets this run safely when Open itself failed.
        If connessione.State <> ConnectionState.Closed Then
            connessione.Close()
        End If
    End Sub

    Protected Sub btnAggiornaUt_Click(sender As Object, e As EventArgs) Handles btnAggiornaUt.Click
        Response.Redirect("Utenti.aspx")
    End Sub

    Protected Sub btnAnnullaC_Click(sender As Object, e As EventArgs) Handles btnAnnullaC.Click
        Response.Redirect("Utenti.aspx")
    End Sub

    Protected Sub btnAnnullaC0_Click(sender As Object, e As EventArgs) Handles btnAnnullaC0.Click
        Response.Redirect("Utenti.aspx")
    End Sub

    Protected Sub btnSalvaRelazione_Click(sender As Object, e As EventArgs) Handles btnSalvaRelazione.Click
        Dim res As String = ""
        If txtPadre.Text = "" Or txtFiglio.Text = "" Then
            lblErrori0.Text = "Campi errati"
            Return
        End If
        ' The first username goes in @NomeUtente and the second in @UtenteFiglio; the user fields
        ' are blank.
        res = SalvaUtente(3, txtPadre.Text, "", "", "", False, txtFiglio.Text)
        If res.Length > 1 Then
            lblErrori0.Text = res
            lblErrori0.ForeColor = Drawing.Color.Red
            Return
        Else
            Response.Redirect("Utenti.aspx")
            lblErrori0.Text = "utente creato correttamente"
            lblErrori0.ForeColor = Drawing.Color.Green
        End If
    End Sub

    ''' <summary>
    ''' Both event buttons lead to the same page.
    ''' </summary>
    Protected Sub btnEventi_Click(sender As Object, e As EventArgs) Handles btnEventi.Click
        Response.Redirect("GestioneEventi.aspx")
    End Sub

    Protected Sub btnEventi1_Click(sender As Object, e As EventArgs) Handles btnEventi1.Click
        Response.Redirect("GestioneEventi.aspx")
    End Sub
End Class
