' Stand-in for SQL Server: one client connection — login, batches, RPC, transactions — run on PostgreSQL.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports Npgsql

Public Class Session
    Public Shared PgConnString As String
    ' Original spelling of names from DDL (PostgreSQL folds them to lower case), and the table columns
    ' that are bit or tinyint (domains over smallint), keyed "tableoid:attnum".
    Private Shared ReadOnly NameCase As New Dictionary(Of String, String)
    Private Shared DomainCols As Dictionary(Of String, String), KnownTables As HashSet(Of UInteger)
    Private Shared ReadOnly Lock As New Object()

    Private ReadOnly Net As NetworkStream
    Private ReadOnly Pg As NpgsqlConnection
    Private W As New TdsWriter()
    Private PacketSize As Integer = 4096, InTx As Boolean, BatchTx As Boolean, TxId As Long, RowCount As Long, IsRpc As Boolean, HadError As Boolean, LastSql As String

    Public Sub New(client As TcpClient)
        If client IsNot Nothing Then Net = client.GetStream()
        Pg = New NpgsqlConnection(PgConnString) : Pg.Open()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Integer, status As Integer = 0, msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                ' Either reset-connection flag (0x08 or 0x10) only rolls back an open transaction
                ' here; SQL Server also resets the rest of the session state, and with 0x10 it
                ' keeps the transaction open.
                If (status And &H18) <> 0 AndAlso InTx Then PgExec("ROLLBACK") : InTx = False
                Dim r As New TdsReader(msg)
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : Login(r)
                    Case 1 : r.SkipAllHeaders() : IsRpc = False : Batch(r.Str((msg.Length - r.P) \ 2), Nothing)
                    Case 3 : Rpc(r)
                    Case 14 : TxManager(r)
                    ' Requests are read one at a time, so an attention is answered only after the
                    ' request before it has finished; SQL Server cancels the running request.
                    Case 6 : W.Done(&HFD, &H20, 0, 0)
                End Select
                Flush()
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine("session: " & ex.ToString())
        Finally
            Net.Close() : Pg.Dispose()
        End Try
    End Sub

    ' ---------- framing ----------
    Private Function ReadMessage(ByRef type As Integer, ByRef status As Integer) As Byte()
        Dim ms As New MemoryStream(), h(7) As Byte
        Do
            If Not ReadFull(h, 8) Then Return Nothing
            type = h(0) : status = status Or h(1)
            Dim body((h(2) * 256 + h(3)) - 9) As Byte
            If Not ReadFull(body, body.Length) Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Private Function ReadFull(b As Byte(), n As Integer) As Boolean
        Dim got = 0
        While got < n
            Dim k = Net.Read(b, got, n - got)
            If k <= 0 Then Return False
            got += k
        End While
        Return True
    End Function

    Private Sub Flush()
        Dim data = W.Buf.ToArray(), pos = 0, id = 1
        W = New TdsWriter()
        If Net Is Nothing Then Return
        Do
            Dim n = Math.Min(PacketSize - 8, data.Length - pos), last = pos + n >= data.Length
            Dim p(n + 7) As Byte
            p(0) = 4 : p(1) = If(last, 1, 0) : p(2) = CByte((n + 8) >> 8) : p(3) = CByte((n + 8) And 255) : p(6) = CByte(id And 255)
            Array.Copy(data, pos, p, 8, n) : Net.Write(p, 0, p.Length)
            pos += n : id += 1
            If last Then Exit Do
        Loop
    End Sub

    ' ---------- login ----------
    Private Sub PreLogin()
        ' Options VERSION, ENCRYPTION (2 = not supported), INSTOPT, THREADID, MARS, then their data.
        Dim opts = {New Byte() {15, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim off = opts.Length * 5 + 1
        For i = 0 To opts.Length - 1
            W.W.Write(CByte(i)) : W.W.Write(CByte(off >> 8)) : W.W.Write(CByte(off And 255)) : W.W.Write(CByte(0)) : W.W.Write(CByte(opts(i).Length))
            off += opts(i).Length
        Next
        W.W.Write(CByte(&HFF))
        For Each o In opts : W.W.Write(o) : Next
    End Sub

    ''' <summary>
    ''' Credentials are never checked and any database name is accepted, with every name mapping to
    ''' the one PostgreSQL database; SQL Server rejects a failed login (error 18456) or an unknown
    ''' database.
    ''' </summary>
    Private Sub Login(r As TdsReader)
        Dim ver = BitConverter.ToUInt32(r.B, 4)
        PacketSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(r.B, 8)))
        r.P = 68 : Dim dbOff = r.U16(), dbLen = r.U16()
        r.P = dbOff : Dim db = If(dbLen > 0, r.Str(dbLen), "master")
        W.EnvChange(1, db, "master")
        W.EnvBytes(7, TdsWriter.Collation, New Byte() {})
        W.LenToken(&HAD, Sub(t)
                             t.W.Write(CByte(1))
                             t.W.Write(CByte(ver >> 24)) : t.W.Write(CByte((ver >> 16) And 255)) : t.W.Write(CByte((ver >> 8) And 255)) : t.W.Write(CByte(ver And 255))
                             t.BStr("Microsoft SQL Server") : t.W.Write(New Byte() {15, 0, 7, 208})
                         End Sub)
        W.EnvChange(4, PacketSize.ToString(), PacketSize.ToString())
        W.Done(&HFD, 0, 0, 0)
    End Sub

    ' ---------- requests ----------
    Private Sub Rpc(r As TdsReader)
        r.SkipAllHeaders() : IsRpc = True
        Dim n = r.U16(), proc = If(n = &HFFFF, CStr(r.U16()), r.Str(n))
        r.U16()
        Dim ps As New Dictionary(Of String, PValue)(StringComparer.OrdinalIgnoreCase), sql As String = Nothing, i = 0
        While r.P < r.B.Length
            Dim name As String = Nothing, v = r.Param(name)
            If i = 0 Then sql = CStr(v.Value) Else If i > 1 Then ps(name) = v
            i += 1
        End While
        ' Only sp_executesql, by name or by procedure id 10, is run, and any other procedure gets
        ' error 2812; SQL Server runs any procedure that exists.
        If proc <> "10" AndAlso Not proc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            W.ErrorToken(2812, "Could not find stored procedure '" & proc & "'.") : W.Done(&HFE, 2, 0, 0) : Return
        End If
        Batch(sql, ps)
    End Sub

    ''' <summary>
    ''' Only the request type is read, so the isolation level and transaction names these requests
    ''' carry are ignored and a rollback always undoes the whole transaction; SQL Server honours
    ''' them and can roll back to a named savepoint.
    ''' </summary>
    Private Sub TxManager(r As TdsReader)
        r.SkipAllHeaders()
        Dim req = r.U16(), id = BitConverter.GetBytes(TxId)
        Select Case req
            Case 5 : PgExec("BEGIN") : InTx = True : TxId += 1 : W.EnvBytes(8, BitConverter.GetBytes(TxId), New Byte() {})
            Case 7 : PgExec("COMMIT") : InTx = False : W.EnvBytes(9, New Byte() {}, id)
            Case 8 : PgExec("ROLLBACK") : InTx = False : W.EnvBytes(10, New Byte() {}, id)
            Case 9 : PgExec("SAVEPOINT " & "s_" & r.Str(r.U8()))
        End Select
        W.Done(&HFD, 0, 0, 0)
    End Sub

    Private Sub PgExec(sql As String)
        Using c As New NpgsqlCommand(sql, Pg) : c.ExecuteNonQuery() : End Using
    End Sub

    ' Runs a T-SQL batch (with RPC parameters, if any) and writes its results.
    Public Sub Batch(sql As String, ps As Dictionary(Of String, PValue))
        HadError = False
        Try
            ' Any error ends the whole batch; SQL Server ends only the failing statement after
            ' most run-time errors, such as a constraint violation, and goes on with the next one.
            RunList(Translator.Parse(sql), If(ps, New Dictionary(Of String, PValue)))
        Catch ex As Exception
            HadError = True
            If BatchTx Then PgExec("ROLLBACK") : InTx = False : BatchTx = False
            WriteError(ex, sql)
        End Try
        If IsRpc Then
            ' The RETURNSTATUS is always 0 and no RETURNVALUE tokens follow, so OUTPUT parameters
            ' never come back; SQL Server sends both.
            W.W.Write(CByte(&H79)) : W.W.Write(0) : W.Done(&HFE, If(HadError, 2, 0), 0, 0)
        Else
            W.Done(&HFD, If(HadError, 2, 0), 0, 0)
        End If
    End Sub

    Private Sub WriteError(ex As Exception, sql As String)
        Dim num = 50000, msg = ex.Message
        Dim pe = TryCast(ex, Npgsql.PostgresException)
        If pe IsNot Nothing Then
            msg = pe.MessageText & If(pe.Detail IsNot Nothing, " " & pe.Detail, "")
            Select Case pe.SqlState
                Case "23505" : num = 2627 : msg = "Violation of UNIQUE KEY constraint '" & pe.ConstraintName & "'. Cannot insert duplicate key in object 'dbo." & pe.TableName & "'. " & msg
                Case "23503", "23514" : num = 547 : msg = "The statement conflicted with a constraint '" & pe.ConstraintName & "'. " & msg
                Case "23502" : num = 515 : msg = "Cannot insert the value NULL into column '" & pe.ColumnName & "', table '" & pe.TableName & "'; column does not allow nulls."
                Case "22001" : num = 8152
                Case "22003" : num = 8115
                Case "22012" : num = 8134
                Case "22P02", "22007", "22008" : num = 245
                Case "42P01" : num = 208
                Case "42703" : num = 207
                Case "42P07" : num = 2714
                Case "42601" : num = 102
                Case "40P01" : num = 1205
            End Select
            Console.Error.WriteLine("error " & pe.SqlState & ": " & pe.MessageText & " in: " & LastSql)
        Else
            Console.Error.WriteLine("error: " & ex.Message & " in: " & sql)
        End If
        W.ErrorToken(num, msg)
        W.Done(If(IsRpc, &HFF, &HFD), 2 Or 1, 0, 0)
    End Sub

    Private Sub RunList(list As List(Of Stmt), ps As Dictionary(Of String, PValue))
        For Each s In list
            Select Case s.Kind
                Case "sql" : ExecSql(s.Toks, ps)
                Case "block" : RunList(s.Body, ps)
                Case "if"
                    Dim cx As XCtx = Nothing, cond = Translate(s.Toks, ps, cx)
                    If CInt(Scalar("SELECT CASE WHEN (" & cond & ") THEN 1 ELSE 0 END", cx, ps)) = 1 Then RunList(s.Body, ps) Else If s.Alt IsNot Nothing Then RunList(s.Alt, ps)
                ' A nested BEGIN TRAN does nothing here, and the first COMMIT or ROLLBACK ends the
                ' transaction; SQL Server counts nesting in @@TRANCOUNT and commits only at the
                ' outermost COMMIT.
                Case "begin" : If Not InTx Then PgExec("BEGIN") : InTx = True : BatchTx = True
                Case "commit", "rollback" : If BatchTx Then PgExec(s.Kind.ToUpperInvariant()) : InTx = False : BatchTx = False
                Case "declare"
                    Dim cx As XCtx = Nothing, v = If(s.Toks Is Nothing, DBNull.Value, Scalar("SELECT " & Translate(s.Toks, ps, cx), cx, ps))
                    ' The parameter type is Numeric for a Decimal value and Integer for any other
                    ' value; SQL Server types a variable by its declaration.
                    ps(s.Arg) = New PValue With {.Value = v, .Type = If(TypeOf v Is Decimal, NpgsqlTypes.NpgsqlDbType.Numeric, NpgsqlTypes.NpgsqlDbType.Integer)}
                Case "applock"
                    ' sp_getapplock with @LockOwner='Transaction': a PostgreSQL lock held to the end of the transaction.
                    Dim cx As XCtx = Nothing, resource = Translate(s.Toks, ps, cx)
                    Scalar("SELECT pg_advisory_xact_lock(hashtext((" & resource & ")::text))", cx, ps)
                    ps(s.Arg) = New PValue With {.Value = 0, .Type = NpgsqlTypes.NpgsqlDbType.Integer}
                Case "identity" : If Not s.On Then Scalar("SELECT sync_identity('" & s.Arg.Replace("'", "") & "')", New XCtx(), ps)
            End Select
        Next
    End Sub

    ' Translates tokens; the statement's parameters come back in order for $1..$n.
    Private Function Translate(toks As List(Of Tok), ps As Dictionary(Of String, PValue), ByRef cx As XCtx) As String
        cx = New XCtx With {.RowCount = RowCount}
        Return Translator.Translate(toks, cx)
    End Function

    ' String parameters go as citext (case-insensitive compares); on a type mismatch the statement is
    ' tried once more with them untyped, so PostgreSQL takes the type from the context (as SQL Server converts).
    Private Function Command(sql As String, cx As XCtx, ps As Dictionary(Of String, PValue), untyped As Boolean) As NpgsqlCommand
        Dim c As New NpgsqlCommand(sql, Pg)
        For Each name In cx.Params
            If Not ps.ContainsKey(name) Then Throw New Exception("Must declare the scalar variable """ & name & """.")
            Dim t = ps(name).Type
            c.Parameters.Add(New NpgsqlParameter With {.NpgsqlDbType = If(untyped AndAlso t = NpgsqlTypes.NpgsqlDbType.Citext, NpgsqlTypes.NpgsqlDbType.Unknown, t), .Value = ps(name).Value})
        Next
        Return c
    End Function

    Private Function Scalar(sql As String, cx As XCtx, ps As Dictionary(Of String, PValue)) As Object
        Return Guarded(Function(u)
                           Using c = Command(sql, cx, ps, u) : Return c.ExecuteScalar() : End Using
                       End Function)
    End Function

    ' Inside a transaction a failed statement is rolled back alone, as SQL Server does, so the
    ' transaction stays usable.
    Private Function Guarded(f As Func(Of Boolean, Object), Optional untyped As Boolean = False) As Object
        If InTx Then PgExec("SAVEPOINT stmt")
        Try
            Return f(untyped)
        Catch ex As PostgresException
            If InTx Then PgExec("ROLLBACK TO SAVEPOINT stmt")
            If Not untyped AndAlso (ex.SqlState = "42883" OrElse ex.SqlState = "42804") Then Return Guarded(f, True)
            Throw
        End Try
    End Function

    Private Sub ExecSql(toks As List(Of Tok), ps As Dictionary(Of String, PValue))
        Dim cx As XCtx = Nothing, sql = Translate(toks, ps, cx), first = toks(0).U
        LastSql = sql
        Dim ddl = {"CREATE", "ALTER", "DROP"}.Contains(first)
        If ddl Then
            SyncLock Lock
                For Each kv In cx.Names : NameCase(kv.Key) = kv.Value : Next
                DomainCols = Nothing
            End SyncLock
        End If
        Dim cols As List(Of TCol) = Nothing, rows As New List(Of Object()), affected As Integer = -1, oids As New List(Of String)
        Guarded(Function(u)
                    Using c = Command(sql, cx, ps, u), rd = c.ExecuteReader()
                        If rd.FieldCount > 0 Then
                            cols = New List(Of TCol)
                            Dim schema = rd.GetColumnSchema()
                            For i = 0 To rd.FieldCount - 1
                                cols.Add(New TCol With {.Name = ColName(rd.GetName(i), cx), .Kind = Kind(rd.GetFieldType(i), rd.GetDataTypeName(i)), .Scale = If(schema(i).NumericScale, -1)})
                                oids.Add(schema(i).TableOID & ":" & schema(i).ColumnAttributeNumber)
                            Next
                            While rd.Read()
                                Dim v(rd.FieldCount - 1) As Object
                                For i = 0 To v.Length - 1
                                    Try
                                        v(i) = rd.GetValue(i)
                                        If TypeOf v(i) Is DateOnly Then v(i) = CType(v(i), DateOnly).ToDateTime(TimeOnly.MinValue)
                                        If TypeOf v(i) Is TimeOnly Then v(i) = CType(v(i), TimeOnly).ToTimeSpan()
                                    Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                                        v(i) = rd.GetFieldValue(Of Double)(i)
                                    End Try
                                Next
                                rows.Add(v)
                            End While
                        End If
                        affected = rd.RecordsAffected
                    End Using
                    Return Nothing
                End Function)
        Dim isDml = {"INSERT", "UPDATE", "DELETE", "MERGE"}.Contains(first)
        Dim cmd = If(first = "INSERT", &HC3, If(first = "UPDATE", &HC5, If(first = "DELETE", &HC4, If(cols IsNot Nothing, &HC1, 0))))
        If cols IsNot Nothing Then
            For i = 0 To cols.Count - 1
                Dim dom = DomainKind(oids(i))
                If dom IsNot Nothing AndAlso cols(i).Kind = "int2" Then cols(i).Kind = dom
                If cols(i).Kind = "dec" AndAlso cols(i).Scale < 0 Then
                    cols(i).Scale = Math.Min(38, rows.Select(Function(rw) If(TypeOf rw(i) Is Decimal, (Decimal.GetBits(CDec(rw(i)))(3) >> 16) And 255, 0)).DefaultIfEmpty(0).Max())
                End If
            Next
            W.ColMetadata(cols)
            For Each rw In rows : W.Row(cols, rw) : Next
            RowCount = rows.Count
        Else
            RowCount = Math.Max(affected, 0)
        End If
        W.Done(If(IsRpc, &HFF, &HFD), 1 Or If(isDml OrElse cols IsNot Nothing, &H10, 0), cmd, RowCount)
    End Sub

    Private Shared Function ColName(pgName As String, cx As XCtx) As String
        If pgName = "?column?" Then Return ""
        Dim n As String = Nothing
        If cx.Names.TryGetValue(pgName, n) Then Return n
        SyncLock Lock
            If NameCase.TryGetValue(pgName, n) Then Return n
        End SyncLock
        Return If({"coalesce", "case", "count", "sum", "max", "min", "avg", "numeric", "int4", "text", "varchar", "trunc", "to_char"}.Contains(pgName), "", pgName)
    End Function

    Private Shared Function Kind(t As Type, pgType As String) As String
        If t Is GetType(Integer) Then Return "int4"
        If t Is GetType(Long) Then Return "int8"
        If t Is GetType(Short) Then Return "int2"
        If t Is GetType(Boolean) Then Return "bit"
        If t Is GetType(Decimal) Then Return "dec"
        If t Is GetType(Double) Then Return "f8"
        If t Is GetType(Single) Then Return "f4"
        If t Is GetType(DateTime) OrElse t Is GetType(DateOnly) Then Return If(pgType = "date", "date", "dt")
        If (t Is GetType(TimeSpan) OrElse t Is GetType(TimeOnly)) AndAlso pgType.StartsWith("time") Then Return "time"
        If t Is GetType(Byte()) Then Return "bin"
        If t Is GetType(Guid) Then Return "guid"
        Return "str"
    End Function

    ' "bit" or "int1" when the result column is a table column declared BIT or TINYINT.
    Private Function DomainKind(key As String) As String
        If key.StartsWith("0:") Then Return Nothing
        SyncLock Lock
            Dim oid = CUInt(key.Split(":"c)(0))
            If DomainCols Is Nothing OrElse Not KnownTables.Contains(oid) Then
                DomainCols = New Dictionary(Of String, String) : KnownTables = New HashSet(Of UInteger)
                Using c As New NpgsqlCommand("SELECT c.oid, a.attnum, t.typname FROM pg_class c JOIN pg_attribute a ON a.attrelid = c.oid JOIN pg_type t ON t.oid = a.atttypid WHERE c.relnamespace = 'public'::regnamespace AND a.attnum > 0", Pg),
                      rd = c.ExecuteReader()
                    While rd.Read()
                        KnownTables.Add(CUInt(rd.GetValue(0)))
                        If rd.GetString(2) = "sqlbit" OrElse rd.GetString(2) = "tinyint" Then DomainCols(rd.GetValue(0) & ":" & rd.GetInt16(1)) = If(rd.GetString(2) = "sqlbit", "bit", "int1")
                    End While
                End Using
            End If
            Dim r As String = Nothing
            DomainCols.TryGetValue(key, r)
            Return r
        End SyncLock
    End Function

    ' Runs a T-SQL script (batches split on GO lines, as sqlcmd does); errors go to stderr.
    Public Sub RunScript(path As String)
        Dim sb As New StringBuilder(), errors = 0
        For Each line In File.ReadAllLines(path).Append("GO")
            If line.Trim().Equals("GO", StringComparison.OrdinalIgnoreCase) Then
                Batch(sb.ToString(), Nothing)
                If HadError Then errors += 1
                W = New TdsWriter() : sb.Clear()
            Else
                sb.AppendLine(line)
            End If
        Next
        Console.WriteLine("schema " & path & ": " & If(errors = 0, "ok", errors & " batch(es) failed"))
    End Sub
End Class
