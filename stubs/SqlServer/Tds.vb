' SQL Server stand-in: a TDS 7.4 listener on 127.0.0.1 that Mono's System.Data.SqlClient logs into.
' Each database is one SQLite file (Mono.Data.Sqlite); Engine.vb rewrites the program's T-SQL for SQLite
' and carries out attach/detach/backup/restore on the files.
' Usage: mono SqlServer.exe <port> <dataDir> <schemaDir> [driveRoot]
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Stands in for a SQL Server endpoint. It accepts TDS connections and runs each one on its own
''' Session thread. It answers prelogin, login, SQL batches, RPC calls and attention messages by
''' passing statements to Engine and encoding the Results as TDS tokens.
''' </summary>
Module Program
    ReadOnly LogLock As New Object
    Sub Main(args As String())
        If args.Length < 3 Then Console.WriteLine("usage: SqlServer.exe <port> <dataDir> <schemaDir> [driveRoot]") : Return
        Engine.Init(args(1), args(2), If(args.Length > 3, args(3), "/"))
        ' Binds only the loopback address, whereas SQL Server can listen on any configured
        ' interface.
        Dim l As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        l.Start()
        Log("listening on 127.0.0.1:" & args(0))
        Do
            Dim s As New Session(l.AcceptTcpClient())
            Dim t As New Thread(AddressOf s.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub
    Sub Log(s As String)
        SyncLock LogLock
            Console.WriteLine(Now.ToString("HH:mm:ss.fff ") & s.Replace(vbCr, " ").Replace(vbLf, " "))
        End SyncLock
    End Sub
End Module

' Token-stream writer (little-endian as TDS wants).
Class TdsBuf
    Public M As New MemoryStream
    Sub B(v As Integer)
        M.WriteByte(CByte(v And 255))
    End Sub
    Sub U16(v As Integer)
        B(v) : B(v >> 8)
    End Sub
    Sub I32(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Sub I64(v As Long)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Sub Bytes(a As Byte())
        M.Write(a, 0, a.Length)
    End Sub
    Sub BVar(s As String)
        If s.Length > 255 Then s = s.Substring(0, 255)
        B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Sub UsVar(s As String)
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Sub Done(tok As Integer, status As Integer, cmd As Integer, count As Long)
        B(tok) : U16(status) : U16(cmd) : I64(count)
    End Sub
    Sub Err(num As Integer, cls As Integer, msg As String)
        Dim srv = "SqlServer"
        B(&HAA) : U16(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + srv.Length * 2 + 1 + 4)
        I32(num) : B(1) : B(cls) : UsVar(msg) : BVar(srv) : B(0) : I32(1)
    End Sub
    Sub EnvStr(typ As Integer, nv As String, ov As String)
        B(&HE3) : U16(1 + 1 + nv.Length * 2 + 1 + ov.Length * 2) : B(typ) : BVar(nv) : BVar(ov)
    End Sub
End Class

Class SqlErr
    Inherits Exception
    Public Num As Integer
    Sub New(n As Integer, m As String)
        MyBase.New(m) : Num = n
    End Sub
End Class

' A result set, or a count: what one statement gave back.
Class Result
    Public Names As String(), Decls As String(), Rows As New List(Of Object())
    Public Changes As Long, Cmd As Integer
End Class

Class Session
    Shared SpidSeq As Integer = 50
    ReadOnly C As TcpClient, S As NetworkStream, Spid As Integer
    Public Db As String = "master", LoginDb As String = "master", DateFirst As Integer = 7
    Shared ReadOnly Coll As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Sub New(c As TcpClient)
        Me.C = c : S = c.GetStream() : Spid = Interlocked.Increment(SpidSeq)
    End Sub

    Function ReadN(buf As Byte(), n As Integer) As Boolean
        Dim got = 0
        While got < n
            Dim r = S.Read(buf, got, n - got)
            If r <= 0 Then Return False
            got += r
        End While
        Return True
    End Function

    Function ReadMsg(ByRef typ As Integer, ByRef status As Integer) As Byte()
        Dim ms As New MemoryStream, h(7) As Byte
        status = 0
        Do
            If Not ReadN(h, 8) Then Return Nothing
            typ = h(0) : status = status Or h(1)
            Dim body(h(2) * 256 + h(3) - 9) As Byte
            If Not ReadN(body, body.Length) Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Sub Send(t As TdsBuf, Optional typ As Integer = 4)
        Dim a = t.M.ToArray(), pos = 0, id = 1
        Do
            Dim n = Math.Min(4096 - 8, a.Length - pos)
            Dim last = pos + n >= a.Length
            Dim p(n + 7) As Byte
            p(0) = CByte(typ) : p(1) = CByte(If(last, 1, 0)) : p(2) = CByte((n + 8) >> 8) : p(3) = CByte((n + 8) And 255)
            p(4) = CByte(Spid >> 8) : p(5) = CByte(Spid And 255) : p(6) = CByte(id And 255)
            Array.Copy(a, pos, p, 8, n)
            S.Write(p, 0, p.Length)
            pos += n : id += 1
            If last Then Exit Do
        Loop
    End Sub

    Sub Run()
        Try
            Do
                Dim typ, st As Integer
                Dim p = ReadMsg(typ, st)
                If p Is Nothing Then Exit Do
                ' The reset-connection status bit here restores only the login database and
                ' DATEFIRST, while SQL Server's connection reset also clears session state such as
                ' temporary tables and SET options.
                If (st And 8) <> 0 Then Db = LoginDb : DateFirst = 7
                Select Case typ
                    Case &H12 : Send(Prelogin())
                    Case &H10 : If Not Login(p) Then Exit Do
                    Case 1
                        Dim h = Skip(p)
                        Batch(Encoding.Unicode.GetString(p, h, p.Length - h), New Dictionary(Of String, Object), False, True)
                    Case 3 : Rpc(p)
                    ' An attention is acknowledged at once, but nothing is cancelled. A batch
                    ' always runs to its end before the next message is read, unlike SQL Server,
                    ' which stops the running request.
                    Case 6
                        Dim t As New TdsBuf
                        t.Done(&HFD, &H20, 0, 0) : Send(t)
                    Case Else : Log(Spid & " unknown packet type " & typ)
                End Select
            Loop
        Catch ex As Exception
            Log(Spid & " connection error: " & ex.Message)
        Finally
            C.Close()
        End Try
    End Sub

    Shared Function Skip(p As Byte()) As Integer ' ALL_HEADERS
        Dim n = If(p.Length >= 4, BitConverter.ToInt32(p, 0), 0)
        Return If(n >= 4 AndAlso n <= p.Length, n, 0)
    End Function

    Function Prelogin() As TdsBuf
        Dim t As New TdsBuf
        ' The encryption option is sent as 2 (not supported), so the client never negotiates TLS,
        ' which SQL Server can offer.
        Dim opts = {New Byte() {0, 9, 0, 0, 0, 0, 0}, New Byte() {1, 2}, New Byte() {2, 0}, New Byte() {4, 0}}
        Dim off = opts.Length * 5 + 1
        For Each o In opts
            t.B(o(0)) : t.B(off >> 8) : t.B(off And 255) : t.B(0) : t.B(o.Length - 1) : off += o.Length - 1
        Next
        t.B(&HFF)
        For Each o In opts
            t.M.Write(o, 1, o.Length - 1)
        Next
        Return t
    End Function

    Function Login(p As Byte()) As Boolean
        Dim str = Function(i As Integer) Encoding.Unicode.GetString(p, p(i) + p(i + 1) * 256, (p(i + 2) + p(i + 3) * 256) * 2)
        ' The password in the login record is never read. Any user name is accepted as long as
        ' Engine can open the database, whereas SQL Server checks the credentials.
        Dim user = str(40), dbn = str(68)
        If dbn = "" Then dbn = "master"
        Dim t As New TdsBuf
        Dim er = Engine.Open(dbn)
        If er IsNot Nothing Then
            Log(Spid & " login " & user & " to " & dbn & " refused: " & er)
            t.Err(4060, 11, "Cannot open database """ & dbn & """ requested by the login. The login failed.")
            t.Err(18456, 14, "Login failed for user '" & user & "'.")
            t.Done(&HFD, 2, 0, 0) : Send(t)
            Return False
        End If
        Db = dbn : LoginDb = dbn
        Log(Spid & " login " & user & " to " & dbn)
        t.EnvStr(1, dbn, "master")
        t.B(&HE3) : t.U16(8) : t.B(7) : t.B(5) : t.Bytes(Coll) : t.B(0)
        Dim prog = "Microsoft SQL Server"
        t.B(&HAD) : t.U16(1 + 4 + 1 + prog.Length * 2 + 4) : t.B(1) : t.Bytes({&H74, 0, 0, 4}) : t.BVar(prog) : t.Bytes({9, 0, 0, 0})
        ' The packet size is reported as a fixed 4096, and Send splits on that size whatever the
        ' client asked for, whereas SQL Server negotiates it from the client's request.
        t.EnvStr(4, "4096", "4096")
        t.Done(&HFD, 0, 0, 0) : Send(t)
        Return True
    End Function

    Sub Rpc(p As Byte())
        Dim pos = Skip(p)
        While pos < p.Length
            Dim nl = p(pos) + p(pos + 1) * 256, proc As String
            pos += 2
            If nl = &HFFFF Then
                Dim id = p(pos) + p(pos + 1) * 256
                proc = If(id = 10, "sp_executesql", "proc#" & id) : pos += 2
            Else
                proc = Encoding.Unicode.GetString(p, pos, nl * 2) : pos += nl * 2
            End If
            pos += 2
            Dim names As New List(Of String), vals As New List(Of Object)
            While pos < p.Length AndAlso p(pos) <> &HFF AndAlso p(pos) <> &H80
                Dim n = p(pos)
                names.Add(Encoding.Unicode.GetString(p, pos + 1, n * 2)) : pos += 1 + n * 2 + 1
                vals.Add(ReadParam(p, pos))
            End While
            pos += 1
            Dim last = pos >= p.Length
            If proc.ToLower() = "sp_executesql" AndAlso vals.Count > 0 Then
                Dim prms As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For i = 2 To vals.Count - 1
                    prms(names(i)) = vals(i)
                Next
                Batch(CStr(vals(0)), prms, True, last)
            Else
                Dim prms As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase), args As New List(Of String)
                For i = 0 To vals.Count - 1
                    Dim nm = If(names(i) = "", "@p" & i, names(i))
                    prms(nm) = vals(i) : args.Add(nm)
                Next
                Batch("EXEC " & proc & " " & String.Join(", ", args), prms, True, last)
            End If
        End While
    End Sub

    Shared Function ReadParam(p As Byte(), ByRef pos As Integer) As Object
        Dim ty = p(pos), scale = 0, n As Integer
        pos += 1
        Select Case ty
            Case &H1F : Return DBNull.Value
            Case &H30, &H32 : n = 1
            Case &H34 : n = 2
            Case &H38, &H3A, &H3B, &H7A : n = 4
            Case &H3C, &H3D, &H3E, &H7F : n = 8
            Case &H24, &H26, &H68, &H6D, &H6E, &H6F : pos += 1 : n = -1
            Case &H6A, &H6C : scale = p(pos + 2) : pos += 3 : n = -1
            Case &H28 : n = -1
            Case &H29, &H2A, &H2B : scale = p(pos) : pos += 1 : n = -1
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD
                Dim ml = p(pos) + p(pos + 1) * 256
                pos += 2
                If ty <> &HA5 AndAlso ty <> &HAD Then pos += 5
                Dim data As Byte()
                If ml = &HFFFF Then
                    Dim total = BitConverter.ToInt64(p, pos)
                    pos += 8
                    If total = -1 Then Return DBNull.Value
                    Dim ms As New MemoryStream
                    Do
                        Dim cl = BitConverter.ToInt32(p, pos)
                        pos += 4
                        If cl = 0 Then Exit Do
                        ms.Write(p, pos, cl) : pos += cl
                    Loop
                    data = ms.ToArray()
                Else
                    Dim l = p(pos) + p(pos + 1) * 256
                    pos += 2
                    If l = &HFFFF Then Return DBNull.Value
                    data = New Byte(l - 1) {}
                    Array.Copy(p, pos, data, 0, l) : pos += l
                End If
                If ty = &HE7 OrElse ty = &HEF Then Return Encoding.Unicode.GetString(data)
                If ty = &HA7 OrElse ty = &HAF Then Return Encoding.GetEncoding(28591).GetString(data)
                Return data
            Case Else : Throw New SqlErr(8009, "Parameter type 0x" & Hex(ty) & " is not supported.")
        End Select
        If n < 0 Then
            n = p(pos) : pos += 1
            If n = 0 Then Return DBNull.Value
        End If
        Dim v = Value(ty, p, pos, n, scale)
        pos += n
        Return v
    End Function

    Shared Function Value(ty As Integer, p As Byte(), o As Integer, n As Integer, scale As Integer) As Object
        Dim b1900 As New DateTime(1900, 1, 1)
        Select Case ty
            Case &H68, &H32 : Return p(o) <> 0
            Case &H24 : Dim g(15) As Byte : Array.Copy(p, o, g, 0, 16) : Return New Guid(g).ToString()
            Case &H6D, &H3B, &H3E : Return If(n = 4, CDbl(BitConverter.ToSingle(p, o)), BitConverter.ToDouble(p, o))
            Case &H6E, &H3C, &H7A
                If n = 4 Then Return BitConverter.ToInt32(p, o) / 10000D
                Return ((CLng(BitConverter.ToInt32(p, o)) << 32) Or BitConverter.ToUInt32(p, o + 4)) / 10000D
            Case &H6F, &H3D, &H3A
                If n = 4 Then Return b1900.AddDays(BitConverter.ToUInt16(p, o)).AddMinutes(BitConverter.ToUInt16(p, o + 2))
                Return b1900.AddDays(BitConverter.ToInt32(p, o)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(p, o + 4) / 0.3))
            Case &H6A, &H6C
                Dim m(15) As Byte
                Array.Copy(p, o + 1, m, 0, n - 1)
                Return New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), p(o) = 0, CByte(scale))
            Case &H28, &H29, &H2A, &H2B
                Dim tl = If(ty = &H28, 0, If(scale <= 2, 3, If(scale <= 4, 4, 5)))
                Dim d As New DateTime(1, 1, 1)
                If ty <> &H29 Then d = d.AddDays(p(o + tl) + p(o + tl + 1) * 256 + p(o + tl + 2) * 65536)
                If tl > 0 Then
                    Dim u(7) As Byte : Array.Copy(p, o, u, 0, tl)
                    d = d.AddTicks(BitConverter.ToInt64(u, 0) * CLng(10 ^ (7 - scale)))
                End If
                Return d
            Case Else
                Dim u(7) As Byte : Array.Copy(p, o, u, 0, n)
                If n = 8 Then Return BitConverter.ToInt64(u, 0)
                If n = 2 Then Return CLng(BitConverter.ToInt16(u, 0))
                If n = 1 Then Return CLng(u(0))
                Return CLng(BitConverter.ToInt32(u, 0))
        End Select
    End Function

    ' Runs every statement of a batch (or of sp_executesql) and sends the whole answer.
    Sub Batch(sql As String, prms As Dictionary(Of String, Object), rpc As Boolean, last As Boolean)
        Dim t As New TdsBuf, tok = If(rpc, &HFF, &HFD), failed = False
        For Each st In Engine.Split(sql)
            Log(Spid & " " & Db & "> " & st)
            Try
                Dim old = Db, r = Engine.Exec(Me, st, prms)
                If Db <> old Then t.EnvStr(1, Db, old)
                If r Is Nothing Then
                    t.Done(tok, 1, 0, 0)
                ElseIf r.Names Is Nothing Then
                    t.Done(tok, If(r.Cmd = 0, 1, &H11), r.Cmd, r.Changes)
                Else
                    WriteRows(t, r)
                    t.Done(tok, &H11, &HC1, r.Rows.Count)
                End If
            Catch ex As Exception
                Dim num = If(TypeOf ex Is SqlErr, CType(ex, SqlErr).Num, 50000)
                Dim msg = ex.Message.Trim()
                If TypeOf ex Is SqliteException Then
                    Dim lines = msg.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                    msg = lines(lines.Length - 1)
                    If msg.StartsWith("no such table: ") Then num = 208 : msg = "Invalid object name '" & msg.Substring(15) & "'."
                End If
                Log(Spid & " ERROR " & num & ": " & msg)
                t.Err(num, 16, msg) : failed = True
                ' The first failing statement ends the batch. SQL Server goes on with later
                ' statements after many severity-16 errors.
                Exit For
            End Try
        Next
        ' The return status is always 0, where SQL Server sends the value the procedure returned.
        If rpc Then t.B(&H79) : t.I32(0)
        t.Done(If(rpc, &HFE, &HFD), If(failed, 2, 0) Or If(last, 0, 1), 0, 0)
        Send(t)
    End Sub

    ' COLMETADATA and ROW tokens, the TDS type of each column chosen by Engine.Kind.
    Shared Sub WriteRows(t As TdsBuf, r As Result)
        Dim n = r.Names.Length, kinds(n - 1) As Char, scales(n - 1) As Integer, plp(n - 1) As Boolean
        t.B(&H81) : t.U16(n)
        For i = 0 To n - 1
            kinds(i) = Engine.Kind(r, i, scales(i))
            t.I32(0) : t.U16(9)
            Select Case kinds(i)
                Case "I"c : t.B(&H26) : t.B(4)
                Case "L"c : t.B(&H26) : t.B(8)
                Case "F"c : t.B(&H6D) : t.B(8)
                Case "B"c : t.B(&H68) : t.B(1)
                Case "D"c : t.B(&H6A) : t.B(17) : t.B(38) : t.B(scales(i))
                Case "T"c : t.B(&H6F) : t.B(8)
                Case "X"c : t.B(&HA5) : t.U16(&HFFFF) : plp(i) = True
                Case Else
                    For Each row In r.Rows
                        If TypeOf row(i) Is String AndAlso CStr(row(i)).Length > 4000 Then plp(i) = True
                    Next
                    t.B(&HE7) : t.U16(If(plp(i), &HFFFF, 8000)) : t.Bytes(Coll)
            End Select
            Dim nm = r.Names(i)
            ' A name with characters outside this pattern is sent as empty, while SQL Server sends
            ' the column name unchanged.
            t.BVar(If(Regex.IsMatch(nm, "^[\w$#@ ]*$"), nm, ""))
        Next
        For Each row In r.Rows
            t.B(&HD1)
            For i = 0 To n - 1
                Dim v = Engine.Conv(row(i), kinds(i), scales(i))
                If v Is Nothing Then
                    Select Case kinds(i)
                        Case "S"c, "X"c : If plp(i) Then t.I64(-1) Else t.U16(&HFFFF)
                        Case Else : t.B(0)
                    End Select
                    Continue For
                End If
                Select Case kinds(i)
                    Case "I"c : t.B(4) : t.I32(CInt(v))
                    Case "L"c : t.B(8) : t.I64(CLng(v))
                    Case "F"c : t.B(8) : t.Bytes(BitConverter.GetBytes(CDbl(v)))
                    Case "B"c : t.B(1) : t.B(If(CBool(v), 1, 0))
                    Case "D"c
                        Dim d = Math.Abs(CDec(v))
                        For k = 1 To scales(i) : d *= 10D : Next
                        Dim bits = Decimal.GetBits(Decimal.Truncate(d))
                        t.B(17) : t.B(If(CDec(v) < 0, 0, 1)) : t.I32(bits(0)) : t.I32(bits(1)) : t.I32(bits(2)) : t.I32(0)
                    Case "T"c
                        Dim d = CDate(v)
                        t.B(8) : t.I32((d.Date - New DateTime(1900, 1, 1)).Days) : t.I32(CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                    Case Else
                        Dim b = If(kinds(i) = "X"c, CType(v, Byte()), Encoding.Unicode.GetBytes(CStr(v)))
                        If plp(i) Then
                            t.I64(b.Length)
                            If b.Length > 0 Then t.I32(b.Length) : t.Bytes(b)
                            t.I32(0)
                        Else
                            t.U16(b.Length) : t.Bytes(b)
                        End If
                End Select
            Next
        Next
    End Sub
End Class
