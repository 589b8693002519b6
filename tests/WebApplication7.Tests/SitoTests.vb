Imports Xunit

Public Class SitoTests
    <Fact>
    Public Sub UnaPaginaSenzaAccessoPortaAlLogin()
        Dim b As New Browser()
        b.Get("Benvenuto.aspx")
        Assert.Contains("/WebForm1.aspx", b.Url)
        Assert.Contains("btnAccedi", b.Html)
    End Sub

    <Fact>
    Public Sub UnaPasswordVuotaEUnErrore()
        Dim b As New Browser()
        b.Accedi("admin", "")
        Assert.Equal("ERRORE INSERIMENTO CREDENZIALI", b.Testo("lblErrori"))
    End Sub

    <Fact>
    Public Sub LAdminAccedeEVaAllaGestioneEventi()
        Dim b As New Browser()
        b.Accedi("admin", "admin")
        ' The admin's login lands on the lower-case gestioneeventi.aspx, which holds the event
        ' grid.
        Assert.EndsWith("/gestioneeventi.aspx", b.Url)
        Assert.Contains("grdUtentiEventi", b.Html)
    End Sub

    <Fact>
    Public Sub UnaPasswordErrataNonEntra()
        Dim b As New Browser()
        b.Accedi("admin", "sbagliata")
        ' The text is matched exactly, and the next request proves that the failed login opened no
        ' session.
        Assert.Equal("Nome utente o pasword errati!", b.Testo("lblErrori"))
        b.Get("Benvenuto.aspx")
        Assert.Contains("/WebForm1.aspx", b.Url)
    End Sub

    <Fact>
    Public Sub IlLogoutChiedeDiNuovoLAccesso()
        Dim b As New Browser()
        b.Accedi("admin", "admin")
        b.Clicca("btnLogout")
        Assert.EndsWith("/WebForm1.aspx", b.Url)
        b.Get("Benvenuto.aspx")
        ' After logout, the redirect carries ReturnUrl, unlike the plain WebForm1.aspx that the
        ' logout click lands on.
        Assert.Contains("/WebForm1.aspx?ReturnUrl=", b.Url)
    End Sub
End Class
