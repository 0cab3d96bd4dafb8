' Edits one node's settings in a popup web form. On first load it reads the NodeSettings row for
' the NodeID query value and fills the controls. On Update it turns the controls back into column
' values and updates or inserts a row for each ID that globalObject.GetNodeList returns.
' GetNodeConfigData reads a row and serves the form, GetCurrentGainConst and a delta node's source
' range. Two text formats carry state from a save to the next load: NodeDetail (binary labels,
' DELTA=..., WTR or WTR-LOG) and the comma list NodeConfigDetail, whose
' GC/P1/P2/V1/V2/PO/VO/WTRTYPE entries AddNodes writes and Page_Load reads back by position. The
' Enable* helpers and CheckedChanged handlers switch controls on or off and clear or fill their
' text; for type "K", EnableOffset fills the measured and cold-junction values that
' CalculateGainConstant later turns into a new gain.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Text

Partial Public Class NodeDetails
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared helper for this page. The code here uses it for logging, the list of known node IDs,
    ''' per-ID existence checks, the generic error text shown on failure, and the offset lookup used
    ''' by EnableOffset.
    ''' </summary>
    Private globalObject As New CGlobal

    ''' <summary>
    ''' Set from the UPDATE query value on first load only. AddNodes overwrites it for each ID, so
    ''' the query value never decides whether a row is updated or inserted.
    ''' </summary>
    Private updateNodeID As Boolean = False

    ''' <summary>
    ''' Receives the stored GC entry in Page_Load. It stays 1.0 when the node has no config text or
    ''' the first entry has an empty key.
    ''' </summary>
    Private CurrentGainConstant As Double = 1.0

    ''' <summary>
    ''' These four constants back the WTRType values "10", "5", "20" and "4". Each is the default
    ''' upper reference V2 in AddNodes. The first three also multiply the saved MaxValue when the
    ''' node is not a delta node.
    ''' </summary>
    Private Const WTR_10V As Decimal = 10.35D
    Private Const WTR_5V As Decimal = 5.16D
    Private Const WTR_20mA As Decimal = 20.64D
    Private Const WTR_OPT1_2 As Decimal = 4.16D

    ''' <summary>
    ''' Closes the popup by writing a script into the response; nothing is saved here.
    ''' </summary>
    Protected Sub Close_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Close_Button.Click
        Response.Write("<script language='javascript'> { window.close();}</script>")
    End Sub

    ''' <summary>
    ''' All of the form filling sits inside the first-load check. On postbacks the controls keep
    ''' their view state, and only the error label is cleared.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim NodeID As Integer = 0
        Dim NodeInfo1 As NodeInfoAll
        ErrorDisplay_Label.Text = ""

        If Not Page.IsPostBack Then
            NodeIDTextBox.Text = Request.QueryString("NodeID")
            Response.Write("<script language='javascript'> {window.opener.document }</script>")

            ' The text converts implicitly to Integer, so non-numeric query text throws here
            ' before any control is filled.
            If NodeIDTextBox.Text <> String.Empty Then
                NodeID = NodeIDTextBox.Text
            End If

            If Request.QueryString("UPDATE") IsNot Nothing Then
                updateNodeID = CBool(Request.QueryString("UPDATE"))
            End If

            If NodeIDTextBox.Text = "" Then
                Exit Sub
            End If

            NodeInfo1 = New NodeInfoAll
            ' When no row is found, or the read fails, the form stays empty. The Else at the end
            ' then enables the WGR Min/Max boxes and disables the WTR controls.
            If Me.GetNodeConfigData(CInt(NodeIDTextBox.Text), NodeInfo1) Then


                NameTextBox.Text = NodeInfo1.Description
                DeviceID_TextBox.Text = NodeInfo1.DeviceID.ToString()


                Unit_TextBox.Text = NodeInfo1.Units
                ' Dropdown values 0 to 4 pair with the same five NodeDetail labels that AddNodes
                ' writes. Both mappings must change together, or a saved label will not be shown
                ' back.
                If NodeInfo1.NodeDetail.Contains("BINARY") Then
                    Unit1_RadioButton.Checked = True
                    BinaryUnit_DropDownList.Enabled = True
                    If NodeInfo1.NodeDetail = "BINARY-T/F" Then
                        BinaryUnit_DropDownList.Text = "0"
                    End If

                    If NodeInfo1.NodeDetail = "BINARY-O/O" Then
                        BinaryUnit_DropDownList.Text = "1"
                    End If

                    If NodeInfo1.NodeDetail = "BINARY-A/I" Then
                        BinaryUnit_DropDownList.Text = "2"
                    End If

                    If NodeInfo1.NodeDetail = "BINARY-O/C" Then
                        BinaryUnit_DropDownList.Text = "3"
                    End If

                    If NodeInfo1.NodeDetail = "BINARY-C/O" Then
                        BinaryUnit_DropDownList.Text = "4"
                    End If

                End If
                LCL_TextBox.Text = NodeInfo1.LCL
                UCL_TextBox.Text = NodeInfo1.UCL

                ' An SMSAlarm above zero ticks SMS and shows the stored excursion limit. Otherwise
                ' the limit box is disabled and left empty.
                If NodeInfo1.SMSAlarm > 0 Then
                    SMS_CheckBox.Checked = True
                    AlarmCtrlLimit_TextBox.Text = NodeInfo1.ExcursionLimit
                Else
                    AlarmCtrlLimit_TextBox.Enabled = False
                End If

                Precision_TextBox.Text = NodeInfo1.Precision

                ' And evaluates both sides. NodeConfigDetail is not Nothing here, because
                ' GetNodeConfigData stores "" for DBNull before this line can run.
                If NodeInfo1.NodeConfigDetail <> "" And NodeInfo1.NodeConfigDetail.Contains("EnableVerify=True") Then
                    Verify_CheckBox.Checked = True
                End If

                If NodeInfo1.NodeDetail.Contains("DELTA") = True Then
                    NodeDelta_CheckBox.Checked = True
                    EnableNodeDelta(True)

                    ' Example: NodeDetail "DELTA=12,op,13" splits on = into "DELTA" and
                    ' "12,op,13", then on commas into node 12, operator op and node 13. Text with
                    ' fewer than three comma parts throws at these indexes.
                    Dim TmpDetail() As String = NodeInfo1.NodeDetail.Split("=")
                    Dim TmpDetail1() As String = TmpDetail(1).Split(",")
                    Node1_TextBox.Text = TmpDetail1(0)
                    Logical_DropDownList.Text = TmpDetail1(1)
                    Node2_TextBox.Text = TmpDetail1(2)

                End If

                ' AddNodes saves DeviceType as WTR_5V, WTR_10V, WTR_20mA, WTR_OPT1-2 or WTR_K, and
                ' each contains WTR. Any other DeviceType is shown as a WGR node with its stored
                ' Min/Max.
                If NodeInfo1.DeviceType.Contains("WTR") = True Then
                    WTR_RadioButton.Checked = True
                    WGR_RadioButton.Checked = False

                    ' Only the exact detail WTR-LOG ticks Log. A delta WTR node keeps its
                    ' DELTA=... text and is shown as linear.
                    If NodeInfo1.NodeDetail = "WTR-LOG" Then
                        Log_CheckBox.Checked = True
                    End If


                    If NodeInfo1.NodeConfigDetail <> "" Then
                        ' Entries are read by position, in the order AddNodes writes them.
                        ' Example: "GC=1,P1=0,P2=100,V1=,V2=,PO=,VO=,WTRTYPE=5," gives "WTRTYPE=5"
                        ' at index 7, so the type is "5". An EnableVerify entry follows these and
                        ' is not indexed. Text with fewer than eight entries throws.
                        Dim NodeConfigDetailArray() As String = NodeInfo1.NodeConfigDetail.Split(",")
                        ' The first entry is taken to be GC=value, and its value becomes the
                        ' stored gain.
                        If NodeConfigDetailArray(0).Split("=")(0) <> "" Then
                            Me.CurrentGainConstant = CDbl(NodeConfigDetailArray(0).Split("=")(1))
                        End If

                        P1_TextBox.Text = NodeConfigDetailArray(1).Split("=")(1)
                        P2_TextBox.Text = NodeConfigDetailArray(2).Split("=")(1)
                        V1_TextBox.Text = NodeConfigDetailArray(3).Split("=")(1)
                        V2_TextBox.Text = NodeConfigDetailArray(4).Split("=")(1)
                        POffset_TextBox.Text = NodeConfigDetailArray(5).Split("=")(1)
                        VOffset_TextBox.Text = NodeConfigDetailArray(6).Split("=")(1)
                        WTRType_DropDownList.Text = NodeConfigDetailArray(7).Split("=")(1)

                        ' Type K disables the responsitivity inputs; EnableResponsitivity(False)
                        ' also clears P1/P2/V1/V2, which were just filled. Every other type
                        ' enables them. The offset inputs are enabled for all types.
                        If WTRType_DropDownList.Text = "K" Then
                            Me.Responsitivity_CheckBox.Enabled = False
                            Me.EnableResponsitivity(False)
                            Me.Offset_CheckBox.Enabled = True
                            Me.EnableOffset(True)
                        Else
                            Responsitivity_CheckBox.Enabled = True
                            Me.EnableResponsitivity(True)
                            Me.Offset_CheckBox.Enabled = True
                            Me.EnableOffset(True)

                        End If

                        ' Stored range or reference values tick the Responsitivity box, so the box
                        ' agrees with the data shown.
                        If P1_TextBox.Text <> "" Or V1_TextBox.Text <> "" Then
                            Responsitivity_CheckBox.Checked = True
                            Me.EnableResponsitivity(True)
                        End If

                        ' Stored offsets are not shown back; a non-empty PO or VO only ticks
                        ' Offset. Checked is set before EnableOffset, so that for type K
                        ' EnableOffset fetches fresh measured and cold-junction values from
                        ' globalObject.
                        If POffset_TextBox.Text <> "" Or VOffset_TextBox.Text <> "" Then
                            POffset_TextBox.Text = ""
                            VOffset_TextBox.Text = ""
                            Me.Offset_CheckBox.Checked = True
                            Me.EnableOffset(True)
                        Else
                            Me.Offset_CheckBox.Checked = False
                            Me.EnableOffset(False)
                        End If

                        ' The stored type is applied again after the enable calls, so the final
                        ' dropdown value is the saved WTRTYPE.
                        WTRType_DropDownList.Text = NodeConfigDetailArray(7).Split("=")(1)

                    Else
                        Me.Offset_CheckBox.Checked = False
                        Me.EnableOffset(False)
                    End If

                    Me.EnableWTR(True)
                    Me.EnableWGR(False)

                Else
                    ' For WTR nodes these columns hold the computed intercept and scaled slope, so
                    ' they are filled into the Min/Max boxes only for WGR-style nodes.
                    Min_TextBox.Text = NodeInfo1.MinValue
                    Max_TextBox.Text = NodeInfo1.MaxValue
                    Me.EnableWTR(False)
                    Me.EnableWGR(True)
                End If

            Else
                Me.EnableWGR(True)
                Me.EnableWTR(False)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the node's row again and returns its GC entry, or 1.0 when there is no config text.
    ''' AddNodes uses it when no desired temperature is given, and CalculateGainConstant uses it as
    ''' the old gain. Each new gain therefore builds on the last saved one, not on the
    ''' CurrentGainConstant field.
    ''' </summary>
    Private Function GetCurrentGainConst() As Double
        Dim NodeInfo1 As New NodeInfoAll
        ' The Boolean result is ignored. If no row is found, NodeConfigDetail stays Nothing, which
        ' VB compares as equal to "", so 1.0 is returned.
        GetNodeConfigData(NodeIDTextBox.Text, NodeInfo1)

        Dim CurrentGainConst As Double = 1.0
        If NodeInfo1.NodeConfigDetail <> "" Then
            Dim NodeConfigDetailArray() As String = NodeInfo1.NodeConfigDetail.Split(",")
            If NodeConfigDetailArray(0).Split("=")(0) <> "" Then
                CurrentGainConst = CDbl(NodeConfigDetailArray(0).Split("=")(1))
            End If
        End If
        Return CurrentGainConst
    End Function

    ''' <summary>
    ''' Builds one set of column values from the form, then writes it to every ID in NodeIDList,
    ''' updating IDs that already exist and inserting the rest. MinValue/MaxValue mean different
    ''' things by mode: the typed range for WGR, 0..1 for binary, the source node's span for delta,
    ''' and the computed intercept and scaled slope for WTR.
    ''' </summary>
    Private Sub AddNodes(ByVal NodeIDList As List(Of Integer))
        Dim connectionString As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString

        Dim sql As String = ""

        Dim con As SqlConnection = Nothing


        Try

            Dim Description As String = NameTextBox.Text
            Dim Units As String = Unit_TextBox.Text
            Dim MinValue As Double = 0.0
            Dim MaxValue As Double = 0.0
            Dim LCL As String = LCL_TextBox.Text
            Dim UCL As String = UCL_TextBox.Text
            Dim NodeDetail As String = ""
            Dim DeviceType As String = ""
            Dim Responsitivity As Double = 0.0
            Dim Offset As Double = 0.0
            Dim NodeConfigDetail As New StringBuilder
            Dim SMSAlarm As Integer = 0
            Dim Excursion_Limit As Integer = 0
            Dim Precision As Integer = 0
            Dim SampleRateSec As Integer = 600 'set this to 10 minutes.
            Dim NodeIDCheck As Integer = 0

            ' DeviceType stays WGR unless the WTR branch replaces it with the chosen type's name.
            DeviceType = "WGR"

            If Min_TextBox.Text <> "" Then
                MinValue = CDbl(Min_TextBox.Text)
            End If

            If Max_TextBox.Text <> "" Then
                MaxValue = CDbl(Max_TextBox.Text)
            End If

            ' WTR defaults map a range of 0..100 onto 0..V2, and the selected type sets V2. A
            ' WTRType value outside the five listed keeps the 5V reference and DeviceType WGR.
            If WTR_RadioButton.Checked = True Then

                Dim WTRMin As Double = 0.0
                Dim WTRMax As Double = 100.0
                Dim WTRRefV1 As Double = 0.0
                Dim WTRRefV2 As Double = WTR_5V
                Dim WTROffsetV As Double = 0
                Dim WTROffsetP As Double = 0

                Dim CurrentGainConst As Double = 1.0

                If WTRType_DropDownList.Text = "5" Then
                    WTRRefV1 = 0.0
                    WTRRefV2 = WTR_5V
                    DeviceType = "WTR_5V"
                ElseIf WTRType_DropDownList.Text = "10" Then
                    WTRRefV1 = 0.0
                    WTRRefV2 = WTR_10V
                    DeviceType = "WTR_10V"
                ElseIf WTRType_DropDownList.Text = "20" Then
                    WTRRefV1 = 0.0
                    WTRRefV2 = WTR_20mA
                    DeviceType = "WTR_20mA"
                ElseIf WTRType_DropDownList.Text = "4" Then
                    WTRRefV1 = 0.0
                    WTRRefV2 = WTR_OPT1_2
                    DeviceType = "WTR_OPT1-2"
                ElseIf WTRType_DropDownList.Text = "K" Then

                    WTRRefV1 = 0.0
                    WTRRefV2 = 0.0
                    DeviceType = "WTR_K"


                    ' VOffset holds the measured temperature and POffset the desired one;
                    ' EnableOffset fills the first and the user types the second. An empty
                    ' ColdJunction box makes the conversion below throw into the Catch at the end,
                    ' and nothing is written.
                    If Me.Offset_CheckBox.Enabled And Me.Offset_CheckBox.Checked Then

                        Dim OffsetV As Double
                        Dim OffsetP As Double
                        Dim ColdJunctionT As Double

                        If Me.VOffset_TextBox.Text <> "" Then
                            OffsetV = Me.VOffset_TextBox.Text
                        End If
                        If Me.POffset_TextBox.Text <> "" Then
                            OffsetP = Me.POffset_TextBox.Text
                        End If

                        ColdJunctionT = Me.ColdJunction_TextBox.Text

                        ' With a desired temperature, the gain is recomputed and rounded to four
                        ' decimals; FormatNumber returns text, which converts back to Double.
                        ' Without it, the last saved gain is kept.
                        If Me.POffset_TextBox.Text <> "" Then
                            CurrentGainConst = FormatNumber(Me.CalculateGainConstant(OffsetV, OffsetP, ColdJunctionT), 4)
                        Else
                            CurrentGainConst = Me.GetCurrentGainConst()
                        End If

                    Else
                        ' Unticking Offset resets the gain to 1.0 and clears the offset boxes, so
                        ' PO and VO are saved empty.
                        CurrentGainConst = 1.0
                        Me.POffset_TextBox.Text = ""
                        Me.VOffset_TextBox.Text = ""
                        Me.ColdJunction_TextBox.Text = ""
                    End If


                    P1_TextBox.Text = ""
                    P2_TextBox.Text = ""
                    V1_TextBox.Text = ""
                    V2_TextBox.Text = ""
                    WTRMin = 0.0
                    WTRMax = 0.0
                    WTRRefV1 = 0.0
                    WTRRefV2 = 0.0
                End If



                'if not the above value replaced with values from text boxes
                If P1_TextBox.Text <> "" Then
                    WTRMin = CDbl(P1_TextBox.Text)
                End If

                If P2_TextBox.Text <> "" Then
                    WTRMax = CDbl(P2_TextBox.Text)
                End If

                If V1_TextBox.Text <> "" Then
                    WTRRefV1 = CDbl(V1_TextBox.Text)
                End If

                If V2_TextBox.Text <> "" Then
                    WTRRefV2 = CDbl(V2_TextBox.Text)
                End If

                ' Offsets move only the lower point. WTRMin loses the pressure offset and WTRRefV1
                ' the voltage offset before the slope and intercept are taken.
                If Offset_CheckBox.Checked Then

                    If VOffset_TextBox.Text <> "" Then
                        WTROffsetV = CDbl(VOffset_TextBox.Text)
                    End If

                    If POffset_TextBox.Text <> "" Then
                        WTROffsetP = CDbl(POffset_TextBox.Text)
                    End If

                End If

                If WTRType_DropDownList.Text <> "K" Then

                    If Log_CheckBox.Checked = True Then
                        ' Log example: P1=1, P2=100, V1 empty, type 5. Slope = (2 - 0) / 5.16 ≈
                        ' 0.3876 and intercept = log10(1) - 0.3876 * 0 = 0.
                        Responsitivity = (Math.Log10(WTRMax) - Math.Log10(WTRMin)) / (WTRRefV2 - WTRRefV1)
                        Offset = (Math.Log10(WTRMin - WTROffsetP)) - (Responsitivity * (WTRRefV1 - WTROffsetV))
                    Else
                        ' Linear example: P1=0, P2=100, V1 empty, type 5. Slope = 100 / 5.16 ≈
                        ' 19.38 and intercept = 0 - 19.38 * 0 = 0.
                        Responsitivity = (WTRMax - WTRMin) / (WTRRefV2 - WTRRefV1)
                        Offset = (WTRMin - WTROffsetP) - (Responsitivity * (WTRRefV1 - WTROffsetV))
                    End If

                    ' For WTR nodes the columns are reused: MaxValue stores the slope and MinValue
                    ' the intercept. MaxValue is scaled again further below.
                    MaxValue = Responsitivity
                    MinValue = Offset


                End If

                ' The write order here is the read order that Page_Load and GetCurrentGainConst
                ' depend on. GC must stay first and WTRTYPE eighth. Empty boxes are saved as bare
                ' keys such as "P1=," so the positions stay fixed.
                NodeConfigDetail.Append("GC=" & CurrentGainConst & ",")

                If P1_TextBox.Text <> "" Then
                    NodeConfigDetail.Append("P1=" & WTRMin & ",")
                Else
                    NodeConfigDetail.Append("P1=,")
                End If

                If P2_TextBox.Text <> "" Then
                    NodeConfigDetail.Append("P2=" & WTRMax & ",")
                Else
                    NodeConfigDetail.Append("P2=,")
                End If

                If V1_TextBox.Text <> "" Then
                    NodeConfigDetail.Append("V1=" & WTRRefV1 & ",")

                Else
                    NodeConfigDetail.Append("V1=,")
                End If

                If V2_TextBox.Text <> "" Then
                    NodeConfigDetail.Append("V2=" & WTRRefV2 & ",")
                Else
                    NodeConfigDetail.Append("V2=,")
                End If

                NodeConfigDetail.Append("PO=" & POffset_TextBox.Text & ",")
                NodeConfigDetail.Append("VO=" & VOffset_TextBox.Text & ",")
                NodeConfigDetail.Append("WTRTYPE=" & WTRType_DropDownList.Text & ",")

            End If

            ' Only a zero max is replaced, by 100; assigning 0.0 to a zero min leaves the value as
            ' it was.
            If WGR_RadioButton.Checked = True Then

                If MinValue = 0.0 Then
                    MinValue = 0.0
                End If

                If MaxValue = 0.0 Then
                    MaxValue = 100.0
                End If

            End If

            ' Default control limits of 10 and 90 apply unless the binary branch below resets them
            ' to 0 and 1.
            If LCL = "" Then
                LCL = "10"
            End If

            If UCL = "" Then
                UCL = "90"
            End If

            If SMS_CheckBox.Checked Then
                SMSAlarm = 1
            End If

            If Precision_TextBox.Text <> "" Then
                Precision = CInt(Precision_TextBox.Text)
            End If
            If AlarmCtrlLimit_TextBox.Text <> "" Then
                Excursion_Limit = CInt(AlarmCtrlLimit_TextBox.Text)
            End If

            If Verify_CheckBox.Checked Then
                NodeConfigDetail.Append("EnableVerify=True,")
            End If

            ' One unit mode must be ticked: a text unit (PSI when empty), or a binary label that
            ' forces range 0..1, limits 0/1 and a single-space unit. With neither ticked, the
            ' method shows the error and stops before opening the database.
            If Unit_RadioButton.Checked Then
                If Units = "" Then
                    Units = "PSI"
                Else
                    Units = Unit_TextBox.Text
                End If


            ElseIf Unit1_RadioButton.Checked And NodeDetail = "" Then

                If BinaryUnit_DropDownList.Text = "0" Then
                    NodeDetail = "BINARY-T/F"

                End If
                If BinaryUnit_DropDownList.Text = "1" Then
                    NodeDetail = "BINARY-O/O"

                End If
                If BinaryUnit_DropDownList.Text = "2" Then
                    NodeDetail = "BINARY-A/I"

                End If
                If BinaryUnit_DropDownList.Text = "3" Then
                    NodeDetail = "BINARY-O/C"

                End If
                If BinaryUnit_DropDownList.Text = "4" Then
                    NodeDetail = "BINARY-C/O"

                End If

                MinValue = 0.0
                MaxValue = 1.0
                LCL = "0"
                UCL = "1"
                Units = " "
            Else

                ErrorDisplay_Label.Text = globalObject.Error_Message
                Exit Sub

            End If

            ' Delta replaces any binary label. Example: source node 12 stored with MinValue 0 and
            ' MaxValue 250 gives this node a range of 0..250. If the source row is missing, the
            ' structure keeps zeros, so MaxValue becomes 0.
            If NodeDelta_CheckBox.Checked = True Then

                NodeDetail = "DELTA=" + Node1_TextBox.Text + "," + Logical_DropDownList.Text + "," + Node2_TextBox.Text

                'Set max value to the range of node1 and minvalue =0
                Dim NodeInfo1 As New NodeInfoAll
                GetNodeConfigData(Node1_TextBox.Text, NodeInfo1)
                MinValue = 0
                MaxValue = CDbl(NodeInfo1.MaxValue - NodeInfo1.MinValue)
            End If

            'Set nodedetail
            If WTR_RadioButton.Checked = True Then
                ' WTR-LOG replaces even a DELTA label. Without Log, a delta node keeps its DELTA
                ' text, and any other node becomes plain WTR.
                If Log_CheckBox.Checked = True Then
                    NodeDetail = "WTR-LOG"

                ElseIf Log_CheckBox.Checked = False And NodeDetail = "" Then
                    NodeDetail = "WTR"

                End If

                If NodeDelta_CheckBox.Checked = False Then
                    'for later id with node delta we use actual value to change base.
                    If WTRType_DropDownList.Text = "10" Then
                        ' Multiplying by the reference constant turns the slope into the value at
                        ' full reference. Example: linear 0..100 on type 5 gives 19.38 * 5.16 =
                        ' 100, stored as MaxValue. Type 4 keeps the raw slope, and type K stores 0
                        ' for both limits.
                        MaxValue = MaxValue * WTR_10V
                    ElseIf WTRType_DropDownList.Text = "5" Then
                        MaxValue = MaxValue * WTR_5V
                    ElseIf WTRType_DropDownList.Text = "20" Then
                        MaxValue = MaxValue * WTR_20mA
                    ElseIf WTRType_DropDownList.Text = "4" Then
                        MaxValue = MaxValue * 1.0
                    ElseIf WTRType_DropDownList.Text = "K" Then
                        MaxValue = 0.0
                        MinValue = 0.0
                    End If
                End If

            End If

            ' Read once before the loop. An ID is updated only when this list and IsNodeIDExists
            ' both report it present, and inserted only when both report it absent. If they
            ' disagree, the ID is skipped.
            Dim ExistingNodeIDList As List(Of Integer) = globalObject.GetNodeIDListFromDB()

            ' One connection serves every ID. No transaction is used, so rows written before an
            ' exception stay written.
            con = New SqlConnection(connectionString)

            con.Open()

            'run the updates/inserts
            'need to scan through all ids and insert or update as needed.
            For NodeIDCheck = 0 To NodeIDList.Count - 1

                ' Each ID takes the update branch only if it exists itself.
                updateNodeID = False
                If Me.globalObject.IsNodeIDExists(NodeIDList(NodeIDCheck)) Then
                    updateNodeID = True
                End If
                If updateNodeID = True Then

                    ' Numeric values are joined into the SQL text, and text values are passed as
                    ' parameters. Both tripped flags are reset to 0 on every save.
                    sql = "UPDATE [WGRData].[dbo].[NodeSettings]Set " & _
                          "[Description]=@Description," & _
                          "[SampleRateSec]=" & SampleRateSec & ",[Units]=@Units," & _
                          "[MinValue]=" & MinValue & ",[MaxValue]=" & MaxValue & "," & _
                          "[LCL]=@LCL,[UCL]=@UCL," & _
                          "[SMSAlarm]=" & SMSAlarm & "," & _
                          "[LCL_Tripped]=0,[UCL_Tripped]=0," & _
                          "[Excursion_Limit]=" & Excursion_Limit & "," & _
                          "[DeviceID]=@DeviceID," & _
                          "[Precision]=" & Precision & "," & _
                          "[NodeDetail]=@NodeDetail," & _
                            "[NodeConfigDetail]=@NodeConfigDetail," & _
                            "[DeviceType]=@DeviceType" & _
                           " Where [NodeID]=" & NodeIDList(NodeIDCheck)

                    'Call update
                    If ExistingNodeIDList.Contains(NodeIDList(NodeIDCheck)) Then
                        Dim command As New SqlClient.SqlCommand(sql, con)
                        command.Parameters.AddWithValue("@Description", NameTextBox.Text)
                        command.Parameters.AddWithValue("@Units", Units)
                        command.Parameters.AddWithValue("@LCL", LCL)
                        command.Parameters.AddWithValue("@UCL", UCL)
                        ' DeviceID is passed as the raw box text here. Inserts instead put in the
                        ' node ID when the box is empty.
                        command.Parameters.AddWithValue("@DeviceID", DeviceID_TextBox.Text)
                        command.Parameters.AddWithValue("@NodeDetail", NodeDetail)
                        command.Parameters.AddWithValue("@NodeConfigDetail", NodeConfigDetail.ToString)
                        command.Parameters.AddWithValue("@DeviceType", DeviceType)

                        command.ExecuteScalar()

                        ' Every updated node takes the typed description. Description is cleared
                        ' after the first write, so later inserts fall back to "NodeID n".
                        Description = ""
                        globalObject.Log("NodeID " & NodeIDTextBox.Text & " updated.", "NodeConfig_Trace", "")
                    Else
                        'do nothing
                    End If


                    'end nodeid exists then update else run else portion

                Else

                    'need to check for blank description, then name it after the node id
                    If Description = "" Then
                        Description = "NodeID " & NodeIDList(NodeIDCheck)
                    Else
                        'Description is  present from user
                    End If

                    'add new nodeID
                    Dim DeviceIDLocal As Integer = 0

                    ' Example: new IDs 5 and 6 with an empty DeviceID box get device IDs 5 and 6.
                    ' A typed DeviceID is shared by every inserted ID.
                    If Me.DeviceID_TextBox.Text = "" Then
                        DeviceIDLocal = NodeIDList(NodeIDCheck)
                    Else
                        DeviceIDLocal = DeviceID_TextBox.Text
                    End If


                    sql = "INSERT INTO [WGRData].[dbo].[NodeSettings]([NodeID],[Description],[SampleRateSec]," & _
                        "[Units],[MinValue],[MaxValue],[LCL],[UCL],[SMSAlarm],[LCL_Tripped],[UCL_Tripped]," & _
                        " [Excursion_Limit], [DeviceID],[Precision],[NodeDetail], [NodeConfigDetail], [DeviceType]" & _
                        ")VALUES(" & NodeIDList(NodeIDCheck) & ",@Description," & SampleRateSec & ",@Units," & _
                        MinValue & "," & MaxValue & ",@LCL,@UCL," & SMSAlarm & ",0,0," & Excursion_Limit & "," & DeviceIDLocal & "," & Precision & "," & _
                        "@NodeDetail,@NodeConfigDetail,@DeviceType)"

                    'Call update
                    If Not ExistingNodeIDList.Contains(NodeIDList(NodeIDCheck)) Then

                        Dim command As New SqlClient.SqlCommand(sql, con)
                        command.Parameters.AddWithValue("@Description", Description)
                        command.Parameters.AddWithValue("@Units", Units)
                        command.Parameters.AddWithValue("@LCL", LCL)
                        command.Parameters.AddWithValue("@UCL", UCL)
                        command.Parameters.AddWithValue("@NodeDetail", NodeDetail)
                        command.Parameters.AddWithValue("@NodeConfigDetail", NodeConfigDetail.ToString)
                        command.Parameters.AddWithValue("@DeviceType", DeviceType)

                        command.ExecuteScalar()

                        Description = ""
                        globalObject.Log("New NodeID " & NodeIDTextBox.Text & " added.", "NodeConfig_Trace", "")
                    Else
                        'do nothing

                    End If

                End If
            Next
            con.Close()

        Catch ex As Exception
            ' Any failure in the form conversions, lookups or SQL ends here. The connection is
            ' closed if it was created, the message goes to the event log and the log file, and
            ' the user sees globalObject's generic error text.
            If con IsNot Nothing Then
                con.Close()
            End If

            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)

            globalObject.Log(ex.Message, "WGRWebApp", "Nodeconfig.aspx.vb")
            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try

    End Sub

    ''' <summary>
    ''' Scales the stored gain by (E(Tdesired) - E(Tcj)) / (E(Tmeasured) - E(Tcj)), where E is the
    ''' polynomial plus the exponential term below. With an old gain of 1.0 and differences of 2.0
    ''' and 1.6, the result is 1.25.
    ''' </summary>
    Private Function CalculateGainConstant(ByVal Tmeasured As Double, ByVal Tdesired As Double, ByVal Tcoldjunction As Double) As Double

        Dim CurrentGainConst As Double = 1.0

        Dim a0 As Double
        Dim a1 As Double
        Dim a2 As Double

        Dim Tvalue As Double

        Dim NASAPoly As New List(Of Double)

        'X =  Temperature Celsius
        'Y = voltage in milli volts

        'y = C0 + C1x + C2x2 + ... + CnXn
        Tvalue = Tcoldjunction
        ' Measured and cold-junction temperatures less than 10 degrees apart stop the calculation
        ' with 1.0, not the old gain. AddNodes still saves that 1.0 after the message is set.
        If Math.Abs(Tmeasured - Tcoldjunction) < 10 Then
            ErrorDisplay_Label.Text = "Difference between Measured and Cold junction Temp >= 10C for Thermocouple calibration."
            Return CurrentGainConst
        End If
        ' Coefficients are loaded only when the cold-junction temperature is strictly between 0
        ' and 1372. Otherwise the list stays empty, and indexing it below throws into AddNodes'
        ' Catch.
        If Tvalue > 0 And Tvalue < 1372 Then

            NASAPoly.Add(-1.7600413686 * (10 ^ -2))
            NASAPoly.Add(3.8921204975 * (10 ^ -2))
            NASAPoly.Add(1.8558770032 * (10 ^ -5))
            NASAPoly.Add(-9.9457592874 * (10 ^ -8))
            NASAPoly.Add(3.1840945719 * (10 ^ -10))
            NASAPoly.Add(-5.6072844889 * (10 ^ -13))
            NASAPoly.Add(5.6075059059 * (10 ^ -16))
            NASAPoly.Add(-3.2020720003 * (10 ^ -19))
            NASAPoly.Add(9.7151147152 * (10 ^ -23))
            NASAPoly.Add(-1.2104721275 * (10 ^ -26))

        End If

        Dim Epsilon As Double
        Dim FuncTmeasured As Double
        Dim FuncTdesired As Double
        Dim FuncTcoldjunction As Double

        a0 = 0.1185976
        a1 = -0.0001183432
        a2 = 126.9686
        Epsilon = a0 * Math.Exp(a1 * ((Tvalue - a2) ^ 2))

        Tvalue = Tmeasured
        'measured temp
        FuncTmeasured = (NASAPoly(0) _
           + (NASAPoly(1)) * Tvalue _
           + (NASAPoly(2)) * (Tvalue ^ 2) _
           + (NASAPoly(3)) * (Tvalue ^ 3) _
           + (NASAPoly(4)) * (Tvalue ^ 4) _
           + (NASAPoly(5)) * (Tvalue ^ 5) _
           + (NASAPoly(6)) * (Tvalue ^ 6) _
           + (NASAPoly(7)) * (Tvalue ^ 7) _
           + (NASAPoly(8)) * (Tvalue ^ 8) _
           + (NASAPoly(9)) * (Tvalue ^ 9) _
           + (a0 * Math.Exp(a1 * ((Tvalue - a2) ^ 2))))


        Tvalue = Tdesired
        'desired temp
        FuncTdesired = (NASAPoly(0) _
           + (NASAPoly(1)) * Tvalue _
           + (NASAPoly(2)) * (Tvalue ^ 2) _
           + (NASAPoly(3)) * (Tvalue ^ 3) _
           + (NASAPoly(4)) * (Tvalue ^ 4) _
           + (NASAPoly(5)) * (Tvalue ^ 5) _
           + (NASAPoly(6)) * (Tvalue ^ 6) _
           + (NASAPoly(7)) * (Tvalue ^ 7) _
           + (NASAPoly(8)) * (Tvalue ^ 8) _
           + (NASAPoly(9)) * (Tvalue ^ 9) _
           + (a0 * Math.Exp(a1 * ((Tvalue - a2) ^ 2))))


        Tvalue = Tcoldjunction
        'cold junction temp
        FuncTcoldjunction = (NASAPoly(0) _
           + (NASAPoly(1)) * Tvalue _
           + (NASAPoly(2)) * (Tvalue ^ 2) _
           + (NASAPoly(3)) * (Tvalue ^ 3) _
           + (NASAPoly(4)) * (Tvalue ^ 4) _
           + (NASAPoly(5)) * (Tvalue ^ 5) _
           + (NASAPoly(6)) * (Tvalue ^ 6) _
           + (NASAPoly(7)) * (Tvalue ^ 7) _
           + (NASAPoly(8)) * (Tvalue ^ 8) _
           + (NASAPoly(9)) * (Tvalue ^ 9) _
           + (a0 * Math.Exp(a1 * ((Tvalue - a2) ^ 2))))

        Dim Poffset As Integer = CInt((((FuncTmeasured - FuncTcoldjunction) * 30.366) + 2.0800) * 15753.846153846152)
        Dim Theta As Double = FuncTdesired - FuncTcoldjunction
        ' Theta is the desired minus cold-junction difference. A zero here would make the new gain
        ' zero, so 1.0 is returned with a message instead.
        If Theta = 0 Then
            ErrorDisplay_Label.Text = "Select desired Temp atleast 10 C different from Cold Junction Temp."
            Return CurrentGainConst
        Else
            ' The old gain comes from the database, not from the form or the page field. Each
            ' saved correction therefore multiplies onto the previous one.
            Dim OldGainConst As Double = Me.GetCurrentGainConst()
            CurrentGainConst = OldGainConst * ((FuncTdesired - FuncTcoldjunction) / (FuncTmeasured - FuncTcoldjunction))

        End If

        Return CurrentGainConst

    End Function

    ''' <summary>
    ''' Fills NodeInfo1 from the NodeSettings row with this ID and returns True when a row was read.
    ''' Columns are read by ordinal, so the SELECT list order must match the indexes below. Ordinals
    ''' 9 and 10 are selected but not copied.
    ''' </summary>
    Private Function GetNodeConfigData(ByVal NodeID As Integer, ByRef NodeInfo1 As NodeInfoAll) As Boolean

        Dim connectionString As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString

        Dim query As String = "SELECT [NodeID],[Description],[SampleRateSec],[Units],[MinValue],[MaxValue]," _
                                    & " [LCL],[UCL],[SMSAlarm],[LCL_Tripped],[UCL_Tripped], [Excursion_Limit]," _
                                    & "[DeviceID],[NodeDetail],[NodeConfigDetail],[Precision],[DeviceType] " _
                                    & " FROM [WGRData].[dbo].[NodeSettings] where NodeID=" & NodeID

        Dim con As SqlConnection = Nothing
        GetNodeConfigData = False

        Try
            con = New SqlConnection(connectionString)
            con.Open()
            Dim request As New SqlClient.SqlCommand(query, con)
            Dim reader As SqlDataReader = request.ExecuteReader()


            ' With several rows, the last one read wins. With no rows, the structure stays as
            ' passed in and False is returned.
            While reader.Read()


                NodeInfo1.NodeID = NodeID
                ' Columns 1 to 8 are copied without a DBNull check. A null in any of them throws,
                ' the Catch logs it, and for a single row the result stays False.
                NodeInfo1.Description = reader(1)
                NodeInfo1.SampleRateSec = reader(2)
                NodeInfo1.Units = reader(3)
                NodeInfo1.MinValue = reader(4)
                NodeInfo1.MaxValue = reader(5)
                NodeInfo1.LCL = reader(6)
                NodeInfo1.UCL = reader(7)
                NodeInfo1.SMSAlarm = reader(8)
                If reader(11) Is DBNull.Value Then
                    NodeInfo1.ExcursionLimit = 0
                Else
                    NodeInfo1.ExcursionLimit = reader(11)
                End If

                If reader(12) Is DBNull.Value Then
                    NodeInfo1.DeviceID = 0
                Else
                    NodeInfo1.DeviceID = reader(12)
                End If

                If reader(13) Is DBNull.Value Then
                    NodeInfo1.NodeDetail = ""
                Else
                    NodeInfo1.NodeDetail = reader(13)
                End If

                If reader(14) Is DBNull.Value Then
                    NodeInfo1.NodeConfigDetail = ""
                Else
                    NodeInfo1.NodeConfigDetail = reader(14)
                End If

                If reader(15) Is DBNull.Value Then
                    NodeInfo1.Precision = 0
                Else
                    NodeInfo1.Precision = reader(15)
                End If

                If reader(16) Is DBNull.Value Then
                    NodeInfo1.DeviceType = ""
                Else
                    NodeInfo1.DeviceType = reader(16)
                End If

                GetNodeConfigData = True
            End While

            con.Close()

        Catch ex As Exception
            con.Close()
            globalObject.Log(ex.Message, "WGRWebApp", "Nodeconfig.aspx.vb")
            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try

    End Function

    ''' <summary>
    ''' Saves the form to every node ID that globalObject.GetNodeList returns for the typed text,
    ''' then reloads the opener window if it is still open. AddNodes handles its own errors, so the
    ''' reload script is written even when saving failed. This Catch covers GetNodeList and the
    ''' response write.
    ''' </summary>
    Protected Sub Update_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Update_Button.Click

        globalObject.Log("Enter Update_Button_Click()", "WGRWebApp", "NodeConfig.aspx.vb")
        ErrorDisplay_Label.Text = ""
        If NodeIDTextBox.Text = "" Then
            Exit Sub
        End If

        Try
            Dim NodeIDList As List(Of Integer) = globalObject.GetNodeList(NodeIDTextBox.Text)

            If NodeIDList.Count = 0 Then
                Exit Sub
            End If




            Me.AddNodes(NodeIDList)

            Response.Write("<script language='javascript'> { if (window.opener && !window.opener.closed) { window.opener.location.reload();}}</script>")



        Catch ex As Exception
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ErrorDisplay_Label.Text = "Please verify the input and try again."
        End Try

        globalObject.Log("Exit Update_Button_Click()", "WGRWebApp", "NodeConfig.aspx.vb")

    End Sub

    'Unit_radiobutton selection causes views of text box,drop down to toggle if we call this from last 2 radio button changes
    Protected Sub Unit_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Unit_RadioButton.CheckedChanged
        If Unit_RadioButton.Checked = True Then
            Unit1_RadioButton.Checked = False
            Unit_TextBox.Enabled = True
            BinaryUnit_DropDownList.Enabled = False
        Else
            Unit1_RadioButton.Checked = True
            Unit_TextBox.Enabled = False
            BinaryUnit_DropDownList.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' This has the same body as Unit_RadioButton's handler. Both decide from Unit_RadioButton,
    ''' which keeps the pair exclusive and switches between the unit box and the binary dropdown.
    ''' </summary>
    Protected Sub Unit1_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Unit1_RadioButton.CheckedChanged
        If Unit_RadioButton.Checked = True Then
            Unit1_RadioButton.Checked = False
            Unit_TextBox.Enabled = True
            BinaryUnit_DropDownList.Enabled = False
        Else
            Unit1_RadioButton.Checked = True
            Unit_TextBox.Enabled = False
            BinaryUnit_DropDownList.Enabled = True
        End If
    End Sub

    Protected Sub NodeDelta_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NodeDelta_CheckBox.CheckedChanged

        ' Only enables or disables the three delta inputs. Their text is kept, and AddNodes reads
        ' it only when the box is ticked.
        If NodeDelta_CheckBox.Checked Then
            EnableNodeDelta(True)
        Else
            EnableNodeDelta(False)
        End If

    End Sub

    Protected Sub WTR_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WTR_RadioButton.CheckedChanged
        ' The WTR and WGR handlers mirror each other: the chosen mode's inputs are enabled and the
        ' other mode's are disabled.
        If WTR_RadioButton.Checked Then
            Me.EnableWTR(True)
            Me.EnableWGR(False)
        Else
            Me.EnableWTR(False)
            Me.EnableWGR(True)
        End If
    End Sub

    Protected Sub WGR_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WGR_RadioButton.CheckedChanged
        If WGR_RadioButton.Checked Then
            Me.EnableWGR(True)
            Me.EnableWTR(False)
        Else
            Me.EnableWGR(False)
            Me.EnableWTR(True)
        End If
    End Sub

    Protected Sub Offset_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Offset_CheckBox.CheckedChanged
        If Offset_CheckBox.Checked Then
            Me.EnableOffset(True)
        Else
            Me.EnableOffset(False)
        End If
    End Sub

    ''' <summary>
    ''' Toggles only the Enabled state. AddNodes still reads Min/Max text first, and the WTR, binary
    ''' and delta paths replace those values later.
    ''' </summary>
    Private Sub EnableWGR(ByVal Status As Boolean)
        Min_TextBox.Enabled = Status
        Max_TextBox.Enabled = Status
    End Sub

    ''' <summary>
    ''' Turns the four WTR controls on or off together without changing their values or ticks.
    ''' </summary>
    Private Sub EnableWTR(ByVal Status As Boolean)
        Log_CheckBox.Enabled = Status
        WTRType_DropDownList.Enabled = Status
        Offset_CheckBox.Enabled = Status
        Responsitivity_CheckBox.Enabled = Status

    End Sub

    Private Sub EnableNodeDelta(ByVal Status As Boolean)
        Node1_TextBox.Enabled = Status
        Node2_TextBox.Enabled = Status
        Logical_DropDownList.Enabled = Status
    End Sub


    Private Sub EnableOffset(ByVal Status As Boolean)

        ' Turning off clears the measured, desired and cold-junction boxes; turning on enables
        ' them. The fetch below runs only when turning on with Offset ticked and type K. It
        ' supplies the measured value and cold-junction temperature that AddNodes later passes to
        ' CalculateGainConstant.
        If Status = False Then
            VOffset_TextBox.Text = ""
            POffset_TextBox.Text = ""
            ColdJunction_TextBox.Text = ""
        ElseIf Status = True Then
            VOffset_TextBox.Enabled = Status
            POffset_TextBox.Enabled = Status
            ColdJunction_TextBox.Enabled = Status
        End If


        If Status And Offset_CheckBox.Checked Then

            Try
                'Check wtrtype_dropdownlist.text ="K" to check thremocouple
                If WTRType_DropDownList.Text = "K" Then

                    Dim ColdJunctionT As Double = 0.0
                    Dim OffsetV As Double = 0.0
                    Dim OffsetNodeID As Integer = 0
                    Dim OffsetDeviceID As Integer = 0
                    'Get Cold junction temp of any node and return that.


                    'This method is called when Offset check box changed or Control unit changed.

                    If NodeIDTextBox.Text <> "" Then
                        ' Empty node or device ID boxes pass 0 to the lookup.
                        OffsetNodeID = NodeIDTextBox.Text
                    End If

                    If DeviceID_TextBox.Text <> "" Then
                        OffsetDeviceID = DeviceID_TextBox.Text
                    End If

                    ' OffsetV and ColdJunctionT are filled by reference. POffset, the desired
                    ' temperature, is left for the user to type.
                    globalObject.GetOffsetValueForNode(OffsetNodeID, OffsetDeviceID, OffsetV, ColdJunctionT)

                    VOffset_TextBox.Text = OffsetV
                    ColdJunction_TextBox.Text = ColdJunctionT

                End If


            Catch ex As Exception


                globalObject.Log("Offset_CheckBox_CheckedChanged() Error;" & ex.Message, "WGRWebApp", "CGlobal.vb")
                ErrorDisplay_Label.Text = ex.Message
            End Try

        End If

    End Sub

    Protected Sub SMS_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMS_CheckBox.CheckedChanged
        ' Ticking enables the excursion limit box. AddNodes reads that box whatever the tick
        ' state, while the saved SMS flag comes from the tick alone.
        If SMS_CheckBox.Checked = True Then
            EnableSMS(True)
        Else
            EnableSMS(False)
        End If
    End Sub

    Private Sub EnableSMS(ByVal status As Boolean)
        AlarmCtrlLimit_TextBox.Enabled = status
    End Sub

    Protected Sub Responsitivity_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Responsitivity_CheckBox.CheckedChanged
        If Responsitivity_CheckBox.Checked Then
            Me.EnableResponsitivity(True)
        Else
            Me.EnableResponsitivity(False)
        End If
    End Sub

    Private Sub EnableResponsitivity(ByVal Status As Boolean)
        ' Disabling also clears P1/P2/V1/V2. AddNodes then saves them as empty entries and falls
        ' back to the type's default 0..100 over 0..V2.
        If Status = False Then
            V1_TextBox.Text = ""
            V2_TextBox.Text = ""
            P1_TextBox.Text = ""
            P2_TextBox.Text = ""
        End If

        V1_TextBox.Enabled = Status
        V2_TextBox.Enabled = Status
        P1_TextBox.Enabled = Status
        P2_TextBox.Enabled = Status
    End Sub

    Protected Sub WTRType_DropDownList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WTRType_DropDownList.SelectedIndexChanged
        ' Type K disables and clears the responsitivity inputs, and any other type enables them.
        ' Offset is enabled for every type, but offset values are not fetched here; EnableOffset
        ' runs when the Offset box itself changes.
        If WTRType_DropDownList.Text = "K" Then
            Responsitivity_CheckBox.Enabled = False
            Me.EnableResponsitivity(False)
            Offset_CheckBox.Enabled = True
        Else
            Responsitivity_CheckBox.Enabled = True
            Me.EnableResponsitivity(True)
            Offset_CheckBox.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Holder that GetNodeConfigData fills. Column values convert implicitly into these field
    ''' types, and for the nullable text columns it stores "" instead of DBNull.
    ''' </summary>
    Public Structure NodeInfoAll
        Public NodeID As Integer
        Public Description As String
        Public SampleRateSec As String
        Public Units As String
        Public MinValue As Decimal
        Public MaxValue As Decimal
        Public LCL As Decimal
        Public UCL As Decimal
        Public SMSAlarm As Byte
        Public ExcursionLimit As Integer
        Public Precision As Integer
        Public NodeDetail As String
        Public NodeConfigDetail As String
        Public DeviceID As Integer
        Public DeviceType As String
    End Structure

End Class
