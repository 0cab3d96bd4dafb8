<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Masterpage.master" Inherits="NodeConfig" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <script type="text/javascript">
        function openPopup(url) { window.open(url, 'NodeDetails', 'width=700,height=700,resizable=yes,scrollbars=yes'); }
    </script>
    <asp:Panel ID="Panel1" runat="server">
        <asp:Image ID="Image1" runat="server" AlternateText="Nodes" />
        <asp:Label ID="Label1" runat="server" Text="Node ID(s), e.g. 1-5,8:" />
        <asp:TextBox ID="NodeIDTextBox" runat="server" />
        <asp:Button ID="AddButton" runat="server" Text="Add/Edit" />
        <asp:Button ID="Delete_Button" runat="server" Text="Delete" OnClientClick="return confirm('Delete these nodes and all their data?');" />
        <asp:Label ID="ErrorDisplay_Label" runat="server" ForeColor="Red" />
    </asp:Panel>
    <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1" AutoGenerateColumns="False" DataKeyNames="NodeID" AutoGenerateEditButton="True">
        <Columns>
            <asp:HyperLinkField DataTextField="NodeID" HeaderText="NodeID" DataNavigateUrlFields="NodeID" DataNavigateUrlFormatString="NodeDetails.aspx?NodeID={0}" Target="_blank" />
            <asp:BoundField DataField="Description" HeaderText="Description" />
            <asp:BoundField DataField="SampleRateSec" HeaderText="Sample Rate (s)" />
            <asp:BoundField DataField="Units" HeaderText="Units" />
            <asp:TemplateField HeaderText="MinValue"><ItemTemplate><asp:Label ID="lblMin" runat="server" /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="MaxValue"><ItemTemplate><asp:Label ID="lblMax" runat="server" /></ItemTemplate></asp:TemplateField>
            <asp:BoundField DataField="LCL" HeaderText="LCL" />
            <asp:BoundField DataField="UCL" HeaderText="UCL" />
            <asp:BoundField DataField="SMSAlarm" HeaderText="SMS Alarm" />
            <asp:BoundField DataField="Excursion_Limit" HeaderText="Excursion Limit" />
            <asp:BoundField DataField="DeviceID" HeaderText="DeviceID" />
            <asp:BoundField DataField="Precision" HeaderText="Precision" />
        </Columns>
    </asp:GridView>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:WGRDataConnectionString %>"
        SelectCommand="SELECT NodeID, Description, SampleRateSec, Units, MinValue, MaxValue, LCL, UCL, SMSAlarm, Excursion_Limit, DeviceID, Precision FROM NodeSettings ORDER BY NodeID"
        UpdateCommand="UPDATE NodeSettings SET Description = @Description, SampleRateSec = @SampleRateSec, Units = @Units, LCL = @LCL, UCL = @UCL, SMSAlarm = @SMSAlarm, Excursion_Limit = @Excursion_Limit, DeviceID = @DeviceID, Precision = @Precision WHERE NodeID = @NodeID" />
</asp:Content>
