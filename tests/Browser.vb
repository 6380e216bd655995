Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

' Talks to the running site as a browser would: it keeps the session cookie, follows redirects and
' posts a page's form back with its hidden fields and the chosen items of its lists.
Public Class Browser
    Private Shared ReadOnly Site As New Uri(If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/"))
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = Site}

    Public Property Page As String = ""
    Public Property Response As HttpResponseMessage

    Public Function Open(path As String) As String
        Return Take(client.GetAsync(path).Result)
    End Function

    ' A list change or grid link sets target and argument; a button click passes its name and text.
    Public Function PostBack(target As String, argument As String, ParamArray fields() As String) As String
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Page, "<input type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For Each m As Match In Regex.Matches(Page, "<select name=""([^""]*)"".*?</select>", RegexOptions.Singleline)
            Dim chosen = Regex.Match(m.Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not chosen.Success Then chosen = Regex.Match(m.Value, "<option value=""([^""]*)""")
            If chosen.Success Then form(m.Groups(1).Value) = WebUtility.HtmlDecode(chosen.Groups(1).Value)
        Next
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = argument
        For i = 0 To fields.Length - 2 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Dim action = WebUtility.HtmlDecode(Regex.Match(Page, "<form method=""post"" action=""([^""]*)""").Groups(1).Value)
        Return Take(client.PostAsync(action, New FormUrlEncodedContent(form)).Result)
    End Function

    Public Function Choose(list As String, item As String) As String
        Return PostBack(list, "", list, item)
    End Function

    ' Clicks a button that the page shows, with the text it shows.
    Public Function Click(button As String) As String
        Return PostBack("", "", button, ButtonText(button))
    End Function

    Public Function SignIn(name As String) As String
        Open("Login.aspx")
        Return PostBack("", "", "UserName", name, "SignIn", "Войти")
    End Function

    ' The button's text, or Nothing when the page does not show it.
    Public Function ButtonText(button As String) As String
        Dim m = Regex.Match(Page, "<input type=""submit"" name=""" & button & """ value=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    ' The document numbers of the listed rows, in the order shown.
    Public Function Rows() As Integer()
        Return Regex.Matches(Page, "Default\.aspx\?id=(\d+)&#39;").Select(Function(m) CInt(m.Groups(1).Value)).ToArray()
    End Function

    Public Function Label(id As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(Page, "<span id=""" & id & """>([^<]*)</span>").Groups(1).Value)
    End Function

    Public Function Title() As String
        Return Regex.Match(Page, "<title>\s*(.*?)\s*</title>", RegexOptions.Singleline).Groups(1).Value
    End Function

    Private Function Take(answer As HttpResponseMessage) As String
        Response = answer
        Page = answer.Content.ReadAsStringAsync().Result
        Return Page
    End Function
End Class
