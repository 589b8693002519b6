' Creates an event from the form fields by calling the sp_Eventi stored procedure and shows the
' outcome on the page. The click handler checks the event code, passes the values to SalvaEvento,
' and reads back a status string in which "1" means success and any longer text is a database
' error message. The shared connection field is opened only for the command and closed afterwards,
' also when the command fails.
Imports System.Data.SqlClient
Public Class WebForm6
    Inherits System.Web.UI.Page
    Private connessione As New SqlConnection(VG.StringaConnessione)
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Protected Sub btnCreaEvento_Click(sender As Object, e As EventArgs) Handles btnCreaEvento.Click
        If txtEvento.Text = "" Then
            lblErrori.Text = "Evento non può essere vuoto"
            Exit Sub
        End If
        Dim esito As String
        'Creazione dell'evento
        esito = SalvaEvento(1, txtEvento.Text, txtTitoloEvento.Text, txtDescrizione.Text, calData.SelectedDate, txtLuogo.Text, "")
        ' SalvaEvento returns "1" on success, whose length is 1, so only an error message longer
        ' than one character stops here and is shown in lblErrori.
        If esito.Length > 1 Then
            lblErrori.Text = esito
            Exit Sub
        End If
        'Evento creato correttamente
        pnlCatchCmapi.Visible = False
        lblErrori0.ForeColor = Drawing.Color.Green
        lblErrori0.Text = "Evento creato correttamente"
    End Sub

    Private Function SalvaEvento(ByVal CMD As Integer, ByVal Evento As String, ByVal Titolo As String,
                                 ByVal Descrizione As String, ByVal Data As Date, ByVal Luogo As String, ByVal Utente As String)
        Dim errori As String
        ' "1" is the success value, kept when the command runs without an exception.
        errori = "1"
        'Creazione del comando da passare alla Stored Procedure
        Dim comandoSQL As New SqlCommand
        comandoSQL.Connection = connessione
        comandoSQL.CommandType = CommandType.StoredProcedure
        comandoSQL.CommandText = "sp_Eventi"
        'Passaggio dei parametri
        comandoSQL.Parameters.AddWithValue("@CMD", CMD)
        comandoSQL.Parameters.AddWithValue("@Evento", Evento)
        comandoSQL.Parameters.AddWithValue("@Titolo", Titolo)
        comandoSQL.Parameters.AddWithValue("@Descrizione", Descrizione)
        comandoSQL.Parameters.AddWithValue("@Data", Data)
        comandoSQL.Parameters.AddWithValue("@Luogo", Luogo)

        'Esecuzione della Stored Procedure
        Try
            connessione.Open()
            comandoSQL.ExecuteNonQuery()
            connessione.Close()
        Catch ex As Exception
            errori = ex.Message
            ' The exception may come after Open, so the connection is closed here to keep the
            ' field usable for later calls.
            ChiudiConnessione()
        End Try
        Return errori
    End Function

    Private Sub ChiudiConnessione()
        If connessione.State <> ConnectionState.Closed Then
            connessione.Close()
        End If
    End Sub

    Protected Sub btnEventi_Click(sender As Object, e As EventArgs) Handles btnEventi.Click
        Response.Redirect("gestioneeventi.aspx")
    End Sub

    Protected Sub btnUtenti_Click(sender As Object, e As EventArgs) Handles btnUtenti.Click
        Response.Redirect("Utenti.aspx")

    End Sub
End Class
