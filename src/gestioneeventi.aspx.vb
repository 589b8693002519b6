Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class WebForm4
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' One connection is shared by every query helper on this page instance. Each helper opens it
    ''' just before its call and closes it right after, and ChiudiConnessione closes it after an
    ''' exception, so the next Open does not find it already open.
    ''' </summary>
    Private connessione As New SqlClient.SqlConnection(VG.StringaConnessione)

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' BindCampi returns at once on postback, so the grid is loaded from the database only on a
        ' plain GET. Handlers that change the data or the session counters redirect back here to
        ' trigger that reload.
        BindCampi()
    End Sub
    Protected Sub BindCampi()
        If IsPostBack Then
            Exit Sub
        End If
        Dim DaA As New SqlClient.SqlDataAdapter
        Dim ds As New DataSet
        Dim miocomando As SqlClient.SqlCommand
        miocomando = New SqlClient.SqlCommand
        miocomando.CommandType = CommandType.Text
        miocomando.Connection = connessione
        ' ROW_NUMBER numbers the events dated today or later by event number, and the outer filter
        ' keeps a window of at most four. With Session("i") = 2 the bounds are 3 and 6, so the
        ' third to sixth upcoming events are selected.
        miocomando.CommandText = "SELECT * FROM (SELECT ROW_NUMBER() OVER (ORDER BY evento ASC) AS rownumber, evento  FROM tblEventi where  DataEvento >= getdate()) " _
            & "AS foo WHERE  rownumber >= @DaEvento and rownumber <= @aEvento"
        miocomando.Parameters.AddWithValue("@DaEvento", Session("i") + 1)
        miocomando.Parameters.AddWithValue("@aEvento", Session("i") + 4)
        DaA.SelectCommand = miocomando
        ds.Clear()
        DaA.Fill(ds, "tblEventi")
        Try
            Dim testoQuery As String = "SELECT Utente "
            Dim indice As Integer = 0
            For Each riga As Object In ds.Tables("tblEventi").Rows
                ' Each event number in the window is used as a column name of tblutentiEventi,
                ' quoted by NomeColonna. Item(1) is used because Item(0) is rownumber. With events
                ' 12 and 15 the query becomes SELECT Utente ,[12],[15] FROM tblutentiEventi.
                testoQuery += "," + NomeColonna(ds.Tables("tblEventi").Rows(indice).Item(1).ToString)
                indice = indice + 1
            Next
            testoQuery += " FROM tblutentiEventi"
            'dentro aggiungo from
            Dim DaA2 As New SqlClient.SqlDataAdapter
            Dim miocomando2 As SqlClient.SqlCommand
            miocomando2 = New SqlClient.SqlCommand
            miocomando2.Connection = connessione
            miocomando2.CommandType = CommandType.Text
            miocomando2.CommandText = testoQuery
            DaA2.SelectCommand = miocomando2
            DaA2.Fill(ds, "tblUe")
        Catch ex As Exception
            ' When the second query fails, table tblUe is never added. The lookup below then finds
            ' no table, and the error text is shown encoded.
            lblErrori.Text = Server.HtmlEncode(ex.Message)

        End Try
        Dim tabella2 As New DataTable
        ' The name "tblUE" still finds "tblUe", because DataSet table-name lookup ignores case
        ' when only one table matches.
        tabella2 = ds.Tables("tblUE")
        ' The table is kept in session so that edit, cancel and update postbacks can rebind the
        ' grid, since BindCampi does no database work on postback.
        Session("tabella") = tabella2
        BindData()
    End Sub

    Protected Sub btnAggiornaUt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAggiornaUt.Click
        Response.Redirect("gestioneeventi.aspx")
    End Sub


    Private Sub BindData()
        ' Session("pagina") is a one-based page number and PageIndex is zero-based, so page 1 maps
        ' to index 0.
        grdUtentiEventi.PageIndex = Session("pagina") - 1
        grdUtentiEventi.DataSource = Session("tabella")
        grdUtentiEventi.DataBind()
    End Sub
    Private Sub grdUtentiEventi_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles grdUtentiEventi.RowDataBound

        ' se siamo in modalita edit 
        If (e.Row.RowState And DataControlRowState.Edit) = DataControlRowState.Edit Then

            ' Focus goes to the first control of cell 1 in the row being edited.
            e.Row.Cells(1).Controls(0).Focus()

        End If

        'titoli
        If e.Row.RowType = DataControlRowType.Header Then
            Dim numero_celle = e.Row.Cells.Count - 1
            For index = 0 To numero_celle
                ' ora frusto la intestazione se è un evento
                'nella prima casella ho il numero dell'evento
                Dim numeroEvento As String = e.Row.Cells(index).Text
                'recupero titolo e data dal DB
                Dim TitoloEvento As String = QueryEvento("Select TitoloEvento from tblEventi where evento = @evento", numeroEvento)
                Dim DataLetta As String = QueryEvento("Select DataEvento from tblEventi where evento = @evento", numeroEvento)
                Dim dataEvento As Date
                ' When no date is found, dataEvento keeps the default Date value, and that default
                ' is what gets printed.
                If DataLetta.Length > 1 Then
                    dataEvento = CDate(DataLetta)
                End If
                If TitoloEvento.Length > 1 Then
                    e.Row.Cells(index).Text = Server.HtmlEncode(numeroEvento) + ".<br/> " + Server.HtmlEncode(TitoloEvento) + "<br/>" + Server.HtmlEncode(dataEvento.ToShortDateString)
                End If
            Next

        End If

        Dim i As Integer
        i = 2
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' Cells 2 and later hold event values. An index past the row's last cell raises an
            ' exception that the empty Catch swallows, so rows with fewer event columns are
            ' coloured only up to their last cell.
            For i = 2 To 7
                Try

                    Dim cell As TableCell = e.Row.Cells(i)

                    Dim cellText As String = cell.Text
                    ' mi serve per colorare di verde lo sfondo se ha saldato
                    ' PER AVERE IL COLORE VERDE '
                    If cellText = "SI" Then
                        cell.BackColor = Color.GreenYellow
                    End If

                    'ROSSO PER I RINUNCIATARI'

                    If cellText = "NO" Then
                        cell.BackColor = Color.OrangeRed
                    End If


                Catch ex As Exception

                End Try
            Next
        End If


    End Sub
    ''' <summary>
    ''' Runs the given text as a scalar query. It returns "1" both on an exception and on an empty
    ''' result, so callers cannot tell "1" apart from a real value of "1".
    ''' </summary>
    Protected Function Query(ByVal Stringa As String)
        Dim risultato As String
        risultato = ""
        Dim cmd As SqlCommand
        cmd = New SqlClient.SqlCommand
        cmd.Connection = connessione
        cmd.CommandType = CommandType.Text
        cmd.CommandText = Stringa
        Try
            connessione.Open()
            risultato = cmd.ExecuteScalar()
            connessione.Close()
        Catch ex As Exception
            risultato = "1"
            ChiudiConnessione()
        End Try
        If risultato = "" Then risultato = "1"
        Return risultato
    End Function

    ''' <summary>
    ''' Uses the same "1" convention as Query. CStr turns a missing row (Nothing) into "", which
    ''' then becomes "1". A DBNull result makes CStr throw, which also leads to "1".
    ''' </summary>
    Private Function QueryEvento(ByVal Stringa As String, ByVal numeroEvento As String) As String
        Dim risultato As String = ""
        Dim cmd As New SqlClient.SqlCommand(Stringa, connessione)
        cmd.CommandType = CommandType.Text
        cmd.Parameters.AddWithValue("@evento", numeroEvento)
        Try
            connessione.Open()
            risultato = CStr(cmd.ExecuteScalar())
            connessione.Close()
        Catch ex As Exception
            risultato = "1"
            ChiudiConnessione()
        End Try
        If risultato = "" Then risultato = "1"
        Return risultato
    End Function

    ''' <summary>
    ''' Column names cannot be passed as parameters. QuoteIdentifier wraps the name in brackets and
    ''' doubles any closing bracket, so 12 becomes [12] and the value stays a single identifier.
    ''' </summary>
    Private Shared Function NomeColonna(ByVal nome As String) As String
        Using builder As New SqlCommandBuilder()
            Return builder.QuoteIdentifier(nome)
        End Using
    End Function

#Region "Modifica"

    ''' <summary>
    ''' The edit index.
    ''' </summary>
    ''' <param name="sender">
    ''' The sender.
    ''' </param>
    ''' <param name="e">
    ''' The e.
    ''' </param>
    Protected Sub TaskGridView_RowEditing(ByVal sender As Object, ByVal e As GridViewEditEventArgs) Handles grdUtentiEventi.RowEditing

        ' QUESTO RIPETE IL CLICK SU MODIFICA
        ' Set the edit index.
        grdUtentiEventi.EditIndex = e.NewEditIndex
        ' Bind data to the GridView control.
        BindData()
    End Sub
    Protected Sub TaskGridView_RowCancelingEdit() Handles grdUtentiEventi.RowCancelingEdit

        grdUtentiEventi.EditIndex = -1

        ' Rebind the data source to the GridView control.
        BindData()
    End Sub
    ''' <summary>
    ''' The update index.
    ''' </summary>
    ''' <param name="sender">
    ''' The sender.
    ''' </param>
    ''' <param name="e">
    ''' The e.
    ''' </param>
    Protected Sub TaskGridView_RowUpdating(ByVal sender As Object, ByVal e As GridViewUpdateEventArgs) Handles grdUtentiEventi.RowUpdating
        ' Page.Validate runs the page's validators. Its outcome is not checked below.
        Validate()
        ' Retrieve the table from the session object.
        Dim tabella = CType(Session("tabella"), DataTable)

        ' Validate the current values in the text boxes.
        ' tutto il record (tutte le colonne)
        Dim row = grdUtentiEventi.Rows(e.RowIndex)
        'colonne
        Dim colonna As Integer = 0
        Dim stato As String

        ' The first pass checks every event cell before any write, so one bad value leaves the
        ' whole row unchanged. Column 0 of the table is Utente and is skipped. Table column n sits
        ' in grid cell n+1, because grid cell 0 holds the command buttons.
        For Each col As Object In tabella.Columns
            If colonna > 0 Then
                'tento cast di cella e leggo valore
                Try
                    ' ToUpper makes the check ignore case, so "si" passes and is later saved as
                    ' "SI". A cell whose first control is not a TextBox throws, and the Catch
                    ' skips it.
                    stato = CType(row.Cells(colonna + 1).Controls(0), TextBox).Text.ToUpper
                    If stato = "SI" Then GoTo avanti
                    If stato = "NO" Then GoTo avanti
                    If stato = "FORSE" Then GoTo avanti
                    If stato = "" Then GoTo avanti

                    lblErrori.Text = stato + " Valore non ammesso" + stato
                    Exit Sub
avanti:
                Catch ex As Exception

                End Try
            End If

            colonna = colonna + 1
        Next col
        'scrivi
        colonna = 0
        Dim risultato As String
        For Each col As Object In tabella.Columns
            If colonna > 0 Then
                ' The second pass saves one event column per call, using the user name taken from
                ' grid cell 1. If a call fails, it stops there, and columns already saved stay
                ' saved.
                risultato = Salvapartecipazioni(CType(row.Cells(1).Controls(0), TextBox).Text, tabella.Columns(colonna).ColumnName, CType(row.Cells(colonna + 1).Controls(0), TextBox).Text.ToUpper)
                ' Salvapartecipazioni returns "1", of length 1, on success. On failure it returns
                ' the exception message, which is usually longer.
                If risultato.Length > 1 Then
                    lblErrori.Text = Server.HtmlEncode(risultato)
                    Exit Sub
                End If

            End If
            colonna = colonna + 1
        Next col
        ' Set the edit index to -1 to exit edit mode.
        grdUtentiEventi.EditIndex = -1

        ' Bind the data source to the GridView control.
        BindCampi()
        ' The BindCampi call above exits because this is a postback. The redirect issues a fresh
        ' GET, which rereads the updated table.
        Response.Redirect("gestioneeventi.aspx")
    End Sub


    Private Function Salvapartecipazioni(Utente As String, Colonna As String, Valore As String)
        Dim Risultato As String
        Dim StringaSql As String = "UPDATE tblUtentiEventi SET " + NomeColonna(Colonna) + " = @Valore WHERE Utente = @Utente"
        risultato = 1
        Dim cmd As SqlCommand
        cmd = New SqlClient.SqlCommand
        cmd.Connection = connessione
        cmd.CommandType = CommandType.Text
        cmd.CommandText = StringaSql
        cmd.Parameters.AddWithValue("@Valore", Valore)
        cmd.Parameters.AddWithValue("@Utente", Utente)
        Try
            connessione.Open()
            cmd.ExecuteNonQuery()
            'totale
            cmd.Parameters.Clear()
            ' The same command and open connection are reused for the stored procedure, after the
            ' update's parameters have been cleared. It runs once for every saved column.
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "sp_TotaliEventi"
            cmd.ExecuteNonQuery()

            connessione.Close()
        Catch ex As Exception

            ' Returning the message, which is longer than one character, tells RowUpdating to stop
            ' and display it.
            risultato = ex.Message
            ChiudiConnessione()
        End Try

        Return risultato
    End Function
#End Region

    ''' <summary>
    ''' The grid as currently bound is rendered as HTML and sent under an .xls name with an Excel
    ''' content type, so the browser hands it to the spreadsheet program.
    ''' </summary>
    Protected Sub ExportToExcel(ByVal sender As Object, ByVal e As EventArgs) Handles btnExport.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.xls")
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-excel"
        Using sw As New StringWriter()
            Dim hw As New HtmlTextWriter(sw)

            ' Colours are written inline on every header and data cell so the file keeps them
            ' without the page's stylesheet. Rows with an odd RowIndex get the alternating colour.
            grdUtentiEventi.HeaderRow.BackColor = Color.White
            For Each cell As TableCell In grdUtentiEventi.HeaderRow.Cells
                cell.BackColor = grdUtentiEventi.HeaderStyle.BackColor
            Next
            For Each row As GridViewRow In grdUtentiEventi.Rows
                row.BackColor = Color.White
                For Each cell As TableCell In row.Cells
                    If row.RowIndex Mod 2 = 1 Then
                        cell.BackColor = grdUtentiEventi.AlternatingRowStyle.BackColor
                    Else
                        cell.BackColor = grdUtentiEventi.RowStyle.BackColor
                    End If
                    cell.CssClass = "textmode"
                Next
            Next
            ' Rendering the grid outside its form only works because VerifyRenderingInServerForm
            ' is overridden below.
            grdUtentiEventi.RenderControl(hw)

            Dim style As String = "<style> .textmode { } </style>"
            Response.Write(style)
            Response.Output.Write(sw.ToString())
            Response.Flush()
            ' Response.End stops the page here, so the normal page markup is not added after the
            ' exported table.
            Response.[End]()
        End Using
    End Sub

    ''' <summary>
    ''' This override is left empty so the check that a control is inside a server form does not
    ''' throw during the export.
    ''' </summary>
    Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
    End Sub

    Protected Sub btnUtenti_Click(sender As Object, e As EventArgs) Handles btnUtenti.Click
        Response.Redirect("utenti.aspx")
    End Sub

    Protected Sub btnEventi_Click(sender As Object, e As EventArgs) Handles btnEventi.Click
        Response.Redirect("GestioneEventi.aspx")
    End Sub

    Protected Sub btnSinistra_Click(sender As Object, e As EventArgs) Handles btnSinistra.Click
        ' The window of events never moves before the first upcoming event.
        If Session("i") > 0 Then Session("i") -= 1
        ' This call returns at once on postback; the redirect is what reloads the columns for the
        ' new window.
        BindCampi()
        Response.Redirect("gestioneeventi.aspx")
    End Sub

    Protected Sub btnDestra_Click(sender As Object, e As EventArgs) Handles btnDestra.Click
        ' There is no upper bound here; moving past the last event gives fewer event columns, or
        ' none.
        Session("i") += 1
        BindCampi()
        Response.Redirect("gestioneeventi.aspx")
    End Sub

    Protected Sub btnUtentiPiu_Click(sender As Object, e As EventArgs) Handles btnUtentiPiu.Click
        Session("pagina") += 1
        Response.Redirect("gestioneeventi.aspx")

    End Sub

    Protected Sub btnUtentiMeno_Click(sender As Object, e As EventArgs) Handles btnUtentiMeno.Click


        ' The page number stays at 1 or above, so PageIndex never goes below 0.
        If Session("pagina") > 1 Then Session("pagina") -= 1
        Response.Redirect("gestioneeventi.aspx")
    End Sub

    Protected Sub btnCreaEvento_Click(sender As Object, e As EventArgs) Handles btnCreaEvento.Click
        Response.Redirect("CreaEvento.aspx")
    End Sub


    Private Sub ChiudiConnessione()
        ' Close is called only when the connection is not already closed. After a failed command
        ' this puts it back in a state where the next helper can Open it.
        If Not connessione.State = ConnectionState.Closed Then connessione.Close()
    End Sub

    Protected Sub btnExport0_Click(sender As Object, e As EventArgs) Handles btnExport0.Click
        Response.Redirect("Excel2.aspx")
    End Sub

    Protected Sub btnStorico_Click(sender As Object, e As EventArgs) Handles btnStorico.Click
        Response.Redirect("storicoeventi.aspx")
    End Sub
End Class
