' On every load, the master page caches the node list in NodeList, shows the first Sitename from
' SiteSettings in Label1 with a console suffix, then scans WTR2ExcursionDetect and colors Button1
' red if any row is flagged "TRUE", lime otherwise. GetNodeDetail searches NodeList, so it depends
' on Page_Load having filled it first. Any exception in either query is logged through CGlobal.Log
' instead of being raised, and the steps after the failing one are skipped for that request.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Drawing

Partial Class MasterPage
    Inherits System.Web.UI.MasterPage
    ''' <summary>
    ''' Shared helper used both to load the node list and to write error log entries.
    ''' </summary>
    Dim globalObject As New CGlobal
    ''' <summary>
    ''' Stays Nothing until Page_Load runs, so a lookup before that throws inside GetNodeDetail and
    ''' is logged there.
    ''' </summary>
    Private NodeList() As CGlobal.NodeInfo
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim ConnectionString As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim SQLstring As String = "SELECT TOP 1 Sitename from SiteSettings"

        Try
            ' Get node list 
            NodeList = globalObject.GetNodeInfoListFromDB()

            ' Get site name and add some text
            Using objConnection As New SqlConnection(ConnectionString)

                objConnection.Open()

                Dim command As New SqlCommand(SQLstring, objConnection)
                ' ExecuteScalar returns the first column of the first row, so only one site name
                ' is ever shown.
                Label1.Text = command.ExecuteScalar + " Bluefin Monitoring Console"

                objConnection.Close()
            End Using

            'Check for current alarms and set button color
            SQLstring = "SELECT * FROM WTR2ExcursionDetect"

            Using objConnection As New SqlConnection(ConnectionString)

                objConnection.Open()

                'Page_Load is called so often when refreshing and we want to display the correct status.

                Dim command As New SqlCommand(SQLstring, objConnection)
                Dim reader As SqlDataReader = command.ExecuteReader()

                Dim NodeID As Integer = 0
                Dim nodevalue As Boolean = False
                Dim systemAlarm As Boolean = False


                ' Column 0 is the node ID and column 1 the flag; once any row reads "TRUE",
                ' systemAlarm stays set, so rows TRUE then FALSE still give a red button.
                Do While reader.Read()
                    NodeID = reader(0)
                    If reader(1) = "TRUE" Then
                        nodevalue = True
                    Else
                        nodevalue = False
                    End If

                    If nodevalue Then
                        systemAlarm = True
                    End If

                Loop

                ' An empty table leaves systemAlarm False, so the button shows lime.
                If systemAlarm Then
                    Button1.BackColor = Color.Red
                    Button1.Text = "Alarm Status"
                Else
                    Button1.BackColor = Color.Lime
                    Button1.Text = "Alarm Status"
                End If


                objConnection.Close()
            End Using

        Catch ex As Exception
            globalObject.Log("Page_Load() Error;" & ex.Message, "WGRWebApp", "Masterpage.master.vb")
        End Try

    End Sub
    Private Function GetNodeDetail(ByVal NodeID As Integer) As String
        Try
            Dim i As Integer = 0

            ' Linear search where the first entry with a matching NodeID wins.
            For i = 0 To NodeList.Length - 1
                If NodeID = NodeList(i).NodeID Then
                    Return NodeList(i).NodeDetail
                End If
            Next i
        Catch ex As Exception
            globalObject.Log("GetNodeIDDelta() Error;" & ex.Message, "WGRWebApp", "Default.aspx.vb")
        End Try

        Return 0
    End Function


    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click

    End Sub
End Class
