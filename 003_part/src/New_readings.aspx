<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Masterpage.master" Inherits="New_readings" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>Newest readings in engineering units</h3>
    <asp:GridView ID="GridView1" runat="server" DataSourceID="engineering_readings" />
    <h3>Newest raw readings</h3>
    <asp:GridView ID="GridView2" runat="server" DataSourceID="Ereadings" />
    <asp:ObjectDataSource ID="engineering_readings" runat="server" TypeName="ReadingsEUnits1TableAdapters.ReadingsTableAdapter" SelectMethod="GetData" />
    <asp:ObjectDataSource ID="Ereadings" runat="server" TypeName="DataSet1TableAdapters.DataTable1TableAdapter" SelectMethod="GetData" />
    <asp:ObjectDataSource ID="Ereadings2" runat="server" TypeName="DataSet1TableAdapters.DataTable1TableAdapter" SelectMethod="GetData" />
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:WGRDataConnectionString %>" />
    <asp:SqlDataSource ID="SqlDataSource2" runat="server" ConnectionString="<%$ ConnectionStrings:WGRDataConnectionString %>" />
</asp:Content>
