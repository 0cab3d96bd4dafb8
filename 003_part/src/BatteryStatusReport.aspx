<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Masterpage.master" Inherits="BatteryStatusReport" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <rsweb:ReportViewer ID="ReportViewer1" runat="server" Width="900px" Height="600px" ProcessingMode="Remote">
        <ServerReport ReportPath="/WGR/BatteryStatus" ReportServerUrl="http://localhost/ReportServer" />
    </rsweb:ReportViewer>
</asp:Content>
