Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives the started site as a browser would: cookies, the form's hidden and text fields sent back,
' a button's name in the post, __EVENTTARGET and __EVENTARGUMENT for grid and calendar postbacks.
Public Class Browser
    Public Shared ReadOnly Sito As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/")
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(Sito)}
    Public Property Html As String = ""
    Public Property Url As String = ""
    Public Property ContentType As String = ""
    Public Property Charset As String = ""

    Public Function [Get](percorso As String) As String
        Return Leggi(client.GetAsync(percorso).Result)
    End Function

    ' Posts the page's form: text and hidden fields as they are, with the given fields changed.
    ' Field and button names may be given without their ctl00$ContentPlaceHolder1$ prefix.
    Public Function Post(Optional campi As Dictionary(Of String, String) = Nothing, Optional pulsante As String = Nothing,
                         Optional destinatario As String = Nothing, Optional argomento As String = "") As String
        Dim dati As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input ([^>]*type=""(?:hidden|text|password)""[^>]*)>")
            Dim nome = Regex.Match(m.Groups(1).Value, "name=""([^""]*)""").Groups(1).Value
            dati(nome) = WebUtility.HtmlDecode(Regex.Match(m.Groups(1).Value, "value=""([^""]*)""").Groups(1).Value)
        Next
        If campi IsNot Nothing Then
            For Each c In campi
                dati(Nome(c.Key)) = c.Value
            Next
        End If
        If pulsante IsNot Nothing Then dati(Nome(pulsante)) = "x"
        If destinatario IsNot Nothing Then
            dati("__EVENTTARGET") = Nome(destinatario)
            dati("__EVENTARGUMENT") = argomento
        End If
        Dim azione = WebUtility.HtmlDecode(Regex.Match(Html, "<form [^>]*action=""([^""]*)""").Groups(1).Value).TrimStart("."c, "/"c)
        Return Leggi(client.PostAsync(New Uri(New Uri(Url), azione), New FormUrlEncodedContent(dati)).Result)
    End Function

    Public Function Clicca(pulsante As String, Optional campi As Dictionary(Of String, String) = Nothing) As String
        Return Post(campi, pulsante)
    End Function

    Public Function Accedi(utente As String, password As String) As String
        [Get]("WebForm1.aspx")
        Return Clicca("btnAccedi", Campi("txtUtente", utente, "txtPassword", password))
    End Function

    ' The full name of a control whose name ends with $nome, or nome itself.
    Public Function Nome(breve As String) As String
        Dim m = Regex.Match(Html, "(ctl00[\w$]*\$" & Regex.Escape(breve) & ")(?![\w$])")
        Return If(m.Success, m.Groups(1).Value, breve)
    End Function

    Public Shared Function Campi(ParamArray coppie As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To coppie.Length - 1 Step 2
            d(coppie(i)) = coppie(i + 1)
        Next
        Return d
    End Function

    ' The name of the grid's edit text box for a column, which carries the column's name as its title.
    Public Function Casella(colonna As String) As String
        Return Regex.Match(Html, "<input [^>]*name=""([^""]*)""[^>]*title=""" & Regex.Escape(colonna) & """").Groups(1).Value
    End Function

    ' The text of the element with the given id suffix, such as a label.
    Public Function Testo(id As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(Html, "id=""(?:\w+_)?" & id & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    ' The rows of a grid, each a list of its cells' inner HTML (the header row first).
    Public Function Griglia(id As String) As List(Of List(Of String))
        Dim tabella = Regex.Match(Html, "<table[^>]*id=""(?:\w+_)?" & id & """.*?</table>", RegexOptions.Singleline).Value
        Dim righe As New List(Of List(Of String))
        For Each r As Match In Regex.Matches(tabella, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
            righe.Add(Regex.Matches(r.Groups(1).Value, "<t[hd][^>]*>(.*?)</t[hd]>", RegexOptions.Singleline).Select(Function(c) c.Groups(1).Value.Trim()).ToList())
        Next
        Return righe
    End Function

    Private Function Leggi(risposta As HttpResponseMessage) As String
        Url = risposta.RequestMessage.RequestUri.ToString()
        ContentType = If(risposta.Content.Headers.ContentType?.MediaType, "")
        Charset = If(risposta.Content.Headers.ContentType?.CharSet, "")
        Html = risposta.Content.ReadAsStringAsync().Result
        Return Html
    End Function
End Class
