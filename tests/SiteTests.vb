Imports System.Text
Imports Xunit

' Each test signs in afresh, so no test depends on the session of another.
Public Class SiteTests

    ''' <summary>
    ''' A new Browser has its own cookie container, so every call starts a separate session. The
    ''' page that SignIn leaves is not checked here, so a name with no login9 row still gives back a
    ''' browser that is signed out.
    ''' </summary>
    Private Shared Function SignedIn(name As String) As Browser
        Dim browser As New Browser()
        browser.SignIn(name)
        Return browser
    End Function

    <Fact>
    Public Sub AboutShowsTheVersion()
        ' The browser never signs in, so this test expects About.aspx to render for a session that
        ' Login never filled.
        Dim browser As New Browser()
        Assert.Contains("Регистрация документов организации 4.6 версия MS SQL (Web клиент)", browser.Open("About.aspx"))
    End Sub

    <Fact>
    Public Sub SignedOutPageOffersSignInAndNoDocument()
        Dim browser As New Browser()
        ' Without the session values that SignIn_Click sets, Default.aspx shows the signed-out
        ' view. That view has no rows and no card text, such as "Поставка", the subject of card 1
        ' (see Temavx below).
        browser.Open("Default.aspx")
        Assert.Equal("Вход не выполнен", browser.Title())
        Assert.Contains("Регистрация документов организации 4.6 версия PostgreSQL (Web клиент)", browser.Page)
        Assert.Contains("href=""Login.aspx""", browser.Page)
        Assert.Empty(browser.Rows())
        Assert.DoesNotContain("Поставка", browser.Page)
    End Sub

    <Fact>
    Public Sub EmptyOrUnknownNameStaysSignedOut()
        Dim browser As New Browser()
        ' One browser tries both names in turn. An empty name skips the query in SignIn_Click, and
        ' an unknown name gets Nothing from ExecuteScalar. Either way the not-found message shows
        ' and no session value is set.
        For Each name In {"", "Никто"}
            browser.SignIn(name)
            Assert.Contains("Пользователь не найден", browser.Page)
            browser.Open("Default.aspx")
            Assert.Equal("Вход не выполнен", browser.Title())
        Next
    End Sub

    <Fact>
    Public Sub ListShowsWhatTheUsersLevelAllows()
        Dim ivanov = SignedIn("Иванов")
        Assert.Equal("Пользователь Иванов", ivanov.Title())
        ' Assert.Equal compares the arrays element by element, so this also checks that the rows
        ' are listed newest first.
        Assert.Equal({4, 3, 2, 1}, ivanov.Rows())
        ' Петров: only documents whose pop1-pop5 name him or his department.
        Assert.Equal({2, 1}, SignedIn("Петров").Rows())
        ' Сидоров: also those naming him in otvall (incoming), Otprav (outgoing) or poluch (internal).
        Dim sidorov = SignedIn("Сидоров")
        ' Document numbers count within each register type, so the row 1 after each Choose below
        ' is a different document each time.
        Assert.Equal({3, 2}, sidorov.Rows())
        sidorov.Choose("DropDownList1", "Исходящие")
        Assert.Equal({1}, sidorov.Rows())
        sidorov.Choose("DropDownList1", "Внутренние")
        Assert.Equal({1}, sidorov.Rows())
    End Sub

    <Fact>
    Public Sub RegisterTypeWithoutRightIsNotOffered()
        ' The sign-in post follows the redirect to Default.aspx, so Page already holds the list
        ' with its register type drop-down.
        Dim page = SignedIn("Петров").Page
        Assert.Contains("<option value=""Исходящие"">", page)
        Assert.DoesNotContain("Внутренние", page)
    End Sub

    <Fact>
    Public Sub ChangingRegisterTypeShowsItsList()
        Dim browser = SignedIn("Иванов")
        browser.Choose("DropDownList1", "Исходящие")
        ' Range(102, 10) reversed is 111 down to 102. That is ten rows, the first page of a
        ' thirteen-row outgoing list: 1 and 100 to 111, as the sorting test below shows.
        Assert.Equal(Enumerable.Range(102, 10).Reverse(), browser.Rows())
        browser.Choose("DropDownList1", "Внутренние")
        Assert.Contains("Приказ", browser.Page)
        Assert.DoesNotContain("Исходящее", browser.Page)
    End Sub

    <Fact>
    Public Sub ChangingOrganisationShowsItsDocuments()
        Dim browser = SignedIn("Иванов")
        ' The plain GET that follows carries no view state, so {5} there shows that the chosen
        ' organisation outlasts the postback.
        browser.Choose("DropDownList2", "Организация Б")
        Assert.Equal({5}, browser.Rows())
        browser.Open("Default.aspx")
        Assert.Equal({5}, browser.Rows())
    End Sub

    <Fact>
    Public Sub EachStatusListsItsRows()
        Dim browser = SignedIn("Иванов")
        ' Rows 4, 3 and 1 are not executed and row 2 is executed; together they make up the full
        ' list that "Все" gives back. "На контроле" keeps only 1, which is one of the unexecuted
        ' rows.
        browser.Choose("DropDownList3", "Не исполненные")
        Assert.Equal({4, 3, 1}, browser.Rows())
        browser.Choose("DropDownList3", "На контроле")
        Assert.Equal({1}, browser.Rows())
        browser.Choose("DropDownList3", "Исполненные")
        Assert.Equal({2}, browser.Rows())
        browser.Choose("DropDownList3", "Все")
        Assert.Equal({4, 3, 2, 1}, browser.Rows())
    End Sub

    <Fact>
    Public Sub SearchListsMatchingRowsAlsoOnNextVisit()
        Dim browser = SignedIn("Иванов")
        ' The Button22 text is passed directly rather than through Click. "Аренд" matches only
        ' document 2.
        browser.PostBack("", "", "TextBox1", "Аренд", "Button22", "Найти")
        Assert.Equal({2}, browser.Rows())
        browser.Open("Default.aspx")
        Assert.Equal({2}, browser.Rows())
        ' An empty search lists every row again.
        browser.PostBack("", "", "TextBox1", "", "Button22", "Найти")
        Assert.Equal({4, 3, 2, 1}, browser.Rows())
    End Sub

    <Fact>
    Public Sub PageAndSortComeBackOnNextVisit()
        Dim browser = SignedIn("Иванов")
        browser.Choose("DropDownList1", "Исходящие")
        ' Sorting by nmm puts 1 before 100 to 108, which fills page one with ten rows. Page$2 then
        ' holds the remaining 109 to 111, and the GET shows that both the sort and the page are
        ' kept.
        browser.PostBack("GridView2", "Sort$nmm")
        Assert.Equal({1}.Concat(Enumerable.Range(100, 9)), browser.Rows())
        browser.PostBack("GridView2", "Page$2")
        Assert.Equal({109, 110, 111}, browser.Rows())
        browser.Open("Default.aspx")
        Assert.Equal({109, 110, 111}, browser.Rows())
    End Sub

    <Fact>
    Public Sub RegisterNumberSortsAsNumberOnlyWithoutPrefixOrSuffix()
        Dim browser = SignedIn("Иванов")
        browser.PostBack("GridView1", "Sort$nmm")
        Assert.Equal({4, 1, 2, 3}, browser.Rows())
        ' Организация Б has a prefix, so its register numbers sort as text.
        browser.Choose("DropDownList2", "Организация Б")
        ' The test reads which column sorts the register number from the postback argument that
        ' the page shows. For Организация Б that argument is nmestonah rather than nmm.
        Assert.Contains("Sort$nmestonah", browser.Page)
        browser.Choose("DropDownList2", "Организация А")
        Assert.Contains("Sort$nmm", browser.Page)
        Assert.DoesNotContain("Sort$nmestonah", browser.Page)
    End Sub

    <Fact>
    Public Sub CardOfEachTypeShowsItsFields()
        Dim browser = SignedIn("Иванов")
        ' A card is picked by id within the register type chosen last, so the same id=1 shows an
        ' incoming, an outgoing and then an internal card.
        browser.Open("Default.aspx?id=1")
        Assert.Equal("Поставка", browser.Label("Temavx"))
        Assert.Equal("Да", browser.Label("Ktrvx"))
        Assert.Equal("Ежемесячно", browser.Label("Periodvx"))
        browser.Choose("DropDownList1", "Исходящие")
        browser.Open("Default.aspx?id=1")
        Assert.Equal("1 б", browser.Label("Nomeris"))
        Assert.Equal("ООО Ромашка, ЗАО Лютик, ИП Васильев", browser.Label("Polis"))
        Assert.Equal("Ежеквартально", browser.Label("Periodis"))
        browser.Choose("DropDownList1", "Внутренние")
        browser.Open("Default.aspx?id=1")
        Assert.Equal("Сидоров", browser.Label("Polvnu"))
        Assert.Equal("Всем отделам", browser.Label("Rasprvnu"))
        Assert.Equal("Нет", browser.Label("Konvn"))
        Assert.Equal("Ежегодно", browser.Label("Periodvn"))
    End Sub

    <Fact>
    Public Sub DocumentBarredByLevelGivesTheListBack()
        Dim browser = SignedIn("Петров")
        browser.Open("Default.aspx?id=4")
        ' Panel4 appears only for a card the user may open. A barred id leaves it out and shows
        ' the list instead.
        Assert.DoesNotContain("id=""Panel4""", browser.Page)
        Assert.Equal({2, 1}, browser.Rows())
        ' A file of that document shows no download button either.
        browser.Open("Default.aspx?if=14")
        Assert.Null(browser.ButtonText("Button8"))
        browser.Open("Default.aspx?id=1")
        Assert.Contains("id=""Panel4""", browser.Page)
        ' An outgoing list posted back after that card, as from a second tab, must not show the
        ' outgoing document with the same number, which Петров may not see.
        Dim outgoing = browser.Choose("DropDownList1", "Исходящие")
        browser.Choose("DropDownList1", "Входящие")
        browser.Open("Default.aspx?id=1")
        ' Putting the earlier page back into Page makes PostBack send that page's hidden fields
        ' and action, as a stale second tab would. Meanwhile, the last card opened in this session
        ' is incoming document 1.
        browser.Page = outgoing
        browser.PostBack("", "")
        Assert.DoesNotContain("id=""Panel5""", browser.Page)
    End Sub

    <Theory>
    <InlineData("Входящие", "if=11", "Button8", "скан.pdf", "fotvx")>
    <InlineData("Входящие", "ip=12", "Button3", "приложение.pdf", "vxpril")>
    <InlineData("Входящие", "ig=13", "Button5", "ответ.doc", "avxof")>
    <InlineData("Исходящие", "if=21", "Button1", "исх.pdf", "fotis")>
    <InlineData("Исходящие", "ig=23", "Button6", "исх-ответ.doc", "aisof")>
    <InlineData("Внутренние", "if=31", "Button2", "вн.pdf", "fotvnu")>
    <InlineData("Внутренние", "ip=32", "Button4", "вн-приложение.pdf", "vnpril")>
    <InlineData("Внутренние", "ig=33", "Button7", "вн-ответ.doc", "avnof")>
    Public Sub FileOfEachKindDownloads(type As String, query As String, button As String, name As String, bytes As String)
        ' The card of the chosen type is opened first. The query key (if, ip or ig) and its number
        ' then pick the file, whose button shows "Открыть файл" followed by the file name.
        Dim browser = SignedIn("Иванов")
        browser.Choose("DropDownList1", type)
        browser.Open("Default.aspx?id=1")
        browser.Open("Default.aspx?" & query)
        Assert.Equal("Открыть файл " & name, browser.ButtonText(button))
        AssertDownload(browser, button, name, bytes)
    End Sub

    <Fact>
    Public Sub CardsOwnFileDownloadsAndBlankOneHasNoButton()
        Dim browser = SignedIn("Иванов")
        browser.Open("Default.aspx?id=1")
        AssertDownload(browser, "Button9", "карточка.txt", "filevx")
        browser.Open("Default.aspx?id=2")
        ' Card 2 has no file of its own, so no Button9 is rendered and ButtonText returns Nothing.
        Assert.Null(browser.ButtonText("Button9"))
        browser.Choose("DropDownList1", "Исходящие")
        browser.Open("Default.aspx?id=1")
        AssertDownload(browser, "Button10", "исходящий.txt", "fileis")
        ' A browser stays on the card after a download.
        browser.Open("Default.aspx")
        browser.Choose("DropDownList1", "Внутренние")
        browser.Open("Default.aspx?id=1")
        AssertDownload(browser, "Button11", "внутренний.txt", "filevnu")
    End Sub

    Private Shared Sub AssertDownload(browser As Browser, button As String, name As String, bytes As String)
        browser.Click(button)
        ' FileNameStar is the filename* parameter of the header. It carries names such as
        ' "карточка.txt" that plain ASCII cannot hold.
        Assert.Equal("attachment", browser.Response.Content.Headers.ContentDisposition.DispositionType)
        Assert.Equal(name, browser.Response.Content.Headers.ContentDisposition.FileNameStar)
        ' The body must equal the ASCII bytes of the given text, so "filevx" means exactly six
        ' bytes.
        Assert.Equal(Encoding.ASCII.GetBytes(bytes), browser.Response.Content.ReadAsByteArrayAsync().Result)
    End Sub
End Class
