' Loads the user/event table on the first request and drops columns whose event in tblEventi is
' dated more than one day ago. It keeps the trimmed table in session so BindData can bind the grid
' from it. While binding, each header cell's event code is expanded to code, title and date, each
' fetched through Query, which runs a scalar lookup over the page's single shared connection. One
' button streams the rendered grid as an Excel download and the other goes to the events page.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Public Class WebForm8
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared by every Query call, and each call opens and closes it, so calls must not overlap.
    ''' </summary>
    Dim connessione As New SqlConnection(VG.StringaConnessione)
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        BindCampi()
    End Sub
    ''' <summary>
    ''' The database is read only on the first request; postbacks skip everything here.
    ''' </summary>
    Protected Sub BindCampi()
        Dim adapter As New SqlDataAdapter
        Dim dataSet As New DataSet
        Dim selectCommand As SqlCommand
        If Not IsPostBack Then
            selectCommand = New SqlCommand
            selectCommand.CommandType = CommandType.Text
            selectCommand.Connection = connessione
            selectCommand.CommandText = "select * from tblUtentiEventi order by utente"
            adapter.SelectCommand = selectCommand
            dataSet.Clear()
            adapter.Fill(dataSet, "tblUE")
            Dim tabellaExcel As New DataTable
            tabellaExcel = dataSet.Tables("tblUE")
            ' The column count is stored once per session, when the value is still 0 or unset.
            If Session("ColonneExcel") = 0 Then
                Session("ColonneExcel") = tabellaExcel.Columns.Count
            End If
            Dim checkData As String = ""
            Dim data As Date
            ' Runs from the last column down so that removing a column does not shift the indexes
            ' still to be visited.
            For i As Integer = tabellaExcel.Columns.Count To 1 Step -1
                Try
                    ' Query returns "1" for a missing or failed lookup; if a result cannot become
                    ' a Date, the Catch sets the marker and the column is kept.
                    data = Query("Select DataEvento from tblEventi where evento = '" & tabellaExcel.Columns(i - 1).ColumnName.Replace("'", "''") & "'")
                    checkData = ""
                Catch ex As Exception
                    checkData = "pippo"
                End Try
                If checkData <> "pippo" Then
                    ' Counts whole days from the event date to now: an event three days ago gives
                    ' 3 and its column is removed, while one from yesterday gives 1 and stays.
                    If DateDiff(DateInterval.Day, data, Date.Now) > 1 Then
                        tabellaExcel.Columns.Remove(tabellaExcel.Columns(i - 1).ColumnName)
                    End If
                End If
            Next
            ' Stored so BindData and the export use the trimmed table without querying again.
            Session("tabellaExcel") = tabellaExcel
            BindData()
        End If
    End Sub
    Private Sub BindData()
        grdExcel.DataSource = Session("tabellaExcel")
        grdExcel.DataBind()
    End Sub

    '' Change the header row's text
    Private Sub grdExcel_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdExcel.RowDataBound
        ' Only header rows are changed; data rows pass the outer test but nothing is done with
        ' them.
        If (e.Row.RowType = DataControlRowType.DataRow) Or e.Row.RowType = DataControlRowType.Header Then
            Dim evento As String = ""
            Dim titolo As String = ""
            Dim dataEvento As String
            Dim data As Date
            If e.Row.RowType = DataControlRowType.Header Then
                For celle As Integer = 0 To e.Row.Cells.Count - 1
                    evento = e.Row.Cells(celle).Text
                    titolo = Query("Select TitoloEvento from tblEventi where evento = '" & evento.Replace("'", "''") & "'")
                    dataEvento = Query("Select DataEvento from tblEventi where evento = '" & evento.Replace("'", "''") & "'")
                    ' A length of 1 is Query's "1" fallback, so the date is parsed only for a real
                    ' value; the title check likewise leaves cells of unknown events as they are.
                    If dataEvento.Length > 1 Then
                        data = CDate(dataEvento)
                    End If
                    If titolo.Length > 1 Then
                        e.Row.Cells(celle).Text = Server.HtmlEncode(evento) & ".<br/> " & Server.HtmlEncode(titolo) & "<br/>" & Server.HtmlEncode(data.ToShortDateString)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row as a string, or "1" when the query fails or yields
    ''' nothing, since a Nothing result becomes an empty string; callers test for that "1".
    ''' </summary>
    Protected Function Query(ByVal Stringa As String)
        Dim SelectCommand As New SqlCommand
        Dim result As String = ""
        SelectCommand.Connection = connessione
        SelectCommand.CommandType = CommandType.Text
        SelectCommand.CommandText = Stringa
        Try
            connessione.Open()
            result = CStr(SelectCommand.ExecuteScalar)
            connessione.Close()
        Catch ex As Exception
            result = "1"
            ' Closes the connection after a failure so the next call can open it again.
            If connessione.State <> ConnectionState.Closed Then connessione.Close()
        End Try
        If result = "" Then
            result = "1"
        End If
        Return result
    End Function

    Protected Sub ExportToExcel()
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.xls")
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-excel"
        Using sw As New IO.StringWriter()
            Dim hw As New HtmlTextWriter(sw)

            ' Copies the grid's styles onto each cell so the colours carry into the HTML that
            ' Excel opens.
            For Each cell As TableCell In grdExcel.HeaderRow.Cells
                cell.BackColor = grdExcel.HeaderStyle.BackColor
            Next
            For Each row As GridViewRow In grdExcel.Rows
                row.BackColor = System.Drawing.Color.White
                For Each cell As TableCell In row.Cells
                    If row.RowIndex Mod 2 = 1 Then
                        cell.BackColor = grdExcel.AlternatingRowStyle.BackColor
                    Else
                        cell.BackColor = grdExcel.RowStyle.BackColor
                    End If
                    cell.CssClass = "textmode"
                Next
            Next

            ' Renders outside a server form; the empty VerifyRenderingInServerForm override keeps
            ' the page from rejecting this.
            grdExcel.RenderControl(hw)

            'style to format numbers to string
            Dim style As String = "<style> .textmode { } </style>"
            Response.Write(style)
            Response.Output.Write(sw.ToString())
            Response.Flush()
            ' Ends the response so the page's normal output is not appended to the file.
            Response.End()
        End Using
    End Sub


    Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
    End Sub

    Protected Sub btnEventi_Click(sender As Object, e As EventArgs) Handles btnEventi.Click
        Response.Redirect("GestioneEventi.aspx")
    End Sub

    Protected Sub btnEventi0_Click(sender As Object, e As EventArgs) Handles btnEventi0.Click
        ExportToExcel()
    End Sub
End Class
