' One client connection: TDS 7.2+ messages in, SQLite work, TDS tokens out.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

''' <summary>
''' Serves one client connection: each TDS message is read whole from its packets, sent by type to
''' the prelogin, login, SQL batch or sp_executesql handler, and the full token response is built in
''' memory before Send splits it into packets of the negotiated size. Login opens the SQLite file
''' for the named database and keeps it in db, and later batches and RPCs run against that file,
''' with each statement passed through Translator first.
''' </summary>
Class Session
    Private ReadOnly client As TcpClient
    Private ReadOnly net As NetworkStream
    Private db As SqliteConnection
    Private packetSize As Integer = 4096
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34} ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly Epoch As New DateTime(1900, 1, 1)

    Sub New(c As TcpClient)
        client = c
        net = c.GetStream()
    End Sub

    Sub Run()
        Try
            Do
                Dim type, status As Integer
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                ' Reset-connection flag (a pooled connection handed out again): drop any open transaction.
                If (status And 8) <> 0 AndAlso db IsNot Nothing Then
                    ' On this flag SQL Server resets the whole session, including temporary tables
                    ' and SET options. This stub only rolls back an open transaction and ignores
                    ' the failure when no transaction is open.
                    Try
                        Exec("ROLLBACK")
                    Catch
                    End Try
                End If
                Dim w As New BinaryWriter(New MemoryStream())
                Select Case type
                    Case &H12 : Prelogin(w)
                    Case &H10 : Login(msg, w)
                    Case &H1 : RunBatch(Encoding.Unicode.GetString(msg, BitConverter.ToInt32(msg, 0), msg.Length - BitConverter.ToInt32(msg, 0)), Nothing, w)
                    Case &H3 : Rpc(msg, w)
                    Case &H6 : Done(w, &HFD, &H20, 0, 0) ' attention: everything was already sent
                    Case Else
                        ErrorToken(w, "The stand-in does not support TDS message type " & type)
                        Done(w, &HFD, 2, 0, 0)
                End Select
                Send(CType(w.BaseStream, MemoryStream).ToArray())
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

#Region " Packets "

    Private Function ReadMessage(ByRef type As Integer, ByRef status As Integer) As Byte()
        Dim ms As New MemoryStream()
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            If ms.Length = 0 Then type = h(0) : status = h(1)
            Dim body = ReadExact(h(2) * 256 + h(3) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) = 1 Then Return ms.ToArray()
        Loop
    End Function

    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim got = 0
        While got < n
            Dim k = net.Read(b, got, n - got)
            If k <= 0 Then Return Nothing
            got += k
        End While
        Return b
    End Function

    ''' <summary>Sends a whole response as packets of type 4 (tabular result).</summary>
    Private Sub Send(payload As Byte())
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(packetSize - 8, payload.Length - pos)
            Dim p(n + 7) As Byte
            p(0) = 4
            p(1) = If(pos + n >= payload.Length, 1, 0)
            p(2) = CByte((n + 8) >> 8) : p(3) = CByte((n + 8) And 255)
            p(6) = CByte(id And 255)
            Array.Copy(payload, pos, p, 8, n)
            net.Write(p, 0, p.Length)
            pos += n : id += 1
        Loop While pos < payload.Length
    End Sub

#End Region

