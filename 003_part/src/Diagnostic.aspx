<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Masterpage.master" Inherits="Diagnostic" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Button ID="Button1" runat="server" Text="Refresh" />
    <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1" AllowPaging="True" PageSize="20" />
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:WGRDataConnectionString %>"
        SelectCommand="SELECT NodeID, Timestamp, Message FROM Diagnostic ORDER BY Timestamp DESC" />
</asp:Content>
