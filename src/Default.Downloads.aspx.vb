' Serves stored files from a PostgreSQL database as browser downloads, and styles the rows of a
' grid for selection and click navigation. Every download handler follows the same path. It sets
' Session("nunu"), opens one Npgsql connection from the "DefaultConnection" string, and writes the
' nast table's fstream flags to the console. It then queries a file table keyed by a number held
' in session state and streams the first non-null foto0 value, with a header built by
' AttachmentDisposition. The handlers differ only in table, key column, session key and name
' column, and SaveFileFS9File, SaveFileFS10File and SaveFileFS11File read the name and the bytes
' from two separate tables. The session values must be set before a handler runs, because each is
' turned into text with Str and becomes part of the query.
Imports System.Data
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Configuration
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports Npgsql
Imports System.IO

Partial Public Class _Default
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    ''' <summary>
    ''' Looks the name up in the connectionStrings section of the configuration and returns Nothing
    ''' when no entry exists, so a missing name reaches the caller as Nothing rather than as an
    ''' exception from this function.
    ''' </summary>
    Private Shared Function GetConnectionStringByName(name As String) As String

        ' Assume failure.
        Dim returnValue As String = Nothing

        ' Look for the name in the connectionStrings section.
        Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(name)

        ' If found, return the connection string.
        If settings IsNot Nothing Then
            returnValue = settings.ConnectionString
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' Builds a Content-Disposition value with two name parameters: a quoted filename and a
    ''' filename* in UTF-8 percent-encoded form. For the name a"b.pdf it returns
    ''' attachment;filename="a\"b.pdf";filename*=UTF-8''a%22b.pdf, and for Nothing both values are
    ''' empty.
    ''' </summary>
    Private Shared Function AttachmentDisposition(fileName As String) As String
        Dim plain As New System.Text.StringBuilder()
        Dim printable As New System.Text.StringBuilder()
        ' If(fileName, "") turns Nothing into an empty string, so the loop runs zero times instead
        ' of failing on a null reference.
        For Each ch As Char In If(fileName, "")
            ' Control characters are dropped from both forms, so no line break stored in the name
            ' reaches the header value.
            If Char.IsControl(ch) Then Continue For
            printable.Append(ch)
            ' In the quoted form, a double quote or backslash is preceded by a backslash so it
            ' cannot end the quoted string early. The printable copy keeps the raw character
            ' because percent-encoding covers it.
            If ch = """"c OrElse ch = "\"c Then plain.Append("\"c)
            plain.Append(ch)
        Next
        ' Uri.EscapeDataString percent-encodes each character outside the unreserved set as UTF-8
        ' bytes, so é becomes %C3%A9 and a space becomes %20, while the quoted form carries the
        ' characters as they are.
        Return "attachment;filename=""" & plain.ToString() & """;filename*=UTF-8''" & Uri.EscapeDataString(printable.ToString())
    End Function


    ''' <summary>
    ''' Sends the file stored in fotvx whose dopn equals Session("nfnf"), using the put column as
    ''' the download name.
    ''' </summary>
    Protected Sub SaveFileFSFile(sender As Object, e As EventArgs)
        ' The flag is stored before any database work, so it is set even when the query finds
        ' nothing or throws.
        Session("nunu") = 1

        Dim fileName As String

        ' Using disposes the connection on every exit path, including the early stop caused by
        ' Response.End further down.
        Using conn As NpgsqlConnection = New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
            ' Reads every fstream value from nast and prints it. GetBoolean needs a boolean
            ' column, so a value of another type stops the handler here before any file is sent.
            Dim cmd As NpgsqlCommand = New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            ' The reader must be closed before the next command runs, because the connection
            ' allows only one open reader at a time.
            dr.Close()

            ' Str gives non-negative numbers a leading space, so a session value of 42 yields
            ' "where dopn =  42;", which PostgreSQL accepts as written.
            cmd = New NpgsqlCommand("SELECT foto0, put FROM fotvx where dopn = " & Str(Session("nfnf")) & ";", conn)
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()

                    ' The name is read before the null check on the bytes. GetString throws on a
                    ' null put, so a row with no name stops the handler even if it has bytes.
                    fileName = dr.GetString(1)

                    ' A null foto0 only logs and moves to the next row, so the first row that has
                    ' bytes is the one sent. If every row is null, nothing is written and the page
                    ' renders normally.
                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", fileName)
                    Else

                        ' Clear discards any page output already buffered, so the response body
                        ' holds only the file bytes and the headers set below.
                        Response.Clear()
                        Response.Buffer = True
                        ' A generic binary type, together with the attachment header, makes the
                        ' browser save the content instead of showing it.
                        Response.ContentType = "application/octet-stream"
                        Response.AddHeader("content-disposition", AttachmentDisposition(fileName))
                        ' An empty Charset keeps a charset parameter off the Content-Type, which
                        ' has no meaning for binary content.
                        Response.Charset = ""
                        ' NoCache keeps the browser and intermediaries from reusing a stored copy,
                        ' so each click fetches the bytes as they are now.
                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        ' BinaryWrite takes a Byte array, so the Object from GetValue must convert
                        ' to Byte() at run time, as a bytea value does.
                        Response.BinaryWrite(dr.GetValue(0))
                        ' Response.End stops the request at this point, so at most one file is
                        ' sent per click. The first row with non-null bytes wins. Later rows
                        ' and the Close calls are not reached on this path, and the connection
                        ' is released by Using while the request unwinds.
                        Response.End()

                    End If

                Loop
            Else

                ' Reached only when no row matches the key. The response is left untouched and the
                ' postback page renders as usual.
                Console.WriteLine("No records returned.")

            End If
            dr.Close()

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Same flow as SaveFileFSFile, but it reads fotis, still matched on dopn with Session("nfnf")
    ''' and named by put.
    ''' </summary>
    Protected Sub SaveFileFS1File(sender As Object, e As EventArgs)
        Session("nunu") = 1

        Dim fileName As String

        Using conn As NpgsqlConnection = New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
            Dim cmd As NpgsqlCommand = New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()

            ' Shares its key with the fotvx handler, so the same Session("nfnf") value picks rows
            ' from either table depending on which handler runs.
            cmd = New NpgsqlCommand("SELECT foto0, put FROM fotis where dopn = " & Str(Session("nfnf")) & ";", conn)
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()

                    fileName = dr.GetString(1)

                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", fileName)
                    Else

                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"
                        ' The stored put text goes through AttachmentDisposition, so quotes and
                        ' control characters in it are handled the same way for every table.
                        Response.AddHeader("content-disposition", AttachmentDisposition(fileName))
                        Response.Charset = ""
                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(dr.GetValue(0))
                        Response.End()

                    End If

                Loop
            Else

                Console.WriteLine("No records returned.")

            End If
            dr.Close()

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Same flow again, but it reads fotvnu, matched on dopn with Session("nfnf").
    ''' </summary>
    Protected Sub SaveFileFS2File(sender As Object, e As EventArgs)
        Session("nunu") = 1

        Dim fileName As String

        Using conn As NpgsqlConnection = New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
            Dim cmd As NpgsqlCommand = New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()

            ' A row is chosen only if dopn equals the session number exactly; with no match, the
            ' branch at the HasRows check only logs.
            cmd = New NpgsqlCommand("SELECT foto0, put FROM fotvnu where dopn = " & Str(Session("nfnf")) & ";", conn)
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()

                    fileName = dr.GetString(1)

                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", fileName)
                    Else

                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"
                        Response.AddHeader("content-disposition", AttachmentDisposition(fileName))
                        Response.Charset = ""
                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(dr.GetValue(0))
                        Response.End()

                    End If

                Loop
            Else

                Console.WriteLine("No records returned.")

            End If
            dr.Close()

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Reads vxpril, matching nono against Session("nfnfp") and taking the download name from the
    ''' pdf column.
    ''' </summary>
    Protected Sub SaveFileFS3File(sender As Object, e As EventArgs)

        Session("nunu") = 1

        Dim fileName As String

        Using conn As NpgsqlConnection = New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
            Dim cmd As NpgsqlCommand = New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()

            ' The key comes from nfnfp rather than nfnf, so setting nfnf alone does not change
            ' which row this handler sends.
            cmd = New NpgsqlCommand("SELECT foto0, pdf FROM vxpril where nono = " & Str(Session("nfnfp")) & ";", conn)
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()

                    fileName = dr.GetString(1)

                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", fileName)
                    Else

                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"
                        Response.AddHeader("content-disposition", AttachmentDisposition(fileName))
                        Response.Charset = ""
                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(dr.GetValue(0))
                        Response.End()

                    End If

                Loop
            Else

                Console.WriteLine("No records returned.")

            End If
            dr.Close()

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Reads vnpril, matched on nono with Session("nfnfp"), with pdf as the download name.
    ''' </summary>
    Protected Sub SaveFileFS4File(sender As Object, e As EventArgs)
        Session("nunu") = 1

        Dim fileName As String

        Using conn As NpgsqlConnection = New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
            Dim cmd As NpgsqlCommand = New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()

            ' Apart from the table, this matches the vxpril handler, so the same nfnfp value
            ' selects rows from either table.
            cmd = New NpgsqlCommand("SELECT foto0, pdf FROM vnpril where nono = " & Str(Session("nfnfp")) & ";", conn)
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()

                    fileName = dr.GetString(1)

                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", fileName)
                    Else

                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"
                        Response.AddHeader("content-disposition", AttachmentDisposition(fileName))
                        Response.Charset = ""
                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(dr.GetValue(0))
                        Response.End()

                    End If

                Loop
            Else

                Console.WriteLine("No records returned.")

            End If
            dr.Close()

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Reads avxof, matching dopn against Session("nfnfg") and taking the download name from foto1.
    ''' </summary>
    Protected Sub SaveFileFS5File(sender As Object, e As EventArgs)
        Session("nunu") = 1

        Dim fileName As String

        Using conn As NpgsqlConnection = New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
            Dim cmd As NpgsqlCommand = New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()

            cmd = New NpgsqlCommand("SELECT foto0, foto1 FROM avxof where dopn = " & Str(Session("nfnfg")) & ";", conn)
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()

                    ' Here foto1 supplies the name, so it must hold text; GetString fails on a
                    ' null or non-text value.
                    fileName = dr.GetString(1)

                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", fileName)
                    Else

                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"
                        Response.AddHeader("content-disposition", AttachmentDisposition(fileName))
                        Response.Charset = ""
                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(dr.GetValue(0))
                        Response.End()

                    End If

                Loop
            Else

                Console.WriteLine("No records returned.")

            End If
            dr.Close()

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Reads aisof, matched on dopn with Session("nfnfg"), with foto1 as the name.
    ''' </summary>
    Protected Sub SaveFileFS6File(sender As Object, e As EventArgs)
        Session("nunu") = 1

        Dim fileName As String

        Using conn As NpgsqlConnection = New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
            Dim cmd As NpgsqlCommand = New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()

            ' Shares nfnfg with the avxof and avnof handlers, so the same number selects rows in
            ' all three tables.
            cmd = New NpgsqlCommand("SELECT foto0, foto1 FROM aisof where dopn = " & Str(Session("nfnfg")) & ";", conn)
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()

                    fileName = dr.GetString(1)

                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", fileName)
                    Else

                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"
                        Response.AddHeader("content-disposition", AttachmentDisposition(fileName))
                        Response.Charset = ""
                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(dr.GetValue(0))
                        Response.End()

                    End If

                Loop
            Else

                Console.WriteLine("No records returned.")

            End If
            dr.Close()

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Reads avnof, matched on dopn with Session("nfnfg"), with foto1 as the name.
    ''' </summary>
    Protected Sub SaveFileFS7File(sender As Object, e As EventArgs)
        Session("nunu") = 1

        Dim fileName As String

        Using conn As NpgsqlConnection = New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
            Dim cmd As NpgsqlCommand = New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()

            ' If foto0 is null in every matching row, the loop ends without writing, and the
            ' readers and connection close normally.
            cmd = New NpgsqlCommand("SELECT foto0, foto1 FROM avnof where dopn = " & Str(Session("nfnfg")) & ";", conn)
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()

                    fileName = dr.GetString(1)

                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", fileName)
                    Else

                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"
                        Response.AddHeader("content-disposition", AttachmentDisposition(fileName))
                        Response.Charset = ""
                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(dr.GetValue(0))
                        Response.End()

                    End If

                Loop
            Else

                Console.WriteLine("No records returned.")

            End If
            dr.Close()

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Reads the name and the bytes from two tables that share a key: foto2 from vx and foto0 from
    ''' filevx, both matched on nom = Session("nini").
    ''' </summary>
    Protected Sub SaveFileFS9File(sender As Object, e As EventArgs)
        Session("nunu") = 1

        Dim fileName As String

        Using conn As NpgsqlConnection = New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
            Dim cmd As NpgsqlCommand = New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()

            ' This reader runs to the end before the bytes are fetched, so the name is fixed
            ' before any output starts.
            cmd = New NpgsqlCommand("SELECT foto2 FROM vx where nom = " & Str(Session("nini")) & ";", conn)
            dr = cmd.ExecuteReader()
            ' Starting at "" means that when vx has no row, the file is still sent if filevx has
            ' bytes, with the header attachment;filename="";filename*=UTF-8''.
            fileName = ""
            If dr.HasRows Then
                Do While dr.Read()
                    ' Each row overwrites fileName, so with several matches the last row read
                    ' names the download.
                    fileName = dr.GetString(0)
                Loop
            Else
                Console.WriteLine("No records returned.")
            End If
            dr.Close()

            cmd = New NpgsqlCommand("SELECT foto0 FROM filevx where nom = " & Str(Session("nini")) & ";", conn)
            ' Every filevx row would go out under that one name, but Response.End stops after the
            ' first row with non-null bytes.
            dr = cmd.ExecuteReader()

            If dr.HasRows Then
                Do While dr.Read()

                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", fileName)
                    Else

                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"
                        Response.AddHeader("content-disposition", AttachmentDisposition(fileName))
                        Response.Charset = ""
                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(dr.GetValue(0))
                        Response.End()

                    End If

                Loop
            Else

                Console.WriteLine("No records returned.")

            End If
            dr.Close()

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Same two-step lookup, but the name comes from ish and the bytes from fileis, both matched on
    ''' nomis with Session("nini").
    ''' </summary>
    Protected Sub SaveFileFS10File(sender As Object, e As EventArgs)
        Session("nunu") = 1

        Dim fileName As String

        Using conn As NpgsqlConnection = New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
            Dim cmd As NpgsqlCommand = New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()

            ' The key column here is nomis, not nom as in SaveFileFS9File, though the session
            ' value is the same.
            cmd = New NpgsqlCommand("SELECT foto2 FROM ish where nomis = " & Str(Session("nini")) & ";", conn)
            dr = cmd.ExecuteReader()
            fileName = ""
            If dr.HasRows Then
                Do While dr.Read()
                    fileName = dr.GetString(0)
                Loop
            Else
                Console.WriteLine("No records returned.")
            End If
            dr.Close()

            ' If fileis has no row for the key, the name read above goes unused and only the
            ' console message is written.
            cmd = New NpgsqlCommand("SELECT foto0 FROM fileis where nomis = " & Str(Session("nini")) & ";", conn)
            dr = cmd.ExecuteReader()

            If dr.HasRows Then
                Do While dr.Read()

                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", fileName)
                    Else

                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"
                        Response.AddHeader("content-disposition", AttachmentDisposition(fileName))
                        Response.Charset = ""
                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(dr.GetValue(0))
                        Response.End()

                    End If

                Loop
            Else

                Console.WriteLine("No records returned.")

            End If
            dr.Close()

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Same two-step lookup, with the name from vnu and the bytes from filevnu, both matched on
    ''' nomis with Session("nini").
    ''' </summary>
    Protected Sub SaveFileFS11File(sender As Object, e As EventArgs)
        Session("nunu") = 1

        Dim fileName As String

        Using conn As NpgsqlConnection = New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
            Dim cmd As NpgsqlCommand = New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                Do While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()

            ' With Session("nini") holding 15, the text becomes "where nomis =  15;", with the
            ' space that Str adds.
            cmd = New NpgsqlCommand("SELECT foto2 FROM vnu where nomis = " & Str(Session("nini")) & ";", conn)
            dr = cmd.ExecuteReader()
            fileName = ""
            If dr.HasRows Then
                Do While dr.Read()
                    fileName = dr.GetString(0)
                Loop
            Else
                Console.WriteLine("No records returned.")
            End If
            dr.Close()

            ' The bytes come from a different table than the name, so a filevnu row without a
            ' matching vnu row is sent with an empty name.
            cmd = New NpgsqlCommand("SELECT foto0 FROM filevnu where nomis = " & Str(Session("nini")) & ";", conn)
            dr = cmd.ExecuteReader()

            If dr.HasRows Then
                Do While dr.Read()

                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", fileName)
                    Else

                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"
                        Response.AddHeader("content-disposition", AttachmentDisposition(fileName))
                        Response.Charset = ""
                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(dr.GetValue(0))
                        Response.End()

                    End If

                Loop
            Else

                Console.WriteLine("No records returned.")

            End If
            dr.Close()

            conn.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Shades the row whose first cell matches Session("nini") and makes each data row clickable,
    ''' linking to Default.aspx with that cell's text as id.
    ''' </summary>
    Protected Sub GridView_RowDataBound(sender As Object, e As System.Web.UI.WebControls.GridViewRowEventArgs)
        Dim selectedNom As String = "0"
        ' When Session("nini") is not above zero, the comparison value stays "0", so a row whose
        ' first cell reads 0 is shaded.
        If Session("nini") > 0 Then
            ' Trim removes the leading space that Str adds, so 15 becomes "15" and matches a cell
            ' showing 15.
            selectedNom = Trim(Str(Session("nini")))
        End If
        ' This test runs before the row-type check, so header and footer rows are compared too.
        ' Cells 0 to 4 are set, so every matching row needs at least five cells.
        If Trim(e.Row.Cells(0).Text) = selectedNom Then
            e.Row.Cells(0).BackColor = Color.LightGray
            e.Row.Cells(1).BackColor = Color.LightGray
            e.Row.Cells(2).BackColor = Color.LightGray
            e.Row.Cells(3).BackColor = Color.LightGray
            e.Row.Cells(4).BackColor = Color.LightGray

        End If

        If e.Row.RowType = System.Web.UI.WebControls.DataControlRowType.DataRow Then


            ' The first cell's text as rendered is the value passed as id in the link below.
            Dim nom1 As String = e.Row.Cells(0).Text

            ' The leave handler sets the fixed colour #efeeef, whatever colour the row had before
            ' the pointer entered.
            e.Row.Attributes("onMouseOver") = "this.bgColor='wheat';"
            e.Row.Attributes("onMouseLeave") = "this.bgColor='#efeeef';"
            e.Row.Attributes("style") = "CURSOR: hand;"
            ' A click reloads Default.aspx with id set to this row's first cell, for example
            ' Default.aspx?id=15 for a row showing 15.
            e.Row.Attributes("onClick") = "window.location.href='Default.aspx?id=" & nom1 & "';"

        End If


    End Sub

End Class
