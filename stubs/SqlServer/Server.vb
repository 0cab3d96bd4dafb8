' Stand-in for Microsoft SQL Server (not a copy of it): a small TDS 7.4 listener on 127.0.0.1
' that runs what System.Data.SqlClient sends on one SQLite database file (Mono.Data.Sqlite).
' Usage: SqlServerStandIn.exe <port> <database file> <schema.sql>   (serve; the schema is run on a new file)
'        SqlServerStandIn.exe send <port> <file.sql>               (send a SQL file through the running stand-in)
Imports System.Data
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.Data.Sqlite

Public Module Server
    Private Db As SqliteConnection
    Private ReadOnly Gate As New Object
    ' TDS fixed-length parameter types and their sizes.
    Private ReadOnly FixedSizes As New Dictionary(Of Integer, Integer) From {{&H1F, 0}, {&H30, 1}, {&H32, 1}, {&H34, 2}, {&H38, 4}, {&H3A, 4}, {&H3B, 4}, {&H3C, 8}, {&H3D, 8}, {&H3E, 8}, {&H7A, 4}, {&H7F, 8}}

    Public Function Main(ByVal args As String()) As Integer
        If args.Length = 3 AndAlso args(0) = "send" Then
            Using c As New System.Data.SqlClient.SqlConnection("Data Source=127.0.0.1," & args(1) & ";User ID=sa;Password=sa;Pooling=false")
                c.Open()
                Dim n As Integer = New System.Data.SqlClient.SqlCommand(File.ReadAllText(args(2)), c).ExecuteNonQuery()
                Console.WriteLine(n & " row(s) affected")
            End Using
            Return 0
        End If
        Dim isNew As Boolean = Not File.Exists(args(1))
        SqliteFunction.RegisterFunction(GetType(HexText))
        Db = New SqliteConnection("Data Source=" & args(1))
        Db.Open()
        If isNew Then Run(TSql.Translate(File.ReadAllText(args(2))), New Dictionary(Of String, Object), Nothing, 0)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & args(0))
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Function

    Private Sub Serve(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Do
                    Dim type As Integer
                    Dim payload As Byte() = ReadMessage(stream, type)
                    If payload Is Nothing Then Exit Do
                    Dim reply As New Tds
                    Try
                        Select Case type
                            Case &H12 : PreLogin(reply)
                            Case &H10 : Login(reply)
                            Case &H1 : Batch(payload, reply)
                            Case &H3 : Rpc(payload, reply)
                            ' Acknowledges an attention (cancel) at once with the attention bit,
                            ' because each message is answered before the next is read and nothing
                            ' is left running, whereas SQL Server first stops the current request.
                            Case &H6 : reply.Done(&HFD, &H20, 0)
                            Case Else : reply.Done(&HFD, 0, 0)
                        End Select
                    Catch ex As Exception
                        ' A fault in one message is this client's error; the stand-in goes on serving.
                        reply = New Tds
                        Fail(reply, ex, "message type " & type, &HFD)
                    End Try
                    reply.Send(stream)
                Loop
            End Using
        Catch ex As IOException
        End Try
    End Sub

    Private Function ReadMessage(ByVal s As Stream, ByRef type As Integer) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFull(s, header, 8) Then Return Nothing
            type = header(0)
            Dim length As Integer = header(2) * 256 + header(3) - 8
            Dim body(length - 1) As Byte
            If Not ReadFull(s, body, length) Then Return Nothing
            message.Write(body, 0, length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadFull(ByVal s As Stream, ByVal buffer As Byte(), ByVal count As Integer) As Boolean
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = s.Read(buffer, done, count - done)
            If n <= 0 Then Return False
            done += n
        End While
        Return True
    End Function

    Private Sub PreLogin(ByVal r As Tds)
        ' VERSION, ENCRYPTION (2 = not supported), INSTOPT, THREADID, MARS, terminator
        Dim options As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim offset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            r.Byte1(i) : r.Byte1(offset >> 8) : r.Byte1(offset And 255) : r.Byte1(0) : r.Byte1(options(i).Length)
            offset += options(i).Length
        Next
        r.Byte1(&HFF)
        For Each o As Byte() In options : r.Bytes(o) : Next
    End Sub

    ''' <summary>
    ''' Accepts any login without checking user or password and always puts the session in WGRData,
    ''' whatever database the login names, unlike SQL Server, which checks both.
    ''' </summary>
    Private Sub Login(ByVal r As Tds)
        r.EnvChange(1, r.BVarChar("WGRData"), r.BVarChar("master"))
        r.EnvChange(7, New Byte() {5}.Concat(Tds.Collation).ToArray(), New Byte() {0})
        r.EnvChange(4, r.BVarChar("4096"), r.BVarChar("4096"))
        Dim body As New Tds
        body.Byte1(1) : body.Bytes(New Byte() {&H74, 0, 0, 4}) : body.Bytes(body.BVarChar("SQL Server")) : body.Bytes(New Byte() {15, 0, 7, &HD0})
        r.Byte1(&HAD) : r.Word(body.Length) : r.Bytes(body.ToArray())
        r.Done(&HFD, 0, 0)
    End Sub

    Private Sub Batch(ByVal p As Byte(), ByVal r As Tds)
        Dim skip As Integer = BitConverter.ToInt32(p, 0)
        Dim sql As String = Encoding.Unicode.GetString(p, skip, p.Length - skip)
        Execute(sql, New Dictionary(Of String, Object), r, &HFD)
    End Sub

    Private Sub Rpc(ByVal p As Byte(), ByVal r As Tds)
        Dim pos As Integer = BitConverter.ToInt32(p, 0)
        Dim nameLength As Integer = BitConverter.ToUInt16(p, pos) : pos += 2
        ' Skips the procedure name or number, so every RPC runs as if it were sp_executesql,
        ' unlike SQL Server, which calls the named procedure.
        If nameLength = &HFFFF Then pos += 2 Else pos += nameLength * 2
        pos += 2
        Dim values As New List(Of Object)
        Dim names As New List(Of String)
        While pos < p.Length
            Dim n As Integer = p(pos) : pos += 1
            names.Add(Encoding.Unicode.GetString(p, pos, n * 2)) : pos += n * 2 + 1
            values.Add(ReadValue(p, pos))
        End While
        Dim parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        ' The first two values are the statement and its parameter declarations, and the
        ' declarations are ignored, so parameters are not typed or checked against them as SQL
        ' Server does.
        For i As Integer = 2 To values.Count - 1
            parameters(names(i)) = values(i)
        Next
        Execute(CStr(values(0)), parameters, r, &HFF)
        r.Byte1(&H79) : r.Int32(0)
        r.Done(&HFE, 0, 0)
    End Sub

    ' One parameter's TYPE_INFO and value, as SQLite values (dates as text in DateFormat).
    Private Function ReadValue(ByVal p As Byte(), ByRef pos As Integer) As Object
        Dim type As Integer = p(pos) : pos += 1
        Dim length As Integer, scale As Integer = 0
        If FixedSizes.ContainsKey(type) Then
            length = FixedSizes(type)
            type = If(type = &H3A OrElse type = &H3D, &H6F, If(type = &H3B OrElse type = &H3E, &H6D, If(type = &H32, &H68, &H26)))
        ElseIf type = &HA5 OrElse type = &HAD OrElse type = &HA7 OrElse type = &HAF OrElse type = &HE7 OrElse type = &HEF OrElse type = &H22 OrElse type = &H23 OrElse type = &H63 Then
            ' IMAGE, TEXT and NTEXT (0x22, 0x23, 0x63) carry four-byte lengths.
            Dim isLong As Boolean = type = &H22 OrElse type = &H23 OrElse type = &H63
            Dim max As Integer = If(isLong, 0, BitConverter.ToUInt16(p, pos)) : pos += If(isLong, 4, 2)
            If type <> &HA5 AndAlso type <> &HAD AndAlso type <> &H22 Then pos += 5
            Dim data As Byte()
            If max = &HFFFF Then
                Dim total As Long = BitConverter.ToInt64(p, pos) : pos += 8
                If total = -1 Then Return DBNull.Value
                Dim ms As New MemoryStream
                Do
                    Dim chunk As Integer = BitConverter.ToInt32(p, pos) : pos += 4
                    If chunk = 0 Then Exit Do
                    ms.Write(p, pos, chunk) : pos += chunk
                Loop
                data = ms.ToArray()
            Else
                Dim n As Integer = If(isLong, BitConverter.ToInt32(p, pos), BitConverter.ToUInt16(p, pos)) : pos += If(isLong, 4, 2)
                If n = If(isLong, -1, &HFFFF) Then Return DBNull.Value
                data = New Byte(n - 1) {} : Array.Copy(p, pos, data, 0, n) : pos += n
            End If
            If type = &HA5 OrElse type = &HAD OrElse type = &H22 Then Return data
            Dim text As String = If(type = &HE7 OrElse type = &HEF OrElse type = &H63, Encoding.Unicode.GetString(data), Encoding.Default.GetString(data))
            Return If(TSql.AsDate(text), CObj(text))
        Else
            If type = &H6A OrElse type = &H6C Then pos += 3 : scale = p(pos - 1)
            If type = &H29 OrElse type = &H2A OrElse type = &H2B Then scale = p(pos) : pos += 1
            If type <> &H28 AndAlso type <> &H29 AndAlso type <> &H2A AndAlso type <> &H2B AndAlso type <> &H6A AndAlso type <> &H6C Then pos += 1
            length = p(pos) : pos += 1
            If length = 0 Then Return DBNull.Value
        End If
        Dim v As Object = DBNull.Value
        Select Case type
            Case &H26, &H30, &H34, &H38, &H7F
                v = If(length = 1, CLng(p(pos)), If(length = 2, CLng(BitConverter.ToInt16(p, pos)), If(length = 4, CLng(BitConverter.ToInt32(p, pos)), BitConverter.ToInt64(p, pos))))
            Case &H68 : v = CLng(p(pos))
            Case &H6D : v = If(length = 4, CDbl(BitConverter.ToSingle(p, pos)), BitConverter.ToDouble(p, pos))
            Case &H6E, &H3C, &H7A
                v = If(length = 4, BitConverter.ToInt32(p, pos) / 10000.0, ((CLng(BitConverter.ToInt32(p, pos)) << 32) Or BitConverter.ToUInt32(p, pos + 4)) / 10000.0)
            Case &H6A, &H6C
                Dim mag(15) As Byte : Array.Copy(p, pos + 1, mag, 0, length - 1)
                Dim d As New Decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), p(pos) = 0, CByte(scale))
                ' Decimal and numeric arguments become Double, so digits beyond a Double's
                ' precision are not kept, unlike SQL Server's exact decimals.
                v = CDbl(d)
            Case &H6F
                Dim d As DateTime = If(length = 4, Tds.Epoch.AddDays(BitConverter.ToUInt16(p, pos)).AddMinutes(BitConverter.ToUInt16(p, pos + 2)),
                                       Tds.Epoch.AddDays(BitConverter.ToInt32(p, pos)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(p, pos + 4) * 10 / 3.0)))
                v = d.ToString(DateFormat, CultureInfo.InvariantCulture)
            Case &H28, &H2A, &H2B
                Dim timeLength As Integer = If(type = &H28, 0, If(scale <= 2, 3, If(scale <= 4, 4, 5)))
                Dim b(7) As Byte : Array.Copy(p, pos, b, 0, timeLength)
                Dim days As Integer = p(pos + timeLength) Or (CInt(p(pos + timeLength + 1)) << 8) Or (CInt(p(pos + timeLength + 2)) << 16)
                v = New DateTime(0).AddDays(days).AddTicks(BitConverter.ToInt64(b, 0) * CLng(10 ^ (7 - scale))).ToString(DateFormat, CultureInfo.InvariantCulture)
            Case &H24 : Dim g(15) As Byte : Array.Copy(p, pos, g, 0, 16) : v = New Guid(g).ToString()
        End Select
        pos += length
        Return v
    End Function

    Private Sub Execute(ByVal sql As String, ByVal parameters As Dictionary(Of String, Object), ByVal r As Tds, ByVal doneToken As Integer)
        Try
            Run(TSql.Translate(sql), parameters, r, doneToken)
        Catch ex As Exception
            Fail(r, ex, sql, doneToken)
        End Try
        If doneToken = &HFD Then r.Done(&HFD, 0, 0)
    End Sub

    ' Answers the fault as an ERROR token, as SQL Server does, and logs it.
    Private Sub Fail(ByVal r As Tds, ByVal ex As Exception, ByVal what As String, ByVal doneToken As Integer)
        Dim message As String = ex.Message.Replace(vbCr, " ").Replace(vbLf, " ")
        Console.Error.WriteLine("error: " & message & " in: " & what)
        Dim body As New Tds
        ' Every fault gets number 50000, state 1 and class 16 whatever its cause, unlike SQL
        ' Server, which sends each error's own number, state and class.
        body.Int32(50000) : body.Byte1(1) : body.Byte1(16)
        body.Word(message.Length) : body.Bytes(Encoding.Unicode.GetBytes(message))
        body.Bytes(body.BVarChar("127.0.0.1")) : body.Bytes(body.BVarChar("")) : body.Int32(1)
        r.Byte1(&HAA) : r.Word(body.Length) : r.Bytes(body.ToArray())
        r.Done(doneToken, 2, 0)
    End Sub

    Private Sub Run(ByVal statements As List(Of String), ByVal parameters As Dictionary(Of String, Object), ByVal r As Tds, ByVal doneToken As Integer)
        ' One lock runs every client's statements in turn on a single SQLite connection, so
        ' sessions never run at the same time as they can on SQL Server.
        SyncLock Gate
            For Each statement As String In statements
                Using cmd As New SqliteCommand(statement, Db)
                    For Each pair As KeyValuePair(Of String, Object) In parameters
                        If Regex.IsMatch(statement, Regex.Escape(pair.Key) & "\b", RegexOptions.IgnoreCase) Then cmd.Parameters.Add(New SqliteParameter(pair.Key, pair.Value))
                    Next
                    Using reader As SqliteDataReader = cmd.ExecuteReader()
                        If r Is Nothing Then Continue For
                        If reader.FieldCount > 0 Then
                            Dim count As Integer = r.ResultSet(reader)
                            r.Done(doneToken, &H11, count)
                        Else
                            r.Done(doneToken, If(reader.RecordsAffected >= 0, &H11, 1), Math.Max(reader.RecordsAffected, 0), &HC5)
                        End If
                    End Using
                End Using
            Next
        End SyncLock
    End Sub

    ''' <summary>sys.fn_varbintohexstr: bytes as '0x..' text.</summary>
    <SqliteFunction(Name:="fn_varbintohexstr", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class HexText
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            If Not TypeOf args(0) Is Byte() Then Return DBNull.Value
            Return "0x" & BitConverter.ToString(CType(args(0), Byte())).Replace("-", "").ToLowerInvariant()
        End Function
    End Class
End Module
