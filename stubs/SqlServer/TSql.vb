' Stand-in for Microsoft SQL Server (not a copy of it): rewrites the T-SQL this site sends into
' SQLite statements. Both catalogs, TALVITRAData and WGRData, name the one SQLite database.
Imports System.Globalization
Imports System.Text.RegularExpressions

Public Module TSql
    Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private ReadOnly US As CultureInfo = CultureInfo.GetCultureInfo("en-US")
    Private ReadOnly DateText As New Regex("^\s*(\d{1,2}/\d{1,2}/\d{4}|\d{4}-\d{1,2}-\d{1,2})([ T]\d{1,2}:\d{2}(:\d{2}(\.\d+)?)?(\s*[AP]M)?)?\s*$", RegexOptions.IgnoreCase)
    Private ReadOnly Prefix As New Regex("(\[?\b(TALVITRAData|WGRData)\b\]?\s*\.\s*)?\[?\bdbo\b\]?\s*\.\s*|\bsys\s*\.\s*(?=fn_varbintohexstr)", RegexOptions.IgnoreCase)
    Private ReadOnly IfExistsDrop As New Regex("IF\s+EXISTS\s*\(\s*SELECT\s+TABLE_NAME\s+FROM\s+INFORMATION_SCHEMA\.TABLES\s+WHERE\s+TABLE_NAME\s*=\s*'[^']*'\s*\)\s*DROP\s+TABLE\s+(\[?#?\w+\]?)", RegexOptions.IgnoreCase)
    Private ReadOnly Token As New Regex("'(?:[^']|'')*'|\[[^\]]*\]|--[^\n]*|[A-Za-z_@#][\w@#$]*|0x[0-9A-Fa-f]*|\d+(\.\d+)?|.", RegexOptions.Singleline)
    Private ReadOnly Top As New Regex("\bTOP\s*\(?\s*(\d+)\s*\)?", RegexOptions.IgnoreCase)
    Private ReadOnly StatementStart As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"SELECT", "INSERT", "UPDATE", "DELETE", "DROP", "CREATE", "IF"}

    ''' <summary>A date or time written as text (en-US or ISO), as SQL Server reads it, else Nothing;
    ''' text in a date's shape that is no date fails as SQL Server's conversion does.</summary>
    Public Function AsDate(ByVal text As String) As String
        Dim d As DateTime
        If Not DateText.IsMatch(text) Then Return Nothing
        If Not DateTime.TryParse(text, US, DateTimeStyles.None, d) Then Throw New FormatException("Conversion failed when converting date and/or time from character string.")
        Return d.ToString(DateFormat, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Splits a batch into SQLite statements.</summary>
    Public Function Translate(ByVal batch As String) As List(Of String)
        batch = IfExistsDrop.Replace(batch, "DROP TABLE IF EXISTS $1;")
        Dim statements As New List(Of String)
        Dim current As New List(Of String)
        Dim depth As Integer = 0
        Dim previous As String = ""
        For Each m As Match In Token.Matches(batch)
            Dim t As String = m.Value
            If t.StartsWith("--") Then Continue For
            If t.StartsWith("'") Then
                Dim d As String = AsDate(t.Substring(1, t.Length - 2))
                If d IsNot Nothing Then t = "'" & d & "'"
            End If
            If t.StartsWith("0x") Then t = "X'" & t.Substring(2) & "'"
            If t.StartsWith("#") Then t = "[" & t & "]"
            If t = "(" Then depth += 1
            If t = ")" Then depth -= 1
            Dim word As String = t.ToUpperInvariant()
            Dim starts As Boolean = depth = 0 AndAlso StatementStart.Contains(word) AndAlso
                Not (word = "SELECT" AndAlso (previous = "UNION" OrElse previous = "ALL" OrElse previous = "AS" OrElse StartsWithWord(current, "INSERT"))) AndAlso
                Not (word = "IF" AndAlso previous = "TABLE")
            If t = ";" OrElse starts Then
                Flush(current, statements)
                If t = ";" Then t = ""
            End If
            If t.Trim() <> "" Then previous = word
            current.Add(t)
        Next
        Flush(current, statements)
        Return statements
    End Function

    Private Function StartsWithWord(ByVal tokens As List(Of String), ByVal word As String) As Boolean
        For Each t As String In tokens
            If t.Trim() <> "" Then Return String.Equals(t, word, StringComparison.OrdinalIgnoreCase)
        Next
        Return False
    End Function

    Private Sub Flush(ByVal tokens As List(Of String), ByVal statements As List(Of String))
        Dim text As String = String.Concat(tokens).Trim()
        tokens.Clear()
        If text = "" Then Return
        text = Prefix.Replace(text, "")
        text = SelectInto(text)
        text = TopToLimit(text)
        statements.Add(text)
    End Sub

    ' SELECT a, b INTO [t] FROM ... becomes CREATE TABLE t AS SELECT a, b FROM ...; a #t is a TEMP table.
    Private Function SelectInto(ByVal text As String) As String
        Dim m As Match = Regex.Match(text, "^SELECT\b(.*?)\bINTO\s+(\[?#?\w+\]?)\s+(FROM\b.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If Not m.Success Then Return text
        Return If(m.Groups(2).Value.Contains("#"), "CREATE TEMP TABLE ", "CREATE TABLE ") & m.Groups(2).Value & " AS SELECT" & m.Groups(1).Value & " " & m.Groups(3).Value
    End Function

    ' TOP n / TOP(n) becomes LIMIT n; each arm of a UNION keeps its own limit.
    Private Function TopToLimit(ByVal text As String) As String
        If Not Top.IsMatch(text) Then Return text
        Dim arms As String() = Regex.Split(text, "(\bUNION\s+ALL\b|\bUNION\b)", RegexOptions.IgnoreCase)
        If arms.Length = 1 Then
            Dim n As String = Top.Match(text).Groups(1).Value
            Return Top.Replace(text, "", 1) & " LIMIT " & n
        End If
        Dim sb As New StringBuilder
        For i As Integer = 0 To arms.Length - 1
            Dim m As Match = Top.Match(arms(i))
            If i Mod 2 = 0 AndAlso m.Success Then
                sb.Append(" SELECT * FROM (" & Top.Replace(arms(i), "", 1) & " LIMIT " & m.Groups(1).Value & ") ")
            Else
                sb.Append(arms(i))
            End If
        Next
        Return sb.ToString()
    End Function
End Module
