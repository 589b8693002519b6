Imports Xunit

''' <summary>
''' Each test here works on a fresh three-user family, because xUnit builds a new class instance per
''' test and so calls NuovoUtente again for padre, figlio and altro.
''' </summary>
Public Class PaginaUtenteTests
    Private ReadOnly padre As String = NuovoUtente()
    Private ReadOnly figlio As String = NuovoUtente()
    Private ReadOnly altro As String = NuovoUtente()

    ''' <summary>
    ''' Admin creates all three users with password "pw" but links only padre and figlio. The
    ''' returned browser is logged in as padre, which leaves altro as the outsider.
    ''' </summary>
    Private Function Famiglia() As Browser
        Dim a = Admin()
        For Each u In {padre, figlio, altro}
            CreaUtente(a, u, "pw")
        Next
        a.Clicca("btnSalvaRelazione", Browser.Campi("txtPadre", padre, "txtFiglio", figlio))
        Dim b As New Browser()
        b.Accedi(padre, "pw")
        Return b
    End Function

    <Fact>
    Public Sub IlMembroVedeSoloLeRigheDellaSuaFamiglia()
        Dim b = Famiglia()
        Assert.EndsWith("/PaginaUtente.aspx", b.Url)
        ' Column 1 of the data rows must hold exactly figlio and padre in name order, so altro and
        ' every other user stay out of grdUtente.
        Assert.Equal({figlio, padre}.OrderBy(Function(u) u), Utenti(b, "grdUtente", 1))
        ' Each grid whose window holds an event with no column shows the error.
        ConEventoSenzaColonna(Date.Today.AddDays(8), Sub(senza)
                                                         ' The callback gets the code without its trailing
                                                         ' space, so Contains finds it inside the error text
                                                         ' either way.
                                                         b.Clicca("btnDestraAltri")
                                                         Assert.Contains(senza, b.Testo("lblErrori"))
                                                         Assert.NotEmpty(Utenti(b, "grdAltriUtenti", 0))
                                                         b.Clicca("btnDestra")
                                                         b.Clicca("btnSinistraAltri")
                                                         Assert.Contains(senza, b.Testo("lblErrori"))
                                                         Assert.NotEmpty(Utenti(b, "grdUtente", 1))
                                                     End Sub)
    End Sub

    <Fact>
    Public Sub LaModificaSalvaPerLaFamigliaERifiutaIlResto()
        Dim codice = NuovoCodice()
        CreaEvento(Admin(), codice, "Palio", Date.Today.AddDays(6))
        Dim b = Famiglia()
        ' The index counts data rows from 0, which is the numbering Edit$ uses in Modifica.
        ' Griglia also returns the header row, hence riga + 1 below.
        Dim riga = Utenti(b, "grdUtente", 1).IndexOf(figlio)
        Dim bersaglio = Modifica(b, "grdUtente", riga)
        b.Post(Browser.Campi(b.Casella(codice), "x"), destinatario:=bersaglio)
        ' A refused value is echoed upper-cased inside an exact message, so this string must
        ' follow the page's wording.
        Assert.Equal("X Valore non ammessoX", b.Testo("lblErrori"))
        b.Post(Browser.Campi(b.Casella(codice), "forse"), destinatario:=bersaglio) ' the row is still being edited
        ' Famiglia makes no events and the new code sorts first, so column 2 is this event. The
        ' saved value comes back upper-cased.
        Assert.Equal("FORSE", b.Griglia("grdUtente")(riga + 1)(2))
        ' Only the family's rows are saved, whatever user name the row is given.
        bersaglio = Modifica(b, "grdUtente", riga)
        b.Post(Browser.Campi(b.Casella("Utente"), altro, b.Casella(codice), "no"), destinatario:=bersaglio)
        Dim riepilogo = Admin()
        riepilogo.Get("Excel2.aspx")
        ' The summary's header cell starts with the code and a dot, as Codici expects, and that
        ' locates the event's column.
        Dim colonna = riepilogo.Griglia("grdExcel")(0).FindIndex(Function(c) c.StartsWith(codice & "."))
        ' "&nbsp;" is an empty cell, so naming altro in the Utente box wrote nothing to altro's
        ' row.
        Assert.Equal("&nbsp;", riepilogo.Griglia("grdExcel").First(Function(r) r(0) = altro)(colonna))
        ' A save whose totals fail shows the error and keeps the row in edit mode.
        ConEventoSenzaColonna(Date.Today.AddDays(-30), Sub(senza)
                                                           ' The previous save left edit mode, so the row is
                                                           ' opened again before the failing save.
                                                           bersaglio = Modifica(b, "grdUtente", riga)
                                                           b.Post(Browser.Campi(b.Casella(codice), "si"), destinatario:=bersaglio)
                                                           Assert.Contains(senza, b.Testo("lblErrori"))
                                                           Assert.NotEmpty(b.Casella(codice))
                                                       End Sub)
    End Sub

    <Fact>
    Public Sub GliAltriUtentiHannoLeLoroFrecceELeLoroPagine()
        Dim a = Admin()
        ' More than ten users guarantee that grdAltriUtenti has a second page for btnUtentiPiu.
        AlmenoUndiciUtenti(a)
        For i = 1 To 5
            ' Codes made later sort first, so these five events fill the first window of 4 and one
            ' place beyond. After one step right, the window still holds only these events.
            CreaEvento(a, NuovoCodice(), "Evento", Date.Today.AddDays(9))
        Next
        Dim b = Famiglia()
        Dim eventi = Codici(b, "grdAltriUtenti")
        b.Clicca("btnDestraAltri")
        ' One click moves the window by one event: its first three codes are the old last three.
        Assert.Equal(eventi.Skip(1), Codici(b, "grdAltriUtenti").Take(3))
        ' grdUtente's window did not move, so each grid has its own arrows.
        Assert.Equal(eventi, Codici(b, "grdUtente"))
        Dim prima = Utenti(b, "grdAltriUtenti", 0)
        b.Clicca("btnUtentiPiu")
        Assert.Empty(Utenti(b, "grdAltriUtenti", 0).Intersect(prima))
        b.Clicca("btnUtentiMeno")
        ' The first click returns from page 2 to page 1, and the second leaves it there, so paging
        ' never goes below the first page.
        b.Clicca("btnUtentiMeno")
        Assert.Equal(prima, Utenti(b, "grdAltriUtenti", 0))
    End Sub
