<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Masterpage.master" Inherits="NodeStatus1" EnableEventValidation="false" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Panel ID="Panel1" runat="server">
        <asp:Label ID="Label1" runat="server" Text="Node Status History" Font-Bold="True" /><br />
        <asp:Label ID="Label6" runat="server" Text="Node:" />
        <asp:DropDownList ID="StartNodeID_DropDownList" runat="server" />
        <asp:Button ID="AddNode_Button" runat="server" Text="Add" />
        <asp:CheckBox ID="AllNodes_CheckBox" runat="server" Text="All nodes" AutoPostBack="True" />
        <asp:TextBox ID="SelectedNodeID_TextBox" runat="server" Width="250px" /><br />
        <asp:Label ID="Label4" runat="server" Text="Start:" />
        <asp:TextBox ID="StartDT_TextBox" runat="server" />
        <asp:Label ID="Label5" runat="server" Text="End:" />
        <asp:TextBox ID="EndDT_TextBox" runat="server" />
        <asp:Button ID="Update_Button" runat="server" Text="Update" />
        <asp:Button ID="Export_Button" runat="server" Text="Export" />
        <asp:Label ID="ErrorDisplay_Label" runat="server" ForeColor="Red" />
    </asp:Panel>
    <asp:Button ID="Button1" runat="server" Text="Refresh" />
    <asp:GridView ID="GridView1" runat="server" AllowPaging="True" PageSize="20" />
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:WGRDataConnectionString %>" />
</asp:Content>
