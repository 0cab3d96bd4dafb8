<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Masterpage.master" Inherits="Default_ST" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:GridView ID="GridView1" runat="server" DataSourceID="wgrdata" AutoGenerateColumns="False" DataKeyNames="NodeID">
        <Columns>
            <asp:BoundField DataField="NodeID" HeaderText="Device" />
            <asp:BoundField DataField="Description" HeaderText="Description" />
            <asp:BoundField DataField="TimeStamp" HeaderText="Last Reading" />
            <asp:TemplateField HeaderText="Reading 3"><ItemTemplate><asp:Label ID="lblReading3" runat="server" /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="Reading 4"><ItemTemplate><asp:Label ID="lblReading4" runat="server" /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="Reading 5"><ItemTemplate><asp:Label ID="lblReading5" runat="server" /></ItemTemplate></asp:TemplateField>
        </Columns>
    </asp:GridView>
    <asp:SqlDataSource ID="wgrdata" runat="server" ConnectionString="<%$ ConnectionStrings:WGRDataConnectionString %>"
        SelectCommand="SELECT n.NodeID, n.Description, r.TimeStamp, r.Reading3, r.Reading4, r.Reading5, COALESCE(r.Below_LCL3, 'FALSE') AS Below_LCL3, COALESCE(r.Above_UCL3, 'FALSE') AS Above_UCL3, COALESCE(r.Below_LCL4, 'FALSE') AS Below_LCL4, COALESCE(r.Above_UCL4, 'FALSE') AS Above_UCL4, COALESCE(r.Below_LCL5, 'FALSE') AS Below_LCL5, COALESCE(r.Above_UCL5, 'FALSE') AS Above_UCL5 FROM NodeSettings n LEFT JOIN WTR2Readings_EngValue r ON r.NodeID = n.NodeID AND r.TimeStamp = (SELECT MAX(w.TimeStamp) FROM WTRReadings w WHERE w.NodeID = n.NodeID) WHERE n.DeviceType LIKE 'WTR%' AND n.DeviceID = n.NodeID ORDER BY n.NodeID" />
</asp:Content>
