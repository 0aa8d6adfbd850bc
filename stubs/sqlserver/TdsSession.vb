' Stand-in for SQL Server: one TDS client connection (PRELOGIN, LOGIN7, SQL batch,
' RPC sp_executesql, transaction manager, attention), answered from SQLite.
Class TdsSession
    Private ReadOnly Client As TcpClient
    Private Net As NetworkStream
    Private Db As SqliteConnection
    Private ReadOnly Out As New MemoryStream()
    Private ReadOnly W As New BinaryWriter(Out)
    Private PacketSize As Integer = 4096
    Private InTran As Boolean
    Private TranId As Long
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Epoch As New DateTime(1900, 1, 1)
    Private Const StoredDate = "yyyy-MM-dd HH:mm:ss.fff"
    Private Const DONE_MORE = 1, DONE_ERROR = 2, DONE_COUNT = &H10, DONE_ATTN = &H20
    Private Const TOK_DONE As Byte = &HFD, TOK_DONEPROC As Byte = &HFE, TOK_DONEINPROC As Byte = &HFF

    Private Enum ColumnKind
        Int
        Big
        Bit
        Flt
        Dec
        Dtm
        Str
    End Enum

    Sub New(c As TcpClient)
        Client = c
    End Sub

    Sub Run()
        Try
            Using Client
                Net = Client.GetStream()
                Db = Program.OpenDb()
                Using Db
                    Do
                        Dim type As Byte = 0, status As Byte = 0
                        Dim msg = ReadMessage(type, status)
                        If msg Is Nothing Then Exit Do
                        If (status And &H18) <> 0 Then ResetConnection()
                        Select Case type
                            Case &H12 : Prelogin()
                            Case &H10 : Login(msg)
                            Case &H1 : Dim h = BitConverter.ToInt32(msg, 0) : Execute(Encoding.Unicode.GetString(msg, h, msg.Length - h), Nothing, Nothing)
                            Case &H3 : Rpc(msg)
                            Case &HE : TransactionRequest(msg)
                            Case &H6 : Done(TOK_DONE, DONE_ATTN, 0, 0)
                            Case Else : ErrorToken("unsupported TDS message type " & type) : Done(TOK_DONE, DONE_ERROR, 0, 0)
                        End Select
                        Flush()
                    Loop
                End Using
            End Using
        Catch ex As Exception
            If Not TypeOf ex Is IOException AndAlso Not TypeOf ex Is SocketException Then Console.Error.WriteLine("connection dropped: " & ex.Message)
        End Try
    End Sub

    ' ---- packets ----
    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim body As New MemoryStream(), hdr(7) As Byte
        Do
            If Not ReadFull(hdr, 8) Then Return Nothing
            type = hdr(0) : status = status Or hdr(1)
            Dim len = hdr(2) * 256 + hdr(3) - 8
            Dim data(len - 1) As Byte
            If Not ReadFull(data, len) Then Return Nothing
            body.Write(data, 0, len)
            If (hdr(1) And 1) <> 0 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadFull(buf As Byte(), n As Integer) As Boolean
        Dim got = 0
        While got < n
            Dim r = Net.Read(buf, got, n - got)
            If r <= 0 Then Return False
            got += r
        End While
        Return True
    End Function

    Private Sub Flush()
        W.Flush()
        Dim data = Out.ToArray(), pos = 0, id = 1
        Out.SetLength(0)
        Do
            Dim n = Math.Min(PacketSize - 8, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim hdr As Byte() = {4, If(last, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, id And 255, 0}
            Net.Write(hdr, 0, 8)
            Net.Write(data, pos, n)
            pos += n : id += 1
        Loop Until pos >= data.Length
    End Sub

    ' ---- login ----
    Private Sub Prelogin()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS (off), terminator
        W.Write(New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 4, 4, 0, 38, 0, 1, &HFF,
                            16, 0, 3, &HE8, 0, 0, 2, 0, 0, 0, 0, 0, 0})
    End Sub

    Private Sub Login(msg As Byte())
        PacketSize = BitConverter.ToInt32(msg, 8)
        If PacketSize < 512 OrElse PacketSize > 32767 Then PacketSize = 4096
        ' The login name and password in LOGIN7 are never read, so any credentials are accepted,
        ' unlike SQL Server, which rejects a login it cannot authenticate.
        Dim database = Encoding.Unicode.GetString(msg, BitConverter.ToUInt16(msg, 68), BitConverter.ToUInt16(msg, 70) * 2)
        If database = "" Then database = "master"
        ' Whatever database the client names is only echoed back; every session uses the one
        ' SQLite file, whereas SQL Server fails the login for a database that does not exist.
        EnvChange(1, BVarChar(database), BVarChar("master"))
        EnvChange(7, Collation, {})
        EnvChange(2, BVarChar("us_english"), BVarChar(""))
        Dim ack As New MemoryStream()
        ack.WriteByte(1)
        ack.Write({msg(7), msg(6), msg(5), msg(4)}, 0, 4) ' TDS version as the client asked, high byte first
        Dim name = BVarChar("SQL Server stand-in")
        ack.Write(name, 0, name.Length)
        ack.Write({16, 0, 3, &HE8}, 0, 4)
        TokenWithLength(&HAD, ack.ToArray())
        EnvChange(4, BVarChar(PacketSize.ToString()), BVarChar("4096"))
        Done(TOK_DONE, 0, 0, 0)
    End Sub

    ' B_VARCHAR: length in characters, then UTF-16.
    Private Shared Function BVarChar(s As String) As Byte()
        Dim b = Encoding.Unicode.GetBytes(s)
        Dim r(b.Length) As Byte
        r(0) = s.Length
        b.CopyTo(r, 1)
        Return r
    End Function

    ' ENVCHANGE whose values are already length-prefixed (Str) or raw bytes (B_VARBYTE).
    Private Sub EnvChange(type As Byte, newValue As Byte(), oldValue As Byte())
        Dim body As New MemoryStream()
        body.WriteByte(type)
        For Each v In {newValue, oldValue}
            If type = 7 OrElse type >= 8 Then body.WriteByte(v.Length)
            body.Write(v, 0, v.Length)
        Next
        TokenWithLength(&HE3, body.ToArray())
    End Sub

    Private Sub TokenWithLength(token As Byte, body As Byte())
        W.Write(token) : W.Write(CUShort(body.Length)) : W.Write(body)
    End Sub

    Private Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
        W.Write(token) : W.Write(CUShort(status)) : W.Write(CUShort(curCmd)) : W.Write(count)
    End Sub

    Private Sub ErrorToken(message As String)
        Dim body As New MemoryStream(), bw As New BinaryWriter(body)
        ' Every error is sent as number 50000, state 1, class 16, whatever went wrong, unlike SQL
        ' Server, which reports the real error number and severity.
        bw.Write(50000) : bw.Write(CByte(1)) : bw.Write(CByte(16))
        bw.Write(CUShort(message.Length)) : bw.Write(Encoding.Unicode.GetBytes(message))
        bw.Write(BVarChar("")) : bw.Write(BVarChar("")) : bw.Write(1)
        bw.Flush()
        TokenWithLength(&HAA, body.ToArray())
    End Sub

    ' ---- transactions ----
    Private Sub RunRaw(sql As String)
        Using cmd = Db.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub ResetConnection()
        Try
            If InTran Then InTran = False : RunRaw("ROLLBACK")
        Catch ex As SqliteException ' SQLite had already ended it
        End Try
        EnvChange(18, {}, {})
    End Sub

    Private Sub TransactionRequest(msg As Byte())
        Dim p = BitConverter.ToInt32(msg, 0)
        Dim req = BitConverter.ToUInt16(msg, p)
        Try
            ' Only begin, commit and rollback act; the isolation level sent with a begin is
            ' ignored, any other request such as a savepoint is answered with success and does
            ' nothing, and a rollback naming a savepoint ends the whole transaction, unlike SQL
            ' Server.
            Select Case req
                Case 5 : BeginTran()
                Case 7, 8
                    Dim old = BitConverter.GetBytes(TranId)
                    If InTran Then InTran = False : RunRaw(If(req = 7, "COMMIT", "ROLLBACK"))
                    EnvChange(If(req = 7, 9, 10), {}, old)
                    Dim nameLen = msg(p + 2)
                    If p + 3 + nameLen * 2 < msg.Length AndAlso msg(p + 3 + nameLen * 2) <> 0 Then BeginTran()
            End Select
            Done(TOK_DONE, 0, 0, 0)
        Catch ex As SqliteException
            ErrorToken(ex.Message) : Done(TOK_DONE, DONE_ERROR, 0, 0)
        End Try
    End Sub

    Private Sub BeginTran()
        RunRaw("BEGIN IMMEDIATE")
        InTran = True : TranId += 1
        EnvChange(8, BitConverter.GetBytes(TranId), {})
    End Sub

    ' ---- RPC: sp_executesql ----
    Private Sub Rpc(msg As Byte())
        Dim p = BitConverter.ToInt32(msg, 0)
        Dim nameLen = BitConverter.ToUInt16(msg, p), proc As String
        p += 2
        If nameLen = &HFFFF Then
            proc = If(BitConverter.ToUInt16(msg, p) = 10, "sp_executesql", "#" & BitConverter.ToUInt16(msg, p)) : p += 2
        Else
            proc = Encoding.Unicode.GetString(msg, p, nameLen * 2) : p += nameLen * 2
        End If
        p += 2 ' option flags
        Dim names As New List(Of String), values As New List(Of Object)
        Try
            While p < msg.Length AndAlso msg(p) <> &H80 AndAlso msg(p) <> &HFF
                Dim n = msg(p)
                names.Add(Encoding.Unicode.GetString(msg, p + 1, n * 2))
                ' The status flags are skipped, so output parameters never get a value back,
                ' unlike SQL Server, which returns them in RETURNVALUE tokens.
                p += 2 + n * 2 ' name and status flags
                values.Add(ReadValue(msg, p))
            End While
            If Not proc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse values.Count = 0 Then
                Throw New NotSupportedException("procedure " & proc & " is not supported")
            End If
        Catch ex As Exception
            ErrorToken(ex.Message) : Done(TOK_DONEPROC, DONE_ERROR, 0, 0)
            Return
        End Try
        Dim n2 = Math.Min(2, names.Count)
        names.RemoveRange(0, n2)
        Dim sql = CStr(values(0))
        values.RemoveRange(0, n2)
        Execute(sql, names, values)
    End Sub

    ' Reads one parameter's TYPE_INFO and value; returns a value to bind to SQLite.
    Private Function ReadValue(m As Byte(), ByRef p As Integer) As Object
        Dim t = m(p), n As Integer
        p += 1
        Select Case t
            Case &H26, &H68, &H6D, &H6F, &H6E ' INTN BITN FLTN DATETIMN MONEYN
                n = m(p + 1) : p += 2
                If n = 0 Then Return DBNull.Value
                Dim v As Object
                Select Case t
                    Case &H26 : v = If(n = 1, m(p), If(n = 2, BitConverter.ToInt16(m, p), If(n = 4, BitConverter.ToInt32(m, p), BitConverter.ToInt64(m, p))))
                    Case &H68 : v = m(p) <> 0
                    Case &H6D : v = If(n = 4, CDbl(BitConverter.ToSingle(m, p)), BitConverter.ToDouble(m, p))
                    Case &H6E : v = If(n = 4, BitConverter.ToInt32(m, p), (CLng(BitConverter.ToInt32(m, p)) << 32) Or BitConverter.ToUInt32(m, p + 4)) / 10000.0
                    Case Else
                        v = If(n = 4, Epoch.AddDays(BitConverter.ToUInt16(m, p)).AddMinutes(BitConverter.ToUInt16(m, p + 2)),
                            Epoch.AddDays(BitConverter.ToInt32(m, p)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(m, p + 4) * 10 / 3.0)))
                        v = CDate(v).ToString(StoredDate, CultureInfo.InvariantCulture)
                End Select
                p += n
                Return v
            Case &H6A, &H6C ' DECIMALN NUMERICN
                Dim scale = m(p + 2)
                n = m(p + 3) : p += 4
                If n = 0 Then Return DBNull.Value
                Dim d As New Decimal(BitConverter.ToInt32(m, p + 1), BitConverter.ToInt32(m, p + 5), If(n > 9, BitConverter.ToInt32(m, p + 9), 0), m(p) = 0, scale)
                p += n
                Return CDbl(d)
            Case &H28, &H29, &H2A, &H2B ' DATE TIME DATETIME2 DATETIMEOFFSET
                Dim scale = If(t = &H28, 0, m(p))
                If t <> &H28 Then p += 1
                n = m(p) : p += 1
                If n = 0 Then Return DBNull.Value
                Dim tlen = If(t = &H28, 0, If(scale <= 2, 3, If(scale <= 4, 4, 5)))
                Dim units As Long = 0
                For i = tlen - 1 To 0 Step -1
                    units = units * 256 + m(p + i)
                Next
                Dim ticks = units * CLng(Math.Pow(10, 7 - scale))
                Dim days = If(t = &H29, 0, m(p + tlen) + m(p + tlen + 1) * 256 + m(p + tlen + 2) * 65536)
                p += n
                If t = &H29 Then Return TimeSpan.FromTicks(ticks).ToString()
                Return New DateTime(ticks).AddDays(days).ToString(StoredDate, CultureInfo.InvariantCulture)
            Case &H24 ' GUID
                n = m(p + 1) : p += 2
                If n = 0 Then Return DBNull.Value
                p += n
                Return New Guid(m.AsSpan(p - n, 16)).ToString()
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' NVARCHAR NCHAR VARCHAR CHAR VARBINARY BINARY
                Dim maxLen = BitConverter.ToUInt16(m, p)
                p += If(t = &HA5 OrElse t = &HAD, 2, 7)
                Dim bytes As Byte()
                If maxLen = &HFFFF Then
                    If BitConverter.ToUInt64(m, p) = UInt64.MaxValue Then p += 8 : Return DBNull.Value
                    p += 8
                    Dim acc As New MemoryStream()
                    Do
                        Dim chunk = BitConverter.ToInt32(m, p)
                        p += 4
                        If chunk = 0 Then Exit Do
                        acc.Write(m, p, chunk) : p += chunk
                    Loop
                    bytes = acc.ToArray()
                Else
                    n = BitConverter.ToUInt16(m, p) : p += 2
                    If n = &HFFFF Then Return DBNull.Value
                    bytes = m.AsSpan(p, n).ToArray() : p += n
                End If
                If t = &HA5 OrElse t = &HAD Then Return bytes
                Return If(t = &HE7 OrElse t = &HEF, Encoding.Unicode, Encoding.Latin1).GetString(bytes)
            Case Else
                Throw New NotSupportedException("parameter type 0x" & t.ToString("X2") & " is not supported")
        End Select
    End Function

    ' ---- running statements on SQLite ----
    Private Sub Execute(sql As String, names As List(Of String), values As List(Of Object))
        Dim rpc = names IsNot Nothing
        Dim doneTok = If(rpc, TOK_DONEINPROC, TOK_DONE)
        Try
            Using cmd = Db.CreateCommand()
                cmd.CommandText = TSql.Rewrite(sql, names)
                For i = 0 To If(rpc, names.Count, 0) - 1
                    cmd.Parameters.AddWithValue(names(i), values(i))
                Next
                Using r = cmd.ExecuteReader()
                    Dim counted = 0
                    Do
                        If r.RecordsAffected > counted Then Done(doneTok, DONE_MORE Or DONE_COUNT, &HC3, r.RecordsAffected - counted) : counted = r.RecordsAffected
                        If r.FieldCount > 0 Then WriteResultSet(r, doneTok)
                    Loop While r.NextResult()
                    If r.RecordsAffected > counted Then Done(doneTok, DONE_MORE Or DONE_COUNT, &HC3, r.RecordsAffected - counted)
                End Using
            End Using
        Catch ex As Exception
            ErrorToken(ex.Message)
            Done(If(rpc, TOK_DONEPROC, TOK_DONE), DONE_ERROR, 0, 0)
            Return
        End Try
        If rpc Then W.Write(CByte(&H79)) : W.Write(0) ' RETURNSTATUS 0
        Done(If(rpc, TOK_DONEPROC, TOK_DONE), 0, 0, 0)
    End Sub

    Private Sub WriteResultSet(r As SqliteDataReader, doneTok As Byte)
        Dim n = r.FieldCount, rows As New List(Of Object())
        Dim decl(n - 1) As String
        For i = 0 To n - 1
            Try
                decl(i) = r.GetDataTypeName(i).ToLowerInvariant()
            Catch ex As Exception
                decl(i) = ""
            End Try
        Next
        While r.Read()
            Dim vals(n - 1) As Object
            r.GetValues(vals)
            rows.Add(vals)
        End While
        Dim kinds(n - 1) As ColumnKind, scales(n - 1) As Integer, plp(n - 1) As Boolean
        W.Write(CByte(&H81)) : W.Write(CUShort(n))
        For i = 0 To n - 1
            Dim d = decl(i), col = i
            Dim present = rows.Select(Function(row) row(col)).Where(Function(v) Not IsDBNull(v)).ToList()
            If d.Contains("int") Then
                kinds(i) = If(d.StartsWith("big") OrElse present.Any(Function(v) TypeOf v Is Long AndAlso (v > Integer.MaxValue OrElse v < Integer.MinValue)), ColumnKind.Big, ColumnKind.Int)
            ElseIf d.Contains("bit") OrElse d.Contains("bool") Then
                kinds(i) = ColumnKind.Bit
            ElseIf d.Contains("float") OrElse d.Contains("real") OrElse d.Contains("double") Then
                kinds(i) = ColumnKind.Flt
            ElseIf d.Contains("dec") OrElse d.Contains("numeric") OrElse d.Contains("money") Then
                kinds(i) = ColumnKind.Dec
                scales(i) = present.Select(Function(v) (Decimal.GetBits(Convert.ToDecimal(v, CultureInfo.InvariantCulture))(3) >> 16) And &HFF).DefaultIfEmpty(0).Max()
            ElseIf d.Contains("date") Then
                kinds(i) = ColumnKind.Dtm
            Else
                kinds(i) = ColumnKind.Str
                plp(i) = present.Any(Function(v) Convert.ToString(v, CultureInfo.InvariantCulture).Length > 4000)
            End If
            ' Every column is reported as nullable and its type is guessed from the SQLite
            ' declared type and the row values, so a date column comes back as datetime and every
            ' text column as nvarchar, unlike SQL Server, which reports each column's declared
            ' type and nullability.
            W.Write(0) : W.Write(CUShort(1)) ' user type, flags: nullable
            Select Case kinds(i)
                Case ColumnKind.Int : W.Write(New Byte() {&H26, 4})
                Case ColumnKind.Big : W.Write(New Byte() {&H26, 8})
                Case ColumnKind.Bit : W.Write(New Byte() {&H68, 1})
                Case ColumnKind.Flt : W.Write(New Byte() {&H6D, 8})
                Case ColumnKind.Dec : W.Write(New Byte() {&H6A, 17, 38, scales(i)})
                Case ColumnKind.Dtm : W.Write(New Byte() {&H6F, 8})
                Case ColumnKind.Str : W.Write(CByte(&HE7)) : W.Write(CUShort(If(plp(i), &HFFFF, 8000))) : W.Write(Collation)
            End Select
            W.Write(BVarChar(r.GetName(i)))
        Next
        For Each row In rows
            W.Write(CByte(&HD1))
            For i = 0 To n - 1
                WriteValue(kinds(i), scales(i), plp(i), row(i))
            Next
        Next
        Done(doneTok, DONE_MORE Or DONE_COUNT, &HC1, rows.Count)
    End Sub

    Private Sub WriteValue(kind As ColumnKind, scale As Integer, plp As Boolean, v As Object)
        If IsDBNull(v) Then
            If kind <> ColumnKind.Str Then
                W.Write(CByte(0))
            ElseIf plp Then
                W.Write(UInt64.MaxValue)
            Else
                W.Write(UShort.MaxValue)
            End If
            Return
        End If
        Dim inv = CultureInfo.InvariantCulture
        Select Case kind
            Case ColumnKind.Int : W.Write(CByte(4)) : W.Write(Convert.ToInt32(v, inv))
            Case ColumnKind.Big : W.Write(CByte(8)) : W.Write(Convert.ToInt64(v, inv))
            Case ColumnKind.Bit : W.Write(CByte(1)) : W.Write(CByte(If(Convert.ToInt64(v, inv) <> 0, 1, 0)))
            Case ColumnKind.Flt : W.Write(CByte(8)) : W.Write(Convert.ToDouble(v, inv))
            Case ColumnKind.Dec
                Dim d = Convert.ToDecimal(v, inv), scaled = Decimal.Truncate(Math.Abs(d) * CDec(Math.Pow(10, scale)))
                Dim bits = Decimal.GetBits(scaled)
                W.Write(CByte(17)) : W.Write(CByte(If(d < 0, 0, 1)))
                W.Write(bits(0)) : W.Write(bits(1)) : W.Write(bits(2)) : W.Write(0)
            Case ColumnKind.Dtm
                Dim t = If(TypeOf v Is String, DateTime.Parse(CStr(v), inv), Convert.ToDateTime(v, inv))
                W.Write(CByte(8)) : W.Write((t.Date - Epoch).Days)
                W.Write(CUInt(Math.Min(25919999, Math.Round(t.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))))
            Case Else
                Dim b = Encoding.Unicode.GetBytes(Convert.ToString(v, inv))
                If plp Then
                    W.Write(CULng(b.Length))
                    If b.Length > 0 Then W.Write(b.Length) : W.Write(b)
                    W.Write(0)
                Else
                    W.Write(CUShort(b.Length)) : W.Write(b)
                End If
        End Select
    End Sub
End Class
