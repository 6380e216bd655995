' Stand-in for the product's sign-in, which this project does not have: no file reads a password,
' so a name that has a login9 row signs in as that user, with no password.
Public Partial Class Login
    Inherits System.Web.UI.Page

    Protected Sub SignIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SignIn.Click
        Dim name As String = Trim(UserName.Text)
        Dim key As Object = Nothing
        If name <> "" Then
            Using con As New Npgsql.NpgsqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
                Dim cmd As New Npgsql.NpgsqlCommand("SELECT key FROM login9 WHERE text = @name;", con)
                cmd.Parameters.AddWithValue("@name", name)
                con.Open()
                key = cmd.ExecuteScalar()
            End Using
        End If
        If key Is Nothing Then
            Message.Text = "Пользователь не найден"
            Return
        End If
        ' Default.aspx shows the signed-in view for these session values.
        Session("identy") = "Yes"
        Session("usverr") = name
        Session("usverrnom") = key
        Response.Redirect("Default.aspx")
    End Sub

End Class