End Class

Public Class ReportTests
    <Fact>
    Public Sub LoStoricoHaGliEventiPassatiELeSuePagine()
        Dim a = Admin()
        Dim passato = NuovoCodice()
        Dim futuro = NuovoCodice()
        CreaEvento(a, passato, "Vecchio", Date.Today.AddDays(-1))
        CreaEvento(a, futuro, "Nuovo", Date.Today.AddDays(2))
        AlmenoUndiciUtenti(a)
        a.Get("StoricoEventi.aspx")
        ' The history shows yesterday's event but not one two days ahead.
        Assert.Contains(passato, Codici(a, "grdUtentiEventi"))
        Assert.DoesNotContain(futuro, Codici(a, "grdUtentiEventi"))
        Dim prima = Utenti(a, "grdUtentiEventi", 0)
        a.Clicca("btnUtentiPiu")
        ' The second page shares no user with the first.
        Assert.Empty(Utenti(a, "grdUtentiEventi", 0).Intersect(prima))
        a.Clicca("btnUtentiMeno")
        Assert.Equal(prima, Utenti(a, "grdUtentiEventi", 0))
    End Sub

    <Fact>
    Public Sub IlRiepilogoTogliGliEventiDiPiuDiUnGiornoFaEdEsporta()
        Dim a = Admin()
        Dim ieri = NuovoCodice()
        Dim altroIeri = NuovoCodice()
        CreaEvento(a, ieri, "Ieri", Date.Today.AddDays(-1))
        CreaEvento(a, altroIeri, "Altro ieri", Date.Today.AddDays(-2))
        Dim b = Admin()
        b.Get("Excel2.aspx")
        ' The summary keeps an event from yesterday and drops one from two days ago.
        Assert.Contains(ieri, Codici(b, "grdExcel"))
        Assert.DoesNotContain(altroIeri, Codici(b, "grdExcel"))
        b.Clicca("btnEventi0")
        ' The export answers with the Excel MIME type but an HTML table body, whose header cells
        ' hold the code, a dot, <br/>, a space and the title.
        Assert.Equal("application/vnd.ms-excel", b.ContentType)
        Assert.Contains("<table", b.Html)
        Assert.Contains(ieri & ".<br/> Ieri<br/>", b.Html)
    End Sub
End Class
