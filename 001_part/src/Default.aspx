<%@ Page Language="C#" AutoEventWireup="false" Inherits="_Default" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Bluefin Monitoring Console</title>
</head>
<body>
    <form id="form1" runat="server">
        <h2>Bluefin Monitoring Console</h2>
        <p><a href="Default_ST.aspx">Dashboard</a> | <a href="NodeStatus_ST.aspx">Node Status</a> |
           <a href="AlarmHistory_ST.aspx">Alarm History</a> | <a href="NodeConfig.aspx">Node Configuration</a> |
           <a href="login.aspx">Sign in</a></p>
    </form>
</body>
</html>
