' Stand-in for SQL Server's T-SQL dialect: turns the T-SQL that the program and the catalog
' scripts send into statements SQLite runs, by small rewrites of the text outside string literals.
Imports System.Text.RegularExpressions

Module TSql

    ' Pattern and replacement, applied in this order to every statement.
    Private ReadOnly mRewrites As String(,) = {
        {"\bSET\s+(NOCOUNT|ANSI_NULLS|QUOTED_IDENTIFIER|ANSI_PADDING|XACT_ABORT)\s+(ON|OFF)\b", ""},
        {"(?<![\w\]])N(?=\x01)", ""},
        {"\[?\bdbo\]?\.", ""},
        {"\b(n?varchar|varbinary)\s*\(\s*max\s*\)", "text"},
        {"\[(bigint|int|smallint|tinyint|bit|decimal|numeric|money|float|real|datetime2?|date|n?varchar|n?char|n?text)\]", "$1"},
        {"\b(NON)?CLUSTERED\b", ""},
        {"SCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY\b", "last_insert_rowid()"},
        {"\bGETDATE\s*\(\s*\)", "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"},
        {"\bISNULL\s*\(", "IFNULL("},
        {"\bLEN\s*\(", "LENGTH("},
        {"\[?\bINFORMATION_SCHEMA\]?\.\[?TABLES\b\]?",
            "(SELECT name COLLATE NOCASE AS TABLE_NAME, 'BASE TABLE' AS TABLE_TYPE FROM sqlite_master WHERE type = 'table')"},
        {"^\s*(SELECT\s+(DISTINCT\s+)?)TOP\s*\(?\s*(\d+|@\w+)\s*\)?(.*)$", "$1$4 LIMIT $3"},
        {"^\s*CREATE\s+(UNIQUE\s+)?INDEX\s+\[?(\w+)\]?\s+ON\s+\[?(\w+)\]?", "CREATE $1INDEX $2_$3 ON $3"}}

    ''' <summary>
    ''' Splits a batch or script at GO lines and semicolons into SQLite statements, drops comments
    ''' and session options, and rewrites each statement.
    ''' </summary>
    Public Function Statements(sBatch As String) As List(Of String)
        Dim literals As New List(Of String)
        Dim sCode As String = Regex.Replace(sBatch, "'(?:[^']|'')*'|--[^\n]*|/\*.*?\*/|\[[^\]]*\]",
            Function(m)
                If m.Value.StartsWith("[") Then Return m.Value
                If Not m.Value.StartsWith("'") Then Return " "
                literals.Add(m.Value)
                Return ChrW(1) & (literals.Count - 1) & ChrW(1)
            End Function, RegexOptions.Singleline)
        Dim result As New List(Of String)
        For Each sPart In Regex.Split(sCode, "^\s*GO\s*$|;|(?=\bSELECT\s+(?:SCOPE_IDENTITY\b|@@IDENTITY))",
                                      RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            Dim sStatement As String = Rewrite(sPart).Trim()
            If sStatement <> "" Then
                result.Add(Regex.Replace(sStatement, "\x01(\d+)\x01", Function(m) literals(CInt(m.Groups(1).Value))))
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Rewrites one statement. In CREATE TABLE an IDENTITY column becomes SQLite's
    ''' INTEGER PRIMARY KEY AUTOINCREMENT (its table PRIMARY KEY clause goes), and text columns
    ''' compare without case as under SQL Server's default collation.
    ''' </summary>
    Private Function Rewrite(sStatement As String) As String
        Const iOptions As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        For i As Integer = 0 To mRewrites.GetLength(0) - 1
            sStatement = Regex.Replace(sStatement, mRewrites(i, 0), mRewrites(i, 1), iOptions)
        Next
        If Not Regex.IsMatch(sStatement, "^\s*CREATE\s+TABLE\b", iOptions) Then Return sStatement
        If Regex.IsMatch(sStatement, "\bIDENTITY\s*\(", iOptions) Then
            sStatement = Regex.Replace(sStatement, ",?\s*(CONSTRAINT\s+\S+\s+)?PRIMARY\s+KEY\s*\([^)]*\)", "", iOptions)
            sStatement = Regex.Replace(sStatement, "\b(big)?int\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?(\s+PRIMARY\s+KEY)?",
                                       "INTEGER PRIMARY KEY AUTOINCREMENT", iOptions)
        End If
        Return Regex.Replace(sStatement, "([(,]\s*(\[[^\]]*\]|\w+)\s+(n?varchar|n?char|n?text)\b(\s*\(\s*\d+\s*\))?)",
                             "$1 COLLATE NOCASE", iOptions)
    End Function
End Module
