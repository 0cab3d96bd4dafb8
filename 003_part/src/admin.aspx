<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Masterpage.master" Inherits="admin" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Panel ID="Panel1" runat="server">
        <asp:Label ID="Label1" runat="server" Text="Services" Font-Bold="True" /><br />
        <asp:ListBox ID="ServiceListBox" runat="server" Rows="8" Width="350px" />
        <asp:Button ID="StartButton" runat="server" Text="Start" />
        <asp:Button ID="StopButton" runat="server" Text="Stop" /><br />
        <asp:Label ID="Label2" runat="server" Text="Log files" Font-Bold="True" /><br />
        <asp:ListBox ID="LogFilesListBox" runat="server" Rows="6" Width="350px" />
        <asp:Button ID="OpenButton" runat="server" Text="Open" />
        <asp:Button ID="DeleteButton" runat="server" Text="Delete" /><br />
        <asp:Label ID="Label3" runat="server" Text="Tools" Font-Bold="True" /><br />
        <asp:Button ID="Button1" runat="server" Text="Node Configuration" PostBackUrl="~/NodeConfig.aspx" />
        <asp:Button ID="Button2" runat="server" Text="Site Settings" PostBackUrl="~/SiteSettings.aspx" />
        <asp:Button ID="Button3" runat="server" Text="Node Status" PostBackUrl="~/NodeStatus_ST.aspx" />
        <asp:Button ID="Button4" runat="server" Text="Diagnostic" PostBackUrl="~/Diagnostic.aspx" />
        <asp:Button ID="Button5" runat="server" Text="Alarm Reset" PostBackUrl="~/AlarmReset.aspx" />
        <asp:Button ID="Button6" runat="server" Text="Readings Table" PostBackUrl="~/Table.aspx" />
        <asp:Button ID="Button8" runat="server" Text="Node Data" PostBackUrl="~/NodeData.aspx" />
        <asp:HyperLink ID="HyperLink1" runat="server" NavigateUrl="~/Default.aspx" Text="Home" /><br />
        <asp:Label ID="Label15" runat="server" Text="Purge readings and diagnostics" Font-Bold="True" /><br />
        <asp:Label ID="Label4" runat="server" Text="Start / End:" />
        <asp:TextBox ID="StartDT_TextBox" runat="server" />
        <asp:TextBox ID="EndDT_TextBox" runat="server" />
        <asp:Button ID="Delete_Button" runat="server" Text="Purge" OnClientClick="return confirm('Delete the readings and diagnostics between these dates?');" />
    </asp:Panel>
    <asp:Panel ID="Panel2" runat="server">
        <asp:Label ID="Label6" runat="server" Text="Text logs" Font-Bold="True" /><br />
        <asp:ListBox ID="ListBox1" runat="server" Rows="6" Width="350px" />
        <asp:Button ID="Button7" runat="server" Text="View" /><br />
        <asp:TextBox ID="TextBox1" runat="server" TextMode="MultiLine" Rows="20" Columns="100" />
    </asp:Panel>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:WGRDataConnectionString %>" />
</asp:Content>
