' Stand-in for Microsoft SQL Server (not a copy of it): writes TDS reply tokens and packets.
Imports System.Data
Imports System.Globalization
Imports System.Net.Sockets

''' <summary>
''' Builds a SQL Server TDS reply in memory (environment changes, DONE tokens, and result sets made
''' of column metadata followed by rows read from an IDataReader), then Send cuts the buffer into
''' type-4 packets of at most 4096 bytes each. A column's wire type comes from its declared SQLite
''' type name, or, for an expression with no declared type, from the type its values share.
''' </summary>
Public Class Tds
    Private ReadOnly Buffer As New MemoryStream
    Friend Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Friend Shared ReadOnly Epoch As New DateTime(1900, 1, 1)

    Public ReadOnly Property Length As Integer
        Get
            Return CInt(Buffer.Length)
        End Get
    End Property

    Public Function ToArray() As Byte()
        Return Buffer.ToArray()
    End Function

    Public Sub Byte1(ByVal b As Integer)
        Buffer.WriteByte(CByte(b And 255))
    End Sub

    Public Sub Bytes(ByVal b As Byte())
        Buffer.Write(b, 0, b.Length)
    End Sub

    Public Sub Word(ByVal v As Integer)
        Bytes(BitConverter.GetBytes(CUShort(v)))
    End Sub

    Public Sub Int32(ByVal v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Public Function BVarChar(ByVal s As String) As Byte()
        Dim b As Byte() = Encoding.Unicode.GetBytes(s)
        Dim result(b.Length) As Byte
        result(0) = CByte(s.Length)
        b.CopyTo(result, 1)
        Return result
    End Function

    Public Sub EnvChange(ByVal type As Integer, ByVal newValue As Byte(), ByVal oldValue As Byte())
        Byte1(&HE3) : Word(1 + newValue.Length + oldValue.Length) : Byte1(type) : Bytes(newValue) : Bytes(oldValue)
    End Sub

    Public Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal count As Long, Optional ByVal command As Integer = &HC1)
        Byte1(token) : Word(status) : Word(command) : Bytes(BitConverter.GetBytes(count))
    End Sub

    ''' <summary>Column metadata and every row of the reader; returns the row count.</summary>
    Public Function ResultSet(ByVal reader As IDataReader) As Integer
        Dim n As Integer = reader.FieldCount
        Dim kinds(n - 1) As String
        For i As Integer = 0 To n - 1
            kinds(i) = KindOf(reader.GetDataTypeName(i))
        Next
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim row(n - 1) As Object
            For i As Integer = 0 To n - 1
                Try
                    row(i) = reader.GetValue(i)
                Catch ex As FormatException
                    row(i) = reader.GetString(i)
                End Try
            Next
            rows.Add(row)
        End While
        ' Unlike SQL Server, which sizes a column by its declared type, this stub widens a column
        ' from the rows it holds: an int column with any value outside Int32 goes out as 8-byte,
        ' and a text column with any value over 4000 characters goes out as nvarchar(max).
        Dim wide(n - 1) As Boolean
        For i As Integer = 0 To n - 1
            If kinds(i) Is Nothing Then kinds(i) = Infer(rows, i)
            For Each row As Object() In rows
                If kinds(i) = "int" AndAlso TypeOf row(i) Is Long AndAlso (CLng(row(i)) > Integer.MaxValue OrElse CLng(row(i)) < Integer.MinValue) Then wide(i) = True
                If kinds(i) = "text" AndAlso Convert.ToString(row(i), CultureInfo.InvariantCulture).Length > 4000 Then wide(i) = True
            Next
        Next
        Byte1(&H81) : Word(n)
        For i As Integer = 0 To n - 1
            Int32(0) : Word(1)
            Select Case kinds(i)
                Case "int" : Byte1(&H26) : Byte1(If(wide(i), 8, 4))
                Case "bit" : Byte1(&H68) : Byte1(1)
                Case "float" : Byte1(&H6D) : Byte1(8)
                Case "date" : Byte1(&H6F) : Byte1(8)
                Case "binary" : Byte1(&HA5) : Word(8000)
                Case Else : Byte1(&HE7) : Word(If(wide(i), &HFFFF, 8000)) : Bytes(Collation)
            End Select
            Bytes(BVarChar(reader.GetName(i)))
        Next
        For Each row As Object() In rows
            Byte1(&HD1)
            For i As Integer = 0 To n - 1
                WriteValue(kinds(i), wide(i), row(i))
            Next
        Next
        Return rows.Count
    End Function

    Private Shared Function KindOf(ByVal declared As String) As String
        Dim d As String = If(declared, "").ToLowerInvariant()
        If d = "" Then Return Nothing
        If d.Contains("bit") OrElse d = "boolean" Then Return "bit"
        If d.Contains("int") Then Return "int"
        If d.Contains("date") OrElse d.Contains("time") Then Return "date"
        If d.Contains("float") OrElse d.Contains("real") OrElse d.Contains("double") OrElse d.Contains("dec") OrElse d.Contains("num") OrElse d.Contains("money") Then Return "float"
        If d.Contains("binary") OrElse d.Contains("blob") OrElse d.Contains("image") Then Return "binary"
        Return "text"
    End Function

    ' A column with no declared type (an expression) takes the type its values share.
    Private Shared Function Infer(ByVal rows As List(Of Object()), ByVal i As Integer) As String
        Dim kind As String = Nothing
        For Each row As Object() In rows
            Dim v As Object = row(i)
            Dim k As String
            If v Is Nothing OrElse v Is DBNull.Value Then Continue For
            If TypeOf v Is Long OrElse TypeOf v Is Integer Then
                k = "int"
            ElseIf TypeOf v Is Double OrElse TypeOf v Is Decimal OrElse TypeOf v Is Single Then
                k = "float"
            ElseIf TypeOf v Is DateTime OrElse (TypeOf v Is String AndAlso System.Text.RegularExpressions.Regex.IsMatch(CStr(v), "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$")) Then
                k = "date"
            ElseIf TypeOf v Is Byte() Then
                k = "binary"
            ElseIf TypeOf v Is Boolean Then
                k = "bit"
            Else
                k = "text"
            End If
            If kind Is Nothing OrElse kind = k Then
                kind = k
            ElseIf (kind = "int" AndAlso k = "float") OrElse (kind = "float" AndAlso k = "int") Then
                kind = "float"
            Else
                Return "text"
            End If
        Next
        Return If(kind, "text")
    End Function

    Private Sub WriteValue(ByVal kind As String, ByVal wide As Boolean, ByVal v As Object)
        Dim isNull As Boolean = v Is Nothing OrElse v Is DBNull.Value
        Try
            Select Case kind
                Case "int"
                    If isNull Then Byte1(0) : Return
                    Dim x As Long = Convert.ToInt64(v, CultureInfo.InvariantCulture)
                    If wide Then Byte1(8) : Bytes(BitConverter.GetBytes(x)) Else Byte1(4) : Int32(CInt(x))
                Case "bit"
                    If isNull Then Byte1(0) : Return
                    Byte1(1) : Byte1(If(Convert.ToBoolean(v, CultureInfo.InvariantCulture), 1, 0))
                Case "float"
                    If isNull OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then Byte1(0) : Return
                    Byte1(8) : Bytes(BitConverter.GetBytes(Convert.ToDouble(v, CultureInfo.InvariantCulture)))
                Case "date"
                    If isNull OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then Byte1(0) : Return
                    Dim d As DateTime = If(TypeOf v Is DateTime, CDate(v), DateTime.Parse(CStr(v), CultureInfo.InvariantCulture))
                    Byte1(8) : Int32((d.Date - Epoch).Days) : Int32(CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                Case "binary"
                    If isNull Then Word(&HFFFF) : Return
                    Dim b As Byte() = If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture)))
                    Word(b.Length) : Bytes(b)
                Case Else
                    Dim s As String = If(TypeOf v Is DateTime, CDate(v).ToString(TSql.DateFormat, CultureInfo.InvariantCulture), Convert.ToString(v, CultureInfo.InvariantCulture))
                    Dim b As Byte() = Encoding.Unicode.GetBytes(If(s, ""))
                    If wide Then
                        If isNull Then Bytes(BitConverter.GetBytes(-1L)) : Return
                        Bytes(BitConverter.GetBytes(CLng(b.Length)))
                        If b.Length > 0 Then Int32(b.Length) : Bytes(b)
                        Int32(0)
                    Else
                        If isNull Then Word(&HFFFF) : Return
                        Word(b.Length) : Bytes(b)
                    End If
            End Select
        Catch ex As FormatException
            WriteValue(kind, wide, Nothing)
        Catch ex As InvalidCastException
            WriteValue(kind, wide, Nothing)
        End Try
    End Sub

    ''' <summary>Sends the reply as TDS packets of at most 4096 bytes (packet type 4).</summary>
    Public Sub Send(ByVal s As NetworkStream)
        Dim data As Byte() = Buffer.ToArray()
        Dim offset As Integer = 0
        Dim id As Integer = 1
        Do
            Dim size As Integer = Math.Min(4096 - 8, data.Length - offset)
            Dim last As Boolean = offset + size >= data.Length
            Dim header As Byte() = {4, CByte(If(last, 1, 0)), CByte((size + 8) >> 8), CByte((size + 8) And 255), 0, 0, CByte(id And 255), 0}
            s.Write(header, 0, 8)
            s.Write(data, offset, size)
            offset += size : id += 1
        Loop Until offset >= data.Length
    End Sub
End Class
