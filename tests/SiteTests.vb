Imports Xunit

Public Class SiteTests

    <Fact>
    Public Sub AboutShowsTheVersion()
        Dim browser As New Browser()
        Assert.Contains("Регистрация документов организации 4.6 версия MS SQL (Web клиент)", browser.Open("About.aspx"))
    End Sub
End Class
