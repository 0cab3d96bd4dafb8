Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Node summary page that colours each node row by limit, verify and inactive status and formats
''' its three readings with each node's configured precision.
''' </summary>
Public Class Default_ST
    Inherits System.Web.UI.Page
    Public Structure NodeDetails
        Public NodeID As Int32
        Public DataCount As Int32
        Public Reading As Decimal
    End Structure

    Private globalObject As New CGlobal
    Dim myLabel As New Label

    Private EnableVerify As Boolean = False
    Dim ServerNodeDetails As New SortedDictionary(Of Integer, Integer)
    Dim NodeList() As CGlobal.NodeInfo
    Dim CurrentNodeInfo As CGlobal.NodeInfo
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        globalObject.Log("Enter Page_Load()", "WGRWebApp", "Default.aspx.vb")
        Try
            If Not Page.IsPostBack Then
                ' NodeList and ServerNodeDetails are filled only on the first request, and the row
                ' formatting below looks nodes up in them.
                NodeList = globalObject.GetNodeInfoListFromDB()

                'loading all data inside the 48 hours into the table serverdetails (nodeid, datacount ) ---> serverdetails
                GetDuplicateData()
            End If
        Catch ex As Exception
            globalObject.Log("Page_Load() Error;" & ex.Message, "WGRWebApp", "Default.aspx.vb")
        End Try

    End Sub

    Protected Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
        Dim Precision3 As Integer
        Dim Precision4 As Integer
        Dim Precision5 As Integer
        Dim Delta3 As String
        Dim Delta4 As String
        Dim Delta5 As String
        Dim Detail3 As String
        Dim Detail4 As String
        Dim Detail5 As String

        If e.Row.RowType = DataControlRowType.DataRow Then
            ' Retrieve the node ID from the underlying DataItem
            Dim CurrNodeId As Int32 = DataBinder.Eval(e.Row.DataItem, "NodeID")
            ' Set per row, so a value left by the previous row never carries over.
            EnableVerify = IsVerifyEnabled(CurrNodeId + 2)
            Dim status3 As String = "OK"
            Dim status4 As String = "OK"
            Dim status5 As String = "OK"
            'If verify is enabled for the node and its readings are duplicated
            'the row is shown in the verify color
            If EnableVerify And IsDuplicate(DataBinder.Eval(e.Row.DataItem, "NodeID")) Then
                e.Row.BackColor = System.Drawing.Color.LightYellow
                status3 = "Verify"
                'Shows the color to alarm status
            ElseIf DataBinder.Eval(e.Row.DataItem, "Below_LCL3").ToString = "TRUE" Then
                e.Row.BackColor = System.Drawing.Color.PeachPuff
                status3 = "Lower Ctl Limit"
            ElseIf DataBinder.Eval(e.Row.DataItem, "Above_UCL3").ToString = "TRUE" Then
                e.Row.BackColor = System.Drawing.Color.PeachPuff
                status3 = "Upper Ctl Limit"
                'If there is no data stored inside the database the node is no longer in use
            ElseIf DataBinder.Eval(e.Row.DataItem, "TimeStamp").ToString = "" Then
                e.Row.BackColor = System.Drawing.Color.LightGray
                status3 = "Inactive"
                status4 = "Inactive"
                status5 = "Inactive"
                'No problem found for the row, so it is shown white
            Else
                e.Row.BackColor = System.Drawing.Color.White
            End If

            ' These checks run after the reading 3 status, so a limit on reading 4 or 5 turns the
            ' row PeachPuff even if it was yellow or grey.
            If (DataBinder.Eval(e.Row.DataItem, "Below_LCL4").ToString = "TRUE") Then
                e.Row.BackColor = System.Drawing.Color.PeachPuff
                status4 = "Lower Ctl Limit"
            ElseIf DataBinder.Eval(e.Row.DataItem, "Above_UCL4").ToString = "TRUE" Then
                e.Row.BackColor = System.Drawing.Color.PeachPuff
                status4 = "Upper Ctl Limit"
            End If

            If (DataBinder.Eval(e.Row.DataItem, "Below_LCL5").ToString = "TRUE") Then
                e.Row.BackColor = System.Drawing.Color.PeachPuff
                status5 = "Lower Ctl Limit"
            ElseIf DataBinder.Eval(e.Row.DataItem, "Above_UCL5").ToString = "TRUE" Then
                e.Row.BackColor = System.Drawing.Color.PeachPuff
                status5 = "Upper Ctl Limit"
            End If

            'format the readings for the node summary
            If Not (DataBinder.Eval(e.Row.DataItem, "Reading3") Is System.DBNull.Value) Then
                ' These presets are kept for a node missing from NodeList, so such a reading shows
                ' with no decimals.
                Precision3 = 0
                Precision4 = 0
                Precision5 = 0
                Detail3 = ""
                Detail4 = ""
                Detail5 = ""
                'read the information for that node and its details
                Delta3 = GetNodeIDDelta(CurrNodeId, Precision3, Detail3)
                'read the node following the current one
                Delta4 = GetNodeIDDelta(CurrNodeId + 1, Precision4, Detail4)
                'read the second node following the current one
                Delta5 = GetNodeIDDelta(CurrNodeId + 2, Precision5, Detail5)

                'if a precision is known for the node, the reading is formatted with it
                'and the status is appended
                If (Precision3 <> -1) Then
                    myLabel = CType(e.Row.FindControl("lblReading3"), Label)
                    If Not myLabel Is Nothing Then
                        ' For example, 12.3456 at precision 2 shows as "12.35    -OK". Grouping
                        ' and decimal signs follow the current culture.
                        myLabel.Text = FormatNumber(DataBinder.Eval(e.Row.DataItem, "Reading3"), Precision3, , , ) + "    -" & status3
                    End If
                End If

                If (Precision4 <> -1) Then
                    myLabel = CType(e.Row.FindControl("lblReading4"), Label)
                    If Not myLabel Is Nothing Then
                        myLabel.Text = FormatNumber(DataBinder.Eval(e.Row.DataItem, "Reading4"), Precision4, , , ) + "    -" & status4
                    End If
                End If


                If (Precision5 <> -1) Then
                    myLabel = CType(e.Row.FindControl("lblReading5"), Label)
                    If Not myLabel Is Nothing Then
                        myLabel.Text = FormatNumber(DataBinder.Eval(e.Row.DataItem, "Reading5"), Precision5, , , ) + "    -" & status5
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the node's range as a whole number and fills Precision and NodeDetail. An unknown
    ''' node returns 0 and leaves both arguments unchanged.
    ''' </summary>
    Private Function GetNodeIDDelta(ByVal NodeID As Integer, ByRef Precision As Integer, ByRef NodeDetail As String) As Integer
        Dim i As Int32
        Try
            i = 0
            'Check the Node id list
            For i = 0 To NodeList.Length - 1
                'if the nodeid is found in the list it takes the Precision and nodedetail
                'and returns the difference between maxvalue and minvalue
                If (NodeID = NodeList(i).NodeID) Then
                    Precision = NodeList(i).Precision
                    NodeDetail = NodeList(i).NodeDetail
                    ' Halves round to even, so a range of 10.5 becomes 10.
                    Return Convert.ToInt32(NodeList(i).MaxValue - NodeList(i).MinValue)
                End If
            Next
        Catch ex As Exception
            globalObject.Log("GetNodeIDDelta() Error;" & ex.Message, "WGRWebApp", "Default.aspx.vb")
        End Try
        Return (0)
    End Function
    ''' <summary>
    ''' A node not in the list leaves every field at its reset value. If a node appears twice, the
    ''' last match wins.
    ''' </summary>
    Private Function GetCurrentNodeInfo(ByVal NodeID As Integer) As Integer
        Dim i As Int32

        Try
            'reset the current node info
            CurrentNodeInfo.Precision = 0
            CurrentNodeInfo.MaxValue = 0
            CurrentNodeInfo.MinValue = 0
            CurrentNodeInfo.LCL = 0
            CurrentNodeInfo.UCL = 0
            CurrentNodeInfo.NodeDetail = ""
            CurrentNodeInfo.NodeConfigDetail = ""
            CurrentNodeInfo.Units = ""
            CurrentNodeInfo.NodeID = 0
            i = 0
            'For each node in the nodelist 
            For i = 0 To NodeList.Length - 1
                'If node id is the same as nodelist then getting information about precision and details
                If (NodeID = NodeList(i).NodeID) Then
                    CurrentNodeInfo.Precision = NodeList(i).Precision
                    CurrentNodeInfo.NodeDetail = NodeList(i).NodeDetail
                    CurrentNodeInfo.MaxValue = NodeList(i).MaxValue
                    CurrentNodeInfo.MinValue = NodeList(i).MinValue
                    CurrentNodeInfo.LCL = NodeList(i).LCL
                    CurrentNodeInfo.UCL = NodeList(i).UCL
                    CurrentNodeInfo.NodeDetail = NodeList(i).NodeDetail
                    CurrentNodeInfo.NodeConfigDetail = NodeList(i).NodeConfigDetail
                    CurrentNodeInfo.Units = NodeList(i).Units
                    CurrentNodeInfo.NodeID = NodeID
                End If
            Next
        Catch ex As Exception
            globalObject.Log("GetNodeIDDelta() Error;" & ex.Message, "WGRWebApp", "Default.aspx.vb")
        End Try
        Return (0)
    End Function
    Private Function IsVerifyEnabled(ByVal NodeID As Integer) As Boolean
        Dim i As Int32
        Try
            i = 0
            'If the node config detail is not empty then check if it contains the verify setting
            For i = 0 To NodeList.Length - 1
                If (NodeID = NodeList(i).NodeID) Then
                    ' The setting must appear exactly as EnableVerify=True, with matching case and
                    ' no spaces.
                    If (NodeList(i).NodeConfigDetail <> "") And NodeList(i).NodeConfigDetail.Contains("EnableVerify=True") Then
                        Return True
                    End If
                End If
            Next
        Catch ex As Exception
            globalObject.Log("IsVerifyEnabled() Error;" & ex.Message, "WGRWebApp", "Default.aspx.vb")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' True only when the node had exactly one distinct nonzero Reading5 in the window. A node
    ''' absent from the dictionary, or an empty dictionary, gives False.
    ''' </summary>
    Private Function IsDuplicate(ByVal NodeID As Integer) As Boolean
        Dim i As Int32
        i = 0
        For i = 0 To ServerNodeDetails.Count - 1
            'If serverdetails doesnt have the nodeid stored in it then it returns false
            If (Not ServerNodeDetails.ContainsKey(NodeID)) Then
                Return False
                'If the node has fewer than two distinct readings its data is duplicated
            ElseIf (ServerNodeDetails.Item(NodeID) < 2) Then
                Return True
            End If
        Next
        Return False
    End Function
    'Goes through the database for all data in the last 48 hours, looks for readings that are not zero
    'and stores them inside the server dictionary
    Private Function GetDuplicateData() As Boolean
        ' The window covers the 48 hours before now. Both ends are passed as dates.
        Dim datestart As Date = Now.AddDays(-2.0)
        Dim dateEnd As Date = Now
        Dim connection As SqlClient.SqlConnection = Nothing
        Try
            Dim i As Integer
            Dim n As Integer
            Dim command As SqlClient.SqlCommand

            Dim reader As SqlClient.SqlDataReader
            Dim NodeList As List(Of Integer) = globalObject.GetNodeIDListFromDB()
            Dim connectionString As String = System.Configuration.ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
            Dim sb As New System.Text.StringBuilder
            i = 0
            connection = New SqlClient.SqlConnection(connectionString)
            ' Builds one SELECT per node, joined with UNION ALL. For example, three nodes give
            ' three selects, two UNION ALLs and the parameters @NodeID0 to @NodeID2. With no nodes
            ' the command text is empty, the call fails and is logged, and no row is flagged for
            ' verify.
            For i = 0 To NodeList.Count - 1
                ' Grouping by reading and taking TOP(2) returns at most two rows per node, one for
                ' each distinct nonzero reading, which is enough to tell one value from several.
                sb.Append("select distinct TOP(2) count(*) datacount , nodeid, Reading5  from dbo.WTRReadings where " & _
            " timestamp between @DateStart and @DateEnd and nodeID=@NodeID" & i & _
            " and Reading5<>'0.0' group by Nodeid,Reading5 ")
                If (i < NodeList.Count - 1) Then
                    sb.Append(" union all ")
                End If

            Next
            connection.Open()
            command = New SqlClient.SqlCommand(sb.ToString, connection)
            command.Parameters.AddWithValue("@DateStart", datestart)
            command.Parameters.AddWithValue("@DateEnd", dateEnd)
            For i = 0 To NodeList.Count - 1
                command.Parameters.AddWithValue("@NodeID" & i, NodeList.Item(i))
            Next
            reader = command.ExecuteReader()
            n = 0
            While reader.Read()
                'if the server dictionary already contains the nodeid
                If (ServerNodeDetails.ContainsKey(reader(1))) Then
                    'the node has a second distinct reading, so the count is set to 2
                    ServerNodeDetails.Item(reader(1)) = 2
                Else
                    'otherwise the nodeid is added to the server dictionary
                    ServerNodeDetails.Add(reader(1), 1)
                End If
            End While
            connection.Close()
        Catch ex As Exception
            If connection IsNot Nothing Then
                connection.Close()
            End If
            globalObject.Log("GetDuplicateData() Error;" & ex.Message, "WGRWebApp", "Default.aspx.vb")

        End Try
    End Function

    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LoadComplete
        globalObject.Log("Enter Page_LoadComplete()", "WGRWebApp", "Default.aspx.vb")
    End Sub
End Class
