' Splits T-SQL batches into statements and rewrites the few T-SQL constructs the program and
' ConversionStorage send into SQLite, no more.
Imports System.Text
Imports System.Text.RegularExpressions

Module Translator
    Private Const Opts As RegexOptions = RegexOptions.IgnoreCase

    ''' <summary>The statements of a batch or script: split at ";" and at GO lines, outside quotes
    ''' and brackets; comments are dropped.</summary>
    Function Split(sql As String) As List(Of String)
        Dim list As New List(Of String)
        For Each chunk In Regex.Split(sql, "^\s*GO\s*$", Opts Or RegexOptions.Multiline)
            Dim cur As New StringBuilder
            Dim i = 0
            While i < chunk.Length
                Dim c = chunk(i)
                If c = "'"c OrElse c = """"c OrElse c = "["c Then
                    Dim close = If(c = "["c, "]"c, c)
                    Dim j = chunk.IndexOf(close, i + 1)
                    If j < 0 Then j = chunk.Length - 1
                    cur.Append(chunk, i, j - i + 1)
                    i = j + 1
                ElseIf c = "-"c AndAlso i + 1 < chunk.Length AndAlso chunk(i + 1) = "-"c Then
                    Dim j = chunk.IndexOf(vbLf, i)
                    i = If(j < 0, chunk.Length, j)
                ElseIf c = "/"c AndAlso i + 1 < chunk.Length AndAlso chunk(i + 1) = "*"c Then
                    Dim j = chunk.IndexOf("*/", i + 2)
                    i = If(j < 0, chunk.Length, j + 2)
                    cur.Append(" "c)
                ElseIf c = ";"c Then
                    list.Add(cur.ToString()) : cur.Clear() : i += 1
                Else
                    cur.Append(c) : i += 1
                End If
            End While
            list.Add(cur.ToString())
        Next
        list.RemoveAll(Function(s) s.Trim() = "")
        Return list
    End Function

    ''' <summary>One T-SQL statement as SQLite takes it. truncated gets the table a TRUNCATE TABLE
    ''' emptied (its identity is reset afterwards), else "".</summary>
    Function Translate(sql As String, ByRef truncated As String) As String
        truncated = ""
        Dim s = sql.Trim()
        Dim m = Regex.Match(s, "^TRUNCATE\s+TABLE\s+(\S+)$", Opts)
        If m.Success Then
            truncated = m.Groups(1).Value.Trim("["c, "]"c)
            Return "DELETE FROM " & m.Groups(1).Value
        End If
        ' Types: varchar(MAX) -> text, IDENTITY(1,1) -> AUTOINCREMENT key (which replaces any
        ' PRIMARY KEY constraint), text columns compare case-insensitively.
        s = Regex.Replace(s, "\b(n?varchar|varbinary)\s*\(\s*max\s*\)", Function(x) If(x.Value.ToLower().StartsWith("varb"), "blob", "text"), Opts)
        If Regex.IsMatch(s, "^CREATE\s+TABLE\b", Opts) Then
            Dim identity = "\b(big)?int\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL|\s+PRIMARY\s+KEY|\s+(NON)?CLUSTERED)*"
            Dim pk = "\s*,?\s*(CONSTRAINT\s+\S+\s+)?PRIMARY\s+KEY\s*((NON)?CLUSTERED\s*)?(\([^)]*\))"
            If Regex.IsMatch(s, identity, Opts) Then
                s = Regex.Replace(s, pk, "", Opts)
                s = Regex.Replace(s, identity, "INTEGER PRIMARY KEY AUTOINCREMENT", Opts)
            Else
                s = Regex.Replace(s, pk, ", $1PRIMARY KEY $4", Opts)
            End If
            s = Regex.Replace(s, "(\[[^\]]+\]|""[^""]+""|\w+)\s+(n?varchar|n?char|n?text)\b(\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE", Opts)
        End If
        s = Regex.Replace(s, "\b(NON)?CLUSTERED\b", "", Opts)
        ' Index names are per table in SQL Server, per database in SQLite.
        s = Regex.Replace(s, "^CREATE\s+(UNIQUE\s+)?INDEX\s+(\[[^\]]+\]|\w+)\s+ON\s+(\[[^\]]+\]|\w+)",
                          Function(x) "CREATE " & x.Groups(1).Value & "INDEX [" & x.Groups(3).Value.Trim("["c, "]"c) & "_" &
                                      x.Groups(2).Value.Trim("["c, "]"c) & "] ON " & x.Groups(3).Value, Opts)
        m = Regex.Match(s, "^SELECT\s+(DISTINCT\s+)?TOP\s*\(?\s*(\d+)\s*\)?", Opts)
        If m.Success Then s = "SELECT " & m.Groups(1).Value & s.Substring(m.Length) & " LIMIT " & m.Groups(2).Value
        s = Regex.Replace(s, "DATEPART\s*\(\s*\[?(year|yyyy|yy)\]?\s*,\s*([^()]*?)\s*\)", "CAST(strftime('%Y', $2) AS INTEGER)", Opts)
        s = Regex.Replace(s, "\binformation_schema\.tables\b",
                          "(SELECT name COLLATE NOCASE AS table_name, 'dbo' AS table_schema, 'BASE TABLE' AS table_type FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%')", Opts)
        s = Regex.Replace(s, "\bIDENT_CURRENT\s*\(\s*('[^']*'|@\w+)\s*\)", "(SELECT seq FROM sqlite_sequence WHERE name = $1 COLLATE NOCASE)", Opts)
        s = Regex.Replace(s, "\bSCOPE_IDENTITY\s*\(\s*\)", "last_insert_rowid()", Opts)
        s = Regex.Replace(s, "\bGETDATE\s*\(\s*\)", "(datetime('now', 'localtime'))", Opts)
        Return s
    End Function
End Module
