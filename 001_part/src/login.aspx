<%@ Page Language="C#" AutoEventWireup="false" Inherits="login" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Sign in</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="Label1" runat="server" Text="Bluefin Monitoring Console" Font-Bold="True" />
        <asp:Login ID="Login1" runat="server" DisplayRememberMe="false" />
    </form>
</body>
</html>
