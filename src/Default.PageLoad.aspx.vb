Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Npgsql

Partial Public Class _Default
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Handles every request to the page, postbacks included, and keeps all of its cross-request
    ''' state in the session. On the signed-in path it first reads the user's settings and rights
    ''' over one connection. It then either turns a query-string number into a checked session key
    ''' and redirects, or, on a bare URL, shows the stored document and file buttons, and after that
    ''' it sets the list queries. Both paths end by choosing each grid's sort column and binding the
    ''' grid of the selected type. DropDownList1 is trimmed by rights before any type block tests
    ''' its selection, and every SelectCommand is set before DataBind.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Receives Session("filter") near the end of the method. It is used only to restore
        ' DropDownList3 on a first load and is not compared with anything else.
        Dim savedStatus As String
        ' Receives Session("jura0"). On a first load it restores DropDownList1. On postback it is
        ' compared with the posted selection to detect that the user switched document type, which
        ' resets the stored document and file numbers.
        Dim savedType As String
        ' Organisation key taken from login9.parent. It is passed as @org to the second login9
        ' query, whose text becomes Session("aad"), so both tables must spell the key the same way
        ' for the admin name to be found.
        Dim org As String
        ' pol, isp and vnutr are the rights for incoming, outgoing and internal documents, in that
        ' order. They are set only from login10.kl, and each one still False when the three rights
        ' queries finish removes its type from DropDownList1 before any type block runs.
        Dim pol As Boolean
        Dim isp As Boolean
        Dim vnutr As Boolean
        ' pre1 to pre3 and pos1 to pos3 are filled from a rekv row matched by organisation name.
        ' Their text is never shown or stored in this method. At the end, only whether each
        ' pre/pos pair is blank is tested, to choose between the nmm and nmestonah sort on the
        ' matching grid.
        Dim pre1 As String = ""
        Dim pre2 As String = ""
        Dim pre3 As String = ""
        Dim pos1 As String = ""
        Dim pos2 As String = ""
        Dim pos3 As String = ""
        ' Mirrors the value last written to Session("baas"): every source that sets one also sets
        ' the other, from 1 here to the usebases nn and then to the rekv nn. It is Decimal because
        ' each source column is read with GetDecimal.
        Dim orgNumber As Decimal
        pos1 = ""
        pos2 = ""
        pos3 = ""
        ' The same placeholder text is used for the session names of a signed-out user. If login9
        ' has no row for this user, org keeps this text, and the @org query below then looks for a
        ' login9 key equal to it.
        org = "не задан"
        ' With viv True the per-user filters stay on. IspolYes True selects the wider of the
        ' two per-user levels. A user without a login9 row therefore gets a per-user list.
        viv = True
        IspolYes = True
        orgNumber = 1
        ' The user's key into login10. New on Decimal gives 0, so without a login9 row the three
        ' rights queries look for usv 0. Str(0) is " 0", so the SQL text then reads "usv =  0",
        ' which PostgreSQL parses as the number 0.
        Dim usv As New Decimal
        usv = Decimal.Zero
        pol = False
        isp = False
        vnutr = False
        ' Set on every request, before the signed-in test, so the signed-in and the signed-out
        ' views show the same caption.
        vers.Text = "Регистрация документов организации 4.6 версия PostgreSQL (Web клиент)"
        ' Session("baas") starts at 1. The usebases and rekv reads below overwrite it when they
        ' find rows.
        Session("baas") = orgNumber

        ' Only Session("identy") equal to "Yes" opens the signed-in view. An unset value takes the
        ' Else branch.
        If Session("identy") = "Yes" Then
            ' The title names the user from Session("usverr"). That value is also the name every
            ' single-document access check below compares with, so title and checks always refer
            ' to the same login.
            Me.Page.Title = "Пользователь " + Session("usverr")
            ' Session("uus") and Session("uusnom") are refreshed from the login values on every
            ' signed-in request. The signed-out branch sets Session("uus") to the placeholder
            ' instead, so a value left from an earlier login does not survive a signed-out
            ' request.
            Session("uus") = Session("usverr")
            Session("uusnom") = Session("usverrnom")
            ' Panel2 is the signed-in area. Panel1 and Panel10 are made visible only in the
            ' signed-out Else branch, and each branch sets all three panels, so their visibility
            ' never depends on the previous request.
            Panel1.Visible = False
            Panel10.Visible = False
            Panel2.Visible = True

            ' All the queries below share con. Npgsql allows only one open reader per connection,
            ' so each reader is closed before the next ExecuteReader on con.
            Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                'Определяем запрос
                Dim cmd = New NpgsqlCommand("SELECT parent, viv, usv, ispolyes, nono FROM login9 where text = @usverr;", con)
                ' The user's login9 row supplies org (parent), viv, usv, IspolYes and nono.
                ' Without a row these keep their defaults: viv and IspolYes True, usv 0 and org
                ' "не задан". With several rows, the last one read wins.
                cmd.Parameters.AddWithValue("@usverr", Convert.ToString(Session("usverr")))
                ' This one connection serves the login9, login10 and rekv queries up to the
                ' con.Close below. Only the usebases read uses a second connection, opened inside
                ' this one's Using block.
                con.Open()

                'Устанавливаем соединение с БД.
                Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                'Если есть строки
                If reader.HasRows Then

                    'Нами будет обработан каждый элемент в строке
                    While reader.Read
                        ' This line reads every selected column. A NULL in any of them makes the
                        ' reader throw here, even for a column that is not used later.
                        Console.WriteLine(reader.GetString(0) & vbTab & reader.GetBoolean(1) & vbTab & reader.GetDecimal(2) & vbTab & reader.GetBoolean(3) & vbTab & reader.GetDecimal(4))
                        ' Session("aab") and org get the same parent value. org is used only in
                        ' this request, for the @org query, while Session("aab") persists across
                        ' requests until the signed-out branch resets it to the placeholder.
                        Session("aab") = reader.GetString(0)
                        org = reader.GetString(0)
                        ' These assignments replace the defaults set at the top. From here on, viv
                        ' and IspolYes choose between the unchecked store-and-redirect path and
                        ' the checked one, and between the three levels of list query.
                        viv = reader.GetBoolean(1)
                        usv = reader.GetDecimal(2)
                        IspolYes = reader.GetBoolean(3)
                        ' nono selects the usebases row read next. It is written into that query's
                        ' text with Str and Trim rather than passed as a parameter.
                        nono = reader.GetDecimal(4)

                        ' Both rights flags are also kept in the session as "vivas" and
                        ' "vivasisp".
                        Session("vivas") = reader.GetBoolean(1)
                        ' Both flags are written on every loop pass, so with several login9 rows
                        ' the session holds the last row's values, the same row that sets viv and
                        ' IspolYes.
                        Session("vivasisp") = reader.GetBoolean(3)

                    End While

                Else
                    ' Console output goes to the process's console stream, not into the page.
                    ' Every Console.WriteLine in this method is a trace and changes no state, but
                    ' the reader calls inside it still run, and can still throw.
                    Console.WriteLine("No rows found.")
                End If

                reader.Close()

                ' usebases is read on a second connection while con stays open. Str puts a leading
                ' space before a non-negative number, so Str(7) is " 7", and Trim removes that
                ' space.
                Using con1 As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                    'Определяем запрос
                    Dim cmd1 = New NpgsqlCommand("SELECT nono, naim, vib, nn FROM usebases WHERE " _
                                            + "vib=TRUE and nono=" + Trim(Str(nono)), con1)
                    ' Example: Str(nono) for 7 gives " 7", and after Trim the query ends in
                    ' "nono=7". A negative value keeps its minus sign, so -3 gives "nono=-3".
                    con1.Open()
                    'Устанавливаем соединение с БД.
                    Dim reader1 As NpgsqlDataReader = cmd1.ExecuteReader()

                    'Если есть строки
                    If reader1.HasRows Then

                        'Нами будет обработан каждый элемент в строке
                        While reader1.Read
                            ' Only rows with vib = TRUE for this nono are read. If several match,
                            ' each one overwrites Session("baas"), so the last row read supplies
                            ' the nn.
                            Console.WriteLine(reader1.GetDecimal(0) & vbTab & reader1.GetString(1) & vbTab & reader1.GetBoolean(2) & vbTab & reader1.GetDecimal(3))
                            ' Session("baas") takes the usebases nn here. The rekv reads below
                            ' overwrite it whenever they find a row.
                            orgNumber = reader1.GetDecimal(3)
                            Session("baas") = orgNumber


                        End While

                    End If

                    reader1.Close()
                    con1.Close()
                End Using

                ' Проверка на админа настройщика
                cmd = New NpgsqlCommand("SELECT text, parent FROM login9 where key = @org and parent = '0_' ;", con)
                ' Session("aad") comes from a login9 row whose key is the user's org and whose
                ' parent is '0_'. Without such a row, Session("aad") keeps whatever value it had
                ' before.
                cmd.Parameters.AddWithValue("@org", org)
                reader = cmd.ExecuteReader()

                'Если есть строки
                If reader.HasRows Then

                    'Нами будет обработан каждый элемент в строке
                    While reader.Read
                        ' GetString(1) is always '0_' here because of the WHERE clause, and it is
                        ' read only for the trace. The text is trimmed before it is stored because
                        ' the access checks compare Session("aad") with trimmed pop1 to pop5
                        ' values.
                        Console.WriteLine(reader.GetString(0) + vbTab + reader.GetString(1))
                        ' Session("aad") is the second name the checks and list queries below
                        ' accept in pop1 to pop5.
                        Session("aad") = Trim(reader.GetString(0))

                    End While
                Else

                    Console.WriteLine("No rows found.")

                End If

                reader.Close()

                ' Проверка на входящею корреспонденцию
                cmd = New NpgsqlCommand("SELECT text, kl FROM login10 where usv = " + Str(usv) + " and text='Входящая корреспонденция' ;", con)
                ' Each right is read from login10 by the user's usv and an exact section text. A
                ' missing row leaves its flag False, and that document type is then removed from
                ' DropDownList1.
                reader = cmd.ExecuteReader()

                'Если есть строки
                If reader.HasRows Then

                    'Нами будет обработан каждый элемент в строке
                    While reader.Read
                        ' Only kl, at index 1, feeds the rights flag. The section text at index 0
                        ' is fixed by the WHERE clause and is read only for the trace.
                        Console.WriteLine(reader.GetString(0) & vbTab & reader.GetBoolean(1))
                        ' If several login10 rows match, the last kl read wins, so a later row
                        ' with False cancels an earlier True for the same section.
                        pol = reader.GetBoolean(1)

                    End While
                Else

                    Console.WriteLine("No rows found.")

                End If

                reader.Close()

                ' Проверка на Исходящею корреспонденцию
                cmd = New NpgsqlCommand("SELECT text, kl FROM login10 where usv = " + Str(usv) + " and text='Исходящая корреспонденция' ;", con)
                reader = cmd.ExecuteReader()

                'Если есть строки
                If reader.HasRows Then

                    'Нами будет обработан каждый элемент в строке
                    While reader.Read
                        Console.WriteLine(reader.GetString(0) & vbTab & reader.GetBoolean(1))
                        ' The same last-row-wins rule sets isp from the row for the outgoing
                        ' section.
                        isp = reader.GetBoolean(1)

                    End While
                Else

                    Console.WriteLine("No rows found.")

                End If

                reader.Close()

                ' Проверка на Внутренние документы
                cmd = New NpgsqlCommand("SELECT text, kl FROM login10 where usv = " + Str(usv) + " and text='Внутренние документы' ;", con)
                reader = cmd.ExecuteReader()

                'Если есть строки
                If reader.HasRows Then

                    'Нами будет обработан каждый элемент в строке
                    While reader.Read
                        Console.WriteLine(reader.GetString(0) & vbTab & reader.GetBoolean(1))
                        ' The same rule sets vnutr from the row for the internal section. Each
                        ' section text must equal the stored text exactly, because the query uses
                        ' plain SQL equality.
                        vnutr = reader.GetBoolean(1)

                    End While
                Else

                    Console.WriteLine("No rows found.")

                End If

                reader.Close()


                ' Remove does nothing when the list has no item with that text and value.
                If pol = False Then
                    ' Once this item is gone, DropDownList1.SelectedValue can no longer be the
                    ' incoming text, so the incoming display and access-check block below cannot
                    ' run for this user.
                    DropDownList1.Items.Remove("Входящие")
                End If

                If isp = False Then
                    ' The same holds for outgoing documents: without the right, the outgoing block
                    ' never runs.
                    DropDownList1.Items.Remove("Исходящие")
                End If

                If vnutr = False Then
                    ' The same holds for internal documents. If all three items are removed, the
                    ' empty-selection branch further down clears Session("nini") and sends the
                    ' request to the bare page.
                    DropDownList1.Items.Remove("Внутренние")
                End If


                ' Holds the stored organisation name. It is read before the rekv scan below, so a
                ' name that the scan writes to Session("orgaa") during this request only reaches
                ' savedOrg, and the naim lookup that uses it, on the next request.
                Dim savedOrg As String
                ' Session("orgaa") may be unset. Trim turns that into "", and "" fails the length
                ' test below.
                savedOrg = Session("orgaa")


                ' This runs only on the first load; on postback DropDownList2 keeps the user's
                ' choice. The stored name needs at least two characters after Trim.
                If IsPostBack = False Then
                    ' Example: a stored name "A" is ignored, while "AB" or " AB " (two characters
                    ' after Trim) is applied. The length test trims, but the untrimmed value is
                    ' what gets assigned to the list.
                    If Len(Trim(savedOrg)) > 1 Then
                        ' The assignment selects by item value, not by item text. The stored name
                        ' must therefore equal a value of DropDownList2 exactly, including any
                        ' spaces that Trim ignored in the length test.
                        DropDownList2.SelectedValue = savedOrg
                    End If
                End If

                reader.Close()

                ' An unset Session("babba") compares as 0, so the first request always enters this
                ' block. The flag is set to 1 only when the scan below finds a usable naim on a
                ' first load. Until that happens the rekv check repeats on every request.
                If Session("babba") <> 1 Then
                    Dim noRekv1 As Decimal
                    noRekv1 = Decimal.Zero
                    ' noRekv1 records whether rekv has a row with nn = 1. The full scan below runs
                    ' only when no such row exists.
                    cmd = New NpgsqlCommand("SELECT nn,pre1,pre2,pre3,pos1,pos2,pos3 FROM rekv where nn=1 ;", con)
                    ' This probe runs on con, whose earlier readers are all closed by this point.
                    reader = cmd.ExecuteReader()

                    'Если есть строки
                    If reader.HasRows Then
                        noRekv1 = Decimal.Zero
                    Else
                        noRekv1 = Decimal.One
                    End If
                    reader.Close()


                    ' When rekv has a row with nn = 1 this block is skipped. Session("baas") then
                    ' keeps the usebases nn, or the starting 1, until the naim lookups below.
                    If noRekv1 = Decimal.One Then
                        ' Rows arrive in descending nn, so the last assignments in the loop come
                        ' from the smallest nn. That row's nn ends in Session("baas"). On a first
                        ' load, the last row with a naim of two or more characters sets
                        ' DropDownList2 and Session("orgaa"). Example: usable rows with nn 5, 3
                        ' and 2 leave the name from nn 2.
                        cmd = New NpgsqlCommand("SELECT nn,pre1,pre2,pre3,pos1,pos2,pos3,naim FROM rekv ORDER BY nn DESC;", con)
                        reader = cmd.ExecuteReader()

                        'Если есть строки
                        If reader.HasRows Then

                            'Нами будет обработан каждый элемент в строке
                            While reader.Read
                                ' The trace reads every selected column with GetString, so a NULL
                                ' in pre1 to pos3 or naim in any rekv row stops the scan with an
                                ' exception.
                                Console.WriteLine(reader.GetDecimal(0) & vbTab & reader.GetString(1) & vbTab & reader.GetString(2) & vbTab & reader.GetString(3) & vbTab & reader.GetString(4) & vbTab & reader.GetString(5) & vbTab & reader.GetString(6) & vbTab & reader.GetString(7))
                                ' Each row overwrites orgNumber and Session("baas"), postbacks
                                ' included. After the loop both hold the smallest nn, even when no
                                ' row had a usable naim and the flag was never set.
                                orgNumber = reader.GetDecimal(0)
                                Session("baas") = orgNumber

                                ' On postback the organisation list keeps the user's choice. Only
                                ' a first load may preselect an organisation from rekv.
                                If IsPostBack = False Then
                                    ' Example: a naim of " X " trims to "X", which has length 1,
                                    ' and is skipped, while "XY" passes. Every qualifying row
                                    ' overwrites the selection, so the last qualifying row read is
                                    ' the one that stays.
                                    If Len(Trim(reader.GetString(7))) > 1 Then

                                        ' The untrimmed naim is written to the list and to the
                                        ' session. Both naim lookups below trim it again before
                                        ' comparing.
                                        DropDownList2.SelectedValue = reader.GetString(7)
                                        ' Setting Session("babba") to 1 stops this scan for the
                                        ' rest of the session.
                                        Session("babba") = 1
                                        ' Session("orgaa") is read back as savedOrg on later
                                        ' requests, both to preselect DropDownList2 and for the rekv
                                        ' lookup by naim.
                                        Session("orgaa") = reader.GetString(7)

                                    End If
                                End If


                            End While
                        Else
                            ' With an empty rekv table, Session("baas") becomes 0.
                            orgNumber = Decimal.Zero
                            Session("baas") = 0
                        End If
                        reader.Close()

                        noRekv1 = Decimal.Zero
                    End If
                End If

                'Определяем запрос
                cmd = New NpgsqlCommand("SELECT nn,pre1,pre2,pre3,pos1,pos2,pos3 FROM rekv where naim=@naim;", con)
                ' If Session("orgaa") is unset, Trim gives "", so only a rekv row whose naim is
                ' the empty string could match here.
                cmd.Parameters.AddWithValue("@naim", Trim(savedOrg))
                reader = cmd.ExecuteReader()

                'Если есть строки
                If reader.HasRows Then

                    'Нами будет обработан каждый элемент в строке
                    While reader.Read
                        ' All six affix columns are read with GetString, so a matching row with a
                        ' NULL in any of them throws here, before any value is stored.
                        Console.WriteLine(reader.GetDecimal(0) & vbTab & reader.GetString(1) & vbTab & reader.GetString(2) & vbTab & reader.GetString(3) & vbTab & reader.GetString(4) & vbTab & reader.GetString(5) & vbTab & reader.GetString(6))
                        ' Each matching row overwrites Session("baas") and the six affix values,
                        ' so with duplicate names the last row read sets all of them together and
                        ' they always come from one row.
                        Session("baas") = reader.GetDecimal(0)
                        orgNumber = reader.GetDecimal(0)
                        ' These are the values tested for blankness at the end of the method. This
                        ' lookup sets them, and the one below can replace them.
                        pre1 = reader.GetString(1)
                        pre2 = reader.GetString(2)
                        pre3 = reader.GetString(3)
                        pos1 = reader.GetString(4)
                        pos2 = reader.GetString(5)
                        pos3 = reader.GetString(6)

                    End While
                Else

                    Console.WriteLine("No rows found.")

                End If

                reader.Close()

                'Определяем запрос
                cmd = New NpgsqlCommand("SELECT nn,pre1,pre2,pre3,pos1,pos2,pos3 FROM rekv where naim=@naim;", con)
                ' Session("baas") ends as the nn of the last matching rekv row read here. The
                ' earlier values (1, the usebases nn, the result of the descending scan and the
                ' stored organisation savedOrg) are only fallbacks.
                cmd.Parameters.AddWithValue("@naim", Trim(DropDownList2.SelectedValue))
                ' On postback the selection can differ from savedOrg, when the user has just
                ' picked another organisation. The query text is the same as the one above; only
                ' the parameter differs.
                reader = cmd.ExecuteReader()

                'Если есть строки
                If reader.HasRows Then

                    'Нами будет обработан каждый элемент в строке
                    While reader.Read
                        Console.WriteLine(reader.GetDecimal(0) & vbTab & reader.GetString(1) & vbTab & reader.GetString(2) & vbTab & reader.GetString(3) & vbTab & reader.GetString(4) & vbTab & reader.GetString(5) & vbTab & reader.GetString(6))
                        Session("baas") = reader.GetDecimal(0)
                        orgNumber = reader.GetDecimal(0)
                        ' If this lookup finds no row, pre1 to pos3 keep the values from the
                        ' savedOrg lookup above, or stay "" if that lookup also found nothing.
                        pre1 = reader.GetString(1)
                        pre2 = reader.GetString(2)
                        pre3 = reader.GetString(3)
                        pos1 = reader.GetString(4)
                        pos2 = reader.GetString(5)
                        pos3 = reader.GetString(6)

                    End While
                Else

                    Console.WriteLine("No rows found.")

                End If

                reader.Close()

                ' Closing here ends the settings phase. Every later lookup opens its own
                ' connection inside its own Using block.
                con.Close()

            End Using

            Dim url As String
            Dim lastEq As Integer
            ' AbsoluteUri holds the full URL with scheme, host, path and query, so the search
            ' below finds a "=" wherever it appears.
            url = Request.Url.AbsoluteUri
            lastEq = InStrRev(url, "=")

            ' queryValue is derived on every signed-in request, even when the URL has no query. It
            ' is used only on the storing paths, where CInt converts it.
            Dim queryValue As String

            ' Example: for ".../Default.aspx?id=42", lastEq points at the last "=", queryValue
            ' becomes "42" and queryKey below becomes "id=". With no "=" in the URL, lastEq is 0 and
            ' queryValue is the whole URL.
            queryValue = Right(url, Len(url) - lastEq)

            ' The number in queryValue later goes through CInt. Whatever text is left after these
            ' removals must still convert to a whole number, or CInt throws.
            queryValue = Replace(queryValue, "'", "")
            ' Each Replace works on the result of the previous one, in the order listed. Example:
            ' "4'2" has already lost its quote in the step above and is now "42", which CInt
            ' accepts.
            queryValue = Replace(queryValue, "»", "")
            queryValue = Replace(queryValue, "«", "")
            queryValue = Replace(queryValue, "--", "")
            ' Visual Basic's Replace compares in binary mode by default, so each word is removed
            ' only in the exact case written. That is why lower- and upper-case forms are listed
            ' separately.
            queryValue = Replace(queryValue, "%", "")
            queryValue = Replace(queryValue, "*", "")
            queryValue = Replace(queryValue, "+", "")
            queryValue = Replace(queryValue, "from", "")
            queryValue = Replace(queryValue, "FROM", "")
            ' Matching is by substring, not by whole word, so removing "or" from "for" leaves "f".
            ' Digits contain none of these letters, so a plain number passes through every step
            ' unchanged.
            queryValue = Replace(queryValue, "or", "")
            queryValue = Replace(queryValue, "OR", "")
            queryValue = Replace(queryValue, "and", "")
            queryValue = Replace(queryValue, "AND", "")
            queryValue = Replace(queryValue, "select", "")
            queryValue = Replace(queryValue, "SELECT", "")
            queryValue = Replace(queryValue, "union", "")
            queryValue = Replace(queryValue, "UNION", "")
            queryValue = Replace(queryValue, "where", "")
            queryValue = Replace(queryValue, "WHERE", "")
            queryValue = Replace(queryValue, "update", "")
            queryValue = Replace(queryValue, "UPDATE", "")
            queryValue = Replace(queryValue, "drop", "")
            queryValue = Replace(queryValue, "DROP", "")
            queryValue = Replace(queryValue, "table", "")
            ' After the last removal the text is not changed again. It reaches CInt only on the
            ' storing paths below.
            queryValue = Replace(queryValue, "TABLE", "")

            Dim queryKey As String
            ' queryKey is the last three characters up to and including the last "=". "id=" selects
            ' a document number; "if=", "ip=" and "ig=" select rows in the file tables of the chosen
            ' type. A parameter name of another length, or a URL without "=", gives a queryKey that
            ' matches none of them, so nothing is stored and the page only redirects.
            queryKey = Right(Left(url, lastEq), 3)


            ' Session("jura0") holds the last chosen document type. On first load it restores
            ' DropDownList1 only when it is one of the three known values.
            savedType = Session("jura0")

            ' On a first load the type comes from the session. On postback it comes from the
            ' posted list value and is only compared with the session.
            If IsPostBack = False Then
                If savedType = "Входящие" Or savedType = "Исходящие" Or savedType = "Внутренние" Then
                    ' This runs before the type blocks below, so on a first load they test the
                    ' restored type rather than the list's default item.
                    DropDownList1.SelectedValue = savedType
                End If
            Else
                ' On postback, a type that differs from Session("jura0") means the user switched
                ' type. All four stored numbers are then reset, whatever the current URL holds.
                ' Otherwise a number picked under one type would be looked up in another type's
                ' tables, because all three types share the same session keys.
                If savedType <> DropDownList1.SelectedValue Then

                    ' On a postback with Session("jura0") unset, the stored type also differs from
                    ' the selection, but this test fails, so nothing is reset then.
                    If savedType = "Входящие" Or savedType = "Исходящие" Or savedType = "Внутренние" Then
                        ' With Session("nini") at 0, the bare-URL display of the new type shows
                        ' the list instead of a detail panel.
                        Session("nini") = 0
                        Session("nfnf") = 0
                        Session("nfnfp") = 0
                        Session("nfnfg") = 0


                    End If
                End If
            End If

            ' Only one of the three type blocks runs per request, since each tests the single
            ' selected value. Here nfnf, nfnfp and nfnfg point into fotvx, vxpril and avxof. The
            ' same keys point into other tables in the outgoing and internal blocks.
            If DropDownList1.SelectedValue = "Входящие" Then
                ' An unset session value compares as 0, so the button stays hidden. If no fotvx
                ' row matches, fileName stays "" and the button shows only the fixed text.
                If Session("nfnf") > 0 Then
                    ' The file name shown on the button. It stays "" when the lookup finds no row.
                    Dim fileName As String
                    fileName = ""
                    ' Every file lookup opens a fresh connection of its own, independent of the
                    ' settings connection closed above.
                    Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        'Определяем запрос
                        Dim cmd = New NpgsqlCommand("SELECT put FROM fotvx where dopn = " + Str(Session("nfnf")) + ";", con)
                        con.Open()

                        'Устанавливаем соединение с БД.
                        Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                        'Если есть строки
                        If reader.HasRows Then

                            'Нами будет обработан каждый элемент в строке
                            While reader.Read
                                ' With several fotvx rows for the same dopn, the path read last is
                                ' the one shown.
                                fileName = reader.GetString(0)
                            End While
                        Else

                            ' The empty case only writes a trace. fileName stays "", and the
                            ' button below is still made visible.
                            Console.WriteLine("No records returned.")

                        End If

                        reader.Close()
                        con.Close()

                    End Using
                    ' Trim removes padding from the stored path before it is joined to the fixed
                    ' button text.
                    Button8.Text = "Открыть файл " + Trim(fileName)
                    Button8.Visible = True
                    ' When several file keys are set, the later SetFocus call in this request
                    ' decides where focus lands.
                    SetFocus(Button8)
                Else
                    Button8.Visible = False
                End If

                ' The attachment key reads vxpril by nono, not by dopn as the two photo-file
                ' tables do.
                If Session("nfnfp") > 0 Then
                    Dim fileName As String
                    fileName = ""
                    Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        'Определяем запрос
                        Dim cmd = New NpgsqlCommand("SELECT pdf FROM vxpril where nono = " + Str(Session("nfnfp")) + ";", con)
                        con.Open()

                        'Устанавливаем соединение с БД.
                        Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                        'Если есть строки
                        If reader.HasRows Then

                            'Нами будет обработан каждый элемент в строке
                            While reader.Read
                                ' As for the main file, the last matching vxpril row supplies the
                                ' name.
                                fileName = reader.GetString(0)
                            End While
                        Else

                            Console.WriteLine("No records returned.")

                        End If

                        reader.Close()
                        con.Close()

                    End Using
                    ' Button3 shows the attachment name from the pdf column.
                    Button3.Text = "Открыть файл " + Trim(fileName)
                    Button3.Visible = True
                    SetFocus(Button3)
                Else
                    Button3.Visible = False
                End If

                ' The third file kind is read from avxof.foto1, again keyed by dopn.
                If Session("nfnfg") > 0 Then
                    Dim fileName As String
                    fileName = ""
                    Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        'Определяем запрос
                        Dim cmd = New NpgsqlCommand("SELECT foto1 FROM avxof where dopn = " + Str(Session("nfnfg")) + ";", con)
                        con.Open()

                        'Устанавливаем соединение с БД.
                        Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                        'Если есть строки
                        If reader.HasRows Then

                            'Нами будет обработан каждый элемент в строке
                            While reader.Read
                                fileName = reader.GetString(0)
                            End While
                        Else

                            Console.WriteLine("No records returned.")

                        End If

                        reader.Close()
                        con.Close()

                    End Using
                    Button5.Text = "Открыть файл " + Trim(fileName)
                    Button5.Visible = True
                    SetFocus(Button5)
                Else
                    Button5.Visible = False
                End If

                ' A URL that ends in "aspx" carries no query string, so this branch only shows
                ' what the session already holds. A URL with a query string takes the Else branch.
                ' That branch stores the requested number in the session and redirects to the bare
                ' page, so the detail panel and file buttons are drawn only on the second request.
                If Right(Request.Url.AbsoluteUri, 4) = "aspx" Then
                    If Session("nini") > 0 Then
                        ' Panel3 holds the list and Panel4 the incoming detail. Each branch makes
                        ' exactly one of Panel3 to Panel6 visible.
                        Panel3.Visible = False
                        ' Panel4 is the incoming detail. Panels 5 and 6 belong to the other two
                        ' types.
                        Panel4.Visible = True
                        Panel5.Visible = False
                        Panel6.Visible = False

                        ' The column order in this SELECT fixes the reader indices used below.
                        ' Adding or moving a column shifts every index after it.
                        Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                            'Определяем запрос
                            Dim cmd = New NpgsqlCommand("SELECT nmestonah,datt0,nosit,tip,otpr,Nish,Datish0,Pol,Dop5,tema," _
                                                        + "Dop6,dapo0,Dresol0,Dop4,Nashin,Nashdat0,dkk0,ktr,period,Dsnk0,Otmet,Mestonah," _
                                                        + "Dop1,Dop2,Dop3,foto2 FROM vx where nom = " + Str(Session("nini")) + ";", con)
                            ' nom goes into the query text through Str, so 42 becomes " 42" after
                            ' "nom =".
                            con.Open()


                            'Устанавливаем соединение с БД.
                            Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                            'Если есть строки
                            If reader.HasRows Then

                                'Нами будет обработан каждый элемент в строке
                                While reader.Read
                                    ' The trace reads ktr with GetBoolean, period with GetDecimal
                                    ' and every other column with GetString. Each column must hold
                                    ' its expected type and no NULL, or the detail view throws
                                    ' here, before any label is filled.
                                    Console.WriteLine(reader.GetString(0) & vbTab & reader.GetString(1) & vbTab & reader.GetString(2) & vbTab &
                                    reader.GetString(3) & vbTab & reader.GetString(4) & vbTab & reader.GetString(5) & vbTab &
                                    reader.GetString(6) & vbTab & reader.GetString(7) & vbTab & reader.GetString(8) & vbTab &
                                    reader.GetString(9) & vbTab & reader.GetString(10) & vbTab & reader.GetString(11) & vbTab &
                                    reader.GetString(12) & vbTab & reader.GetString(13) & vbTab & reader.GetString(14) & vbTab &
                                    reader.GetString(15) & vbTab & reader.GetString(16) & vbTab & reader.GetBoolean(17) & vbTab &
                                    reader.GetDecimal(18) & vbTab & reader.GetString(19) & vbTab & reader.GetString(20) & vbTab &
                                    reader.GetString(21) & vbTab & reader.GetString(22) & vbTab & reader.GetString(23) & vbTab &
                                    reader.GetString(24) & vbTab & reader.GetString(25))
                                    ' Nomervx shows nmestonah, the register number that the list
                                    ' sorts either as text or through nmm. The indices follow the
                                    ' SELECT order above.
                                    Nomervx.Text = reader.GetString(0)
                                    Datvx.Text = reader.GetString(1)
                                    Nositvx.Text = reader.GetString(2)
                                    Tipvx.Text = reader.GetString(3)
                                    Otprvx.Text = reader.GetString(4)
                                    Nishvx.Text = reader.GetString(5)
                                    Datishvx.Text = reader.GetString(6)
                                    ' Polvx shows Pol, one of the columns the access check
                                    ' compares exactly with the user name.
                                    Polvx.Text = reader.GetString(7)
                                    Dop5vx.Text = reader.GetString(8)
                                    ' Temavx shows tema, which is also one of the columns the
                                    ' incoming search looks in.
                                    Temavx.Text = reader.GetString(9)
                                    ' Dop6vx shows Dop6, which the access check also compares
                                    ' exactly with the user name.
                                    Dop6vx.Text = reader.GetString(10)
                                    Dapovx.Text = reader.GetString(11)
                                    Dresolvx.Text = reader.GetString(12)
                                    Dop4vx.Text = reader.GetString(13)
                                    Nashinvx.Text = reader.GetString(14)
                                    Nashdatvx.Text = reader.GetString(15)
                                    Dkkvx.Text = reader.GetString(16)
                                    ' ktr is the flag the "На контроле" list tests on vx. Here it
                                    ' is shown as "Да" or "Нет".
                                    If reader.GetBoolean(17) = True Then
                                        Ktrvx.Text = "Да"
                                    Else
                                        Ktrvx.Text = "Нет"
                                    End If
                                    ' period values 0 to 3 each map to a label. Any other value
                                    ' leaves Periodvx with its previous text.
                                    If reader.GetDecimal(18) = 0 Then
                                        ' Example: period 2 gives "Ежеквартально". The four tests
                                        ' compare the same value, so at most one of them sets the
                                        ' text.
                                        Periodvx.Text = "Разово"
                                    End If
                                    If reader.GetDecimal(18) = 1 Then
                                        Periodvx.Text = "Ежемесячно"
                                    End If
                                    If reader.GetDecimal(18) = 2 Then
                                        Periodvx.Text = "Ежеквартально"
                                    End If
                                    If reader.GetDecimal(18) = 3 Then
                                        Periodvx.Text = "Ежегодно"
                                    End If
                                    ' Dsnkvx shows dsnk0. Whether this column is empty decides
                                    ' which of the two incoming execution lists the document
                                    ' appears in.
                                    Dsnkvx.Text = reader.GetString(19)
                                    Otmetvx.Text = reader.GetString(20)
                                    ' Mestonahvx shows Mestonah, a different column from the
                                    ' nmestonah shown in Nomervx.
                                    Mestonahvx.Text = reader.GetString(21)
                                    Dop1vx.Text = reader.GetString(22)
                                    Dop2vx.Text = reader.GetString(23)
                                    Dop3vx.Text = reader.GetString(24)

                                    ' Panel7 offers the extra file named in foto2 and stays hidden
                                    ' when that name is blank.
                                    If Trim(reader.GetString(25)) = "" Then
                                        Panel7.Visible = False
                                    Else
                                        ' Button9 shows the foto2 name trimmed. Label1 gets its
                                        ' caption here only, so it is set only while Panel7 is
                                        ' shown.
                                        Button9.Text = "Открыть файл " + Trim(reader.GetString(25))
                                        Label1.Text = "Произвольный файл: "
                                        Panel7.Visible = True
                                    End If
                                End While
                            Else

                                Console.WriteLine("No rows found.")

                            End If

                            reader.Close()
                            con.Close()

                        End Using

                    Else
                        ' With no document selected, the list returns and Session("nini") is set
                        ' to 0.
                        Panel3.Visible = True
                        Panel4.Visible = False
                        Panel5.Visible = False
                        Panel6.Visible = False
                        Session("nini") = 0
                    End If

                Else
                    ' The three file keys are cleared before any check. A file request that does
                    ' not pass the check below then cannot reuse a number stored on an earlier
                    ' request.
                    Session("nfnf") = 0
                    ' Session("nini") is not among the keys cleared here, so a document number
                    ' stored earlier survives a request that carries a file key.
                    Session("nfnfp") = 0
                    Session("nfnfg") = 0

                    ' When viv is False, the number from the URL is stored without comparing
                    ' the document's people to this user. The list queries for this level likewise
                    ' filter only by org.
                    If viv = False Then

                        ' queryKey holds a single value, so at most one of these four tests
                        ' matches in a request.
                        If queryKey = "id=" Then
                            ' CInt throws InvalidCastException for text that is not numeric. One
                            ' example is the empty value left by a URL ending in "id=". The
                            ' request then stops before the redirect.
                            Session("nini") = CInt(queryValue)
                        End If
                        If queryKey = "if=" Then
                            ' On this path the file key is stored as the URL gives it. No table is
                            ' read to check it.
                            Session("nfnf") = CInt(queryValue)
                        End If
                        If queryKey = "ip=" Then
                            Session("nfnfp") = CInt(queryValue)
                        End If
                        If queryKey = "ig=" Then
                            Session("nfnfg") = CInt(queryValue)
                        End If
                        ' Response.Redirect ends the request here by default, so nothing below it
                        ' runs. The next request has a URL ending in "aspx" and takes the display
                        ' branch.
                        Response.Redirect("Default.aspx")
                    Else

                        ' Otherwise each key is stored only after the document it belongs to names
                        ' this user. The file keys were zeroed just above, so a missing row or a
                        ' failed check leaves them at 0. Session("nini") is not zeroed first, so
                        ' when no vx row has that nom it keeps its earlier value.
                        If queryKey = "id=" Then
                            ' coalesce turns NULL otvall values into '' because GetString cannot
                            ' read NULL. The other columns selected here are read the same way, so
                            ' they must not be NULL.
                            Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                'Определяем запрос
                                Dim cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5, Pol, Dop6, coalesce(otvall, ''),coalesce(otvall1, ''), coalesce(otvall2, ''), coalesce(otvall3, '')" _
                                                            + " FROM vx where nom = @bb;", con)
                                ' Here the URL number is bound as the @bb parameter instead of
                                ' being written into the SQL text. CInt runs first, so text that
                                ' is not numeric throws before the query is sent.
                                cmd.Parameters.AddWithValue("@bb", CInt(queryValue))

                                con.Open()


                                'Устанавливаем соединение с БД.
                                Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetString(0) + vbTab + reader.GetString(1) + vbTab + reader.GetString(2) + vbTab + reader.GetString(3) + vbTab + reader.GetString(4) + vbTab + reader.GetString(5) + vbTab + reader.GetString(6) + vbTab + reader.GetString(7) + vbTab + reader.GetString(8) + vbTab + reader.GetString(9) + vbTab + reader.GetString(10))
                                        ' Incoming access rule. pop1 to pop5 must equal, after
                                        ' Trim, either the user name or the name in
                                        ' Session("aad"). Pol and Dop6 must equal the user name.
                                        ' The four otvall columns only need to contain the user
                                        ' name somewhere in their text. If several rows share the
                                        ' nom, the last row read decides.
                                        If (Trim(reader.GetString(0)) = Session("usverr")) Or (Trim(reader.GetString(1)) = Session("usverr")) Or (Trim(reader.GetString(2)) = Session("usverr")) Or (Trim(reader.GetString(3)) = Session("usverr")) Or (Trim(reader.GetString(4)) = Session("usverr")) Or
                                        (Trim(reader.GetString(0)) = Session("aad")) Or (Trim(reader.GetString(1)) = Session("aad")) Or (Trim(reader.GetString(2)) = Session("aad")) Or (Trim(reader.GetString(3)) = Session("aad")) Or (Trim(reader.GetString(4)) = Session("aad")) Or
                                            (Trim(reader.GetString(5)) = Session("usverr")) Or (Trim(reader.GetString(6)) = Session("usverr")) Or (InStr(1, Trim(reader.GetString(7)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(8)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(9)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(10)), Session("usverr")) > 0) Then
                                            ' The stored number is the URL value, which equals
                                            ' this row's nom. InStr returns 1 when it finds "Bo"
                                            ' in "Bob, Al", so any otvall text that contains the
                                            ' user name as a substring passes this part of the
                                            ' test.
                                            Session("nini") = CInt(queryValue)
                                        Else
                                            ' A failing row sets the key to 0 even when an earlier
                                            ' request had stored a number. The next bare request
                                            ' then shows the list.
                                            Session("nini") = 0
                                        End If

                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()
                                con.Close()

                            End Using
                        End If

                        ' For a file, the check runs on the document the file belongs to, in two
                        ' steps over one connection: fotvx gives the document number, and vx gives
                        ' the people named on that document.
                        If queryKey = "if=" Then
                            Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                'Определяем запрос
                                Dim parentNom As Decimal
                                ' A file row points to its document through nnreg, and the check
                                ' then runs on that document. Without a file row, parentNom stays 0
                                ' and the second query looks for document 0. When that finds
                                ' nothing, Session("nfnf") keeps the 0 set above.
                                Dim cmd = New NpgsqlCommand("SELECT nnreg FROM fotvx where dopn = @bb;", con)
                                cmd.Parameters.AddWithValue("@bb", CInt(queryValue))
                                con.Open()

                                'Устанавливаем соединение с БД.
                                Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetDecimal(0))
                                        ' With several fotvx rows for the same dopn, the nnreg
                                        ' read last decides which document is checked.
                                        parentNom = reader.GetDecimal(0)


                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()

                                ' Str of a Decimal puts a leading space before a non-negative
                                ' value and uses a period for any fraction. For 12 the WHERE
                                ' therefore reads "nom =  12".
                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5, Pol, Dop6, coalesce(otvall, ''),coalesce(otvall1, ''), coalesce(otvall2, ''), coalesce(otvall3, '')" _
                                                            + " FROM vx where nom = " + Str(parentNom) + ";", con)

                                reader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetString(0) + vbTab + reader.GetString(1) + vbTab + reader.GetString(2) + vbTab + reader.GetString(3) + vbTab + reader.GetString(4) + vbTab + reader.GetString(5) + vbTab + reader.GetString(6) + vbTab + reader.GetString(7) + vbTab + reader.GetString(8) + vbTab + reader.GetString(9) + vbTab + reader.GetString(10))
                                        If (Trim(reader.GetString(0)) = Session("usverr")) Or (Trim(reader.GetString(1)) = Session("usverr")) Or (Trim(reader.GetString(2)) = Session("usverr")) Or (Trim(reader.GetString(3)) = Session("usverr")) Or (Trim(reader.GetString(4)) = Session("usverr")) Or
                                        (Trim(reader.GetString(0)) = Session("aad")) Or (Trim(reader.GetString(1)) = Session("aad")) Or (Trim(reader.GetString(2)) = Session("aad")) Or (Trim(reader.GetString(3)) = Session("aad")) Or (Trim(reader.GetString(4)) = Session("aad")) Or
                                        (Trim(reader.GetString(5)) = Session("usverr")) Or (Trim(reader.GetString(6)) = Session("usverr")) Or (InStr(1, Trim(reader.GetString(7)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(8)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(9)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(10)), Session("usverr")) > 0) Then
                                            ' The stored key is the fotvx dopn from the URL, not
                                            ' the document's nom. The display block above looks
                                            ' the file up again by that dopn.
                                            Session("nfnf") = CInt(queryValue)
                                        Else
                                            Session("nfnf") = 0
                                        End If

                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()
                                con.Close()

                            End Using
                        End If

                        ' Attachments use vxpril, which links through nono and nomm instead of
                        ' dopn and nnreg.
                        If queryKey = "ip=" Then
                            Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                'Определяем запрос
                                Dim parentNom As Decimal
                                ' An attachment row in vxpril points to its document through nomm
                                ' rather than nnreg. A missing row leaves parentNom at 0.
                                Dim cmd = New NpgsqlCommand("SELECT nomm FROM vxpril where nono = @bb;", con)
                                cmd.Parameters.AddWithValue("@bb", CInt(queryValue))
                                con.Open()

                                'Устанавливаем соединение с БД.
                                Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetDecimal(0))
                                        ' When several vxpril rows share the nono, the last one
                                        ' read sets the parent.
                                        parentNom = reader.GetDecimal(0)


                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()

                                ' The attachment is checked by the same incoming rule, applied to
                                ' the document found through nomm.
                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5, Pol, Dop6, coalesce(otvall, ''),coalesce(otvall1, ''), coalesce(otvall2, ''), coalesce(otvall3, '')" _
                                                            + " FROM vx where nom = " + Str(parentNom) + ";", con)

                                reader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetString(0) + vbTab + reader.GetString(1) + vbTab + reader.GetString(2) + vbTab + reader.GetString(3) + vbTab + reader.GetString(4) + vbTab + reader.GetString(5) + vbTab + reader.GetString(6) + vbTab + reader.GetString(7) + vbTab + reader.GetString(8) + vbTab + reader.GetString(9) + vbTab + reader.GetString(10))
                                        If (Trim(reader.GetString(0)) = Session("usverr")) Or (Trim(reader.GetString(1)) = Session("usverr")) Or (Trim(reader.GetString(2)) = Session("usverr")) Or (Trim(reader.GetString(3)) = Session("usverr")) Or (Trim(reader.GetString(4)) = Session("usverr")) Or
                                        (Trim(reader.GetString(0)) = Session("aad")) Or (Trim(reader.GetString(1)) = Session("aad")) Or (Trim(reader.GetString(2)) = Session("aad")) Or (Trim(reader.GetString(3)) = Session("aad")) Or (Trim(reader.GetString(4)) = Session("aad")) Or
                                        (Trim(reader.GetString(5)) = Session("usverr")) Or (Trim(reader.GetString(6)) = Session("usverr")) Or (InStr(1, Trim(reader.GetString(7)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(8)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(9)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(10)), Session("usverr")) > 0) Then
                                            ' The stored key is the vxpril nono from the URL. The
                                            ' display block reads pdf by that key.
                                            Session("nfnfp") = CInt(queryValue)
                                        Else
                                            Session("nfnfp") = 0
                                        End If

                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()
                                con.Close()

                            End Using
                        End If

                        ' The avxof lookup follows the fotvx pattern: dopn comes from the URL, and
                        ' nnreg leads to the document.
                        If queryKey = "ig=" Then
                            Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                'Определяем запрос
                                Dim parentNom As Decimal
                                ' An avxof row points to its document through nnreg, as for fotvx.
                                Dim cmd = New NpgsqlCommand("SELECT nnreg FROM avxof where dopn = @bb;", con)
                                cmd.Parameters.AddWithValue("@bb", CInt(queryValue))
                                con.Open()

                                'Устанавливаем соединение с БД.
                                Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetDecimal(0))
                                        parentNom = reader.GetDecimal(0)


                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()

                                ' The parent check repeats the incoming rule unchanged, including
                                ' the otvall containment test.
                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5, Pol, Dop6, coalesce(otvall, ''),coalesce(otvall1, ''), coalesce(otvall2, ''), coalesce(otvall3, '')" _
                                                            + " FROM vx where nom = " + Str(parentNom) + ";", con)

                                reader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetString(0) + vbTab + reader.GetString(1) + vbTab + reader.GetString(2) + vbTab + reader.GetString(3) + vbTab + reader.GetString(4) + vbTab + reader.GetString(5) + vbTab + reader.GetString(6) + vbTab + reader.GetString(7) + vbTab + reader.GetString(8) + vbTab + reader.GetString(9) + vbTab + reader.GetString(10))
                                        If (Trim(reader.GetString(0)) = Session("usverr")) Or (Trim(reader.GetString(1)) = Session("usverr")) Or (Trim(reader.GetString(2)) = Session("usverr")) Or (Trim(reader.GetString(3)) = Session("usverr")) Or (Trim(reader.GetString(4)) = Session("usverr")) Or
                                        (Trim(reader.GetString(0)) = Session("aad")) Or (Trim(reader.GetString(1)) = Session("aad")) Or (Trim(reader.GetString(2)) = Session("aad")) Or (Trim(reader.GetString(3)) = Session("aad")) Or (Trim(reader.GetString(4)) = Session("aad")) Or
                                        (Trim(reader.GetString(5)) = Session("usverr")) Or (Trim(reader.GetString(6)) = Session("usverr")) Or (InStr(1, Trim(reader.GetString(7)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(8)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(9)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(10)), Session("usverr")) > 0) Then
                                            ' Stores the avxof dopn. The display block reads foto1
                                            ' by that key on the next request.
                                            Session("nfnfg") = CInt(queryValue)
                                        Else
                                            Session("nfnfg") = 0
                                        End If

                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()
                                con.Close()

                            End Using
                        End If

                        ' The redirect happens whether or not the check passed. A failed check
                        ' leaves the key at 0, so the next request shows the list or no file
                        ' button.
                        Response.Redirect("Default.aspx")
                    End If


                End If

            End If


            ' In the outgoing block only "id=", "if=" and "ig=" are acted on, and the file keys
            ' point into fotis and aisof. Session("nfnfp") is neither shown nor cleared here.
            If DropDownList1.SelectedValue = "Исходящие" Then
                ' Outgoing main files are kept in fotis and read by dopn, as fotvx is for
                ' incoming.
                If Session("nfnf") > 0 Then
                    Dim fileName As String
                    fileName = ""
                    Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        'Определяем запрос
                        Dim cmd = New NpgsqlCommand("SELECT put FROM fotis where dopn = " + Str(Session("nfnf")) + ";", con)
                        con.Open()

                        'Устанавливаем соединение с БД.
                        Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                        'Если есть строки
                        If reader.HasRows Then

                            'Нами будет обработан каждый элемент в строке
                            While reader.Read
                                ' The last fotis row read supplies the name.
                                fileName = reader.GetString(0)


                            End While
                        Else

                            Console.WriteLine("No records returned.")

                        End If

                        reader.Close()
                        con.Close()

                    End Using
                    ' If no fotis row matches, fileName stays "" and the button shows only the fixed
                    ' text.
                    Button1.Text = "Открыть файл " + Trim(fileName)
                    Button1.Visible = True
                    SetFocus(Button1)
                Else
                    Button1.Visible = False
                End If
                ' The second outgoing file kind is read from aisof.foto1 by dopn.
                If Session("nfnfg") > 0 Then
                    Dim fileName As String
                    fileName = ""
                    Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        'Определяем запрос
                        Dim cmd = New NpgsqlCommand("SELECT foto1 FROM aisof where dopn = " + Str(Session("nfnfg")) + ";", con)
                        con.Open()

                        'Устанавливаем соединение с БД.
                        Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                        'Если есть строки
                        If reader.HasRows Then

                            'Нами будет обработан каждый элемент в строке
                            While reader.Read
                                ' With several aisof rows for the key, the last one read names the
                                ' button.
                                fileName = reader.GetString(0)
                            End While
                        Else

                            Console.WriteLine("No records returned.")

                        End If

                        reader.Close()
                        con.Close()

                    End Using
                    Button6.Text = "Открыть файл " + Trim(fileName)
                    Button6.Visible = True
                    SetFocus(Button6)
                Else
                    Button6.Visible = False
                End If

                ' The same bare-URL test chooses between showing and storing, here for outgoing
                ' documents.
                If Right(Request.Url.AbsoluteUri, 4) = "aspx" Then
                    If Session("nini") > 0 Then
                        ' Panel5 holds the outgoing detail. The list and the other two detail
                        ' panels are hidden.
                        Panel3.Visible = False
                        Panel4.Visible = False
                        Panel5.Visible = True
                        Panel6.Visible = False

                        ' The outgoing document is read from ish by nomis, written into the query
                        ' with Str as nom is for vx.
                        Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                            'Определяем запрос
                            Dim cmd = New NpgsqlCommand("SELECT nmestonah,datt0,vxnom,dvxo0,nosit,tip,pol,nvxpol,dpol0,otprav,ispol,namdok,tema," _
                                                        + "Mestonah,dsk0,kon,period,datisp0,Dop1,Dop2,Dop3,foto2,doppol1,doppol2,doppol3,doppol4,blank FROM ish where nomis = " + Str(Session("nini")) + ";", con)
                            con.Open()


                            'Устанавливаем соединение с БД.
                            Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                            'Если есть строки
                            If reader.HasRows Then

                                'Нами будет обработан каждый элемент в строке
                                While reader.Read
                                    ' kon is read with GetBoolean and period with GetDecimal.
                                    ' Every other column, blank included, is read with GetString
                                    ' and so must not be NULL.
                                    Console.WriteLine(reader.GetString(0) & vbTab & reader.GetString(1) & vbTab & reader.GetString(2) & vbTab & reader.GetString(3) & vbTab & reader.GetString(4) & vbTab &
                                    reader.GetString(5) & vbTab & reader.GetString(6) & vbTab & reader.GetString(7) & vbTab & reader.GetString(8) & vbTab &
                                    reader.GetString(9) & vbTab & reader.GetString(10) & vbTab & reader.GetString(11) & vbTab & reader.GetString(12) & vbTab &
                                    reader.GetString(13) & vbTab & reader.GetString(14) & vbTab & reader.GetBoolean(15) & vbTab &
                                    reader.GetDecimal(16) & vbTab & reader.GetString(17) & vbTab & reader.GetString(18) & vbTab &
                                    reader.GetString(19) & vbTab & reader.GetString(20) & vbTab & reader.GetString(21) & vbTab &
                                    reader.GetString(22) & vbTab & reader.GetString(23) & vbTab & reader.GetString(24) & vbTab & reader.GetString(25) & vbTab & reader.GetString(26))
                                    ' The register number and the blank column are joined by one
                                    ' space, each trimmed first.
                                    Nomeris.Text = Trim(reader.GetString(0)) + " " + Trim(reader.GetString(26))
                                    Datis.Text = reader.GetString(1)
                                    ' Nomvxis shows vxnom and Datvxis shows dvxo0, at indices 2
                                    ' and 3.
                                    Nomvxis.Text = reader.GetString(2)
                                    Datvxis.Text = reader.GetString(3)
                                    Nositis.Text = reader.GetString(4)
                                    Tipis.Text = reader.GetString(5)
                                    ' polisText builds the recipient text from pol, at index 6,
                                    ' and doppol1 to doppol4, at indices 22 to 25.
                                    Dim polisText As String
                                    ' pol and doppol1 to doppol4 form one comma-separated list,
                                    ' and blank entries are skipped. Example: pol "A", doppol1
                                    ' "B", doppol2 "" and doppol3 "C" give "A, B, C".
                                    polisText = Trim(reader.GetString(6))


                                    ' An empty Then part makes each test read as "append only when
                                    ' not blank". pol itself is not tested, so a blank pol with
                                    ' doppol1 "B" gives ", B".
                                    If Trim(reader.GetString(22)) = "" Then
                                    Else
                                        polisText = polisText + ", " + Trim(reader.GetString(22))
                                    End If
                                    If Trim(reader.GetString(23)) = "" Then
                                    Else
                                        polisText = polisText + ", " + Trim(reader.GetString(23))
                                    End If
                                    If Trim(reader.GetString(24)) = "" Then
                                    Else
                                        polisText = polisText + ", " + Trim(reader.GetString(24))
                                    End If
                                    If Trim(reader.GetString(25)) = "" Then
                                    Else
                                        polisText = polisText + ", " + Trim(reader.GetString(25))
                                    End If
                                    Polis.Text = polisText
                                    Nvxpolis.Text = reader.GetString(7)
                                    Dpolis.Text = reader.GetString(8)
                                    Otpravis.Text = reader.GetString(9)
                                    Ispolis.Text = reader.GetString(10)
                                    Namdokis.Text = reader.GetString(11)
                                    Temais.Text = reader.GetString(12)
                                    Mestonahis.Text = reader.GetString(13)
                                    ' Dskis shows dsk0, the column the outgoing list turns into
                                    ' the dsk date.
                                    Dskis.Text = reader.GetString(14)
                                    ' kon is shown as "Да" or "Нет".
                                    If reader.GetBoolean(15) = True Then
                                        Konis.Text = "Да"
                                    Else
                                        Konis.Text = "Нет"
                                    End If
                                    ' Same period labels as for incoming documents. A value
                                    ' outside 0 to 3 leaves the previous text.
                                    If reader.GetDecimal(16) = 0 Then
                                        Periodis.Text = "Разово"
                                    End If
                                    If reader.GetDecimal(16) = 1 Then
                                        Periodis.Text = "Ежемесячно"
                                    End If
                                    If reader.GetDecimal(16) = 2 Then
                                        Periodis.Text = "Ежеквартально"
                                    End If
                                    If reader.GetDecimal(16) = 3 Then
                                        Periodis.Text = "Ежегодно"
                                    End If
                                    ' Datispis shows datisp0. Whether it is empty decides which of
                                    ' the outgoing execution lists holds the document.
                                    Datispis.Text = reader.GetString(17)
                                    Dop1is.Text = reader.GetString(18)
                                    Dop2is.Text = reader.GetString(19)
                                    Dop3is.Text = reader.GetString(20)
                                    ' Panel8 is shown only when foto2 names a file.
                                    If Trim(reader.GetString(21)) = "" Then
                                        Panel8.Visible = False
                                    Else
                                        ' Button10 shows the foto2 name. Label2 gets its caption
                                        ' only while Panel8 is shown.
                                        Button10.Text = "Открыть файл " + Trim(reader.GetString(21))
                                        Label2.Text = "Произвольный файл: "
                                        Panel8.Visible = True
                                    End If
                                End While
                            Else

                                Console.WriteLine("No rows found.")

                            End If

                            reader.Close()
                            con.Close()

                        End Using

                    Else
                        ' With no outgoing document selected, the list panel returns, as it does
                        ' for incoming documents.
                        Panel3.Visible = True
                        Panel4.Visible = False
                        Panel5.Visible = False
                        Panel6.Visible = False
                        Session("nini") = 0
                    End If

                Else

                    ' Only the two outgoing file keys are cleared. An "ip=" URL under this type
                    ' matches none of the tests below and only redirects.
                    Session("nfnf") = 0
                    Session("nfnfg") = 0

                    ' Same store-and-redirect rule as for incoming documents, without the "ip="
                    ' key.
                    If viv = False Then

                        If queryKey = "id=" Then
                            Session("nini") = CInt(queryValue)
                        End If
                        If queryKey = "if=" Then
                            Session("nfnf") = CInt(queryValue)
                        End If
                        If queryKey = "ig=" Then
                            Session("nfnfg") = CInt(queryValue)
                        End If
                        Response.Redirect("Default.aspx")
                    Else

                        ' The outgoing check reads ish by nomis and selects seven columns, none of
                        ' them otvall lists.
                        If queryKey = "id=" Then
                            Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                'Определяем запрос
                                Dim cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5, Otprav, Ispol FROM ish where nomis = @bb;", con)
                                cmd.Parameters.AddWithValue("@bb", CInt(queryValue))
                                con.Open()


                                'Устанавливаем соединение с БД.
                                Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        ' The seven columns are read with GetString and none has a
                                        ' coalesce, so a NULL in pop1 to pop5, Otprav or Ispol
                                        ' throws here.
                                        Console.WriteLine(reader.GetString(0) + vbTab + reader.GetString(1) + vbTab + reader.GetString(2) +
                                                         vbTab + reader.GetString(3) + vbTab + reader.GetString(4) +
                                                         vbTab + reader.GetString(5) + vbTab + reader.GetString(6))
                                        ' Outgoing access rule. pop1 to pop5 must equal the user
                                        ' or Session("aad"), or Otprav or Ispol must equal the
                                        ' user. All of these are exact matches after Trim.
                                        If (Trim(reader.GetString(0)) = Session("usverr")) Or (Trim(reader.GetString(1)) = Session("usverr")) Or (Trim(reader.GetString(2)) = Session("usverr")) Or (Trim(reader.GetString(3)) = Session("usverr")) Or (Trim(reader.GetString(4)) = Session("usverr")) Or
                                            (Trim(reader.GetString(0)) = Session("aad")) Or (Trim(reader.GetString(1)) = Session("aad")) Or (Trim(reader.GetString(2)) = Session("aad")) Or (Trim(reader.GetString(3)) = Session("aad")) Or (Trim(reader.GetString(4)) = Session("aad")) Or
                                            (Trim(reader.GetString(5)) = Session("usverr")) Or (Trim(reader.GetString(6)) = Session("usverr")) Then
                                            Session("nini") = CInt(queryValue)
                                        Else
                                            Session("nini") = 0
                                        End If

                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()
                                con.Close()

                            End Using
                        End If

                        ' For an outgoing file, fotis gives the document through nnreg and ish
                        ' gives the people named on it.
                        If queryKey = "if=" Then
                            Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                'Определяем запрос
                                Dim parentNom As Decimal
                                Dim cmd = New NpgsqlCommand("SELECT nnreg FROM fotis where dopn = @bb;", con)
                                cmd.Parameters.AddWithValue("@bb", CInt(queryValue))
                                con.Open()

                                'Устанавливаем соединение с БД.
                                Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetDecimal(0))
                                        parentNom = reader.GetDecimal(0)


                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()

                                ' This is the same parent lookup as for incoming files. A missing
                                ' fotis row leaves parentNom at 0.
                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5, Otprav, Ispol FROM ish where nomis = " + Str(parentNom) + ";", con)

                                ' The parent number is written into the SQL with Str, so a missing
                                ' fotis row makes this query look for nomis 0.
                                reader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetString(0) + vbTab + reader.GetString(1) + vbTab + reader.GetString(2) +
                                                         vbTab + reader.GetString(3) + vbTab + reader.GetString(4) +
                                                         vbTab + reader.GetString(5) + vbTab + reader.GetString(6))
                                        If (Trim(reader.GetString(0)) = Session("usverr")) Or (Trim(reader.GetString(1)) = Session("usverr")) Or (Trim(reader.GetString(2)) = Session("usverr")) Or (Trim(reader.GetString(3)) = Session("usverr")) Or (Trim(reader.GetString(4)) = Session("usverr")) Or
                                            (Trim(reader.GetString(0)) = Session("aad")) Or (Trim(reader.GetString(1)) = Session("aad")) Or (Trim(reader.GetString(2)) = Session("aad")) Or (Trim(reader.GetString(3)) = Session("aad")) Or (Trim(reader.GetString(4)) = Session("aad")) Or
                                            (Trim(reader.GetString(5)) = Session("usverr")) Or (Trim(reader.GetString(6)) = Session("usverr")) Then
                                            Session("nfnf") = CInt(queryValue)
                                        Else
                                            Session("nfnf") = 0
                                        End If

                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()
                                con.Close()

                            End Using
                        End If

                        ' aisof leads to the outgoing document through nnreg, the same way fotis
                        ' does.
                        If queryKey = "ig=" Then
                            Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                'Определяем запрос
                                Dim parentNom As Decimal
                                ' An aisof row points to its outgoing document through nnreg.
                                Dim cmd = New NpgsqlCommand("SELECT nnreg FROM aisof where dopn = @bb;", con)
                                cmd.Parameters.AddWithValue("@bb", CInt(queryValue))
                                con.Open()

                                'Устанавливаем соединение с БД.
                                Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetDecimal(0))
                                        parentNom = reader.GetDecimal(0)


                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()

                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5, Otprav, Ispol FROM ish where nomis = " + Str(parentNom) + ";", con)

                                reader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetString(0) + vbTab + reader.GetString(1) + vbTab + reader.GetString(2) +
                                                         vbTab + reader.GetString(3) + vbTab + reader.GetString(4) +
                                                         vbTab + reader.GetString(5) + vbTab + reader.GetString(6))
                                        If (Trim(reader.GetString(0)) = Session("usverr")) Or (Trim(reader.GetString(1)) = Session("usverr")) Or (Trim(reader.GetString(2)) = Session("usverr")) Or (Trim(reader.GetString(3)) = Session("usverr")) Or (Trim(reader.GetString(4)) = Session("usverr")) Or
                                            (Trim(reader.GetString(0)) = Session("aad")) Or (Trim(reader.GetString(1)) = Session("aad")) Or (Trim(reader.GetString(2)) = Session("aad")) Or (Trim(reader.GetString(3)) = Session("aad")) Or (Trim(reader.GetString(4)) = Session("aad")) Or
                                            (Trim(reader.GetString(5)) = Session("usverr")) Or (Trim(reader.GetString(6)) = Session("usverr")) Then
                                            ' Stores the aisof dopn, the key the aisof display
                                            ' above reads foto1 by.
                                            Session("nfnfg") = CInt(queryValue)
                                        Else
                                            Session("nfnfg") = 0
                                        End If

                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()
                                con.Close()

                            End Using
                        End If

                        Response.Redirect("Default.aspx")
                    End If
                End If

            End If

            ' In the internal block the file keys point into fotvnu, vnpril and avnof, and the
            ' document comes from vnu by nomis.
            If DropDownList1.SelectedValue = "Внутренние" Then
                ' Internal main files come from fotvnu, keyed by dopn.
                If Session("nfnf") > 0 Then
                    Dim fileName As String
                    fileName = ""
                    Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        'Определяем запрос
                        Dim cmd = New NpgsqlCommand("SELECT put FROM fotvnu where dopn = " + Str(Session("nfnf")) + ";", con)
                        con.Open()

                        'Устанавливаем соединение с БД.
                        Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                        'Если есть строки
                        If reader.HasRows Then

                            'Нами будет обработан каждый элемент в строке
                            While reader.Read
                                fileName = reader.GetString(0)
                            End While
                        Else

                            Console.WriteLine("No records returned.")

                        End If

                        reader.Close()
                        con.Close()

                    End Using
                    ' Button2 is the internal counterpart of Button8 and Button1.
                    Button2.Text = "Открыть файл " + Trim(fileName)
                    Button2.Visible = True
                    SetFocus(Button2)
                Else
                    Button2.Visible = False
                End If

                ' Internal attachments come from vnpril, keyed by nono as in vxpril.
                If Session("nfnfp") > 0 Then
                    Dim fileName As String
                    fileName = ""
                    Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        'Определяем запрос
                        Dim cmd = New NpgsqlCommand("SELECT pdf FROM vnpril where nono = " + Str(Session("nfnfp")) + ";", con)
                        con.Open()

                        'Устанавливаем соединение с БД.
                        Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                        'Если есть строки
                        If reader.HasRows Then

                            'Нами будет обработан каждый элемент в строке
                            While reader.Read
                                fileName = reader.GetString(0)
                            End While
                        Else

                            Console.WriteLine("No records returned.")

                        End If

                        reader.Close()
                        con.Close()

                    End Using

                    ' Button4 shows the vnpril pdf name.
                    Button4.Text = "Открыть файл " + Trim(fileName)
                    Button4.Visible = True
                    SetFocus(Button4)
                Else
                    Button4.Visible = False
                End If

                ' The internal second file kind is avnof.foto1, keyed by dopn.
                If Session("nfnfg") > 0 Then
                    Dim fileName As String
                    fileName = ""
                    Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        'Определяем запрос
                        Dim cmd = New NpgsqlCommand("SELECT foto1 FROM avnof where dopn = " + Str(Session("nfnfg")) + ";", con)
                        con.Open()

                        'Устанавливаем соединение с БД.
                        Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                        'Если есть строки
                        If reader.HasRows Then

                            'Нами будет обработан каждый элемент в строке
                            While reader.Read
                                fileName = reader.GetString(0)
                            End While
                        Else

                            Console.WriteLine("No records returned.")

                        End If

                        reader.Close()
                        con.Close()

                    End Using

                    Button7.Text = "Открыть файл " + Trim(fileName)
                    Button7.Visible = True
                    SetFocus(Button7)
                Else
                    Button7.Visible = False
                End If

                ' The same show-or-store split applies to internal documents.
                If Right(Request.Url.AbsoluteUri, 4) = "aspx" Then


                    If Session("nini") > 0 Then
                        Panel3.Visible = False
                        Panel4.Visible = False
                        Panel5.Visible = False
                        ' Panel6 holds the internal detail.
                        Panel6.Visible = True

                        ' vnu is read by nomis. Its SELECT order differs from those of vx and ish,
                        ' so the reader indices below cannot be copied between the three blocks.
                        Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                            'Определяем запрос
                            Dim cmd = New NpgsqlCommand("SELECT nmestonah,datt0,vxnom,tip,pol,otprav,ispol,dapo0,nosit,tema,Mestonah,dsk0,kon,period," _
                                                        + "datisp0,Dop1,Dop2,Dop3,foto2,poluch FROM vnu where nomis = " + Str(Session("nini")) + ";", con)
                            con.Open()


                            'Устанавливаем соединение с БД.
                            Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                            'Если есть строки
                            If reader.HasRows Then

                                'Нами будет обработан каждый элемент в строке
                                While reader.Read
                                    ' kon at index 12 and period at index 13 are read with
                                    ' GetBoolean and GetDecimal. Every other column, poluch
                                    ' included, is read as text.
                                    Console.WriteLine(reader.GetString(0) & vbTab & reader.GetString(1) & vbTab & reader.GetString(2) &
                                    vbTab & reader.GetString(3) & vbTab & reader.GetString(4) & vbTab &
                                    reader.GetString(5) & vbTab & reader.GetString(6) & vbTab & reader.GetString(7) & vbTab & reader.GetString(8) & vbTab &
                                    reader.GetString(9) & vbTab & reader.GetString(10) & vbTab & reader.GetString(11) & vbTab &
                                    reader.GetBoolean(12) & vbTab & reader.GetDecimal(13) & vbTab & reader.GetString(14) & vbTab &
                                    reader.GetString(15) & vbTab & reader.GetString(16) & vbTab & reader.GetString(17) & vbTab & reader.GetString(18) & vbTab & reader.GetString(19))
                                    Nomervnu.Text = reader.GetString(0)
                                    Datvnu.Text = reader.GetString(1)
                                    ' Dopnomvnu shows vxnom, at index 2.
                                    Dopnomvnu.Text = reader.GetString(2)
                                    Tipvnu.Text = reader.GetString(3)
                                    ' Polvnu shows poluch, the last selected column. pol, at index
                                    ' 4, goes to Rasprvnu.
                                    Polvnu.Text = reader.GetString(19)
                                    Rasprvnu.Text = reader.GetString(4)
                                    Otpravvn.Text = reader.GetString(5)
                                    Ispolvn.Text = reader.GetString(6)
                                    Dapovn.Text = reader.GetString(7)
                                    Nositvn.Text = reader.GetString(8)
                                    Temavn.Text = reader.GetString(9)
                                    Mestonahvn.Text = reader.GetString(10)
                                    Dskvn.Text = reader.GetString(11)
                                    If reader.GetBoolean(12) = True Then
                                        Konvn.Text = "Да"
                                    Else
                                        Konvn.Text = "Нет"
                                    End If
                                    ' Period labels follow the same 0 to 3 mapping as for vx and
                                    ' ish. Any other value leaves the previous text.
                                    If reader.GetDecimal(13) = 0 Then
                                        Periodvn.Text = "Разово"
                                    End If
                                    If reader.GetDecimal(13) = 1 Then
                                        Periodvn.Text = "Ежемесячно"
                                    End If
                                    If reader.GetDecimal(13) = 2 Then
                                        Periodvn.Text = "Ежеквартально"
                                    End If
                                    If reader.GetDecimal(13) = 3 Then
                                        Periodvn.Text = "Ежегодно"
                                    End If
                                    ' Datispvn shows datisp0, the column the internal status lists
                                    ' test.
                                    Datispvn.Text = reader.GetString(14)
                                    Dop1vn.Text = reader.GetString(15)
                                    Dop2vn.Text = reader.GetString(16)
                                    Dop3vn.Text = reader.GetString(17)
                                    ' Panel9 is shown only when foto2 names a file.
                                    If Trim(reader.GetString(18)) = "" Then
                                        Panel9.Visible = False
                                    Else
                                        ' Button11 shows the foto2 name. Label3 gets its caption
                                        ' only while Panel9 is shown.
                                        Button11.Text = "Открыть файл " + Trim(reader.GetString(18))
                                        Label3.Text = "Произвольный файл: "
                                        Panel9.Visible = True
                                    End If
                                End While
                            Else

                                Console.WriteLine("No rows found.")

                            End If

                            reader.Close()
                            con.Close()

                        End Using

                    Else
                        Panel3.Visible = True
                        Panel4.Visible = False
                        Panel5.Visible = False
                        Panel6.Visible = False
                        Session("nini") = 0
                    End If

                Else

                    ' All three internal file keys are cleared before the checks, as for incoming
                    ' documents.
                    Session("nfnf") = 0
                    Session("nfnfp") = 0
                    Session("nfnfg") = 0

                    If viv = False Then

                        If queryKey = "id=" Then
                            Session("nini") = CInt(queryValue)
                        End If
                        If queryKey = "if=" Then
                            Session("nfnf") = CInt(queryValue)
                        End If
                        If queryKey = "ip=" Then
                            Session("nfnfp") = CInt(queryValue)
                        End If
                        If queryKey = "ig=" Then
                            Session("nfnfg") = CInt(queryValue)
                        End If
                        Response.Redirect("Default.aspx")
                    Else

                        ' The internal check selects twelve columns: pop1 to pop5; then poluch,
                        ' Otprav and Ispol, compared exactly; then the four otvall lists under
                        ' coalesce.
                        If queryKey = "id=" Then
                            Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                'Определяем запрос
                                Dim cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5, poluch, Otprav, Ispol, coalesce(otvall, ''),coalesce(otvall1, ''), coalesce(otvall2, ''), coalesce(otvall3, '')" _
                                                            + " FROM vnu where nomis = @bb;", con)
                                cmd.Parameters.AddWithValue("@bb", CInt(queryValue))

                                con.Open()


                                'Устанавливаем соединение с БД.
                                Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        ' pop1 to pop5, poluch, Otprav and Ispol are read with
                                        ' GetString and have no coalesce, so none of them may be
                                        ' NULL in the matched row.
                                        Console.WriteLine(reader.GetString(0) + vbTab + reader.GetString(1) + vbTab + reader.GetString(2) + vbTab + reader.GetString(3) + vbTab + reader.GetString(4) + vbTab + reader.GetString(5) + vbTab + reader.GetString(6) _
                                                          + vbTab + reader.GetString(7) + vbTab + reader.GetString(8) + vbTab + reader.GetString(9) + vbTab + reader.GetString(10) + vbTab + reader.GetString(11))
                                        ' Internal access rule. pop1 to pop5 must equal the user
                                        ' or Session("aad"), or poluch, Otprav or Ispol must equal
                                        ' the user exactly. The four otvall columns only need to
                                        ' contain the user name.
                                        If (Trim(reader.GetString(0)) = Session("usverr")) Or (Trim(reader.GetString(1)) = Session("usverr")) Or (Trim(reader.GetString(2)) = Session("usverr")) Or (Trim(reader.GetString(3)) = Session("usverr")) Or (Trim(reader.GetString(4)) = Session("usverr")) Or
                                        (Trim(reader.GetString(0)) = Session("aad")) Or (Trim(reader.GetString(1)) = Session("aad")) Or (Trim(reader.GetString(2)) = Session("aad")) Or (Trim(reader.GetString(3)) = Session("aad")) Or (Trim(reader.GetString(4)) = Session("aad")) Or
                                        (Trim(reader.GetString(5)) = Session("usverr")) Or (Trim(reader.GetString(6)) = Session("usverr")) Or (Trim(reader.GetString(7)) = Session("usverr")) Or (InStr(1, Trim(reader.GetString(8)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(9)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(10)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(11)), Session("usverr")) > 0) Then
                                            Session("nini") = CInt(queryValue)
                                        Else
                                            Session("nini") = 0
                                        End If
                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()
                                con.Close()

                            End Using
                        End If


                        ' fotvnu leads to the internal document through nnreg.
                        If queryKey = "if=" Then
                            Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                'Определяем запрос
                                Dim parentNom As Decimal
                                Dim cmd = New NpgsqlCommand("SELECT nnreg FROM fotvnu where dopn = @bb;", con)
                                cmd.Parameters.AddWithValue("@bb", CInt(queryValue))
                                con.Open()

                                'Устанавливаем соединение с БД.
                                Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetDecimal(0))
                                        parentNom = reader.GetDecimal(0)


                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()

                                ' The parent number is written into the SQL with Str. A missing
                                ' fotvnu row leaves it at 0, and the query then looks for nomis 0.
                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5, poluch, Otprav, Ispol, coalesce(otvall, ''),coalesce(otvall1, ''), coalesce(otvall2, ''), coalesce(otvall3, '')" _
                                                            + " FROM vnu where nomis = " + Str(parentNom) + ";", con)

                                reader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetString(0) + vbTab + reader.GetString(1) + vbTab + reader.GetString(2) + vbTab + reader.GetString(3) + vbTab + reader.GetString(4) + vbTab + reader.GetString(5) + vbTab + reader.GetString(6) _
                                                          + vbTab + reader.GetString(7) + vbTab + reader.GetString(8) + vbTab + reader.GetString(9) + vbTab + reader.GetString(10) + vbTab + reader.GetString(11))
                                        If (Trim(reader.GetString(0)) = Session("usverr")) Or (Trim(reader.GetString(1)) = Session("usverr")) Or (Trim(reader.GetString(2)) = Session("usverr")) Or (Trim(reader.GetString(3)) = Session("usverr")) Or (Trim(reader.GetString(4)) = Session("usverr")) Or
                                        (Trim(reader.GetString(0)) = Session("aad")) Or (Trim(reader.GetString(1)) = Session("aad")) Or (Trim(reader.GetString(2)) = Session("aad")) Or (Trim(reader.GetString(3)) = Session("aad")) Or (Trim(reader.GetString(4)) = Session("aad")) Or
                                        (Trim(reader.GetString(5)) = Session("usverr")) Or (Trim(reader.GetString(6)) = Session("usverr")) Or (Trim(reader.GetString(7)) = Session("usverr")) Or (InStr(1, Trim(reader.GetString(8)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(9)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(10)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(11)), Session("usverr")) > 0) Then
                                            ' Stores the fotvnu dopn, the key the internal display
                                            ' reads put by.
                                            Session("nfnf") = CInt(queryValue)
                                        Else
                                            Session("nfnf") = 0
                                        End If
                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()
                                con.Close()

                            End Using
                        End If

                        If queryKey = "ip=" Then
                            Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                'Определяем запрос
                                Dim parentNom As Decimal
                                ' A vnpril row points to its document through nomm; a missing row
                                ' leaves parentNom at 0.
                                Dim cmd = New NpgsqlCommand("SELECT nomm FROM vnpril where nono = @bb;", con)
                                cmd.Parameters.AddWithValue("@bb", CInt(queryValue))
                                con.Open()

                                'Устанавливаем соединение с БД.
                                Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetDecimal(0))
                                        ' When several vnpril rows share the nono, the last one
                                        ' read sets the parent.
                                        parentNom = reader.GetDecimal(0)


                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()

                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5, poluch, Otprav, Ispol, coalesce(otvall, ''),coalesce(otvall1, ''), coalesce(otvall2, ''), coalesce(otvall3, '')" _
                                                            + " FROM vnu where nomis = " + Str(parentNom) + ";", con)

                                reader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetString(0) + vbTab + reader.GetString(1) + vbTab + reader.GetString(2) + vbTab + reader.GetString(3) + vbTab + reader.GetString(4) + vbTab + reader.GetString(5) + vbTab + reader.GetString(6) _
                                                          + vbTab + reader.GetString(7) + vbTab + reader.GetString(8) + vbTab + reader.GetString(9) + vbTab + reader.GetString(10) + vbTab + reader.GetString(11))
                                        If (Trim(reader.GetString(0)) = Session("usverr")) Or (Trim(reader.GetString(1)) = Session("usverr")) Or (Trim(reader.GetString(2)) = Session("usverr")) Or (Trim(reader.GetString(3)) = Session("usverr")) Or (Trim(reader.GetString(4)) = Session("usverr")) Or
                                        (Trim(reader.GetString(0)) = Session("aad")) Or (Trim(reader.GetString(1)) = Session("aad")) Or (Trim(reader.GetString(2)) = Session("aad")) Or (Trim(reader.GetString(3)) = Session("aad")) Or (Trim(reader.GetString(4)) = Session("aad")) Or
                                        (Trim(reader.GetString(5)) = Session("usverr")) Or (Trim(reader.GetString(6)) = Session("usverr")) Or (Trim(reader.GetString(7)) = Session("usverr")) Or (InStr(1, Trim(reader.GetString(8)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(9)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(10)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(11)), Session("usverr")) > 0) Then
                                            ' Stores the vnpril nono, the key the internal display
                                            ' reads pdf by.
                                            Session("nfnfp") = CInt(queryValue)
                                        Else
                                            Session("nfnfp") = 0
                                        End If
                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()
                                con.Close()

                            End Using
                        End If

                        ' avnof leads to the internal document through nnreg, as fotvnu does.
                        If queryKey = "ig=" Then
                            Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                'Определяем запрос
                                Dim parentNom As Decimal
                                Dim cmd = New NpgsqlCommand("SELECT nnreg FROM avnof where dopn = @bb;", con)
                                cmd.Parameters.AddWithValue("@bb", CInt(queryValue))
                                con.Open()

                                'Устанавливаем соединение с БД.
                                Dim reader As NpgsqlDataReader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetDecimal(0))
                                        parentNom = reader.GetDecimal(0)

                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()

                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5, poluch, Otprav, Ispol, coalesce(otvall, ''),coalesce(otvall1, ''), coalesce(otvall2, ''), coalesce(otvall3, '')" _
                                                            + " FROM vnu where nomis = " + Str(parentNom) + ";", con)

                                reader = cmd.ExecuteReader()

                                'Если есть строки
                                If reader.HasRows Then

                                    'Нами будет обработан каждый элемент в строке
                                    While reader.Read
                                        Console.WriteLine(reader.GetString(0) + vbTab + reader.GetString(1) + vbTab + reader.GetString(2) + vbTab + reader.GetString(3) + vbTab + reader.GetString(4) + vbTab + reader.GetString(5) + vbTab + reader.GetString(6) _
                                                          + vbTab + reader.GetString(7) + vbTab + reader.GetString(8) + vbTab + reader.GetString(9) + vbTab + reader.GetString(10) + vbTab + reader.GetString(11))
                                        If (Trim(reader.GetString(0)) = Session("usverr")) Or (Trim(reader.GetString(1)) = Session("usverr")) Or (Trim(reader.GetString(2)) = Session("usverr")) Or (Trim(reader.GetString(3)) = Session("usverr")) Or (Trim(reader.GetString(4)) = Session("usverr")) Or
                                        (Trim(reader.GetString(0)) = Session("aad")) Or (Trim(reader.GetString(1)) = Session("aad")) Or (Trim(reader.GetString(2)) = Session("aad")) Or (Trim(reader.GetString(3)) = Session("aad")) Or (Trim(reader.GetString(4)) = Session("aad")) Or
                                        (Trim(reader.GetString(5)) = Session("usverr")) Or (Trim(reader.GetString(6)) = Session("usverr")) Or (Trim(reader.GetString(7)) = Session("usverr")) Or (InStr(1, Trim(reader.GetString(8)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(9)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(10)), Session("usverr")) > 0) Or (InStr(1, Trim(reader.GetString(11)), Session("usverr")) > 0) Then
                                            ' Stores the avnof dopn, read back by the foto1 lookup
                                            ' above on the next request.
                                            Session("nfnfg") = CInt(queryValue)
                                        Else
                                            Session("nfnfg") = 0
                                        End If
                                    End While
                                Else

                                    Console.WriteLine("No rows found.")

                                End If

                                reader.Close()
                                con.Close()

                            End Using
                        End If

                        Response.Redirect("Default.aspx")
                    End If


                End If


            End If

            ' DropDownList1 is empty when all three rights were removed above. The request then
            ' clears Session("nini") and, unless it is already at the bare page, redirects there.
            If DropDownList1.SelectedValue = "" Then
                ' Reaching here means none of the three type blocks ran, so no document or file
                ' was shown or stored in this request.
                Session("nini") = 0
                ' Right(..., 4) differs from "aspx" for any URL with a query string. The bare page
                ' URL ends in "aspx" and is not redirected again, so the redirect cannot repeat.
                If Right(Request.Url.AbsoluteUri, 4) <> "aspx" Then
                    Response.Redirect("Default.aspx")
                End If
            End If

            ' Session("filter") restores the status list on first load, but only for its four
            ' known values.
            savedStatus = Session("filter")

            ' The status list is restored only on a first load. On postback the posted choice
            ' stands.
            If IsPostBack = False Then
                ' Any other stored value leaves DropDownList3 on its default item.
                If savedStatus = "Все" Or savedStatus = "Не исполненные" Or savedStatus = "На контроле" Or savedStatus = "Исполненные" Then
                    ' This runs before the queries below are chosen, so the restored status picks
                    ' the SelectCommand in this same request.
                    DropDownList3.SelectedValue = savedStatus
                End If
            End If


            ' A non-empty Session("serr") switches to the search queries, and the status list is
            ' ignored. An unset session value compares equal to "" in Visual Basic, so it counts
            ' as no search.
            If Session("serr") = "" Then
                ' If DropDownList3 holds none of the four status values, this request sets no
                ' SelectCommand.
                If DropDownList3.SelectedValue = "Все" Then
                    ' The same three visibility levels repeat for every status and for search.
                    ' With viv False, every row with org = @bassa is listed. With IspolYes
                    ' False, only rows whose pop1 to pop5 equal @uusa or @adda are listed.
                    ' Otherwise the executor columns are added: for vx the otvall lists, Pol and
                    ' Dop6; for ish Otprav and Ispol; for vnu the otvall lists, poluch, Otprav and
                    ' Ispol.
                    If viv = False Then
                        ' Every list query adds derived columns. datt and dkk (dsk for ish and
                        ' vnu) turn DD.MM.YYYY text into dates. An empty string becomes the fixed
                        ' early date in the query, so to_date never receives '' and undated rows
                        ' sort first in ascending order. nmm is nmestonah as a number when it
                        ' contains at least one digit, and 0 otherwise; the digit test keeps
                        ' digit-free text away from to_number. Example: nmestonah "125" gives nmm
                        ' 125. The to_number pattern has ten digit places.
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE org= @bassa ORDER BY nom DESC"
                        ' For ish, the second derived date is dsk, built from dsk0, instead of
                        ' dkk. Rows come newest first by nomis.
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE org= @bassa ORDER BY nomis DESC"
                        ' vnu uses the same derived columns as ish and is also ordered by nomis.
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE org= @bassa ORDER BY nomis DESC"
                    ElseIf IspolYes = False Then
                        ' pop1 to pop5 are compared with @uusa and @adda by plain SQL equality.
                        ' Unlike the single-document check, which trims the columns first, this
                        ' comparison does no trimming.
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                        ' Same pop filter for ish. Otprav and Ispol are not consulted at this
                        ' level.
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                        ' Same pop filter for vnu. poluch, Otprav, Ispol and the otvall lists are
                        ' not consulted at this level.
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"


                    Else

                        ' The otvall columns hold names separated by ", ". Wrapping both sides in
                        ' the separators makes the match cover whole items only. Example: otvall
                        ' "A, Bo" becomes ", A, Bo,", which contains ", Bo," but not ", B,". The
                        ' single-document access check uses plain InStr containment instead of
                        ' this form.
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))>0 or position((', '||@uusa||',') in (', '||otvall1||','))>0 or position((', '||@uusa||',') in (', '||otvall2||','))>0 or position((', '||@uusa||',') in (', '||otvall3||','))>0 or Pol= @uusa or Dop6= @uusa) ORDER BY nom DESC"
                        ' For ish the widest level adds only Otprav and Ispol. These queries use
                        ' no otvall lists for ish.
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC"
                        ' For vnu the widest level adds the four otvall lists and poluch, Otprav
                        ' and Ispol. A NULL otvall makes its concatenation NULL, so that one test
                        ' yields NULL, which never counts as a match, and the row can still
                        ' qualify through another term.
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))>0 or position((', '||@uusa||',') in (', '||otvall1||','))>0 or position((', '||@uusa||',') in (', '||otvall2||','))>0 or position((', '||@uusa||',') in (', '||otvall3||','))>0 or poluch= @uusa or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC"

                    End If

                End If
                ' "Не исполненные" means an empty completion column: dsnk0 for vx, datisp0 for ish
                ' and vnu.
                If DropDownList3.SelectedValue = "Не исполненные" Then
                    ' At every level the status filter and the organisation filter are joined with
                    ' AND.
                    If viv = False Then
                        ' A NULL dsnk0 fails both dsnk0='' and dsnk0<>''. Such a row appears under
                        ' "Все" but in neither execution list.
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE dsnk0='' and org= @bassa ORDER BY nom DESC"
                        ' For ish, execution is marked by datisp0 rather than dsnk0.
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE datisp0='' and org= @bassa ORDER BY nomis DESC"
                        ' vnu also uses datisp0, with the same NULL behaviour as dsnk0 on vx.
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE datisp0='' and org= @bassa ORDER BY nomis DESC"
                    ElseIf IspolYes = False Then
                        ' This is the same pop-only level as under "Все", with the empty dsnk0
                        ' condition added in front.
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE dsnk0='' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE datisp0='' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE datisp0='' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    Else
                        ' The widest unexecuted vx list joins three conditions with AND: an empty
                        ' dsnk0, the organisation, and the person filter with its otvall, Pol and
                        ' Dop6 terms.
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE dsnk0='' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))>0 or position((', '||@uusa||',') in (', '||otvall1||','))>0 or position((', '||@uusa||',') in (', '||otvall2||','))>0 or position((', '||@uusa||',') in (', '||otvall3||','))>0 or Pol= @uusa or Dop6= @uusa) ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE datisp0='' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE datisp0='' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))>0 or position((', '||@uusa||',') in (', '||otvall1||','))>0 or position((', '||@uusa||',') in (', '||otvall2||','))>0 or position((', '||@uusa||',') in (', '||otvall3||','))>0 or poluch= @uusa or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC"
                    End If

                End If
                ' "На контроле" tests the boolean ktr on vx and kon on ish and vnu.
                If DropDownList3.SelectedValue = "На контроле" Then
                    ' ktr and kon are tested with =TRUE, so a NULL flag is left out, the same as
                    ' FALSE.
                    If viv = False Then
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE ktr=TRUE and org= @bassa ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE kon=TRUE and org= @bassa ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE kon=TRUE and org= @bassa ORDER BY nomis DESC"
                    ElseIf IspolYes = False Then
                        ' The pop-only level of the control list differs from the "Все" level only
                        ' by ktr=TRUE.
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE ktr=TRUE and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE kon=TRUE and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE kon=TRUE and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    Else
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE ktr=TRUE and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))>0 or position((', '||@uusa||',') in (', '||otvall1||','))>0 or position((', '||@uusa||',') in (', '||otvall2||','))>0 or position((', '||@uusa||',') in (', '||otvall3||','))>0 or Pol= @uusa or Dop6= @uusa) ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE kon=TRUE and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE kon=TRUE and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))>0 or position((', '||@uusa||',') in (', '||otvall1||','))>0 or position((', '||@uusa||',') in (', '||otvall2||','))>0 or position((', '||@uusa||',') in (', '||otvall3||','))>0 or poluch= @uusa or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC"
                    End If
                End If
                ' "Исполненные" is the complement of "Не исполненные": dsnk0 or datisp0 is not
                ' empty.
                If DropDownList3.SelectedValue = "Исполненные" Then
                    ' These queries differ from the "Не исполненные" ones only in <> instead of =
                    ' on the completion column.
                    If viv = False Then
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE dsnk0<>'' and org= @bassa ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE datisp0<>'' and org= @bassa ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE datisp0<>'' and org= @bassa ORDER BY nomis DESC"
                    ElseIf IspolYes = False Then
                        ' As in the other status lists, the pop-only level adds only the pop1 to
                        ' pop5 filter to the status and organisation conditions.
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE dsnk0<>'' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE datisp0<>'' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE datisp0<>'' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    Else
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE dsnk0<>'' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))>0 or position((', '||@uusa||',') in (', '||otvall1||','))>0 or position((', '||@uusa||',') in (', '||otvall2||','))>0 or position((', '||@uusa||',') in (', '||otvall3||','))>0 or Pol= @uusa or Dop6= @uusa) ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE datisp0<>'' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE datisp0<>'' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))>0 or position((', '||@uusa||',') in (', '||otvall1||','))>0 or position((', '||@uusa||',') in (', '||otvall2||','))>0 or position((', '||@uusa||',') in (', '||otvall3||','))>0 or poluch= @uusa or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC"
                    End If
                End If
            Else
                ' The search matches @serch as a case-sensitive substring in any of the listed
                ' columns. Each table searches its own column set, and the chosen visibility level
                ' is combined with it by AND.
                If viv = False Then

                    ' The incoming search looks in 21 vx columns, including dates stored as text
                    ' such as datt0 and dkk0, so typing part of a date as text can match. A NULL
                    ' column gives a NULL position and never counts as a match.
                    SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otpr)>0 or position(@serch in datish0)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in dresol0)>0 or position(@serch in nashin)>0 or position(@serch in nashdat0)>0 or position(@serch in dsnk0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dkk0)>0 or position(@serch in otmet)>0) ORDER BY nom DESC"
                    ' The outgoing search looks in 27 ish columns, including blank and doppol1 to
                    ' doppol4, so the register suffix and extra recipients can also be found.
                    SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in blank)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dvxo0)>0 or position(@serch in datisp0)>0 or position(@serch in namdok)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dsk0)>0 or position(@serch in nvxpol)>0 or position(@serch in dpol0)>0 or position(@serch in doppol1)>0 or position(@serch in doppol2)>0 or position(@serch in doppol3)>0 or position(@serch in doppol4)>0) ORDER BY nomis DESC"
                    ' The internal search looks in 20 vnu columns, among them poluch and dapo0.
                    SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dsk0)>0 or position(@serch in datisp0)>0 or position(@serch in dapo0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in poluch)>0) ORDER BY nomis DESC"

                ElseIf IspolYes = False Then

                    ' Here the search is joined by AND with the pop filter: a row must contain the
                    ' text and name @uusa or @adda in pop1 to pop5.
                    SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otpr)>0 or position(@serch in datish0)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in dresol0)>0 or position(@serch in nashin)>0 or position(@serch in nashdat0)>0 or position(@serch in dsnk0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dkk0)>0 or position(@serch in otmet)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in blank)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dvxo0)>0 or position(@serch in datisp0)>0 or position(@serch in namdok)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dsk0)>0 or position(@serch in nvxpol)>0 or position(@serch in dpol0)>0 or position(@serch in doppol1)>0 or position(@serch in doppol2)>0 or position(@serch in doppol3)>0 or position(@serch in doppol4)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dsk0)>0 or position(@serch in datisp0)>0 or position(@serch in dapo0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in poluch)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"

                Else

                    ' At the widest level the search is joined by AND with the full person filter
                    ' used by the "Все" list.
                    SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otpr)>0 or position(@serch in datish0)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in dresol0)>0 or position(@serch in nashin)>0 or position(@serch in nashdat0)>0 or position(@serch in dsnk0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dkk0)>0 or position(@serch in otmet)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))>0 or position((', '||@uusa||',') in (', '||otvall1||','))>0 or position((', '||@uusa||',') in (', '||otvall2||','))>0 or position((', '||@uusa||',') in (', '||otvall3||','))>0 or Pol= @uusa or Dop6= @uusa) ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in blank)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dvxo0)>0 or position(@serch in datisp0)>0 or position(@serch in namdok)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dsk0)>0 or position(@serch in nvxpol)>0 or position(@serch in dpol0)>0 or position(@serch in doppol1)>0 or position(@serch in doppol2)>0 or position(@serch in doppol3)>0 or position(@serch in doppol4)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )>0 or position('2' in nmestonah )>0 or position('3' in nmestonah )>0 or position('4' in nmestonah )>0 or position('5' in nmestonah )>0 or position('6' in nmestonah )>0 or position('7' in nmestonah )>0 or position('8' in nmestonah )>0 or position('9' in nmestonah )>0 or position('0' in nmestonah )>0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dsk0)>0 or position(@serch in datisp0)>0 or position(@serch in dapo0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in poluch)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))>0 or position((', '||@uusa||',') in (', '||otvall1||','))>0 or position((', '||@uusa||',') in (', '||otvall2||','))>0 or position((', '||@uusa||',') in (', '||otvall3||','))>0 or poluch= @uusa or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC"

                End If
            End If

        Else
            ' When not signed in, Panel1 and Panel10 replace Panel2, and the session names get the
            ' same placeholder "не задан" used as the default org.
            Me.Page.Title = "Вход не выполнен"
            ' These overwrite names left by an earlier signed-in request in the same session.
            Session("uus") = "не задан"
            Session("aab") = "не задан"
            Session("aad") = "не задан"
            Panel1.Visible = True
            Panel10.Visible = True
            Panel2.Visible = False
        End If


        ' nmm sorts register numbers as numbers, so "9" comes before "10"; sorted as text, "10"
        ' would come first. The numeric sort is used only when pre1 and pos1 read from rekv are both
        ' blank. Otherwise the grid sorts on the text column nmestonah. Both values stay blank
        ' when the user is not signed in or no rekv row matched.
        If Len(Trim(pre1)) = 0 And Len(Trim(pos1)) = 0 Then
            ' Columns(1) is the grid's second column. The expression is set on every request
            ' before DataBind, so a header click sorts by the field chosen here.
            GridView1.Columns(1).SortExpression = "nmm"
        Else
            GridView1.Columns(1).SortExpression = "nmestonah"
        End If

        ' Same rule for outgoing documents, based on pre2 and pos2.
        If Len(Trim(pre2)) = 0 And Len(Trim(pos2)) = 0 Then
            GridView2.Columns(1).SortExpression = "nmm"
        Else
            GridView2.Columns(1).SortExpression = "nmestonah"
        End If

        ' Same rule for internal documents, based on pre3 and pos3.
        If Len(Trim(pre3)) = 0 And Len(Trim(pos3)) = 0 Then
            GridView3.Columns(1).SortExpression = "nmm"
        Else
            GridView3.Columns(1).SortExpression = "nmestonah"
        End If

        ' Only the grid of the selected type is shown and bound. The other two stay hidden and are
        ' not bound in this request.
        If DropDownList1.SelectedValue = "Входящие" Then
            GridView1.Visible = True
            GridView2.Visible = False
            GridView3.Visible = False

            ' The grid keeps its own sort and page between postbacks, so the session values are
            ' applied only on a first load.
            If IsPostBack = False Then
                ' On first load the grid gets back its saved sort and page. Session("sese") is the
                ' sort field and Session("dese") the direction. Session("pepe") is one-based, so a
                ' stored 3 opens PageIndex 2. Len of an unset value is 0, so no sort is applied
                ' then.
                If Len(Session("sese")) > 1 Then
                    ' GridView.Sort applies the stored field with the direction from
                    ' Session("dese") before the grid is bound.
                    GridView1.Sort(Session("sese"), Session("dese"))
                End If
                ' Example: a stored 1 gives PageIndex 0, the first page. A stored 0, or no value,
                ' leaves the grid on its default page.
                If Session("pepe") > 0 Then
                    GridView1.PageIndex = Session("pepe") - 1
                End If
            End If

            ' DataBind runs after the SelectCommand and sort expressions above are set, so the
            ' grid uses this request's query and sort.
            GridView1.DataBind()
        End If

        If DropDownList1.SelectedValue = "Исходящие" Then
            GridView1.Visible = False
            GridView2.Visible = True
            GridView3.Visible = False

            ' Outgoing documents follow the same restore rule, using the same session keys.
            If IsPostBack = False Then
                ' The saved sort and page keys are shared by all three grids, so they carry over
                ' when the type changes.
                If Len(Session("sese")) > 1 Then
                    GridView2.Sort(Session("sese"), Session("dese"))
                End If
                If Session("pepe") > 0 Then
                    GridView2.PageIndex = Session("pepe") - 1
                End If
            End If

            ' Bound after the outgoing SelectCommand and sort column were set above.
            GridView2.DataBind()
        End If

        If DropDownList1.SelectedValue = "Внутренние" Then
            GridView1.Visible = False
            GridView2.Visible = False
            GridView3.Visible = True

            ' Internal documents follow the same restore rule, using the same session keys.
            If IsPostBack = False Then
                If Len(Session("sese")) > 1 Then
                    GridView3.Sort(Session("sese"), Session("dese"))
                End If
                If Session("pepe") > 0 Then
                    GridView3.PageIndex = Session("pepe") - 1
                End If
            End If

            ' Bound after the internal SelectCommand and sort column were set above.
            GridView3.DataBind()
        End If

        ' A selection can be empty here only when the user is not signed in. On the signed-in path
        ' an empty selection has already redirected.
        If DropDownList1.SelectedValue = "" Then
            GridView1.Visible = False
            GridView2.Visible = False
            GridView3.Visible = False
        End If

    End Sub

End Class
