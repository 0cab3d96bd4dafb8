<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Masterpage.master" Inherits="NodeStatus3" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Button ID="Button1" runat="server" Text="Refresh" />
    <asp:GridView ID="GridView1" runat="server" DataSourceID="WGRData" EnableViewState="False" />
    <asp:SqlDataSource ID="WGRData" runat="server" ConnectionString="<%$ ConnectionStrings:WGRDataConnectionString %>"
        SelectCommand="SELECT n.NodeID, n.Description, s.BatteryStatus, s.Health1 AS Temperature, s.TimeStamp, sys.fn_varbintohexstr(SUBSTRING(s.Errors, 4, 1)) AS Errors FROM NodeSettings n LEFT JOIN NodeStatus s ON s.NodeID = n.NodeID AND s.TimeStamp = (SELECT MAX(t.TimeStamp) FROM NodeStatus t WHERE t.NodeID = n.NodeID) ORDER BY n.NodeID" />
</asp:Content>
