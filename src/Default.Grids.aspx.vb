' Adds client-side hover and click behaviour to the data rows of three GridViews, records paging
' and sorting choices in session state, and rebuilds the search queries of three SqlDataSources.
' Each RowDataBound handler turns a data row into a link back to Default.aspx. The link carries
' the row's first cell under a query key that differs per handler: if, ip or ig. The paging and
' sorting handlers only write Session keys ("pepe", "sese", "dese") and leave the grids untouched,
' so the code that reads those keys must apply them. SearchBase cleans the search text, saves it
' as "serr", then picks one of three query sets by the viv and IspolYes fields. All nine queries
' share the same computed columns and the same substring search.
Imports System.Data
Imports System.Data.OleDb
Imports System.Timers
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Net.Mail

Partial Class _Default
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Styles rows and makes them clickable, leading to the "if" query key. P and G below repeat
    ''' this body and differ only in the key, so the three must be edited together to stay
    ''' consistent.
    ''' </summary>
    Protected Sub GridView_RowDataBoundF(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)

        ' Only data rows get the script handlers; header, footer and pager rows are skipped.
        If e.Row.RowType = System.Web.UI.WebControls.DataControlRowType.DataRow Then
            'Создаем в строке GridView динамический id для строки вызывая Java 
            'в функции GridView_RowDataBound. в id передаём значение первого поля (компании)

            Dim id As String = e.Row.Cells(0).Text

            'Let when the user hovers the mouse over the row it becomes a "wheat" color
            e.Row.Attributes("onMouseOver") = "this.bgColor='wheat';"


            ' Leaving the row always sets the fixed colour '#efeeef'; the background the row had
            ' before the hover is not remembered.
            e.Row.Attributes("onMouseLeave") = "this.bgColor='#efeeef';"


            e.Row.Attributes("style") = "CURSOR: hand;"        'чтобы курсор стал ручкой

            ' The first cell's Text goes into the script unchanged, e.g. a first cell of 17 gives
            ' window.location.href='Default.aspx?if=17';. Cells(0).Text is filled only when the
            ' first column renders plain text, such as a BoundField; with a template column it is
            ' empty and the link ends in "if=".
            e.Row.Attributes("onClick") = "window.location.href='Default.aspx?if=" + id + "';" 'чтобы срабатывал клик по всей строке
        End If

    End Sub
    ''' <summary>
    ''' Same as GridView_RowDataBoundF except that the click target uses the ip query key.
    ''' </summary>
    Protected Sub GridView_RowDataBoundP(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)

        If e.Row.RowType = System.Web.UI.WebControls.DataControlRowType.DataRow Then
            'Создаем в строке GridView динамический id для строки вызывая Java 
            'в функции GridView_RowDataBound. в id передаём значение первого поля (компании)

            Dim id As String = e.Row.Cells(0).Text

            'Let when the user hovers the mouse over the row it becomes a "wheat" color
            e.Row.Attributes("onMouseOver") = "this.bgColor='wheat';"


            e.Row.Attributes("onMouseLeave") = "this.bgColor='#efeeef';"


            e.Row.Attributes("style") = "CURSOR: hand;"        'чтобы курсор стал ручкой

            ' Example: a first cell of 42 makes the row open Default.aspx?ip=42.
            e.Row.Attributes("onClick") = "window.location.href='Default.aspx?ip=" + id + "';" 'чтобы срабатывал клик по всей строке
        End If

    End Sub
    ''' <summary>
    ''' Same as GridView_RowDataBoundF except that the click target uses the ig query key.
    ''' </summary>
    Protected Sub GridView_RowDataBoundG(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)

        If e.Row.RowType = System.Web.UI.WebControls.DataControlRowType.DataRow Then
            'Создаем в строке GridView динамический id для строки вызывая Java 
            'в функции GridView_RowDataBound. в id передаём значение первого поля (компании)

            Dim id As String = e.Row.Cells(0).Text

            'Let when the user hovers the mouse over the row it becomes a "wheat" color
            e.Row.Attributes("onMouseOver") = "this.bgColor='wheat';"


            e.Row.Attributes("onMouseLeave") = "this.bgColor='#efeeef';"


            e.Row.Attributes("style") = "CURSOR: hand;"        'чтобы курсор стал ручкой

            ' Example: a first cell of 5 makes the row open Default.aspx?ig=5.
            e.Row.Attributes("onClick") = "window.location.href='Default.aspx?ig=" + id + "';" 'чтобы срабатывал клик по всей строке
        End If

    End Sub
    Protected Sub GridView_RowDataBoundO(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
    End Sub

    ''' <summary>
    ''' Records the page the user asked for without changing the grid's PageIndex; the stored value
    ''' is one-based text.
    ''' </summary>
    Public Sub DtGridView_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs)
        ' NewPageIndex is zero-based, so the first page (0) is stored as "1" and the fourth (3) as
        ' "4". Anything reading "pepe" has to subtract one before assigning it back to a
        ' PageIndex.
        Dim newpage As Integer = e.NewPageIndex + 1
        Session.Item("pepe") = newpage.ToString()
    End Sub
    ''' <summary>
    ''' Keeps the requested sort column and direction in session; no sorting is applied to the grid
    ''' or the data source in this method.
    ''' </summary>
    Public Sub DtGridView_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs)
        Session.Item("sese") = e.SortExpression
        ' SortDirection is stored as the enum value, not as a string, so a reader has to cast the
        ' session item back to SortDirection.
        Session.Item("dese") = e.SortDirection
    End Sub
    Protected Sub SearchBase(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button22.Click
        ' Trim removes only leading and trailing spaces. Inner spacing is kept, which matters for
        ' the space-bearing keywords removed below.
        searchtext = Trim(TextBox1.Text)
        ' Each Replace is case-sensitive and runs once, in this order, so an earlier removal can
        ' create a later match: "-'-" loses its quote, becomes "--" and is then emptied.
        searchtext = Replace(searchtext, "'", "")
        searchtext = Replace(searchtext, "»", "")
        searchtext = Replace(searchtext, "«", "")
        ' Only pairs are removed, so "---" leaves a single "-".
        searchtext = Replace(searchtext, "--", "")
        searchtext = Replace(searchtext, "%", "")
        searchtext = Replace(searchtext, "*", "")
        ' Keywords go only in these exact cases and with the space on the shown side, so "From" or
        ' "select" without its trailing space survive. Trace: "SELECT a FROM b" loses " FROM" to
        ' give "SELECT a b", then "SELECT " to give "a b".
        searchtext = Replace(searchtext, " from", "")
        searchtext = Replace(searchtext, " FROM", "")
        searchtext = Replace(searchtext, "select ", "")
        searchtext = Replace(searchtext, "SELECT ", "")
        searchtext = Replace(searchtext, "update ", "")
        searchtext = Replace(searchtext, "UPDATE ", "")
        searchtext = Replace(searchtext, "drop ", "")
        searchtext = Replace(searchtext, "DROP ", "")
        ' The cleaned text, not the raw box contents, is what goes into "serr".
        Session.Item("serr") = searchtext

        ' The three branches differ only in the row filter that follows the text search. With
        ' viv False, records are limited by org alone. With IspolYes False, they must also name
        ' @uusa or @adda in pop1 to pop5. Otherwise the wider filter in the last branch applies.
        If viv = False Then
            ' vx query. datt and dkk turn DD.MM.YYYY text into dates, with an empty string mapped
            ' to 01.01.1900. nmm becomes a number when nmestonah contains any digit: '125' gives
            ' 125 and 'archive' gives 0, but '12a' is still passed to to_number. The search is a
            ' substring match of @serch in each listed column. Rows come with the highest nom
            ' first.
            SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otpr)>0 or position(@serch in datish0)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in dresol0)>0 or position(@serch in nashin)>0 or position(@serch in nashdat0)>0 or position(@serch in dsnk0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dkk0)>0 or position(@serch in otmet)>0) ORDER BY nom DESC"
            ' ish uses dsk instead of dkk and orders by nomis. Its substring search covers a
            ' different column set, including blank, vxnom, ispol and the doppol fields.
            SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in blank)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dvxo0)>0 or position(@serch in datisp0)>0 or position(@serch in namdok)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dsk0)>0 or position(@serch in nvxpol)>0 or position(@serch in dpol0)>0 or position(@serch in doppol1)>0 or position(@serch in doppol2)>0 or position(@serch in doppol3)>0 or position(@serch in doppol4)>0) ORDER BY nomis DESC"
            ' vnu follows the ish pattern with its own columns, such as dapo0 and poluch, and is
            ' also ordered by nomis descending.
            SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dsk0)>0 or position(@serch in datisp0)>0 or position(@serch in dapo0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in poluch)>0) ORDER BY nomis DESC"
        ElseIf IspolYes = False Then
            ' These three strings equal the first branch's strings plus the pop clause. Each query
            ' repeats its whole text, so a change to the computed or searched columns must be made
            ' in all nine strings.
            SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otpr)>0 or position(@serch in datish0)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in dresol0)>0 or position(@serch in nashin)>0 or position(@serch in nashdat0)>0 or position(@serch in dsnk0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dkk0)>0 or position(@serch in otmet)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
            SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in blank)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dvxo0)>0 or position(@serch in datisp0)>0 or position(@serch in namdok)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dsk0)>0 or position(@serch in nvxpol)>0 or position(@serch in dpol0)>0 or position(@serch in doppol1)>0 or position(@serch in doppol2)>0 or position(@serch in doppol3)>0 or position(@serch in doppol4)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
            SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dsk0)>0 or position(@serch in datisp0)>0 or position(@serch in dapo0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in poluch)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"

        Else
            ' The widened filter depends on the table; for vx it adds the otvall to otvall3 lists,
            ' Pol and Dop6. Each otvall check wraps both sides in separators so that only whole
            ' entries match. With otvall 'AB, C', @uusa 'A' searches ', A,' in ', AB, C,' and
            ' finds nothing, while @uusa 'C' finds ', C,'. Entries must be separated by a comma
            ' and one space; in 'A,C' only the first entry can match.
            SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otpr)>0 or position(@serch in datish0)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in dresol0)>0 or position(@serch in nashin)>0 or position(@serch in nashdat0)>0 or position(@serch in dsnk0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dkk0)>0 or position(@serch in otmet)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))>0 or position((', '||@uusa||',') in (', '||otvall1||','))>0 or position((', '||@uusa||',') in (', '||otvall2||','))>0 or position((', '||@uusa||',') in (', '||otvall3||','))>0 or Pol= @uusa or Dop6= @uusa) ORDER BY nom DESC"
            ' For ish the extra conditions are Otprav or Ispol equal to @uusa; this table's query
            ' has no otvall check.
            SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in blank)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dvxo0)>0 or position(@serch in datisp0)>0 or position(@serch in namdok)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dsk0)>0 or position(@serch in nvxpol)>0 or position(@serch in dpol0)>0 or position(@serch in doppol1)>0 or position(@serch in doppol2)>0 or position(@serch in doppol3)>0 or position(@serch in doppol4)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC"
            ' For vnu the otvall checks come back, together with poluch, Otprav and Ispol compared
            ' to @uusa.
            SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dsk0)>0 or position(@serch in datisp0)>0 or position(@serch in dapo0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in poluch)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))>0 or position((', '||@uusa||',') in (', '||otvall1||','))>0 or position((', '||@uusa||',') in (', '||otvall2||','))>0 or position((', '||@uusa||',') in (', '||otvall3||','))>0 or poluch= @uusa or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC"
        End If
    End Sub

End Class
