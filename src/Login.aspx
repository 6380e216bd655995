<%@ Page Inherits="Login" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>Вход</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="UserName" runat="server" />
        <asp:Button ID="SignIn" runat="server" Text="Войти" />
        <asp:Label ID="Message" runat="server" />
    </form>
</body>
</html>
