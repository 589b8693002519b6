' Shows a grid of users against past events, where each event dated up to today becomes a column
' of tblutentiEventi. On the first request BindCampi reads the event codes, builds a column list
' from them, loads the resulting table and stores it in Session so that later requests bind from
' there. Header cells are then rewritten with each event's title and date, looked up one at a time
' through Query. The buttons change paging counters in Session and redirect, so the next request
' binds with the new values.
Imports System.Data.SqlClient
Public Class WebForm7
    Inherits System.Web.UI.Page
    Private connessione As New SqlConnection(VG.StringaConnessione)
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        BindCampi()
    End Sub

    Protected Sub BindCampi()

        ' Loading runs only on the first request; postbacks rely on the table kept in
        ' Session("tabella").
        If Not IsPostBack Then
            'Dichiarazione variabili
            Dim daStorico As New SqlDataAdapter
            Dim dsStorico As New DataSet
            Dim cmdStorico As New SqlCommand
            Dim dtTabella As DataTable

            'Preparazione del primo comando per prendere gli eventi
            cmdStorico.CommandType = CommandType.Text
            cmdStorico.Connection = connessione
            cmdStorico.CommandText =
                "SELECT * FROM (SELECT ROW_NUMBER() OVER (ORDER BY evento ASC) AS rownumber, evento " & _
                " FROM tblEventi where  DataEvento <= getdate()) AS foo"
            'Esecuzione del primo comando nel DataSet
            daStorico.SelectCommand = cmdStorico
            dsStorico.Clear()
            ' Fill opens and closes the connection itself when it is closed, so no explicit Open
            ' is needed here.
            daStorico.Fill(dsStorico, "tblEventi")

            Try
                'creo la query che conterrà la riga degli eventi, ad ogni evento aggiungo la stringa sfruttando
                'l'ordine ottenuto nella query precednete e implementando un contatore per poter utilizzare gli indici
                Dim testoQuery As String
                testoQuery = "SELECT Utente "
                Dim z As Integer
                z = 0
                ' Each event code becomes a bracketed column, with ] doubled so a code such as a]b
                ' yields [a]]b]; two events give SELECT Utente ,[e1],[e2] FROM tblutentiEventi.
                ' Item(1) is evento, since item 0 is rownumber.
                For Each r As Object In dsStorico.Tables("tblEventi").Rows
                    testoQuery = testoQuery & ",[" & dsStorico.Tables("tblEventi").Rows(z).Item(1).ToString.Replace("]", "]]") & "]"
                    z = z + 1
                Next
                testoQuery = testoQuery & " FROM tblutentiEventi"


                'Preparazione del secondo comando per prendere gli utenti-eventi
                Dim daUtentiEventi As New SqlDataAdapter
                Dim cmd As New SqlCommand
                cmd.Connection = connessione
                cmd.CommandType = CommandType.Text
                cmd.CommandText = testoQuery
                'refresh dei dati
                daUtentiEventi.SelectCommand = cmd
                daUtentiEventi.Fill(dsStorico, "tblUe")
            Catch ex As Exception
            End Try

            'Prendo la tabella presente nel DataSet e la salvo sulla sessione
            'per usarla nel pageLoad anche in fasi di postback
            dtTabella = New DataTable
            ' The name lookup finds the table filled above as "tblUe", because DataTableCollection
            ' falls back to a case-insensitive match.
            dtTabella = dsStorico.Tables("tblUE")
            Session("tabella") = dtTabella
            BindData()
        End If

    End Sub

    Private Sub BindData()
        ' Session keeps a 1-based page number while the grid index is 0-based, so paginaStorico 3
        ' shows PageIndex 2.
        grdUtentiEventi.PageIndex = Session("paginaStorico") - 1
        grdUtentiEventi.DataSource = Session("tabella")
        grdUtentiEventi.DataBind()
    End Sub

    Private Sub grdUtentiEventi_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdUtentiEventi.RowDataBound
        'Se sono in modalità modifica...
        If e.Row.RowState = DataControlRowState.Edit Then

            e.Row.Cells(1).Controls(0).Focus()

        End If

        'Dichiaro le 3 variabili utili
        Dim evento As String
        Dim titolo As String
        Dim data As String
        Dim dataObj As Date

        If e.Row.RowType = DataControlRowType.Header Then

            ' Header text is the column name; Query returns "1" when nothing is found, so the
            ' Utente column and unknown codes keep their text because the length test fails.
            For i As Integer = 0 To e.Row.Cells.Count - 1
                evento = e.Row.Cells(i).Text
                titolo = Query("Select TitoloEvento from tblEventi where evento = '" & evento.Replace("'", "''") & "'")
                data = Query("Select DataEvento from tblEventi where evento = '" & evento.Replace("'", "''") & "'")
                If data.Length > 1 Then
                    dataObj = CDate(data)
                End If

                If titolo.Length > 1 Then
                    ' Values are HTML-encoded because they are joined with <br/> markup into the
                    ' cell text.
                    e.Row.Cells(i).Text = Server.HtmlEncode(evento) & ".<br/> " & Server.HtmlEncode(titolo) & "<br/>" & Server.HtmlEncode(dataObj.ToShortDateString)
                End If

            Next

        End If
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row as a String, or "1" when the query fails or yields
    ''' an empty value, so callers test Length &gt; 1.
    ''' </summary>
    Protected Function Query(ByVal Stringa As String)
        Dim dati As String = ""

        'preparare il comando da passare al database
        Dim comandoSQL As New SqlCommand
        comandoSQL.Connection = connessione
        comandoSQL.CommandType = CommandType.Text
        comandoSQL.CommandText = Stringa
        'eseguo il comando
        Try
            connessione.Open()
            dati = comandoSQL.ExecuteScalar
            connessione.Close()
        Catch ex As Exception
            dati = "1"
            ChiudiConnessione()
        End Try
        'ritorno il valore trovato
        If dati = "" Then dati = "1"
        Return dati
    End Function

    Protected Sub btnEventi_Click(sender As Object, e As EventArgs) Handles btnEventi.Click
        Response.Redirect("gestioneeventi.aspx")
    End Sub

    Private Sub ChiudiConnessione()
        If connessione.State <> ConnectionState.Closed Then
            connessione.Close()
        End If
    End Sub

    Protected Sub btnSinistra_Click(sender As Object, e As EventArgs) Handles btnSinistra.Click
        Session("iStorico") -= 1
        BindCampi()
        Response.Redirect("StoricoEventi.aspx")
    End Sub

    Protected Sub btnDestra_Click(sender As Object, e As EventArgs) Handles btnDestra.Click
        Session("iStorico") += 1
        BindCampi()
        Response.Redirect("StoricoEventi.aspx")
    End Sub

    Protected Sub btnUtentiMeno_Click(sender As Object, e As EventArgs) Handles btnUtentiMeno.Click
        ' The floor of 1 keeps the grid index computed in BindData at 0 or above.
        If Session("paginaStorico") > 1 Then Session("paginaStorico") -= 1
        Response.Redirect("StoricoEventi.aspx")
    End Sub

    Protected Sub btnUtentiPiu_Click(sender As Object, e As EventArgs) Handles btnUtentiPiu.Click
        Session("paginaStorico") += 1
        Response.Redirect("StoricoEventi.aspx")
    End Sub
End Class
