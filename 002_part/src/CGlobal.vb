' Shared helpers for the web application. They cover a text-file logger with size-based rollover
' that falls back to the Windows event log, and SQL Server lookups of node settings, status rows
' and latest readings. They also parse node ID lists, thin time-series chart data, and use a WMI
' scan to store a COM port. Every database method reads the TALVITRADataConnectionString
' configuration entry and opens its own connection per call. Most failures are caught inside the
' method, logged through Log and often WriteToEventLog, and turned into a default result such as
' 0, False, an empty or partial list, or Nothing. GetNodeIDDelta and GetNodeIDUnits reread the
' whole NodeSettings table through GetNodeInfoListFromDB on every call.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Management
Imports System.Text

Public Class CGlobal
    Public Error_Message As String = "Please Verify the input and try again."
    ''' <summary>
    ''' Instance field, so the recursion guard between Log and WriteToEventLog holds per CGlobal
    ''' object, not across objects.
    ''' </summary>
    Private InEventLog As Boolean = False

    ''' <summary>
    ''' Scans every Plug and Play device through WMI and takes the first whose name contains "AT
    ''' Command Port". It stores the port name found in that device name into SiteSettings.
    ''' </summary>
    Sub SetCOMPort()
        Try
            Dim objWMIService As ManagementObjectSearcher
            objWMIService = New ManagementObjectSearcher("Select * from Win32_PnPEntity")
            If objWMIService Is Nothing Then
                Log("Failed to create ManagementObjectSearcher object. Can't set the COM Port", "TALVITRAWebApp", "CGlobal.aspx")
                Exit Sub
            End If
            Dim colItems As ManagementObjectCollection = objWMIService.Get()
            For Each objitem As ManagementObject In colItems
                If CStr(objitem("Name")).Contains("AT Command Port") Then
                    ' InStr is 1-based, so start is the position of "(" and Right keeps everything
                    ' after it. For "Modem AT Command Port (COM5)" res is "COM5)" and the split on
                    ' ")" leaves "COM5". Without "(COM", start is 0 and res is the whole name.
                    Dim start As Integer = InStr(CStr(objitem("Name")), "(COM")
                    Dim res As String = Right(CStr(objitem("Name")), CStr(objitem("Name")).Length - start)
                    Dim COMPort As String() = res.Split(")"c)
                    'then into your SQL query
                    Dim connectionString = ConfigurationManager.ConnectionStrings("TALVITRADataConnectionString").ConnectionString
                    Dim commandString As String
                    ' A name whose text after "(" begins with ")" yields an empty port, and the
                    ' scan stops without touching the database.
                    If COMPort(0) = "" Then Exit Sub
                    ' The UPDATE has no WHERE clause, so every row of SiteSettings receives the
                    ' same port.
                    commandString = "UPDATE [TALVITRAData].[dbo].[SiteSettings] SET [COMPort] = @COMPort"
                    Using dbEstablishedConnection As New SqlConnection(connectionString)
                        dbEstablishedConnection.Open()
                        Dim commandObject As SqlCommand = New SqlCommand(commandString, dbEstablishedConnection)
                        commandObject.Parameters.AddWithValue("@COMPort", COMPort(0))
                        commandObject.ExecuteScalar()
                        dbEstablishedConnection.Close()
                    End Using
                    ' Only the first matching device is used; later matches are never examined.
                    Exit For
                End If
            Next
        Catch ex As Exception
            Log(ex.Message, "TALVITRAWebApp", "CGlobal.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Writes Entry to the Application event log under the TALVITRAWebApp source, and then also to
    ''' the text log through Log. It returns False if any step throws, for example when creating the
    ''' source is not permitted.
    ''' </summary>
    Public Function WriteToEventLog(ByVal Entry As String, Optional ByVal EventType As EventLogEntryType = EventLogEntryType.Information) As Boolean
        Dim sSource As String
        Dim oEventLog As EventLog = New EventLog
        sSource = "TALVITRAWebApp"
        Try
            ' The source is created on first use and registered to the Application log.
            If Not EventLog.SourceExists(sSource) Then EventLog.CreateEventSource(sSource, "Application")
            oEventLog.Source = sSource
            oEventLog.WriteEntry(Entry, EventType)
            ' Log calls back into this method when its file work fails. The flag lets that nested
            ' call write the event log but not call Log again, so the two never loop.
            If Not InEventLog Then
                InEventLog = True
                Log(Entry, "TALVITRAWebApp", "CGlobal")
                InEventLog = False
            End If
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends one line "time;ModuleName;TextValue" to c:\WGRlog\LogFileName.txt, creating the
    ''' folder and file as needed. A file above 4,000,000 bytes is first renamed aside and a fresh
    ''' file is started.
    ''' </summary>
    Public Sub Log(ByVal TextValue As String, Optional ByVal LogFileName As String = "TALVITRAWebApp", Optional ByVal ModuleName As String = "")
        ' Backslashes become the platform separator, so on Windows the path is unchanged.
        Dim FilePath As String = ("c:\WGRlog\" & LogFileName & ".txt").Replace("\"c, Path.DirectorySeparatorChar)
        Dim OldFilePath As String = "c:\WGRlog\" & LogFileName & "_old.txt"
        Dim objStreamWriter As StreamWriter
        objStreamWriter = Nothing
        Try
            If Not IO.File.Exists(FilePath) Then
                My.Computer.FileSystem.CreateDirectory(Path.GetDirectoryName(FilePath))
                objStreamWriter = IO.File.CreateText(FilePath)
                objStreamWriter.WriteLine(LogFileName & " " & "Info-")
            Else
                Dim objFileInfo As IO.FileInfo = New FileInfo(FilePath)
                ' The size is checked before writing, so a file can grow past the limit by the one
                ' line written now.
                If objFileInfo.Length > 4000000 Then
                    Dim s As String = Now()
                    Dim s1 As String = s.Replace("/", "_")
                    s1 = s1.Replace(":", "_")
                    ' The rolled file name carries the current-culture text of Now, with slashes
                    ' and colons turned into underscores so the name is legal on disk.
                    OldFilePath = ("c:\WGRlog\" & LogFileName & "_" & s1 & ".txt").Replace("\"c, Path.DirectorySeparatorChar)
                    IO.File.Move(FilePath, OldFilePath)
                    objStreamWriter = IO.File.CreateText(FilePath)
                    objStreamWriter.WriteLine(LogFileName & " " & "TALVITRAWebApp" & " " & "Info-")
                Else
                    objStreamWriter = IO.File.AppendText(FilePath)
                End If
            End If
        Catch ex As IOException
            WriteToEventLog(ex.Message, EventLogEntryType.Error)
            If ex.InnerException IsNot Nothing Then
                WriteToEventLog(ex.InnerException.Message, EventLogEntryType.Error)
            End If
        Catch ex As Exception
            WriteToEventLog(ex.Message, EventLogEntryType.Error)
        End Try
        ' If opening the file failed above, objStreamWriter is still Nothing and this entry is
        ' dropped; only the error text reached the event log.
        Try
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.WriteLine(Now & ";" & ModuleName & ";" & TextValue)
                objStreamWriter.Close()
            End If
        Catch ex As Exception
            WriteToEventLog(ex.Message, EventLogEntryType.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Expands a node list such as "1,3-5,3" into distinct integers in first-seen order, here 1, 3,
    ''' 4, 5. Empty items between commas are skipped, and an empty string gives an empty list.
    ''' </summary>
    Public Function GetNodeList(ByVal NodeString As String) As List(Of Integer)
        Dim SingleNodeList As New List(Of Integer)
        Try
            If NodeString.Contains(",") Then
                Dim NodeIDCollection As String() = NodeString.Split(","c)
                Dim J As Integer = 0
                Dim I As Integer = 0
                For I = 0 To NodeIDCollection.Length - 1
                    If NodeIDCollection(I).Contains("-") Then
                        Dim CurrentNodeSet As String() = NodeIDCollection(I).Split("-"c)
                        J = 0
                        ' A range runs from the first number to the second. A reversed range such
                        ' as "7-5" adds nothing, and text after a second dash is ignored.
                        For J = CInt(CurrentNodeSet(0)) To CInt(CurrentNodeSet(1))
                            If Not SingleNodeList.Contains(J) Then
                                SingleNodeList.Add(J)
                            End If
                        Next
                    Else
                        If NodeIDCollection(I) <> "" Then
                            If Not SingleNodeList.Contains(CInt(NodeIDCollection(I))) Then SingleNodeList.Add(CInt(NodeIDCollection(I)))
                        End If
                    End If
                Next
            Else
                If NodeString.Contains("-") Then
                    Dim NodeSet As String() = NodeString.Split("-"c)
                    Dim J As Integer = 0
                    For J = CInt(NodeSet(0)) To CInt(NodeSet(1))
                        If Not SingleNodeList.Contains(J) Then
                            SingleNodeList.Add(J)
                        End If
                    Next
                Else
                    If NodeString <> "" Then SingleNodeList.Add(CInt(NodeString))
                End If
            End If
        Catch ex As Exception
            Log("GetNodeList() Error;" & ex.Message, "TALVITRAWebApp", "CGlobal.vb")
            WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ' Any non-numeric part makes CInt throw, and the caller gets Nothing rather than a
            ' partial list.
            Return Nothing
        End Try
        Return SingleNodeList
    End Function

    ''' <summary>
    ''' One NodeSettings row as filled by GetNodeInfoListFromDB. Array slots that no row filled keep
    ''' the defaults, NodeID 0 and Nothing strings.
    ''' </summary>
    Public Structure NodeInfo
        Dim NodeID As Integer
        Dim MinValue As Decimal
        Dim MaxValue As Decimal
        Dim Precision As Integer
        Dim NodeDetail As String
        Dim NodeConfigDetail As String
        Dim Units As String
        Dim LCL As Decimal
        Dim UCL As Decimal
    End Structure

    ''' <summary>
    ''' Returns every NodeID in NodeSettings in the order the reader delivers them; no ORDER BY is
    ''' given. On failure the IDs read so far are returned.
    ''' </summary>
    Function GetNodeIDListFromDB() As List(Of Integer)
        Dim connectionString = ConfigurationManager.ConnectionStrings("TALVITRADataConnectionString").ConnectionString
        Dim commandString As String
        commandString = "SELECT [NodeID] FROM [TALVITRAData].[dbo].[NodeSettings]"
        Dim dbEstablishedConnection As SqlConnection = Nothing
        Dim nodeCollection As New List(Of Integer)
        Try
            dbEstablishedConnection = New SqlConnection(connectionString)
            dbEstablishedConnection.Open()
            Dim command = New SqlCommand(commandString, dbEstablishedConnection)
            Dim response = command.ExecuteReader()

            While response.Read()
                nodeCollection.Add(CInt(response(0)))
            End While
            dbEstablishedConnection.Close()
            commandString = String.Empty
        Catch ex As Exception
            If dbEstablishedConnection IsNot Nothing Then
                dbEstablishedConnection.Close()
            End If
            Log("GetNodeIDListFromDB() Error;" & ex.Message, "TALVITRAWebApp", "CGlobal.vb")
            WriteToEventLog(ex.Message, EventLogEntryType.Error)
        End Try
        Return nodeCollection
    End Function

    ''' <summary>
    ''' Reads all NodeSettings rows into a fixed array of 201 entries, indexes 0 to 200, which is
    ''' always returned at that length. A 202nd row overruns the array, is caught, and the rows read
    ''' so far are kept.
    ''' </summary>
    Function GetNodeInfoListFromDB() As NodeInfo()
        Dim connectionString = ConfigurationManager.ConnectionStrings("TALVITRADataConnectionString").ConnectionString
        Dim commandString As String
        commandString = "SELECT [NodeID], [MinValue], [MaxValue],[Precision],[NodeDetail],[NodeConfigDetail],[Units],[LCL],[UCL] FROM [TALVITRAData].[dbo].[NodeSettings]"
        Dim dbEstablishedConnection As SqlConnection = Nothing
        ' Unfilled slots stay at their default values, so callers that scan the array may see
        ' NodeID 0 entries.
        Dim NodeInfoList(200) As NodeInfo
        Try
            dbEstablishedConnection = New SqlConnection(connectionString)
            dbEstablishedConnection.Open()
            Dim command = New SqlCommand(commandString, dbEstablishedConnection)
            Dim response = command.ExecuteReader()
            Dim i As Integer
            i = 0
            While response.Read
                NodeInfoList(i).NodeID = CInt(response(0))
                NodeInfoList(i).MinValue = CDec(response(1))
                NodeInfoList(i).MaxValue = CDec(response(2))

                ' Only Precision, NodeDetail and NodeConfigDetail tolerate NULL: Precision becomes
                ' -1 and the two texts become a single space.
                If response(3) Is System.DBNull.Value Then
                    NodeInfoList(i).Precision = -1
                Else
                    NodeInfoList(i).Precision = CInt(response(3))
                End If

                If response(4) Is System.DBNull.Value Then
                    NodeInfoList(i).NodeDetail = " "
                Else
                    NodeInfoList(i).NodeDetail = CStr(response(4))
                End If

                If response(5) Is System.DBNull.Value Then
                    NodeInfoList(i).NodeConfigDetail = " "
                Else
                    NodeInfoList(i).NodeConfigDetail = CStr(response(5))
                End If
                ' A NULL in Units, LCL, UCL, MinValue or MaxValue makes the conversion throw. That
                ' ends the read at this row, and earlier rows stay filled.
                NodeInfoList(i).Units = CStr(response(6))
                NodeInfoList(i).LCL = CDec(response(7))
                NodeInfoList(i).UCL = CDec(response(8))
                i += 1
            End While
            dbEstablishedConnection.Close()
            commandString = String.Empty
        Catch ex As Exception
            If Not dbEstablishedConnection Is Nothing Then
                dbEstablishedConnection.Close()
            End If
            Log("GetNodeInfoListFromDB() Error;" & ex.Message, "TALVITRAWebApp", "CGlobal.vb")
            WriteToEventLog(ex.Message, EventLogEntryType.Error)
        End Try
        Return NodeInfoList
    End Function

    ''' <summary>
    ''' Thins a time series for charting. A point is kept when its value has not been kept before. A
    ''' point that repeats a kept value is dropped only while the recent changes were small and few,
    ''' and larger inputs tolerate longer runs of drops. YScale widens or narrows what counts as a
    ''' small change.
    ''' </summary>
    Function GetCompressedData(ByVal NodeData As Dictionary(Of DateTime, Double), ByVal YScale As Integer) As Dictionary(Of DateTime, Double)
        Dim ValuePoint As Dictionary(Of DateTime, Double) = New Dictionary(Of DateTime, Double)
        Dim KeyTimeList As New List(Of DateTime)
        Dim ValueList As New List(Of Double)
        Dim Index As Integer = 0
        Dim FrequencyString As New StringBuilder
        Dim LastPushedRow As Integer = 0
        Dim FrequencyMultiplier As Decimal = 1
        Try
            ' The multiplier scales the change bands below. With YScale 40 it is 0.5, so a change
            ' under 0.5 is band A, under 1 is B, under 1.5 is C, and under 2 is D.
            Select Case YScale
                Case Is <= 9
                    FrequencyMultiplier = 0.25D
                Case Is <= 50
                    FrequencyMultiplier = 0.5D
                Case Is <= 99
                    FrequencyMultiplier = 1
                Case Is <= 999
                    FrequencyMultiplier = 3
                Case Else
                    FrequencyMultiplier = 4
            End Select
            Dim KeyValue As KeyValuePair(Of DateTime, Double)
            Dim TimeStamp As DateTime
            Dim DataReadingFromDictionary As Double
            For Each KeyValue In NodeData
                TimeStamp = KeyValue.Key
                DataReadingFromDictionary = KeyValue.Value
                ' Index only grows when a point is kept, so it always equals ValueList.Count and
                ' ValueList(Index - 1) is the last kept value.
                If Index > 0 Then
                    If Math.Abs(DataReadingFromDictionary - ValueList(Index - 1)) < 1 * FrequencyMultiplier Then 'A
                        FrequencyString.Append("A")
                    ElseIf Math.Abs(DataReadingFromDictionary - ValueList(Index - 1)) < 2 * FrequencyMultiplier Then 'B
                        FrequencyString.Append("B")
                    ElseIf Math.Abs(DataReadingFromDictionary - ValueList(Index - 1)) < 3 * FrequencyMultiplier Then 'C
                        FrequencyString.Append("C")
                    ElseIf Math.Abs(DataReadingFromDictionary - ValueList(Index - 1)) < 4 * FrequencyMultiplier Then 'D
                        FrequencyString.Append("D")
                    End If
                    ' A change above four bands clears the history, which makes the next repeated
                    ' value pass the Contains tests and be kept. A change of exactly four bands
                    ' appends nothing and clears nothing.
                    If Math.Abs(DataReadingFromDictionary - ValueList(Index - 1)) > 4 * FrequencyMultiplier Then
                        FrequencyString.Length = 0
                    End If
                End If

                ' The first point always lands here because ValueList starts empty.
                If Not ValueList.Contains(DataReadingFromDictionary) Then
                    KeyTimeList.Add(TimeStamp)
                    ValueList.Add(DataReadingFromDictionary)
                    FrequencyString.Length = 0
                Else
                    ' LastPushedRow counts every point seen so far, kept or dropped, so this is
                    ' true for the last two points. Clearing the history there forces them to be
                    ' kept.
                    If Math.Abs(NodeData.Count - LastPushedRow) < 3 Then
                        FrequencyString.Length = 0
                    End If
                    If NodeData.Count >= 120000 Then 'RESULT timeSpan > 3 month 
                        ' Dropped points keep appending to the history. Once its length reaches
                        ' the tier limit the next repeat is kept. In the smallest tier, four small
                        ' changes give "AAAA" and the point is kept, so at most three repeats in a
                        ' row are dropped.
                        If FrequencyString.Length < 120 And (FrequencyString.ToString.Contains("A") Or FrequencyString.ToString.Contains("B") Or FrequencyString.ToString.Contains("C") Or FrequencyString.ToString.Contains("D")) Then
                            LastPushedRow += 1
                            Continue For
                        End If
                        KeyTimeList.Add(TimeStamp)
                        ValueList.Add(DataReadingFromDictionary)
                        FrequencyString.Length = 0
                    ElseIf NodeData.Count >= 60000 Then 'RESULT timeSpan > 6WEEKS 
                        If FrequencyString.Length < 90 And (FrequencyString.ToString.Contains("A") Or FrequencyString.ToString.Contains("B") Or FrequencyString.ToString.Contains("C") Or FrequencyString.ToString.Contains("D")) Then
                            LastPushedRow += 1
                            Continue For
                        End If
                        KeyTimeList.Add(TimeStamp)
                        ValueList.Add(DataReadingFromDictionary)
                        FrequencyString.Length = 0
                    ElseIf NodeData.Count >= 30000 Then 'RESULT timeSpan > 2WEEKS 
                        If FrequencyString.Length < 60 And Not FrequencyString.ToString.Contains("D") And (FrequencyString.ToString.Contains("A") Or FrequencyString.ToString.Contains("B") Or FrequencyString.ToString.Contains("C")) Then
                            LastPushedRow += 1
                            Continue For
                        End If
                        KeyTimeList.Add(TimeStamp)
                        ValueList.Add(DataReadingFromDictionary)
                        FrequencyString.Length = 0
                    ElseIf NodeData.Count >= 15000 Then 'RESULT timeSpan > 10 days
                        If FrequencyString.Length < 30 And Not FrequencyString.ToString.Contains("C") And Not FrequencyString.ToString.Contains("D") And (FrequencyString.ToString.Contains("A") Or FrequencyString.ToString.Contains("B")) Then
                            LastPushedRow += 1
                            Continue For
                        End If
                        KeyTimeList.Add(TimeStamp)
                        ValueList.Add(DataReadingFromDictionary)
                        FrequencyString.Length = 0
                    ElseIf NodeData.Count >= 7000 Then 'RESULT timeSpan > 5 days
                        If FrequencyString.Length < 20 And Not FrequencyString.ToString.Contains("C") And Not FrequencyString.ToString.Contains("D") And (FrequencyString.ToString.Contains("A") Or FrequencyString.ToString.Contains("B")) Then
                            LastPushedRow += 1
                            Continue For
                        End If
                        KeyTimeList.Add(TimeStamp)
                        ValueList.Add(DataReadingFromDictionary)
                        FrequencyString.Length = 0
                    ElseIf NodeData.Count >= 3000 Then 'RESULT timeSpan > 18 Hrs
                        If FrequencyString.Length < 8 And Not FrequencyString.ToString.Contains("C") And Not FrequencyString.ToString.Contains("D") And (FrequencyString.ToString.Contains("A") Or FrequencyString.ToString.Contains("B")) Then
                            LastPushedRow += 1
                            Continue For
                        End If
                        KeyTimeList.Add(TimeStamp)
                        ValueList.Add(DataReadingFromDictionary)
                        FrequencyString.Length = 0
                    Else    'RESULT timeSpan > 4 Hrs

                        If FrequencyString.Length < 4 And (FrequencyString.ToString.Contains("A") Or FrequencyString.ToString.Contains("B")) Then
                            LastPushedRow += 1
                            Continue For
                        End If
                        KeyTimeList.Add(TimeStamp)
                        ValueList.Add(DataReadingFromDictionary)
                        FrequencyString.Length = 0
                    End If
                End If
                Index += 1
                LastPushedRow += 1
            Next
            ' Keys come from NodeData, which already has distinct timestamps, so these Adds cannot
            ' collide.
            For Index = 0 To ValueList.Count - 1
                ValuePoint.Add(KeyTimeList.Item(Index), ValueList.Item(Index))
            Next
        Catch ex As Exception
            Log(ex.Message, "TALVITRAWebApp", "")
        End Try
        ' On an exception inside the loop nothing has been added yet, so an empty dictionary is
        ' returned.
        Return ValuePoint
    End Function
    ''' <summary>
    ''' Returns MaxValue minus MinValue for the node, rounded by CInt with banker's rounding; 100.5
    ''' minus 0 gives 100. It returns 0 when the node is not found or the read fails.
    ''' </summary>
    Function GetNodeIDDelta(ByVal NodeID As Integer) As Integer
        Try
            Dim NodeDetails() As NodeInfo = GetNodeInfoListFromDB()
            Dim NodeFoundInList As Integer = 0
            ' An ID of 0 can match an unused array slot and yield 0.
            For NodeFoundInList = 0 To NodeDetails.Length - 1
                If NodeID = NodeDetails(NodeFoundInList).NodeID Then
                    Return CInt(NodeDetails(NodeFoundInList).MaxValue - NodeDetails(NodeFoundInList).MinValue)
                End If
            Next
        Catch ex As Exception
            Log("GetNodeIDDelta() Error;" & ex.Message, "TALVITRAWebApp", "Default.aspx.vb")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Counts Nodestatus rows for the given nodes whose timestamp lies in the range, by reading
    ''' every row rather than by a COUNT query. An empty node list, bad date text or a database
    ''' error returns 0.
    ''' </summary>
    Function GetTotalRowCountForNodeStatus(ByVal NodeIDListCol As List(Of Integer), ByVal STDatetime As String, ByVal EndDatetime As String) As Integer
        Dim i As Integer = 0
        Dim NodeIDListForSQLQuery As New StringBuilder
        ' The IDs are joined as plain digits, such as "3,4,9", into the IN list.
        For i = 0 To NodeIDListCol.Count - 1
            NodeIDListForSQLQuery.Append(NodeIDListCol.Item(i))
            If i < NodeIDListCol.Count - 1 Then
                NodeIDListForSQLQuery.Append(",")
            End If
        Next

        Dim connectionString = ConfigurationManager.ConnectionStrings("TALVITRADataConnectionString").ConnectionString
        Dim commandString As String = ""


        ' BETWEEN includes both ends. The date strings are read in the web server's culture and
        ' sent as dates.
        commandString = "SELECT [BatteryStatus]  FROM [TALVITRAData].[dbo].[Nodestatus]  where NodeID in(" & NodeIDListForSQLQuery.ToString & ") and timestamp between @STDatetime and @EndDatetime"
        Try
            Using dbEstablishedConnection As New SqlConnection(connectionString)
                dbEstablishedConnection.Open()
                Dim commandObject As SqlCommand = New SqlCommand(commandString, dbEstablishedConnection)
                commandObject.Parameters.AddWithValue("@STDatetime", CDate(STDatetime))
                commandObject.Parameters.AddWithValue("@EndDatetime", CDate(EndDatetime))
                Dim response As SqlDataReader
                response = commandObject.ExecuteReader()
                ' Returning here inside Using still disposes the connection.
                If response.HasRows Then
                    i = 0
                    While response.Read()
                        i += 1
                    End While
                    dbEstablishedConnection.Close()
                Else
                    Return 0
                End If
            End Using

        Catch ex As Exception
            Log(ex.Message, "TALVITRAWebApp", "CGlobal.aspx.vb")
            WriteToEventLog(ex.Message, EventLogEntryType.Error)
            Return 0
        End Try
        Return i
    End Function
    ''' <summary>
    ''' True when NodeSettings has a row with this NodeID; False when none, or when the query fails.
    ''' </summary>
    Function IsNodeIDExists(ByVal NodeID As Integer) As Boolean
        Dim connectionString = ConfigurationManager.ConnectionStrings("TALVITRADataConnectionString").ConnectionString
        Dim commandString As String
        commandString = "SELECT [NodeID] FROM [TALVITRAData].[dbo].[NodeSettings] where NodeID=" & NodeID
        Dim dbEstablishedConnection As SqlConnection = Nothing
        Dim IsExist As Boolean = False

        Try
            dbEstablishedConnection = New SqlConnection(connectionString)
            dbEstablishedConnection.Open()
            Dim command = New SqlCommand(commandString, dbEstablishedConnection)
            Dim response = command.ExecuteReader()
            Dim NodeVal As Integer
            While response.Read()
                NodeVal = CInt(response(0))
                If NodeVal = NodeID Then
                    IsExist = True
                End If
            End While
            dbEstablishedConnection.Close()
            If IsExist = True Then Return IsExist
            commandString = String.Empty
        Catch ex As Exception
            If Not dbEstablishedConnection Is Nothing Then
                dbEstablishedConnection.Close()
            End If
            Log(ex.Message, "TALVITRAWebApp", "CGlobal.vb")
        End Try
        Return IsExist
    End Function
    'To Display Offset value in Cach & Conductivity table col 1 n 2
    Sub GetOffsetValueForNode(ByVal NodeID As Integer, ByVal DeviceID As Integer, ByRef Value1 As Double, ByRef Value2 As Double)
        Dim connectionString = ConfigurationManager.ConnectionStrings("TALVITRADataConnectionString").ConnectionString
        Dim commandString As String
        Dim ReadingType As String = ""
        ' The distance between the two IDs chooses the column: 0 gives Reading3, 1 gives Reading4,
        ' and 2 gives Reading5. For NodeID 12 and DeviceID 10 it is Reading5. Any other distance
        ' leaves the column empty, the SELECT fails, and both values stay unchanged.
        If Math.Abs(DeviceID - NodeID) = 0 Then
            ReadingType = "Reading3"
        ElseIf Math.Abs(DeviceID - NodeID) = 1 Then
            ReadingType = "Reading4"
        ElseIf Math.Abs(DeviceID - NodeID) = 2 Then
            ReadingType = "Reading5"
        End If
        ' Both queries filter on DeviceID, not NodeID; NodeID only picks the column.
        commandString = "SELECT Top(1) " & ReadingType & " FROM [TALVITRAData].[dbo].[WTRReadings] where NodeID=" & DeviceID & " order by [timestamp] desc"

        Dim dbEstablishedConnection As SqlConnection = Nothing
        Try
            dbEstablishedConnection = New SqlConnection(connectionString)
            dbEstablishedConnection.Open()
            Dim command = New SqlCommand(commandString, dbEstablishedConnection)
            Dim response = command.ExecuteReader()
            While response.Read()
                Value1 = CDbl(response(0))
            End While
            response.Close()

            ' The second query reuses the open connection, which is why the first reader must be
            ' closed before it runs.
            commandString = "SELECT Top(1) Temperature FROM [TALVITRAData].[dbo].[WTRNode_status_and_Health] where NodeID=" & DeviceID & " order by [timestamp] DESC"
            Dim commandwgr = New SqlCommand(commandString, dbEstablishedConnection)
            Dim response1 = commandwgr.ExecuteReader()
            While response1.Read()
                Value2 = CDbl(response1(0))
            End While
            response1.Close()
            dbEstablishedConnection.Close()
            commandString = String.Empty
        Catch ex As Exception
            If dbEstablishedConnection IsNot Nothing Then
                dbEstablishedConnection.Close()
            End If
            Log("GetOffsetValueForNode() Error;" & ex.Message, "TALVITRAWebApp", "CGlobal.vb")
        End Try
    End Sub

    ''' <summary>
    ''' The full path of RelativePath (backslashes allowed) under Folder, or Nothing when it would
    ''' lie outside Folder.
    ''' </summary>
    Function GetPathInsideFolder(ByVal Folder As String, ByVal RelativePath As String) As String
        ' For Folder "C:\logs" and "..\x.txt" the full path is "C:\x.txt", which fails the prefix
        ' check and gives Nothing.
        Dim FullPath As String = Path.GetFullPath(Path.Combine(Folder, RelativePath.Replace("\"c, Path.DirectorySeparatorChar)))
        ' The test compares text ordinally and case-sensitively, so Folder must be given in the
        ' same absolute, normalized form that GetFullPath produces.
        If Not FullPath.StartsWith(Folder, StringComparison.Ordinal) Then Return Nothing
        Return FullPath
    End Function

    ''' <summary>
    ''' Returns the Units text of the node, or "0" when the node is not found or the read fails. An
    ''' ID of 0 that matches only an unused slot returns Nothing.
    ''' </summary>
    Function GetNodeIDUnits(ByVal NodeID As Integer) As String
        Try
            Dim NodeDetails() As NodeInfo = GetNodeInfoListFromDB()
            Dim NodeFoundInList As Integer = 0
            For NodeFoundInList = 0 To NodeDetails.Length - 1
                If NodeID = NodeDetails(NodeFoundInList).NodeID Then
                    Return NodeDetails(NodeFoundInList).Units
                End If
            Next
        Catch ex As Exception
            Log("GetNodeIDDelta() Error;" & ex.Message, "TALVITRAWebApp", "Default.aspx.vb")
        End Try
        Return "0"
    End Function
End Class