#Region " Login "

    Private Sub Prelogin(w As BinaryWriter)
        ' Options VERSION, ENCRYPTION (2 = not supported), INSTOPT, MARS; then their data.
        w.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                            15, 0, 7, &HD0, 0, 0, 2, 0, 0})
    End Sub

    ''' <summary>
    ''' No user name, password or integrated-security data is read or checked here, so every login
    ''' succeeds, whereas SQL Server authenticates it.
    ''' </summary>
    Private Sub Login(m As Byte(), w As BinaryWriter)
        Dim version = BitConverter.ToUInt32(m, 4)
        packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(m, 8)))
        Dim name = Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, 68), BitConverter.ToUInt16(m, 70) * 2)
        If name = "" Then name = "master"
        Try
            OpenDatabase(name)
        Catch ex As Exception
            ErrorToken(w, "Cannot open database """ & name & """: " & ex.Message)
            Done(w, &HFD, 2, 0, 0)
            Return
        End Try
        EnvChange(w, 1, BVar(name), BVar("master"))
        EnvChange(w, 7, New Byte() {5}.Concat(Collation).ToArray(), New Byte() {0})
        EnvChange(w, 4, BVar(packetSize.ToString()), BVar("4096"))
        Dim ack As New BinaryWriter(New MemoryStream())
        ack.Write(CByte(1))
        ack.Write(BitConverter.GetBytes(version).Reverse().ToArray())
        ack.Write(BVar("Microsoft SQL Server"))
        ack.Write(New Byte() {15, 0, 7, &HD0})
        Token(w, &HAD, ack)
        Done(w, &HFD, 0, 0, 0)
    End Sub

    ''' <summary>One SQLite file per database; a new one gets WAL mode and the schema script.</summary>
    Private Sub OpenDatabase(name As String)
        If name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse name.StartsWith(".") Then
            Throw New ArgumentException("not a usable database name")
        End If
        Dim file = Path.Combine(DataDir, name.ToLowerInvariant() & ".db")
        SyncLock CreateLock
            Dim isNew = Not IO.File.Exists(file)
            db = New SqliteConnection("Data Source=" & file & ";Pooling=False")
            db.Open()
            ' NOCASE as SQL Server's default collation compares: any letter's case, trailing spaces.
            db.CreateCollation("NOCASE", Function(x, y) String.Compare(x.TrimEnd(), y.TrimEnd(), StringComparison.OrdinalIgnoreCase))
            ' A database that does not exist yet is created here from the schema script, where SQL
            ' Server would refuse a login to an unknown database.
            If Not isNew Then Return
            Try
                Exec("PRAGMA journal_mode=WAL")
                Exec("BEGIN")
                If IO.File.Exists(SchemaPath) Then
                    For Each s In Translator.Split(IO.File.ReadAllText(SchemaPath))
                        Exec(Translate(s, ""))
                    Next
                Else
                    Console.Error.WriteLine("schema script " & SchemaPath & " not found; database " & name & " starts empty")
                End If
                Exec("COMMIT")
            Catch
                db.Dispose()
                db = Nothing
                For Each suffix In {"", "-wal", "-shm", "-journal"}
                    IO.File.Delete(file & suffix)
                Next
                Throw
            End Try
        End SyncLock
    End Sub

#End Region

#Region " Requests "

    Private Sub Exec(sql As String)
        Using cmd = db.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>RPC: only sp_executesql (statement, declarations, then the @parameters).</summary>
    Private Sub Rpc(m As Byte(), w As BinaryWriter)
        Dim r As New BinaryReader(New MemoryStream(m))
        Dim values As New Dictionary(Of String, Object)
        Dim sql As String = Nothing
        Try
            r.ReadBytes(r.ReadInt32() - 4) ' ALL_HEADERS
            Dim n = r.ReadUInt16()
            Dim proc = If(n = &HFFFF, r.ReadUInt16().ToString(), Encoding.Unicode.GetString(r.ReadBytes(n * 2)))
            ' SQL Server runs any stored procedure over RPC; this stub refuses every procedure but
            ' sp_executesql, given either by name or by its numeric id.
            If proc <> "10" AndAlso Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("The stand-in runs no stored procedure but sp_executesql (got " & proc & ")")
            End If
            r.ReadUInt16() ' option flags
            Dim i = 0
            While r.BaseStream.Position < m.Length
                Dim pname = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                r.ReadByte() ' status flags
                Dim v = ReadValue(r)
                If i = 0 Then sql = CStr(v) Else If i > 1 Then values(pname) = v
                i += 1
            End While
        Catch ex As Exception
            ErrorToken(w, ex.Message)
            Done(w, &HFE, 2, 0, 0)
            Return
        End Try
        RunBatch(sql, values, w)
    End Sub

    ''' <summary>A parameter value (TYPE_INFO + data) as a value SQLite stores.</summary>
    Private Function ReadValue(r As BinaryReader) As Object
        Dim t = r.ReadByte()
        Select Case t
            Case &H26, &H68, &H6D, &H6F ' INTN, BITN, FLTN, DATETIMN
                r.ReadByte()
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim b = r.ReadBytes(n)
                If t = &H6D Then Return If(n = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                If t = &H6F Then
                    Dim d = If(n = 4, Epoch.AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2)),
                               Epoch.AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3)))
                    Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
                End If
                Select Case n
                    Case 1 : Return CLng(b(0))
                    Case 2 : Return CLng(BitConverter.ToInt16(b, 0))
                    Case 4 : Return CLng(BitConverter.ToInt32(b, 0))
                    Case Else : Return BitConverter.ToInt64(b, 0)
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                r.ReadBytes(2)
                Dim scale = r.ReadByte()
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim positive = r.ReadByte() = 1
                Dim v = CDec(New Numerics.BigInteger(r.ReadBytes(n - 1).Concat({CByte(0)}).ToArray())) / CDec(10 ^ scale)
                ' Decimal and numeric parameters become Double here, while SQL Server keeps them
                ' as exact decimals.
                Return CDbl(If(positive, v, -v))
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' nvarchar, nchar, varchar, char, varbinary, binary
                Dim max = r.ReadUInt16()
                If t <> &HA5 AndAlso t <> &HAD Then r.ReadBytes(5) ' collation
                Dim b As Byte()
                If max = &HFFFF Then ' PLP: total length, chunks, zero terminator
                    If r.ReadUInt64() = ULong.MaxValue Then Return DBNull.Value
                    Dim ms As New MemoryStream()
                    Dim chunk = r.ReadInt32()
                    While chunk > 0
                        ms.Write(r.ReadBytes(chunk), 0, chunk)
                        chunk = r.ReadInt32()
                    End While
                    b = ms.ToArray()
                Else
                    Dim n = r.ReadUInt16()
                    If n = &HFFFF Then Return DBNull.Value
                    b = r.ReadBytes(n)
                End If
                If t = &HA5 OrElse t = &HAD Then Return b
                Return If(t = &HE7 OrElse t = &HEF, Encoding.Unicode.GetString(b), Encoding.Latin1.GetString(b))
        End Select
        ' Other parameter types, such as uniqueidentifier or datetime2, are refused here although
        ' SQL Server accepts them.
        Throw New NotSupportedException("The stand-in does not take parameters of TDS type 0x" & t.ToString("X2"))
    End Function

    ''' <summary>Runs a batch statement by statement; each result is read whole before anything
    ''' is sent. values Is Nothing for a SQL batch, else it is an RPC (sp_executesql).</summary>
    Private Sub RunBatch(batch As String, values As Dictionary(Of String, Object), w As BinaryWriter)
        Dim doneToken = If(values Is Nothing, &HFD, &HFF)
        Dim status = 0
        Try
            For Each stmt In Translator.Split(batch)
                Dim truncated As String = Nothing
                Using cmd = db.CreateCommand()
                    cmd.CommandText = Translate(stmt, truncated)
                    If values IsNot Nothing Then
                        For Each kv In values
                            cmd.Parameters.AddWithValue(kv.Key, kv.Value)
                        Next
                    End If
                    Using rd = cmd.ExecuteReader()
                        If rd.FieldCount > 0 Then
                            Done(w, doneToken, &H11, &HC1, WriteResult(rd, w))
                        ElseIf Regex.IsMatch(stmt, "^\s*(INSERT|UPDATE|DELETE)\b", RegexOptions.IgnoreCase) Then
                            Done(w, doneToken, &H11, &HC3, rd.RecordsAffected)
                        Else
                            Done(w, doneToken, 1, 0, 0)
                        End If
                    End Using
                End Using
                If truncated <> "" Then
                    Try
                        Exec("DELETE FROM sqlite_sequence WHERE name = '" & truncated.Replace("'", "''") & "'")
                    Catch
                    End Try
                End If
            Next
        Catch ex As Exception
            ' The batch stops at the first failing statement here, while SQL Server goes on with
            ' later statements after many statement-level errors, such as a constraint violation.
            ErrorToken(w, ex.Message)
            status = 2
        End Try
        If values Is Nothing Then
            Done(w, &HFD, status, 0, 0)
        Else
            w.Write(CByte(&H79)) : w.Write(0) ' RETURNSTATUS
            Done(w, &HFE, status, 0, 0)
        End If
    End Sub

#End Region

#Region " Results "

    ''' <summary>COLMETADATA and ROW tokens; returns the row count. Types follow the declared
    ''' column type where every value fits it, else the values.</summary>
    Private Function WriteResult(rd As SqliteDataReader, w As BinaryWriter) As Integer
        ' Column types are taken from SQLite's declared type or from the values, every column is
        ' marked nullable and strings go out as nvarchar(max). SQL Server instead reports each
        ' column's declared type and nullability.
        Dim n = rd.FieldCount
        Dim decl(n - 1) As String
        For i = 0 To n - 1
            decl(i) = rd.GetDataTypeName(i).ToLowerInvariant()
        Next
        Dim rows As New List(Of Object())
        While rd.Read()
            Dim v(n - 1) As Object
            rd.GetValues(v)
            rows.Add(v)
        End While
        Dim kinds(n - 1) As String, scales(n - 1) As Integer
        For c = 0 To n - 1
            Dim i = c, d = decl(i)
            kinds(i) = If(d.Contains("bigint"), "bigint", If(d.Contains("int"), "int", If(d.Contains("bit"), "bit",
                       If(d.Contains("date") OrElse d.Contains("time"), "datetime",
                       If(d.Contains("money") OrElse d.Contains("dec") OrElse d.Contains("numeric"), "decimal",
                       If(d.Contains("float") OrElse d.Contains("real") OrElse d.Contains("double"), "float",
                       If(d.Contains("char") OrElse d.Contains("text"), "nvarchar", "")))))))
            If kinds(i) = "" OrElse Not Convert(rows, i, kinds(i)) Then
                Dim vals = rows.Select(Function(row) row(i)).Where(Function(x) x IsNot DBNull.Value).ToList()
                kinds(i) = If(vals.Count > 0 AndAlso vals.All(Function(x) TypeOf x Is Long),
                              If(vals.All(Function(x) CLng(x) >= Integer.MinValue AndAlso CLng(x) <= Integer.MaxValue), "int", "bigint"),
                           If(vals.Count > 0 AndAlso vals.All(Function(x) TypeOf x Is Long OrElse TypeOf x Is Double), "float",
                           If(vals.Count > 0 AndAlso vals.All(Function(x) TypeOf x Is Byte()), "varbinary", "nvarchar")))
                Convert(rows, i, kinds(i))
            End If
            If kinds(i) = "decimal" Then
                scales(i) = rows.Where(Function(row) row(i) IsNot DBNull.Value).Select(Function(row) (Decimal.GetBits(CDec(row(i)))(3) >> 16) And 255).DefaultIfEmpty(0).Max()
                scales(i) = Math.Min(scales(i), 10)
            End If
        Next
        w.Write(CByte(&H81)) : w.Write(CUShort(n))
        For i = 0 To n - 1
            w.Write(0UI) : w.Write(CUShort(1)) ' user type, flags: nullable
            Select Case kinds(i)
                Case "int" : w.Write(New Byte() {&H26, 4})
                Case "bigint" : w.Write(New Byte() {&H26, 8})
                Case "bit" : w.Write(New Byte() {&H68, 1})
                Case "float" : w.Write(New Byte() {&H6D, 8})
                Case "datetime" : w.Write(New Byte() {&H6F, 8})
                Case "decimal" : w.Write(New Byte() {&H6A, 17, 38, CByte(scales(i))})
                Case "varbinary" : w.Write(CByte(&HA5)) : w.Write(UShort.MaxValue)
                Case Else : w.Write(CByte(&HE7)) : w.Write(UShort.MaxValue) : w.Write(Collation)
            End Select
            w.Write(BVar(rd.GetName(i)))
        Next
        For Each row In rows
            w.Write(CByte(&HD1))
            For i = 0 To n - 1
                Dim v = row(i)
                Dim plp = kinds(i) = "nvarchar" OrElse kinds(i) = "varbinary"
                If v Is DBNull.Value Then
                    If plp Then w.Write(ULong.MaxValue) Else w.Write(CByte(0))
                    Continue For
                End If
                Select Case kinds(i)
                    Case "int" : w.Write(CByte(4)) : w.Write(CInt(v))
                    Case "bigint" : w.Write(CByte(8)) : w.Write(CLng(v))
                    Case "bit" : w.Write(CByte(1)) : w.Write(CBool(v))
                    Case "float" : w.Write(CByte(8)) : w.Write(CDbl(v))
                    Case "datetime"
                        Dim d = CDate(v)
                        w.Write(CByte(8)) : w.Write((d.Date - Epoch).Days)
                        w.Write(CUInt(Math.Min(25919999, Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))))
                    Case "decimal"
                        Dim d = CDec(v)
                        Dim bits = Decimal.GetBits(Decimal.Truncate(Decimal.Round(Math.Abs(d), scales(i)) * CDec(10 ^ scales(i))))
                        w.Write(CByte(17)) : w.Write(CByte(If(d < 0, 0, 1)))
                        w.Write(bits(0)) : w.Write(bits(1)) : w.Write(bits(2)) : w.Write(0)
                    Case Else
                        Dim b = If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.Unicode.GetBytes(CStr(v)))
                        w.Write(CULng(b.Length))
                        If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                        w.Write(0)
                End Select
            Next
        Next
        Return rows.Count
    End Function

    ''' <summary>Converts column i of every row to kind; False (rows untouched) where a value does not fit.</summary>
    Private Function Convert(rows As List(Of Object()), i As Integer, kind As String) As Boolean
        Dim out As New List(Of Object)
        Try
            For Each row In rows
                Dim v = row(i)
                If v Is DBNull.Value Then
                    out.Add(v)
                    Continue For
                End If
                Select Case kind
                    Case "int" : out.Add(System.Convert.ToInt32(v, Inv))
                    Case "bigint" : out.Add(System.Convert.ToInt64(v, Inv))
                    Case "bit" : out.Add(If(TypeOf v Is String AndAlso CStr(v).Trim() = "1", True, If(TypeOf v Is String AndAlso CStr(v).Trim() = "0", False, System.Convert.ToBoolean(v, Inv))))
                    Case "float" : out.Add(System.Convert.ToDouble(v, Inv))
                    Case "decimal" : out.Add(System.Convert.ToDecimal(v, Inv))
                    Case "datetime" : out.Add(System.Convert.ToDateTime(v, Inv))
                    Case "varbinary" : out.Add(CType(v, Byte()))
                    Case Else : out.Add(If(TypeOf v Is Byte(), v, System.Convert.ToString(v, Inv)))
                End Select
            Next
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Return False
        End Try
        For r = 0 To rows.Count - 1
            rows(r)(i) = out(r)
        Next
        Return True
    End Function

#End Region

#Region " Tokens "

    Private Shared Function BVar(s As String) As Byte() ' B_VARCHAR
        Return New Byte() {CByte(s.Length)}.Concat(Encoding.Unicode.GetBytes(s)).ToArray()
    End Function

    Private Shared Sub Token(w As BinaryWriter, type As Byte, body As BinaryWriter)
        Dim b = CType(body.BaseStream, MemoryStream).ToArray()
        w.Write(type) : w.Write(CUShort(b.Length)) : w.Write(b)
    End Sub

    Private Shared Sub EnvChange(w As BinaryWriter, type As Byte, newValue As Byte(), oldValue As Byte())
        Dim body As New BinaryWriter(New MemoryStream())
        body.Write(type) : body.Write(newValue) : body.Write(oldValue)
        Token(w, &HE3, body)
    End Sub

    Private Shared Sub Done(w As BinaryWriter, token As Byte, status As Integer, command As Integer, count As Long)
        w.Write(token) : w.Write(CUShort(status)) : w.Write(CUShort(command)) : w.Write(count)
    End Sub

    Private Shared Sub ErrorToken(w As BinaryWriter, message As String)
        Dim body As New BinaryWriter(New MemoryStream())
        ' Every error carries number 50000, state 1 and class 16 here, whereas SQL Server sends
        ' the number and severity of the actual error.
        body.Write(50000) : body.Write(CByte(1)) : body.Write(CByte(16)) ' number, state, class
        body.Write(CUShort(message.Length)) : body.Write(Encoding.Unicode.GetBytes(message))
        body.Write(BVar("SqlServerStandIn")) : body.Write(BVar("")) : body.Write(1)
        Token(w, &HAA, body)
    End Sub

#End Region

End Class
