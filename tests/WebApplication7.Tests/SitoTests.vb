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
End Class
