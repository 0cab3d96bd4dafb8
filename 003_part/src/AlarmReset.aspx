<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Masterpage.master" Inherits="AlarmReset_ST" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Label ID="Label1" runat="server" Text="Alarm Status" Font-Bold="True" /><br />
    <asp:Button ID="Button1" runat="server" Text="Reset Alarms" />
    <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1" />
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:WGRDataConnectionString %>"
        SelectCommand="SELECT NodeID, Description, LCL, UCL, LCL_Tripped, UCL_Tripped FROM NodeSettings ORDER BY NodeID" />
</asp:Content>
