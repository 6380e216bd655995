<%@ Page Inherits="About" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>О программе</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="vers" runat="server" />
    </form>
</body>
</html>
