<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Masterpage.master" Inherits="NodeData1" EnableEventValidation="false" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Label ID="Label1" runat="server" Text="Node Data" Font-Bold="True" /><br />
    <asp:Label ID="Label2" runat="server" Text="From node:" />
    <asp:TextBox ID="StartNodeID_TextBox" runat="server" />
    <asp:Label ID="Label3" runat="server" Text="To node:" />
    <asp:TextBox ID="EndNodeID_TextBox" runat="server" /><br />
    <asp:Label ID="Label4" runat="server" Text="Start:" />
    <asp:TextBox ID="StartDT_TextBox" runat="server" />
    <asp:Label ID="Label5" runat="server" Text="End:" />
    <asp:TextBox ID="EndDT_TextBox" runat="server" />
    <asp:Button ID="Button1" runat="server" Text="Update" />
    <asp:Button ID="Export_Button" runat="server" Text="Export" />
    <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1" AllowPaging="True" PageSize="20" />
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:WGRDataConnectionString %>"
        SelectCommand="SELECT r.NodeID, r.Timestamp, r.Data, n.Units, n.MinValue, n.MaxValue FROM Readings r INNER JOIN NodeSettings n ON n.NodeID = r.NodeID WHERE r.NodeID BETWEEN @StartNodeID AND @EndNodeID AND r.Timestamp BETWEEN @StartDT AND @EndDT ORDER BY r.NodeID, r.Timestamp DESC">
        <SelectParameters>
            <asp:ControlParameter Name="StartDT" ControlID="StartDT_TextBox" PropertyName="Text" Type="DateTime" />
            <asp:ControlParameter Name="EndDT" ControlID="EndDT_TextBox" PropertyName="Text" Type="DateTime" />
            <asp:ControlParameter Name="StartNodeID" ControlID="StartNodeID_TextBox" PropertyName="Text" />
            <asp:ControlParameter Name="EndNodeID" ControlID="EndNodeID_TextBox" PropertyName="Text" />
        </SelectParameters>
    </asp:SqlDataSource>
</asp:Content>
