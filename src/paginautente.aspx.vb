Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Page with two grids of event participation. One grid shows the logged user's family members and
''' the other shows every user. Each grid covers a window of four upcoming events whose start is
''' kept in session as "i" or "iAltri". The navigation buttons change those session values and
''' redirect, so the page reloads with the new window.
''' </summary>
Public Class WebForm5
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Every method of the page instance shares this one connection. Query and Salvapartecipazioni
    ''' open and close it explicitly, while the data adapters open and close it themselves around
    ''' Fill when they find it closed.
    ''' </summary>
    Private connessione As New SqlConnection(StringaConnessione)


    ''' <summary>
    ''' Both loaders query only on a first load, not on postbacks, but "AggiornaUtente" is reset to
    ''' 0 on every request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Call DatiUtente()
        Call DatiAltriUtenti()
        Session("AggiornaUtente") = 0
    End Sub


    ''' <summary>
    ''' Builds the user grid in two steps. It first reads the names of up to four upcoming events,
    ''' then uses those names as column names of tblutentiEventi to select the matching
    ''' participation columns.
    ''' </summary>
    Protected Sub DatiUtente()
        'Riempimento della griglia Utente

        If Not IsPostBack Then
            Dim da As New SqlDataAdapter
            Dim ds As New DataSet
            Dim cmdSelect As New SqlCommand

            'Per cmdSelect, il tipo di comando è TESTO
            cmdSelect.CommandType = CommandType.Text

            cmdSelect.Connection = connessione
            'Leggo gli eventi di una pagina di 4 eventi a partire dall'indice i+1
            'i è messo in sessione
            cmdSelect.CommandText = "SELECT * FROM (" _
                    & "SELECT" _
                        & " ROW_NUMBER() OVER (ORDER BY evento ASC) AS rownumber," _
                        & " evento " _
                         & " FROM tblEventi" _
                        & " where " _
                     & " DataEvento >= getdate()" _
                    & ") AS foo" _
                    & " WHERE " _
                    & " rownumber >= @DaEvento and rownumber <= @aEvento"
            ' The window is 1-based over upcoming events ordered by evento. For example, with
            ' Session("i") = 2 the rows kept are 3 through 6.
            cmdSelect.Parameters.AddWithValue("@DaEvento", Session("i") + 1)
            cmdSelect.Parameters.AddWithValue("@aEvento", Session("i") + 4)
            da.SelectCommand = cmdSelect

            ds.Clear()
            da.Fill(ds, "tblEventi")

            'Preparo la stringa SqlQuery che legge tutti gli eventi di tblEventi senza distinzione nome tabella
            Try
                Dim SqlQuery As String = "SELECT Utente "
                'Aggiungo una riga dopo l’altra i colonnamenti di tutti gli eventi 
                Dim i = 0
                ' Each event name read in the first step becomes a bracketed column of the second
                ' query, and the row is picked by the counter i. Doubling "]" keeps the name
                ' inside one identifier, so event a]b becomes [a]]b].
                For Each lsItem As Object In ds.Tables("tblEventi").Rows
                    SqlQuery += ", [" & ds.Tables("tblEventi").Rows(i).Item(1).ToString.Replace("]", "]]") & "]"
                    i += 1
                Next
                ' Only rows whose Utente is a figlio of the session user "NomeUt" in tblfamiglie
                ' are returned, passed as @Padre.
                SqlQuery += " FROM tblutentiEventi  where utente in (select figlio from tblfamiglie WHERE padre  = @Padre)"
                Dim Da1 As New SqlDataAdapter
                Dim cmdSelect1 As New SqlCommand
                cmdSelect1.Connection = connessione
                cmdSelect1.CommandType = CommandType.Text
                cmdSelect1.CommandText = SqlQuery
                cmdSelect1.Parameters.AddWithValue("@Padre", Session("NomeUt"))
                Da1.SelectCommand = cmdSelect1
                'Leggo le partecipazioni agli eventi nel dataset ds mettendolo nella tabella tblUtente
                Da1.Fill(ds, "tblUtente")
            Catch ex As Exception
                ' On any failure here, for example an event with no column of the same name in
                ' tblutentiEventi, the message is shown and table "tblUtente" is never added. dt
                ' below is then Nothing and the grid binds to nothing.
                lblErrori.Text = Server.HtmlEncode(ex.Message)
            End Try
            'put into datagrid datatable of tblUtente
            Dim dt As New DataTable
            ' The table is kept in session because postbacks skip the query above. Editing and
            ' updating rebind from, or read, this stored copy.
            dt = ds.Tables("tblUtente")
            'dt contiene dati di tblUtente che sarà messa nella griglia
            Session("TabellaUtente") = dt

            BindUtente()

        End If
    End Sub

    ''' <summary>
    ''' Binds from the session table instead of requerying, so it also works on postbacks where
    ''' DatiUtente does nothing. Table column 0 is Utente and the remaining columns are event names.
    ''' </summary>
    Private Sub BindUtente()
        'bind datatable to the Grid
        grdUtente.DataSource = Session("TabellaUtente")
        grdUtente.DataBind()
    End Sub

    ''' <summary>
    ''' Same two-step read as DatiUtente, but with its own window start "iAltri" and no padre
    ''' filter.
    ''' </summary>
    Protected Sub DatiAltriUtenti()
        'Riempimento della griglia degli altri utenti

        If Not IsPostBack Then
            Dim da As New SqlDataAdapter
            Dim ds As New DataSet
            Dim cmdSelect As New SqlCommand

            'Per cmdSelect, il tipo di comando è TESTO
            cmdSelect.CommandType = CommandType.Text

            cmdSelect.Connection = connessione
            'Leggo gli eventi di una pagina di 4 eventi a partire dall'indice i+1
            'i è messo in sessione
            cmdSelect.CommandText = "SELECT * FROM (" _
                & "SELECT" _
                & " ROW_NUMBER() OVER (ORDER BY evento ASC) AS rownumber," _
                & " evento " _
                 & " FROM tblEventi" _
                & " where " _
                 & " DataEvento >= getdate()" _
                & ") AS foo" _
                & " WHERE " _
                & " rownumber >= @DaEvento and rownumber <= @aEvento"
            cmdSelect.Parameters.AddWithValue("@DaEvento", Session("iAltri") + 1)
            cmdSelect.Parameters.AddWithValue("@aEvento", Session("iAltri") + 4)
            da.SelectCommand = cmdSelect

            ds.Clear()
            da.Fill(ds, "tblEventi")

            'Preparo la stringa SqlQuery che legge gli eventi senza distinzione nome tabella
            Try
                Dim SqlQuery As String = "SELECT Utente "
                Dim i = 0
                For Each lsItem As Object In ds.Tables("tblEventi").Rows
                    SqlQuery += ",[" & ds.Tables("tblEventi").Rows(i).Item(1).ToString.Replace("]", "]]") & "]"
                    i += 1
                Next
                ' No WHERE clause here, so every row of tblutentiEventi is returned.
                SqlQuery += " FROM tblutentiEventi"
                Dim Da1 As New SqlDataAdapter
                Dim cmdSelect1 As New SqlCommand
                cmdSelect1.Connection = connessione
                cmdSelect1.CommandType = CommandType.Text
                cmdSelect1.CommandText = SqlQuery
                Da1.SelectCommand = cmdSelect1
                'Leggo le partecipazioni agli eventi nel dataset ds mettendolo nella tabella tblUe
                Da1.Fill(ds, "tblUe")
            Catch ex As Exception
                lblErrori.Text = Server.HtmlEncode(ex.Message)
            End Try

            'put into datagrid datatable of tblUe
            Dim dt As New DataTable
            ' DataSet looks up table names case-insensitively when only one table matches, so
            ' "tblUE" finds the table filled as "tblUe".
            dt = ds.Tables("tblUE")
            'dt contiene dati di tblUe che sarà messa nella griglia
            Session("TabellaAltriUtenti") = dt


            BindAltriUtenti()

        End If
    End Sub

    Private Sub BindAltriUtenti()
        'bind datatable to the Grid
        grdAltriUtenti.PageIndex = Session("paginaAltri") - 1
        grdAltriUtenti.DataSource = Session("TabellaAltriUtenti")
        grdAltriUtenti.DataBind()
    End Sub


    ''' <summary>
    ''' Header cells hold the column names, which are event names. Each is looked up in tblEventi to
    ''' show the name, title and date. Data-row cells reading SI are coloured green and NO red.
    ''' </summary>
    Private Sub grdUtente_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles grdUtente.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Or e.Row.RowType = DataControlRowType.Header Then
            'intestazione numero entabella gareTblEventi e opzionalmente il nome
            'Record numero n.1.Nomegara
            If e.Row.RowType = DataControlRowType.Header Then
                For i As Integer = 0 To e.Row.Cells.Count - 1
                    Dim Campo As String = e.Row.Cells(i).Text 'estraggo numero della gara
                    ' Query returns "1" when the lookup fails or finds nothing, so the Length > 1
                    ' tests below treat that as not found. A header such as Utente, which matches
                    ' no evento, keeps its plain text.
                    Dim strTitolo As String = Query("Select TitoloEvento from tblEventi where evento = '" & Campo.Replace("'", "''") & "'")
                    Dim strData As String = Query("Select DataEvento from tblEventi where evento = '" & Campo.Replace("'", "''") & "'")
                    Dim Data As Date
                    ' The date string is converted implicitly to Date using the current culture.
                    ' If no date is found, Data keeps the Date default value, which is what gets
                    ' displayed.
                    If strData.Length > 1 Then
                        Data = strData
                    End If

                    If strTitolo.Length > 1 Then
                        e.Row.Cells(i).Text = Server.HtmlEncode(Campo) & ".<br/> " & Server.HtmlEncode(strTitolo) & "<br/>" & Server.HtmlEncode(Data.ToShortDateString)
                    End If

                Next i
            End If
            'Colonne utenti partecipanti  SI NO Forse
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' In this grid, table column i is shown in cell i+1, as RowUpdating also assumes,
                ' so event cells start at index 2. Indexes past the row's last cell raise an
                ' exception that the empty Catch absorbs, so fewer event columns are tolerated.
                For i As Integer = 2 To 7
                    Try
                        With e.Row.Cells(i)
                            Dim Testo As String = .Text
                            If Testo = "SI" Then
                                .BackColor = Color.GreenYellow
                            End If
                            If Testo = "NO" Then
                                .BackColor = Color.OrangeRed
                            End If
                        End With
                    Catch ex As Exception
                        'colonna di editi
                    End Try
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same header and colouring logic as grdUtente_RowDataBound, applied to the grid of all users.
    ''' </summary>
    Private Sub grdAltriUtenti_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles grdAltriUtenti.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Or e.Row.RowType = DataControlRowType.Header Then
            'intestazione numero entabella gareTblEventi e opzionalmente il nome
            'Record numero n.1.Nomegara
            If e.Row.RowType = DataControlRowType.Header Then
                For i As Integer = 0 To e.Row.Cells.Count - 1
                    Dim Campo As String = e.Row.Cells(i).Text 'estraggo numero della gara
                    Dim strTitolo As String = Query("Select TitoloEvento from tblEventi where evento = '" & Campo.Replace("'", "''") & "'")
                    Dim strData As String = Query("Select DataEvento from tblEventi where evento = '" & Campo.Replace("'", "''") & "'")
                    Dim Data As Date
                    If strData.Length > 1 Then
                        Data = strData
                    End If
                    If strTitolo.Length > 1 Then
                        e.Row.Cells(i).Text = Server.HtmlEncode(Campo) & ".<br/> " & Server.HtmlEncode(strTitolo) & "<br/>" & Server.HtmlEncode(Data.ToShortDateString)
                    End If

                Next i
            End If
            'Colonne utenti partecipanti
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' Colouring here starts at cell 1. As above, indexes past the last cell are
                ' skipped through the empty Catch.
                For i As Integer = 1 To 7
                    Try
                        With e.Row.Cells(i)
                            Dim Testo As String = .Text
                            If Testo = "SI" Then
                                .BackColor = Color.GreenYellow
                            End If
                            If Testo = "NO" Then
                                .BackColor = Color.OrangeRed
                            End If
                        End With
                    Catch ex As Exception
                        'colonna di editi
                    End Try
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs a scalar query on the shared connection and returns the value as a string. A query with
    ''' no row yields Nothing, which VB string comparison treats as equal to "", so both that case
    ''' and any exception produce "1".
    ''' </summary>
    Protected Function Query(ByVal Stringa As String) As Object
        Dim risultato As String = ""
        Dim cmdSelect As New SqlCommand

        cmdSelect.Connection = connessione
        cmdSelect.CommandType = CommandType.Text

        cmdSelect.CommandText = Stringa
        'gestisce le eccezzioni
        Try
            'apre la connessione
            connessione.Open()
            'Execute
            risultato = cmdSelect.ExecuteScalar()
            'chiusura
            connessione.Close()
        Catch ex As Exception
            risultato = "1"
            ' The Close inside Try was skipped, so the connection is closed here. Otherwise the
            ' next Open on the shared connection would fail because it is still open.
            ChiudiConnessione()
        End Try
        If risultato = "" Then
            risultato = "1"
        End If
        Return risultato
    End Function


    ''' <summary>
    ''' Rebinding from the session table makes the chosen row render with TextBox controls for
    ''' editing.
    ''' </summary>
    Protected Sub TaskGridView_RowEditing(ByVal sender As Object, ByVal e As GridViewEditEventArgs) Handles grdUtente.RowEditing
        grdUtente.EditIndex = e.NewEditIndex
        'al prossimo site.master aggiorno i dati
        Session("AggiornaUtente") = 0
        'aggiusta i dati del dataGrid Cliente
        BindUtente()
    End Sub

    ''' <summary>
    ''' An EditIndex of -1 leaves edit mode; the grid is rebound from the session table.
    ''' </summary>
    Protected Sub TaskGridView_RowCancelingEdit() Handles grdUtente.RowCancelingEdit
        grdUtente.EditIndex = -1
        BindUtente()
    End Sub

    ''' <summary>
    ''' Works in two passes. The first validates every edited event cell and the second saves each
    ''' event column, so nothing is written if any value is rejected.
    ''' </summary>
    Protected Sub TaskGridView_RowUpdating(ByVal sender As Object, ByVal e As GridViewUpdateEventArgs) Handles grdUtente.RowUpdating

        Me.Validate()

        ' GridView row is still in edit mode. The new values are in the form fields.
        Dim dt As DataTable = Session("tabellaUtente")

        ' The GridViewRow, where the user clicked save
        Dim grdRow As GridViewRow = grdUtente.Rows(e.RowIndex)
        Dim i As Integer = 0
        For Each lsItem As Object In dt.Columns
            ' Column 0 of the table is Utente, so only event columns are checked.
            If i > 0 Then
                Try
                    ' Input is upper-cased, so "si" passes as "SI". Allowed values are SI, NO,
                    ' FORSE and empty. A cell that does not hold a TextBox throws and is skipped
                    ' by the Catch.
                    Dim Stato As String = CType(grdRow.Cells(i + 1).Controls(0), TextBox).Text.ToUpper
                    If Stato <> "SI" And Stato <> "NO" And Stato <> "FORSE" And Stato <> "" Then
                        lblErrori.Text = Stato & " Valore non ammesso" & Stato
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try
            End If
            i += 1
        Next

        i = 0
        For Each lsItem As Object In dt.Columns
            If i > 0 Then
                ' Each event column is saved separately, with Utente read from cell 1. The first
                ' failure stops the loop, so earlier columns stay saved and later ones are not
                ' written.
                Dim Risultato As String = Salvapartecipazioni(CType(grdRow.Cells(1).Controls(0), TextBox).Text, dt.Columns(i).ColumnName, CType(grdRow.Cells(i + 1).Controls(0), TextBox).Text.ToUpper)
                ' Salvapartecipazioni returns "1" on success and the exception message otherwise,
                ' so a length above 1 signals an error.
                If Risultato.Length > 1 Then
                    lblErrori.Text = Server.HtmlEncode(Risultato)
                    Exit Sub
                End If
            End If
            i += 1
        Next

        ' After leaving edit mode, the redirect starts a new non-postback request, in which both
        ' grids are read again from the database.
        grdUtente.EditIndex = -1 'ends grid in edit mode
        'ridisegna la griglia del'utente
        DatiUtente()
        'alla ripartenza si aggiornano i dati
        Response.Redirect("paginautente.aspx")
    End Sub

    ''' <summary>
    ''' Updates one event column for one user. The WHERE clause also requires that user to be a
    ''' figlio of the session "NomeUt", so a user outside that family matches no row and no error is
    ''' returned. On success it then runs sp_TotaliEventi on the same open connection.
    ''' </summary>
    Private Function Salvapartecipazioni(ByVal Utente As String, ByVal Colonna As String, ByVal Valore As String) As Object
        'funzione di aggiornamento dei dati da codice
        Dim Sql As String = "UPDATE tblUtentiEventi SET [" & Colonna.Replace("]", "]]") & "] = @Valore" & " WHERE Utente = @Utente" _
                & " AND Utente IN (select figlio from tblfamiglie WHERE padre = @Padre)"

        ' 1 is stored as the string "1" and is returned unchanged when both commands succeed.
        Dim Errore As String = 1
        Dim cmdSelect As New SqlCommand

        cmdSelect.Connection = connessione
        cmdSelect.CommandType = CommandType.Text

        cmdSelect.CommandText = Sql
        cmdSelect.Parameters.AddWithValue("@Valore", Valore)
        cmdSelect.Parameters.AddWithValue("@Utente", Utente)
        cmdSelect.Parameters.AddWithValue("@Padre", Session("NomeUt"))

        'gestisce le eccezzioni
        Try
            'apre la connessione
            connessione.Open()

            'Execute
            cmdSelect.ExecuteNonQuery()
            ' The parameters are cleared before the same command object is reused to call the
            ' stored procedure, which is called here without parameters.
            cmdSelect.Parameters.Clear()
            cmdSelect.CommandType = CommandType.StoredProcedure
            cmdSelect.CommandText = "sp_TotaliEventi"
            cmdSelect.ExecuteNonQuery()
            'chiusura
            connessione.Close()
        Catch ex As Exception
            Errore = ex.Message
            ChiudiConnessione()
        End Try

        Return Errore

    End Function

    ''' <summary>
    ''' Used after exceptions, so a failed call never leaves the shared connection open for the next
    ''' Open.
    ''' </summary>
    Private Sub ChiudiConnessione()
        If connessione.State <> ConnectionState.Closed Then
            connessione.Close()
        End If
    End Sub

    ''' <summary>
    ''' Redirecting produces a fresh, non-postback load, which requeries both grids.
    ''' </summary>
    Protected Sub btnAggiornaUt_Click(sender As Object, e As EventArgs) Handles btnAggiornaUt.Click
        Response.Redirect("PaginaUtente.aspx")
    End Sub

    Protected Sub grdUtente_SelectedIndexChanged(sender As Object, e As EventArgs) Handles grdUtente.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Moves the user window one event earlier, never below 0. DatiUtente runs here during a
    ''' postback, and the redirect then loads the page again with the new "i".
    ''' </summary>
    Protected Sub btnSinistra_Click(sender As Object, e As EventArgs) Handles btnSinistra.Click
        If Session("i") > 0 Then Session("i") -= 1
        Call DatiUtente()
        Response.Redirect("paginautente.aspx")
    End Sub

    ''' <summary>
    ''' No upper bound applies. Past the last upcoming event the window query returns no rows, and
    ''' the column query reduces to selecting only Utente.
    ''' </summary>
    Protected Sub btnDestra_Click(sender As Object, e As EventArgs) Handles btnDestra.Click
        Session("i") += 1
        Call DatiUtente()
        Response.Redirect("paginautente.aspx")

    End Sub

    ''' <summary>
    ''' Same as btnSinistra_Click, but for the window of the grid of all users, "iAltri".
    ''' </summary>
    Protected Sub btnSinistraAltri_Click(sender As Object, e As EventArgs) Handles btnSinistraAltri.Click
        If Session("iAltri") > 0 Then Session("iAltri") -= 1
        Call DatiAltriUtenti()
        Response.Redirect("paginautente.aspx")

    End Sub

    ''' <summary>
    ''' Same as btnDestra_Click, but for "iAltri".
    ''' </summary>
    Protected Sub btnDestraAltri_Click(sender As Object, e As EventArgs) Handles btnDestraAltri.Click
        Session("iAltri") += 1
        Call DatiAltriUtenti()
        Response.Redirect("paginautente.aspx")

    End Sub

    ''' <summary>
    ''' Advances the page of the grid of all users. BindAltriUtenti applies the value on the next
    ''' load.
    ''' </summary>
    Protected Sub btnUtentiPiu_Click(sender As Object, e As EventArgs) Handles btnUtentiPiu.Click
        Session("paginaAltri") += 1
        Response.Redirect("PaginaUtente.aspx")

    End Sub

    Protected Sub btnUtentiMeno_Click(sender As Object, e As EventArgs) Handles btnUtentiMeno.Click
        ' The page is kept at 1 or above, so the page index set in BindAltriUtenti does not go
        ' below 0.
        If Session("paginaAltri") > 1 Then Session("paginaAltri") -= 1
        Response.Redirect("PaginaUtente.aspx")

    End Sub
End Class
