<%@ Page Language="C#" AutoEventWireup="false" Inherits="NodeDetails" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Node Details</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Panel ID="Panel1" runat="server">
            <asp:Label ID="Label14" runat="server" Text="Node Details" Font-Bold="True" /><br />
            <asp:Label ID="Label1" runat="server" Text="Node ID(s):" />
            <asp:TextBox ID="NodeIDTextBox" runat="server" />
            <asp:Label ID="Label2" runat="server" Text="Name:" />
            <asp:TextBox ID="NameTextBox" runat="server" />
            <asp:Label ID="Label8" runat="server" Text="Device ID:" />
            <asp:TextBox ID="DeviceID_TextBox" runat="server" Width="60px" /><br />
            <asp:Label ID="Label3" runat="server" Text="Units:" />
            <asp:RadioButton ID="Unit_RadioButton" runat="server" GroupName="Units" Text="Units" Checked="True" AutoPostBack="True" />
            <asp:TextBox ID="Unit_TextBox" runat="server" Width="80px" />
            <asp:RadioButton ID="Unit1_RadioButton" runat="server" GroupName="Units" Text="Binary" AutoPostBack="True" />
            <asp:DropDownList ID="BinaryUnit_DropDownList" runat="server" Enabled="False">
                <asp:ListItem Value="0" Text="True/False" />
                <asp:ListItem Value="1" Text="On/Off" />
                <asp:ListItem Value="2" Text="Active/Inactive" />
                <asp:ListItem Value="3" Text="Open/Closed" />
                <asp:ListItem Value="4" Text="Closed/Open" />
            </asp:DropDownList><br />
            <asp:Label ID="Label18" runat="server" Text="Precision:" />
            <asp:TextBox ID="Precision_TextBox" runat="server" Width="40px" />
            <asp:CheckBox ID="Verify_CheckBox" runat="server" Text="Verify readings" /><br />
            <asp:Panel ID="Panel4" runat="server">
                <asp:Label ID="Label15" runat="server" Text="Delta:" />
                <asp:CheckBox ID="NodeDelta_CheckBox" runat="server" Text="Delta node" AutoPostBack="True" />
                <asp:TextBox ID="Node1_TextBox" runat="server" Width="40px" Enabled="False" />
                <asp:DropDownList ID="Logical_DropDownList" runat="server" Enabled="False">
                    <asp:ListItem Value="-" Text="-" />
                    <asp:ListItem Value="+" Text="+" />
                </asp:DropDownList>
                <asp:TextBox ID="Node2_TextBox" runat="server" Width="40px" Enabled="False" />
                <asp:Label ID="Label16" runat="server" Text="(node, operator, node)" />
            </asp:Panel>
            <asp:Panel ID="Panel2" runat="server" GroupingText="WTR">
                <asp:RadioButton ID="WTR_RadioButton" runat="server" GroupName="Kind" Text="WTR" AutoPostBack="True" />
                <asp:Label ID="Label9" runat="server" Text="Type:" />
                <asp:DropDownList ID="WTRType_DropDownList" runat="server" AutoPostBack="True" Enabled="False">
                    <asp:ListItem Value="5" Text="0-5 V" />
                    <asp:ListItem Value="10" Text="0-10 V" />
                    <asp:ListItem Value="20" Text="4-20 mA" />
                    <asp:ListItem Value="4" Text="Option 1-2" />
                    <asp:ListItem Value="K" Text="K thermocouple" />
                </asp:DropDownList>
                <asp:CheckBox ID="Log_CheckBox" runat="server" Text="Log scale" Enabled="False" /><br />
                <asp:CheckBox ID="Responsitivity_CheckBox" runat="server" Text="Responsivity" AutoPostBack="True" Enabled="False" />
                <asp:Label ID="Label10" runat="server" Text="P1:" /><asp:TextBox ID="P1_TextBox" runat="server" Width="50px" />
                <asp:Label ID="Label11" runat="server" Text="V1:" /><asp:TextBox ID="V1_TextBox" runat="server" Width="50px" />
                <asp:Label ID="Label12" runat="server" Text="P2:" /><asp:TextBox ID="P2_TextBox" runat="server" Width="50px" />
                <asp:Label ID="Label13" runat="server" Text="V2:" /><asp:TextBox ID="V2_TextBox" runat="server" Width="50px" /><br />
                <asp:CheckBox ID="Offset_CheckBox" runat="server" Text="Offset" AutoPostBack="True" Enabled="False" />
                <asp:Label ID="Label20" runat="server" Text="P offset / V offset / cold junction:" />
                <asp:TextBox ID="POffset_TextBox" runat="server" Width="50px" Enabled="False" />
                <asp:TextBox ID="VOffset_TextBox" runat="server" Width="50px" Enabled="False" />
                <asp:TextBox ID="ColdJunction_TextBox" runat="server" Width="50px" Enabled="False" />
            </asp:Panel>
            <asp:Panel ID="Panel3" runat="server" GroupingText="WGR">
                <asp:RadioButton ID="WGR_RadioButton" runat="server" GroupName="Kind" Text="WGR" Checked="True" AutoPostBack="True" />
                <asp:Label ID="Label4" runat="server" Text="Min:" /><asp:TextBox ID="Min_TextBox" runat="server" Width="60px" />
                <asp:Label ID="Label5" runat="server" Text="Max:" /><asp:TextBox ID="Max_TextBox" runat="server" Width="60px" />
            </asp:Panel>
            <asp:Label ID="Label6" runat="server" Text="LCL:" /><asp:TextBox ID="LCL_TextBox" runat="server" Width="60px" />
            <asp:Label ID="Label7" runat="server" Text="UCL:" /><asp:TextBox ID="UCL_TextBox" runat="server" Width="60px" /><br />
            <asp:CheckBox ID="SMS_CheckBox" runat="server" Text="SMS alarm" AutoPostBack="True" />
            <asp:Label ID="Label17" runat="server" Text="Alarm after (excursions):" />
            <asp:TextBox ID="AlarmCtrlLimit_TextBox" runat="server" Width="40px" Enabled="False" />
            <asp:Label ID="Label19" runat="server" /><br />
            <asp:Button ID="Update_Button" runat="server" Text="Update" />
            <asp:Button ID="Close_Button" runat="server" Text="Close" />
            <asp:Label ID="ErrorDisplay_Label" runat="server" ForeColor="Red" />
        </asp:Panel>
    </form>
</body>
</html>
