<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Masterpage.master" Inherits="AllNodes_Graph" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Panel ID="Panel1" runat="server">
        <asp:Label ID="Label6" runat="server" Text="Readings of all nodes" Font-Bold="True" /><br />
        <asp:Label ID="Label4" runat="server" Text="Start:" />
        <asp:TextBox ID="StartDT_TextBox" runat="server" />
        <asp:Label ID="Label5" runat="server" Text="End:" />
        <asp:TextBox ID="EndDT_TextBox" runat="server" />
        <asp:Button ID="Add_Button" runat="server" Text="Draw" />
        <asp:Button ID="Update_Button" runat="server" Text="Update" />
        <asp:Button ID="Remove_Button" runat="server" Text="Remove" />
        <asp:Button ID="ResetZoom_Button" runat="server" Text="Reset Zoom" />
        <br />
        <asp:CheckBox ID="AutoScale_CheckBox" runat="server" Text="Auto scale" Checked="True" AutoPostBack="True" />
        <asp:Label ID="Label3" runat="server" Text="Min/Max:" />
        <asp:TextBox ID="Min_TextBox" runat="server" Width="60px" Enabled="False" Text="0" />
        <asp:TextBox ID="Max_TextBox" runat="server" Width="60px" Enabled="False" Text="255" />
        <asp:CheckBox ID="Tooltip_CheckBox" runat="server" Text="Tool tips" AutoPostBack="True" />
        <asp:CheckBox ID="YAXISZOOM_CheckBox" runat="server" Text="Y axis zoom" AutoPostBack="True" />
        <asp:Label ID="ErrorDisplay_Label" runat="server" ForeColor="Red" />
    </asp:Panel>
    <dcwc:Chart ID="Chart1" runat="server" Width="900px" Height="450px">
        <ChartAreas><dcwc:ChartArea Name="Default" /></ChartAreas>
        <Titles><dcwc:Title Name="Title2" Text="Selected Data Point=None" /></Titles>
    </dcwc:Chart>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:WGRDataConnectionString %>" />
</asp:Content>
