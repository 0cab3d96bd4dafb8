' Serves an admin-only page for managing nodes whose settings live in the NodeSettings table,
' shown in GridView1. Page_Load fills NodeList from CGlobal, and GridView1_RowCreated looks each
' row's node up in it through GetNodeConfigDetails to choose the Min and Max labels, so NodeList
' must be loaded before rows are created. The delete button turns the text box input into node
' IDs, and DeleteNodes removes every known ID's rows from five tables before the grid is rebound.
' The update events write the row's old and new values to the trace log, and errors are written to
' logs and shown in ErrorDisplay_Label.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web
Imports System.Drawing.Color
Imports System.Diagnostics

Partial Class NodeConfig
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Shared helper for logging, event-log writes, node lists and the generic error message used
    ''' throughout the page.
    ''' </summary>
    Dim globalObject As New CGlobal
    ''' <summary>
    ''' Node info snapshot loaded on every Page_Load; stays Nothing until then, which
    ''' GetNodeConfigDetails turns into an empty result.
    ''' </summary>
    Dim NodeList As CGlobal.NodeInfo()

    ''' <summary>
    ''' Reused as scratch references in GridView1_RowCreated; each row overwrites them with that
    ''' row's found labels.
    ''' </summary>
    Dim myLabel As New Label
    Dim myLabel1 As New Label

    Protected Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        globalObject.Log("Enter AddButton_Click()", "WGRWebApp", "NodeConfig.aspx.vb")
        Dim NewNodeList As List(Of Integer)
        ' An empty box does nothing, not even the exit log entry.
        If (NodeIDTextBox.Text = "") Then
            Exit Sub
        End If
        Try
            NewNodeList = globalObject.GetNodeList(NodeIDTextBox.Text)
            ' An input that yields no IDs ends quietly, without the exit log entry.
            If (NewNodeList.Count = 0) Then
                Exit Sub
            End If
            AddNodes(NewNodeList)
        Catch ex As Exception
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ErrorDisplay_Label.Text = "Please verify the input and try again."
        End Try
        globalObject.Log("Exit AddButton_Click()", "WGRWebApp", "NodeConfig.aspx.vb")
    End Sub

    ''' <summary>
    ''' Returns True when any NodeSettings row has this ID; the match compares text forms, so 7
    ''' matches a stored 7. On a database error it returns False and puts the error message on the
    ''' page.
    ''' </summary>
    Private Function NodeIDExists(ByVal NodeID As Integer) As Boolean
        Dim constr As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim con As SqlConnection = Nothing
        Dim cmdstr As String = "SELECT [NodeID] FROM [WGRData].[dbo].[NodeSettings]"
        Dim result As Boolean = False
        Try
            con = New SqlConnection(constr)
            con.Open()
            Dim cmd As New SqlCommand(cmdstr, con)
            Dim reader As SqlDataReader = cmd.ExecuteReader()
            'Read the result set returned by the command object.
            While reader.Read()
                If (reader.Item(0).ToString() = NodeID.ToString()) Then
                    result = True
                End If
            End While
            ' The connection is closed before the result is returned, on both the match and
            ' no-match paths.
            con.Close()
            If (result = True) Then
                NodeIDExists = result
                Exit Function
            End If
            cmdstr = String.Empty
        Catch e As Exception
            If (Not (con Is Nothing)) Then
                con.Close()
            End If
            globalObject.WriteToEventLog(e.Message, EventLogEntryType.Error)
            globalObject.Log(e.Message, "WGRWebApp", "Nodeconfig.aspx.vb")
            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try
        NodeIDExists = result
    End Function

    Private Sub AddNodes(ByVal NodeIDList As List(Of Integer))
    End Sub

    Protected Sub Delete_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Delete_Button.Click
        globalObject.Log("Enter Delete_Button_Click()", "WGRWebApp", "NodeConfig.aspx.vb")
        Dim NewNodeList As List(Of Integer)
        If (NodeIDTextBox.Text = "") Then
            Exit Sub
        End If
        ' Unlike AddButton_Click, this call has no handler here, so a parse error from GetNodeList
        ' propagates out of the click.
        NewNodeList = globalObject.GetNodeList(NodeIDTextBox.Text)
        DeleteNodes(NewNodeList)
        ' Rebinding rebuilds the grid from the database so deleted nodes disappear; this rebind
        ' also re-runs RowCreated against the NodeList loaded in Page_Load.
        GridView1.DataBind()
        globalObject.Log("Exit Delete_Button_Click()", "WGRWebApp", "NodeConfig.aspx.vb")
    End Sub

    ''' <summary>
    ''' Deletes each requested ID's rows only if that ID is currently in the database: for input {3,
    ''' 7} with stored IDs {3}, node 3 is removed and 7 is skipped without a message.
    ''' </summary>
    Private Sub DeleteNodes(ByVal NodeIDList As List(Of Integer))
        Dim constr As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim cmdstr As String = ""
        Dim CurrentNodeIDList As List(Of Integer)
        Dim con As SqlConnection = Nothing
        Dim cmd As SqlCommand
        Dim i As Integer
        Try
            con = New SqlConnection(constr)
            CurrentNodeIDList = globalObject.GetNodeIDListFromDB()
            con.Open()
            i = 0
            ' Each DELETE runs on its own, so an exception stops the loop, keeps deletions already
            ' done and skips the remaining IDs.
            For i = 0 To (NodeIDList.Count - 1) Step 1
                If (CurrentNodeIDList.Contains(NodeIDList(i))) Then
                    cmdstr = "DELETE FROM [WGRData].[dbo].[Readings] where NODEID=" & NodeIDList(i)
                    cmd = New SqlCommand(cmdstr, con)
                    cmd.ExecuteScalar()
                    cmd = Nothing
                    cmdstr = "DELETE FROM [WGRData].[dbo].[WTRReadings] where NODEID=" & NodeIDList(i)
                    cmd = New SqlCommand(cmdstr, con)
                    cmd.ExecuteScalar()
                    cmd = Nothing
                    cmdstr = "DELETE FROM [WGRData].[dbo].[NodeStatus] where NODEID=" & NodeIDList(i)
                    cmd = New SqlCommand(cmdstr, con)
                    cmd.ExecuteScalar()
                    cmd = Nothing
                    cmdstr = "DELETE FROM [WGRData].[dbo].[Diagnostic] where NODEID=" & NodeIDList(i)
                    cmd = New SqlCommand(cmdstr, con)
                    cmd.ExecuteScalar()
                    ' NodeSettings goes last, so a node whose earlier deletes fail still has its
                    ' settings row and stays in the grid.
                    cmdstr = "DELETE FROM [WGRData].[dbo].[NodeSettings] where NODEID=" & NodeIDList(i)
                    cmd = New SqlCommand(cmdstr, con)
                    cmd.ExecuteScalar()
                    globalObject.Log("NodeID " & NodeIDList(i) & " deleted.", "NodeConfig_Trace", "")
                End If
            Next
            con.Close()
        Catch e As Exception
            If (Not (con Is Nothing)) Then
                con.Close()
            End If
            globalObject.WriteToEventLog(e.Message, EventLogEntryType.Error)
            globalObject.Log(e.Message, "WGRWebApp", "Nodeconfig.aspx.vb")
            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' Marks the response as non-cacheable so the browser fetches this admin page afresh rather
        ' than from cache.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)

        ' Only the accounts named admin or master may stay; Response.Redirect ends the response,
        ' so the code below runs only for them.
        If Not User.Identity.IsAuthenticated Then
            Response.Redirect("login.aspx?ReturnUrl=%2fNodeconfig.aspx")
        ElseIf Not ((User.Identity.Name = "admin") Or (User.Identity.Name = "master")) Then
            Response.Redirect("login.aspx?ReturnUrl=%2fNodeconfig.aspx")
        End If

        NodeList = globalObject.GetNodeInfoListFromDB()
        NodeIDTextBox.Focus()
        ' Cleared on each load; click and grid handlers run later in the page lifecycle and may
        ' set it again.
        ErrorDisplay_Label.Text = ""
        ' The script reads the box by its rendered client ID, so it depends on the control keeping
        ' that ID inside its master page; returning false cancels the button's postback once the
        ' script finishes.
        AddButton.Attributes.Add("onclick", "javascript:NodeID=window.document.getElementById('ctl00_ContentPlaceHolder1_NodeIDTextBox').value;" + _
        "var str1='NodeDetails.aspx?NodeID='+NodeID;openPopup(str1);return false;")
    End Sub


    Protected Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated

        ' Rows rebuilt from view state on a postback carry no data item to read.
        If (e.Row.RowType = DataControlRowType.DataRow AndAlso e.Row.DataItem IsNot Nothing) Then
            Dim NodeConfigDetail As String = GetNodeConfigDetails(DataBinder.Eval(e.Row.DataItem, "NodeID"))
            If (NodeConfigDetail <> "" And NodeConfigDetail.Contains("WTRTYPE=5")) Then
                myLabel = CType(e.Row.FindControl("lblMin"), Label)
                If (myLabel IsNot Nothing) Then
                    myLabel.Text = "0"
                End If
                myLabel1 = CType(e.Row.FindControl("lblMax"), Label)
                If (myLabel1 IsNot Nothing) Then
                    myLabel1.Text = "5"
                End If
            ElseIf (NodeConfigDetail <> "" And NodeConfigDetail.Contains("WTRTYPE=10")) Then
                myLabel = CType(e.Row.FindControl("lblMin"), Label)
                If (myLabel IsNot Nothing) Then
                    myLabel.Text = "0"
                End If
                myLabel1 = CType(e.Row.FindControl("lblMax"), Label)
                If (myLabel1 IsNot Nothing) Then
                    myLabel1.Text = "10"
                End If
            ElseIf (NodeConfigDetail <> "" And NodeConfigDetail.Contains("WTRTYPE=20")) Then
                myLabel = CType(e.Row.FindControl("lblMin"), Label)
                If (myLabel IsNot Nothing) Then
                    myLabel.Text = "0"
                End If
                myLabel1 = CType(e.Row.FindControl("lblMax"), Label)
                If (myLabel1 IsNot Nothing) Then
                    myLabel1.Text = "20"
                End If
            Else
                myLabel = CType(e.Row.FindControl("lblMin"), Label)
                If (myLabel IsNot Nothing) Then
                    myLabel.Text = DataBinder.Eval(e.Row.DataItem, "MinValue")
                End If
                myLabel1 = CType(e.Row.FindControl("lblMax"), Label)
                If (myLabel1 IsNot Nothing) Then
                    myLabel1.Text = DataBinder.Eval(e.Row.DataItem, "MaxValue")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear search of NodeList by ID; returns "" when the ID is missing or NodeList was never
    ''' loaded, since the resulting exception is logged and swallowed.
    ''' </summary>
    Private Function GetNodeConfigDetails(ByVal NodeID As Integer) As String

        Dim i As Integer
        Try
            i = 0
            For i = 0 To NodeList.Length - 1
                If (NodeID = NodeList(i).NodeID) Then
                    GetNodeConfigDetails = NodeList(i).NodeConfigDetail
                    Exit Function
                End If
            Next i
        Catch e As Exception
            globalObject.Log("GetNodeConfigDetails() Error;" + e.Message, "WGRWebApp", "NodeConfig.aspx.vb")
        End Try
        GetNodeConfigDetails = ""
    End Function

    ''' <summary>
    ''' Joins the new values with semicolons, e.g. 12 and Tank A give "12;Tank A"; the count comes
    ''' from OldValues, so the two collections are read by the same positions.
    ''' </summary>
    Protected Sub GridView1_RowUpdated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdatedEventArgs) Handles GridView1.RowUpdated
        Dim count As Integer
        Dim NodeValues As String = ""
        For count = 0 To e.OldValues.Count - 1 Step 1
            If (NodeValues = "") Then
                NodeValues = e.NewValues(count)
            Else
                NodeValues = NodeValues & ";" & e.NewValues(count)
            End If
        Next
        ' A comma anywhere in the joined new values shows the generic error instead of logging the
        ' update.
        If (NodeValues.Contains(",")) Then
            ErrorDisplay_Label.Text = globalObject.Error_Message
        Else
            globalObject.Log("NodeID value after update: " + NodeValues, "NodeConfig_Trace", "")
        End If

    End Sub

    ''' <summary>
    ''' Logs the row's values as they were before the update, joined the same way as
    ''' GridView1_RowUpdated joins the new ones.
    ''' </summary>
    Protected Sub GridView1_RowUpdating(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs) Handles GridView1.RowUpdating
        Dim count As Integer
        Dim NodeValues As String = ""
        For count = 0 To e.OldValues.Count - 1 Step 1
            If (NodeValues = "") Then
                NodeValues = e.OldValues(count)
            Else
                NodeValues = NodeValues & ";" & e.OldValues(count)
            End If
        Next
        globalObject.Log("NodeID value before update: " + NodeValues, "NodeConfig_Trace", "")
    End Sub

    ''' <summary>
    ''' Returns the node's twelve NodeSettings columns joined by semicolons and fills NodeInfo1's
    ''' ID, MinValue and MaxValue through ByRef; with no matching row it returns "" and leaves
    ''' NodeInfo1 untouched.
    ''' </summary>
    Private Function GetNodeConfigData(ByVal NodeID As Integer, ByRef NodeInfo1 As CGlobal.NodeInfo) As String
        Dim NodeConfigText As String = ""
        Dim constr As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim cmdstr As String = "SELECT [NodeID],[Description],[SampleRateSec],[Units],[MinValue],[MaxValue], [LCL],[UCL],[SMSAlarm],[LCL_Tripped],[UCL_Tripped], [Excursion_Limit] " + _
                " FROM [WGRData].[dbo].[NodeSettings] where NodeID=" + CStr(NodeID)
        Dim con As SqlConnection = Nothing
        Dim reader As SqlDataReader
        Try
            con = New SqlConnection(constr)
            con.Open()
            Dim cmd As New SqlCommand(cmdstr, con)
            ' Execute the command.
            reader = cmd.ExecuteReader()
            'Read the result set returned by the command object.
            While reader.Read()
                ' If several rows matched, the last one read wins.
                NodeConfigText = reader.Item(0) & ";" & reader.Item(1) & ";" & reader.Item(2) & ";" & reader.Item(3) _
                & ";" & reader.Item(4) & ";" & reader.Item(5) & ";" & reader.Item(6) & ";" & reader.Item(7) & ";" & reader.Item(8) & ";" & reader.Item(9) & ";" & reader.Item(10) & ";" & reader.Item(11)
                NodeInfo1.NodeID = NodeID
                NodeInfo1.MinValue = reader.Item(4)
                NodeInfo1.MaxValue = reader.Item(5)
            End While

            con.Close()
        Catch e As Exception
            con.Close()
            globalObject.Log(e.Message, "WGRWebApp", "Nodeconfig.aspx.vb")
            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try
        GetNodeConfigData = NodeConfigText
    End Function


    ''' <summary>
    ''' Attaches client script that opens PagePath in a named window; PagePath and windowName sit
    ''' inside single-quoted script literals, so neither may contain a single quote.
    ''' </summary>
    Public Shared Sub OpenPopUp(ByVal opener As WebControl, ByVal PagePath As String, ByVal windowName As String, ByVal width As Integer, ByVal height As Integer)
        Dim jscript As String
        Dim features As String
        ' The left and top parts break out of the string literal so the browser computes them,
        ' e.g. width 676 gives left = (screen.width - 676) / 2, centring the window.
        features = "width=" + CStr(width) + "px,height=" + CStr(height) + "px,left='+((screen.width -" + CStr(width) + ") / 2)+',top='+ (screen.height - " + CStr(height) + ") / 2+'"
        jscript = "window.open('" + PagePath + "','" + windowName + "','" + features + "');return false;"

        opener.Attributes.Add("onClick", jscript)
    End Sub


    Protected Sub GridView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.SelectedIndexChanged
        Dim nodeID As String = GridView1.SelectedRow.Cells(4).Text
    End Sub
    Private Sub ShowConfigPopup(ByVal opener As WebControl)
        ' Opens the node details page sized 676 by 420 for the ID typed in the box, passing
        ' UPDATE=False.
        OpenPopUp(opener, "NodeDetails.aspx?UPDATE=False&NodeID=" + NodeIDTextBox.Text, "Node Details", 676, 420)
    End Sub

End Class
