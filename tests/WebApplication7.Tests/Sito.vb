Imports MySqlConnector

' What the tests do on the site again and again, as a user does it.
Public Module Sito
    Private ultimo As Long

    ' A new event code that sorts before every code made earlier, so that it stands in the first window of 4.
    Public Function NuovoCodice() As String
        Dim n = 99999999999L - CLng((DateTime.UtcNow - #1/1/2026#).TotalMilliseconds)
        If n >= ultimo AndAlso ultimo <> 0 Then n = ultimo - 1
        ultimo = n
        Return "E" & n.ToString("D11")
    End Function

    Public Function NuovoUtente() As String
        Return "t" & Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function

    Public Function Admin() As Browser
        Dim b As New Browser()
        b.Accedi("admin", "admin")
        Return b
    End Function

    Public Sub CreaUtente(b As Browser, utente As String, password As String)
        b.Get("Utenti.aspx")
        b.Clicca("btnSalvaUtente", Browser.Campi("txtUtente", utente, "txtNome", "Nome", "txtCognome", "Cognome", "txtPassword", password, "txtPasswordC", password))
    End Sub

    ' Enough users for a second page of 10 in the grids.
    Public Sub AlmenoUndiciUtenti(b As Browser)
        b.Get("Utenti.aspx")
        While b.Griglia("GridView3").Count <= 11
            CreaUtente(b, NuovoUtente(), "pw")
        End While
    End Sub

    Public Sub CreaEvento(b As Browser, codice As String, titolo As String, data As Date)
        b.Get("CreaEvento.aspx")
        Dim giorno = (data.Date - #1/1/2000#).Days.ToString()
        If Not b.Html.Contains("'" & giorno & "'") Then
            b.Post(destinatario:="calData", argomento:="V" & (New Date(data.Year, data.Month, 1) - #1/1/2000#).Days)
        End If
        b.Post(destinatario:="calData", argomento:=giorno)
        b.Clicca("btnCreaEvento", Browser.Campi("txtEvento", codice, "txtTitoloEvento", titolo, "txtLuogo", "Pavia"))
    End Sub

    ' Puts a grid's row into edit mode and returns the postback target of its Update link.
    Public Function Modifica(b As Browser, griglia As String, riga As Integer) As String
        b.Post(destinatario:=griglia, argomento:="Edit$" & riga)
        Return Text.RegularExpressions.Regex.Match(b.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">Update").Groups(1).Value
    End Function

    ' The event codes in a grid's header, in their order.
    Public Function Codici(b As Browser, griglia As String) As List(Of String)
        Return b.Griglia(griglia)(0).Where(Function(c) c.Contains(".<br/>")).Select(Function(c) c.Substring(0, c.IndexOf("."c))).ToList()
    End Function

    Public Function Utenti(b As Browser, griglia As String, colonna As Integer) As List(Of String)
        Return b.Griglia(griglia).Skip(1).Select(Function(r) r(colonna)).ToList()
    End Function

    ' Runs azione while tblEventi holds an event dated data that has no column in tblUtentiEventi, as when
    ' its code ends with a space, which MariaDB refuses in a column name: sp_Eventi stops after saving it.
    Public Sub ConEventoSenzaColonna(data As Date, azione As Action(Of String))
        Dim codice = NuovoCodice()
        CreaEvento(Admin(), codice & " ", "Senza colonna", data)
        Try
            azione(codice)
        Finally
            Db("DELETE FROM tblEventi WHERE evento = @valore", codice & " ")
        End Try
    End Sub

    ' Runs sql with @valore on the started site's MariaDB, .run/mysqld.sock, for what no page shows.
    Public Function Db(sql As String, valore As String) As Object
        Dim socket = IO.Path.GetFullPath(IO.Path.Combine(AppContext.BaseDirectory, "../../../../../.run/mysqld.sock"))
        Using connessione As New MySqlConnection("Server=" & socket & ";Protocol=Unix;User ID=root;Database=Rievocazioni")
            connessione.Open()
            Dim comando As New MySqlCommand(sql, connessione)
            comando.Parameters.AddWithValue("@valore", valore)
            Return comando.ExecuteScalar()
        End Using
    End Function
End Module
