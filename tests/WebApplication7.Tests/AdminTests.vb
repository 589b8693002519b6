Imports Xunit

''' <summary>
''' End-to-end tests that drive the running site through Browser from an administrator session given
''' by Admin, checking label texts, grid cells and raw HTML. UtentiTests covers the user form and
''' family links, EventiTests covers the event creation form, and GestioneEventiTests covers the
''' management page's window arrows, cell editing, user paging and export. Duplicate tests insert
''' one user or code twice and expect MariaDB's duplicate-key text in the label.
''' </summary>
Public Class UtentiTests
    ''' <summary>
    ''' Rows give name, surname, password, confirmation and the expected lblErrori text: an empty
    ''' name, an empty password, then differing passwords.
    ''' </summary>
    <Theory>
    <InlineData("", "Rossi", "a", "a", "Nome o cognome errati")>
    <InlineData("Mario", "Rossi", "", "a", "Campi password errati")>
    <InlineData("Mario", "Rossi", "a", "b", "Le password non corrispondono")>
    Public Sub IlModuloUtenteControllaICampi(nome As String, cognome As String, password As String, conferma As String, errore As String)
        Dim b = Admin()
        b.Get("Utenti.aspx")
        b.Clicca("btnSalvaUtente", Browser.Campi("txtNome", nome, "txtCognome", cognome, "txtPassword", password, "txtPasswordC", conferma))
        Assert.Equal(errore, b.Testo("lblErrori"))
    End Sub

    <Fact>
    Public Sub UnUtenteSenzaNomeUtenteECognomeENomeEdEntraComeMembro()
        Dim b = Admin()
        Dim cognome = NuovoUtente()
        b.Get("Utenti.aspx")
        b.Clicca("btnSalvaUtente", Browser.Campi("txtNome", "Mario", "txtCognome", cognome, "txtPassword", "pw", "txtPasswordC", "pw"))
        Assert.EndsWith("/Utenti.aspx", b.Url)
        ' The login is the surname followed by the name, so surname S with name Mario gives
        ' SMario, which then logs in.
        Assert.Contains(cognome & "Mario", Utenti(b, "GridView3", 0))
        Dim membro As New Browser()
        membro.Accedi(cognome & "Mario", "pw")
        Assert.EndsWith("/PaginaUtente.aspx", membro.Url)
        ' The stored password must differ from the typed "pw", so it is not kept as plain text.
        Assert.NotEqual("pw", CStr(Db("SELECT Password FROM tblUtenti WHERE Utente = @valore", cognome & "Mario")))
    End Sub

    <Fact>
    Public Sub UnNomeUtenteGiaPresenteMostraLErroreDelDatabase()
        Dim b = Admin()
        CreaUtente(b, "admin", "pw")
        ' "admin" already exists, so the insert fails and its database message is shown in red.
        Assert.Contains("Duplicate entry 'admin'", b.Testo("lblErrori"))
        Assert.Contains("color:Red", b.Html)
    End Sub

    <Fact>
    Public Sub IlLegameDiFamigliaVieneControllatoESalvato()
        Dim b = Admin()
        Dim figlio = NuovoUtente()
        CreaUtente(b, figlio, "pw")
        ' An empty child is refused before saving, and the next click must add the pair admin,
        ' child to GridView2.
        b.Clicca("btnSalvaRelazione", Browser.Campi("txtPadre", "admin", "txtFiglio", ""))
        Assert.Equal("Campi errati", b.Testo("lblErrori0"))
        b.Clicca("btnSalvaRelazione", Browser.Campi("txtPadre", "admin", "txtFiglio", figlio))
        Assert.Contains({"admin", figlio}, b.Griglia("GridView2").Select(Function(r) r.ToArray()))
    End Sub
End Class

Public Class EventiTests
    <Fact>
    Public Sub UnCodiceVuotoNonCreaLEvento()
        Dim b = Admin()
        b.Get("CreaEvento.aspx")
        b.Clicca("btnCreaEvento", Browser.Campi("txtEvento", ""))
        Assert.Equal("Evento non può essere vuoto", b.Testo("lblErrori"))
        Assert.Equal("utf-8", b.Charset)
    End Sub

    <Fact>
    Public Sub UnEventoFuturoDiventaUnaColonnaDellaGestione()
        Dim b = Admin()
        Dim codice = NuovoCodice()
        Dim data = Date.Today.AddDays(7)
        CreaEvento(b, codice, "Assedio", data)
        Assert.Equal("Evento creato correttamente", b.Testo("lblErrori0"))
        Assert.Contains("color:Green", b.Html)
        ' On success the handler hides pnlCatchCmapi, so txtEvento is gone; after the duplicate
        ' failure below, it stays.
        Assert.DoesNotContain("txtEvento", b.Html)
        b.Get("gestioneeventi.aspx")
        ' A header cell holds the code, ".<br/> ", the title, "<br/>" and the date, which is read
        ' after the last ">" with the invariant culture.
        Dim intestazione = b.Griglia("grdUtentiEventi")(0).First(Function(c) c.StartsWith(codice & ".<br/> Assedio<br/>"))
        Assert.Equal(data, Date.Parse(intestazione.Substring(intestazione.LastIndexOf(">") + 1), Globalization.CultureInfo.InvariantCulture))
    End Sub

    <Fact>
    Public Sub UnCodiceGiaUsatoMostraLErrore()
        Dim b = Admin()
        Dim codice = NuovoCodice()
        CreaEvento(b, codice, "Primo", Date.Today.AddDays(3))
        CreaEvento(b, codice, "Secondo", Date.Today.AddDays(4))
        Assert.Contains("Duplicate entry '" & codice & "'", b.Testo("lblErrori"))
        Assert.Contains("txtEvento", b.Html)
    End Sub

    <Fact>
    Public Sub ITitoliNelleIntestazioniSonoTesto()
        Dim b = Admin()
        Dim codice = NuovoCodice()
        CreaEvento(b, codice, "Rocca & Borgo", Date.Today.AddDays(4))
        For Each pagina In {"gestioneeventi.aspx grdUtentiEventi", "PaginaUtente.aspx grdUtente", "PaginaUtente.aspx grdAltriUtenti", "Excel2.aspx grdExcel"}
            b.Get(pagina.Split(" "c)(0))
            ' "&" must appear as "&amp;" in all four grids, so titles are written as encoded text.
            Assert.Contains(b.Griglia(pagina.Split(" "c)(1))(0), Function(c) c.StartsWith(codice & ".<br/> Rocca &amp; Borgo<br/>"))
        Next
    End Sub
End Class

Public Class GestioneEventiTests
    <Fact>
    Public Sub LeFrecceSpostanoLaFinestraDiUnEvento()
        Dim b = Admin()
        For i = 1 To 5
            CreaEvento(b, NuovoCodice(), "Evento", Date.Today.AddDays(10))
        Next
        b.Get("gestioneeventi.aspx")
        Dim prima = Codici(b, "grdUtentiEventi")
        ' Five events share one date and four fit the window; one click right shifts it by one, so
        ' codes 2 to 4 lead, and a click left restores it.
        Assert.Equal(4, prima.Count)
        b.Clicca("btnDestra")
        Assert.Equal(prima.Skip(1), Codici(b, "grdUtentiEventi").Take(3))
        b.Clicca("btnSinistra")
        Assert.Equal(prima, Codici(b, "grdUtentiEventi"))
    End Sub

    <Fact>
    Public Sub UnaModificaSalvaSINoFORSEERifiutaIlResto()
        Dim b = Admin()
        Dim codice = NuovoCodice()
        CreaEvento(b, codice, "Torneo", Date.Today.AddDays(5))
        b.Get("gestioneeventi.aspx")
        Dim aggiorna = Modifica(b, "grdUtentiEventi", 0)
        Dim casella = b.Casella(codice)
        b.Post(Browser.Campi(casella, "boh"), destinatario:=aggiorna)
        ' "boh" is refused; "si" is then saved as SI on a GreenYellow cell, and column 4 of the
        ' event's grdEventi row reads 1.
        Assert.Equal("BOH Valore non ammessoBOH", b.Testo("lblErrori"))
        b.Post(Browser.Campi(casella, "si"), destinatario:=aggiorna)
        Assert.EndsWith("/gestioneeventi.aspx", b.Url)
        Dim riga = b.Griglia("grdUtentiEventi")(1)
        Assert.Equal("admin", riga(1))
        Assert.Equal("SI", riga(2))
        Assert.Contains("background-color:GreenYellow;"">SI<", b.Html)
        Dim evento = b.Griglia("grdEventi").First(Function(r) r(0) = codice)
        Assert.Equal("1", evento(4))
        ' A save whose totals fail shows the error and keeps the row in edit mode.
        ConEventoSenzaColonna(Date.Today.AddDays(-30), Sub(senza)
                                                           aggiorna = Modifica(b, "grdUtentiEventi", 0)
                                                           b.Post(Browser.Campi(b.Casella(codice), "no"), destinatario:=aggiorna)
                                                           Assert.Contains(senza, b.Testo("lblErrori"))
                                                           Assert.NotEmpty(b.Casella(codice))
                                                       End Sub)
    End Sub

    <Fact>
    Public Sub IPulsantiUtentiSfoglianoLePagineSenzaAndarePrimaDellaPrima()
        Dim b = Admin()
        AlmenoUndiciUtenti(b)
        b.Get("gestioneeventi.aspx")
        Dim prima = Utenti(b, "grdUtentiEventi", 1)
        ' Ten users fill page one and page two shares none of them; two clicks back must still
        ' show page one, not an earlier one.
        Assert.Equal(10, prima.Count)
        b.Clicca("btnUtentiPiu")
        Dim seconda = Utenti(b, "grdUtentiEventi", 1)
        Assert.NotEmpty(seconda)
        Assert.Empty(seconda.Intersect(prima))
        b.Clicca("btnUtentiMeno")
        b.Clicca("btnUtentiMeno")
        Assert.Equal(prima, Utenti(b, "grdUtentiEventi", 1))
    End Sub

    <Fact>
    Public Sub LEsportazioneEUnFileXlsConLaGriglia()
        Dim b = Admin()
        b.Clicca("btnExport")
        ' The export uses the Excel media type, but its body is an HTML table holding the admin
        ' row.
        Assert.Equal("application/vnd.ms-excel", b.ContentType)
        Assert.Contains("<table", b.Html)
        Assert.Contains(">admin</td>", b.Html)
    End Sub
End Class
