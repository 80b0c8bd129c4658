' SQL Server stand-in, the database side: the registry of databases (name -> SQLite file), the T-SQL
' the program sends rewritten for SQLite, attach/detach/backup/restore done on the files, and the
' choice of the TDS type of each result column.
' Dates are stored as text: 'yyyyMMdd' when the time is 00:00:00, else 'yyyyMMdd HH:mm:ss'.
Imports System.Globalization

Class DbFile
    Public Name As String, Path As String, Conn As SqliteConnection
End Class

Module Engine
    Public DataDir, SchemaDir, Root As String
    ReadOnly Lk As New Object
    ReadOnly Reg As New Dictionary(Of String, DbFile)(StringComparer.OrdinalIgnoreCase)
    ReadOnly Logical As New Dictionary(Of String, String) ' data or backup file (lower case) -> logical name
    ''' <summary>
    ''' master lives in an in-memory SQLite database. Anything created there is lost when the
    ''' process ends, unlike SQL Server's master.
    ''' </summary>
    Dim Master As DbFile
    ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Const RO As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    Sub Init(data As String, schema As String, drive As String)
        DataDir = Path.GetFullPath(data) : SchemaDir = Path.GetFullPath(schema) : Root = drive.TrimEnd("/"c)
        Directory.CreateDirectory(DataDir)
        For Each ty In GetType(Engine).Assembly.GetTypes()
            If ty.IsSubclassOf(GetType(SqliteFunction)) Then SqliteFunction.RegisterFunction(ty)
        Next
        Master = New DbFile With {.Name = "master", .Path = ":memory:", .Conn = OpenConn(":memory:")}
        Dim f = Path.Combine(DataDir, "databases.txt")
        If File.Exists(f) Then
            For Each l In File.ReadAllLines(f)
                Dim a = l.Split(vbTab(0))
                If a(0) = "db" Then Reg(a(1)) = New DbFile With {.Name = a(1), .Path = a(2)}
                If a(0) = "lfn" Then Logical(a(1)) = a(2)
            Next
        End If
        Log("data " & DataDir & ", schemas " & SchemaDir & ", drive c: = " & If(Root = "", "/", Root) & ", databases: " & String.Join(" ", Reg.Keys))
    End Sub

    Sub Save()
        Dim sb As New StringBuilder
        For Each d In Reg.Values : sb.Append("db" & vbTab & d.Name & vbTab & d.Path & vbLf) : Next
        For Each kv In Logical : sb.Append("lfn" & vbTab & kv.Key & vbTab & kv.Value & vbLf) : Next
        File.WriteAllText(Path.Combine(DataDir, "databases.txt"), sb.ToString())
    End Sub

    Function OpenConn(p As String) As SqliteConnection
        Dim c As New SqliteConnection("Data Source=" & p & ";Version=3;Default Timeout=10")
        c.Open()
        Return c
    End Function

    ' Windows path -> this machine: backslashes, 'c:' -> driveRoot, each part matched case-insensitively.
    Function MapPath(w As String) As String
        Dim p = w.Trim().Replace("\"c, "/"c)
        If Regex.IsMatch(p, "^[A-Za-z]:") Then p = Root & "/" & p.Substring(2)
        If Not p.StartsWith("/") Then p = Path.Combine(Environment.CurrentDirectory, p)
        Dim cur = "/"
        For Each part In p.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim nx = Path.Combine(cur, part)
            If Not File.Exists(nx) AndAlso Not Directory.Exists(nx) AndAlso Directory.Exists(cur) Then
                For Each e In Directory.GetFileSystemEntries(cur)
                    If String.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase) Then nx = e : Exit For
                Next
            End If
            cur = nx
        Next
        Return cur
    End Function

    ' A database named at login or in USE: registered, or made from its schema file when it has no file yet
    ' (<dataDir>/<name>_Data.MDF and an empty _Log.LDF, the case the program's own file copies use).
    Function Open(name As String) As String
        SyncLock Lk
            If name.ToLower() = "master" OrElse Reg.ContainsKey(name) Then Return Nothing
            Dim sch As String = Nothing
            ' A USE or login that names an unknown database creates it here when a schema file
            ' exists, where SQL Server fails with error 911. A trailing _digits_digits suffix is
            ' dropped when looking for the schema, so A_1_2 is built from A.sql when A_1_2.sql is
            ' absent.
            For Each cand In {name, Regex.Replace(name, "_\d+_\d+$", "")}
                Dim f = MapPath(Path.Combine(SchemaDir, cand & ".sql"))
                If sch Is Nothing AndAlso File.Exists(f) Then sch = f
            Next
            If sch Is Nothing Then Return "no such database and no schema file"
            Dim dp = MapPath(Path.Combine(DataDir, name & "_Data.MDF"))
            If File.Exists(dp) Then Return "its file " & dp & " is not attached"
            Dim d As New DbFile With {.Name = name, .Path = dp, .Conn = OpenConn(dp)}
            File.WriteAllBytes(MapPath(Path.Combine(DataDir, name & "_Log.LDF")), {})
            Using tx = d.Conn.BeginTransaction()
                For Each st In Split(File.ReadAllText(sch))
                    If Regex.IsMatch(st, "^(USE|SET|PRINT)\s", RO) Then Continue For
                    Try
                        Using c As New SqliteCommand(Rewrite(st, 7), d.Conn)
                            c.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        Log("SCHEMA ERROR " & Path.GetFileName(sch) & ": " & LastLine(ex.Message) & " IN: " & Rewrite(st, 7))
                    End Try
                Next
                tx.Commit()
            End Using
            Reg(name) = d : Logical(dp.ToLower()) = name : Save()
            Log("created " & name & " at " & dp & " from " & sch)
            Return Nothing
        End SyncLock
    End Function

    Function LastLine(s As String) As String
        Dim a = s.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Return If(a.Length = 0, s, a(a.Length - 1))
    End Function

    ' Statements of a batch: split at ';' and GO lines, comments dropped, a leading USE x taken apart.
    Function Split(sql As String) As List(Of String)
        Dim res As New List(Of String), sb As New StringBuilder, i = 0
        sql = Regex.Replace(sql, "^\s*GO\s*$", ";", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
        While i < sql.Length
            Dim ch = sql(i)
            If ch = "'"c OrElse ch = """"c OrElse ch = "["c Then
                Dim cl = If(ch = "["c, "]"c, ch), j = i + 1
                While j < sql.Length
                    If sql(j) = cl Then
                        If ch <> "["c AndAlso j + 1 < sql.Length AndAlso sql(j + 1) = cl Then j += 2 : Continue While
                        Exit While
                    End If
                    j += 1
                End While
                j = Math.Min(j + 1, sql.Length)
                sb.Append(sql, i, j - i) : i = j
            ElseIf ch = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                While i < sql.Length AndAlso sql(i) <> vbLf(0) : i += 1 : End While
            ElseIf ch = "/"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "*"c Then
                Dim j = sql.IndexOf("*/", i + 2)
                i = If(j < 0, sql.Length, j + 2) : sb.Append(" ")
            ElseIf ch = ";"c Then
                Flush(res, sb) : i += 1
            Else
                sb.Append(ch) : i += 1
            End If
        End While
        Flush(res, sb)
        Return res
    End Function

    Sub Flush(res As List(Of String), sb As StringBuilder)
        Dim s = sb.ToString().Trim()
        sb.Clear()
        Do
            Dim m = Regex.Match(s, "^USE\s+(\[[^\]]+\]|\w+)\s*(.*)$", RO)
            If Not m.Success Then Exit Do
            res.Add("USE " & m.Groups(1).Value) : s = m.Groups(2).Value.Trim()
        Loop
        If s <> "" Then res.Add(s)
    End Sub

    ' One statement: the database statements done here, everything else rewritten and run on SQLite.
    Function Exec(se As Session, st As String, prms As Dictionary(Of String, Object)) As Result
        Dim m As Match = Nothing
        Dim g = Function(k As Integer) m.Groups(k).Value
        Dim isM = Function(pat As String) As Boolean
                      m = Regex.Match(st, pat, RO)
                      Return m.Success
                  End Function
        If isM("^USE\s+\[?([^\]]+?)\]?$") Then
            If Open(g(1)) IsNot Nothing Then Throw New SqlErr(911, "Database '" & g(1) & "' does not exist. Make sure that the name is entered correctly.")
            se.Db = g(1) : Return Nothing
        End If
        If isM("^SET\s+DATEFIRST\s+(\d+)") Then se.DateFirst = CInt(g(1)) : Return Nothing
        ' Every other SET option, such as NOCOUNT or DATEFORMAT, is accepted and ignored, whereas
        ' SQL Server applies it to the session.
        If isM("^SET\s") Then Return Nothing
        If isM("^EXEC(?:UTE)?\s+(?:\w+\.)*(\w+)\s*(.*)$") Then Return Proc(g(1).ToLower(), Args(g(2), prms))
        If isM("^BACKUP\s+DATABASE\s+\[?(\w+)\]?\s+TO\s+DISK\s*=\s*N?'([^']*)'") Then Backup(g(1), g(2)) : Return Nothing
        If isM("^RESTORE\s+FILELISTONLY\s+FROM\s+DISK\s*=\s*N?'([^']*)'") Then Return FileList(g(1))
        If isM("^RESTORE\s+DATABASE\s+\[?(\w+)\]?\s+FROM\s+DISK\s*=\s*N?'([^']*)'(.*)$") Then Restore(g(1), g(2), g(3)) : Return Nothing
        ' ALTER DATABASE ... SET only checks that the database exists. None of its options is
        ' applied.
        If isM("^ALTER\s+DATABASE\s+\[?(\w+)\]?\s+SET\s") Then
            SyncLock Lk
                If g(1).ToLower() <> "master" AndAlso Not Reg.ContainsKey(g(1)) Then Throw New SqlErr(5011, "User does not have permission to alter database '" & g(1) & "', the database does not exist, or the database is not in a state that allows access checks.")
            End SyncLock
            Return Nothing
        End If
        If isM("^DBCC\s+CHECKIDENT\s*\(\s*'?\[?(?:dbo\.)?(\w+)\]?'?\s*(?:,\s*RESEED\s*(?:,\s*(-?\d+))?)?\s*\)") Then
            ' Without a new seed value the statement does nothing here, whereas SQL Server checks
            ' the current identity value and corrects it when needed.
            If g(2) <> "" Then Reseed(se.Db, g(1), "UPDATE sqlite_sequence SET seq = " & g(2))
            Return Nothing
        End If
        If isM("^TRUNCATE\s+TABLE\s+(?:\[?dbo\]?\.)?\[?(\w+)\]?$") Then
            Dim r = Run(se.Db, "DELETE FROM [" & g(1) & "]", Nothing)
            Reseed(se.Db, g(1), "DELETE FROM sqlite_sequence")
            r.Cmd = 0
            Return r
        End If
        Return Run(se.Db, Rewrite(st, se.DateFirst), prms)
    End Function

    Sub Reseed(db As String, table As String, sql As String)
        Try
            Run(db, sql & " WHERE name = '" & table & "'", Nothing)
        Catch ex As SqliteException ' no AUTOINCREMENT table in this database yet
        End Try
    End Sub

    Function Args(s As String, prms As Dictionary(Of String, Object)) As List(Of Object)
        Dim res As New List(Of Object)
        For Each m As Match In Regex.Matches(s, "(?:@\w+\s*=\s*)?(N?'(?:[^']|'')*'|@\w+|[^,\s]+)")
            Dim v = m.Groups(1).Value
            If v.StartsWith("@") Then
                res.Add(If(prms.ContainsKey(v), prms(v), Nothing))
            ElseIf v.EndsWith("'") Then
                res.Add(v.Substring(v.IndexOf("'"c) + 1, v.Length - v.IndexOf("'"c) - 2).Replace("''", "'"))
            Else
                res.Add(v)
            End If
        Next
        Return res
    End Function

    Function Proc(name As String, a As List(Of Object)) As Result
        Dim s = Function(i As Integer) If(i < a.Count AndAlso a(i) IsNot Nothing AndAlso Not IsDBNull(a(i)), CStr(a(i)), "")
        SyncLock Lk
            Select Case name
                Case "sp_attach_db"
                    If Reg.ContainsKey(s(0)) OrElse s(0).ToLower() = "master" Then Throw New SqlErr(1801, "Database '" & s(0) & "' already exists. Choose a different database name.")
                    ' Only the first file argument is used. Any log file listed after it is
                    ' ignored.
                    Dim p = MapPath(s(1))
                    If Not File.Exists(p) Then Throw New SqlErr(5120, "Unable to open the physical file """ & s(1) & """. Operating system error 2: ""2(The system cannot find the file specified.)"".")
                    Reg(s(0)) = New DbFile With {.Name = s(0), .Path = p, .Conn = OpenConn(p)}
                    If Not Logical.ContainsKey(p.ToLower()) Then Logical(p.ToLower()) = Regex.Replace(Path.GetFileNameWithoutExtension(p), "_Data$", "", RegexOptions.IgnoreCase)
                    Save()
                Case "sp_detach_db"
                    Dim d As DbFile = Nothing
                    If Not Reg.TryGetValue(s(0), d) Then Throw New SqlErr(15010, "The database '" & s(0) & "' does not exist. Supply a valid database name. To see available databases, use sys.databases.")
                    Close(d) : Reg.Remove(s(0)) : Save()
                Case Else
                    ' Only sp_attach_db and sp_detach_db exist. Any other procedure, whether
                    ' system or user, raises error 2812.
                    Throw New SqlErr(2812, "Could not find stored procedure '" & name & "'.")
            End Select
        End SyncLock
        Return Nothing
    End Function

    Sub Close(d As DbFile)
        If d.Conn IsNot Nothing Then d.Conn.Close() : d.Conn.Dispose() : d.Conn = Nothing
    End Sub

    Function Lfn(p As String) As String
        Dim l As String = Nothing
        Return If(Logical.TryGetValue(p.ToLower(), l), l, Regex.Replace(Path.GetFileNameWithoutExtension(p), "(_Data)?$", "", RegexOptions.IgnoreCase))
    End Function

    Sub Backup(name As String, disk As String)
        SyncLock Lk
            Dim d As DbFile = Nothing
            If Not Reg.TryGetValue(name, d) Then Throw New SqlErr(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
            Dim p = MapPath(disk)
            ' The backup is a plain copy of the database file that overwrites the target. SQL
            ' Server by default appends a backup set unless WITH INIT is given, and no WITH option
            ' is read here.
            File.Copy(d.Path, p, True)
            Logical(p.ToLower()) = Lfn(d.Path) : Save()
            Log("backup " & name & " -> " & p)
        End SyncLock
    End Sub

    Function FileList(disk As String) As Result
        Dim p = MapPath(disk)
        If Not File.Exists(p) Then Throw New SqlErr(3201, "Cannot open backup device '" & disk & "'. Operating system error 2(The system cannot find the file specified.).")
        ' Only these three columns are returned, far fewer than SQL Server's RESTORE FILELISTONLY
        ' gives. The logical name comes from the recorded map or from the file name.
        Dim r As New Result With {.Names = {"LogicalName", "PhysicalName", "Type"}, .Decls = {"XNVARCHAR", "XNVARCHAR", "XNVARCHAR"}}
        Dim l = Lfn(p)
        r.Rows.Add({l, Path.Combine(DataDir, l & "_Data.mdf"), "D"})
        r.Rows.Add({l & "_log", Path.Combine(DataDir, l & "_Log.ldf"), "L"})
        Return r
    End Function

    Sub Restore(name As String, disk As String, opts As String)
        SyncLock Lk
            Dim b = MapPath(disk)
            If Not File.Exists(b) Then Throw New SqlErr(3201, "Cannot open backup device '" & disk & "'. Operating system error 2(The system cannot find the file specified.).")
            Dim l = Lfn(b), dp = Path.Combine(DataDir, name & "_Data.mdf"), lp = Path.Combine(DataDir, name & "_Log.ldf")
            For Each m As Match In Regex.Matches(opts, "MOVE\s+N?'([^']*)'\s+TO\s+N?'([^']*)'", RegexOptions.IgnoreCase)
                ' Options other than MOVE, such as REPLACE or RECOVERY, are not read. An attached
                ' database of the same name is therefore closed and overwritten even without
                ' REPLACE.
                If m.Groups(1).Value.ToLower() = l.ToLower() & "_log" OrElse m.Groups(2).Value.ToLower().EndsWith(".ldf") Then lp = m.Groups(2).Value Else dp = m.Groups(2).Value
            Next
            dp = MapPath(dp) : lp = MapPath(lp)
            Dim d As DbFile = Nothing
            If Reg.TryGetValue(name, d) Then Close(d) : Reg.Remove(name)
            File.Copy(b, dp, True)
            File.WriteAllBytes(lp, {})
            Reg(name) = New DbFile With {.Name = name, .Path = dp}
            Logical(dp.ToLower()) = l : Save()
            Log("restore " & b & " -> " & name & " at " & dp)
        End SyncLock
    End Sub

    ' Runs one SQLite statement and reads its whole result.
    Function Run(db As String, sql As String, prms As Dictionary(Of String, Object)) As Result
        SyncLock Lk
            Dim d As DbFile = Nothing
            If db.ToLower() = "master" Then d = Master
            If d Is Nothing AndAlso Not Reg.TryGetValue(db, d) Then Throw New SqlErr(911, "Database '" & db & "' does not exist. Make sure that the name is entered correctly.")
            If d.Conn Is Nothing Then d.Conn = OpenConn(d.Path)
            sql = IdentityInsert(d.Conn, sql)
            Dim r As New Result
            Using c As New SqliteCommand(sql, d.Conn)
                If prms IsNot Nothing Then
                    For Each kv In prms
                        If Regex.IsMatch(sql, Regex.Escape(kv.Key) & "\b", RegexOptions.IgnoreCase) Then c.Parameters.AddWithValue(kv.Key, ToDb(kv.Value))
                    Next
                End If
                Dim rd As SqliteDataReader
                Try
                    rd = c.ExecuteReader()
                Catch ex As SqliteException
                    Log("  as SQLite: " & sql) : Throw
                End Try
                Using rd
                    If rd.FieldCount > 0 Then
                        ReDim r.Names(rd.FieldCount - 1) : ReDim r.Decls(rd.FieldCount - 1)
                        For i = 0 To rd.FieldCount - 1
                            r.Names(i) = rd.GetName(i) : r.Decls(i) = rd.GetDataTypeName(i)
                        Next
                        While rd.Read()
                            Dim row(rd.FieldCount - 1) As Object
                            rd.GetValues(row) : r.Rows.Add(row)
                        End While
                    End If
                    rd.Close()
                    r.Changes = rd.RecordsAffected
                End Using
            End Using
            Dim k = Regex.Match(sql, "^\s*(\w+)").Groups(1).Value.ToUpper()
            r.Cmd = If(k = "INSERT", &HC3, If(k = "UPDATE", &HC5, If(k = "DELETE", &HC4, 0)))
            If r.Names Is Nothing AndAlso r.Cmd = 0 Then Return Nothing
            Return r
        End SyncLock
    End Function

    ' INSERT INTO t VALUES (...) leaves out t's IDENTITY column, as SQL Server does.
    Function IdentityInsert(c As SqliteConnection, sql As String) As String
        Dim m = Regex.Match(sql, "^\s*INSERT\s+(?:INTO\s+)?(\[?\w+\]?)\s+VALUES\b", RO)
        If Not m.Success Then Return sql
        Dim t = m.Groups(1).Value.Trim("["c, "]"c), cols As New List(Of String), auto = False
        Using cmd As New SqliteCommand("SELECT sql FROM sqlite_master WHERE name = @t", c)
            cmd.Parameters.AddWithValue("@t", t)
            auto = Regex.IsMatch(If(TryCast(cmd.ExecuteScalar(), String), ""), "AUTOINCREMENT", RegexOptions.IgnoreCase)
        End Using
        If Not auto Then Return sql
        Using cmd As New SqliteCommand("PRAGMA table_info([" & t & "])", c)
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    If CLng(rd.GetValue(5)) = 0 Then cols.Add("[" & rd.GetString(1) & "]")
                End While
            End Using
        End Using
        Return "INSERT INTO [" & t & "] (" & String.Join(", ", cols) & ") " & sql.Substring(m.Index + m.Length - 6)
    End Function

    Function ToDb(v As Object) As Object
        If TypeOf v Is DateTime Then Return FmtDate(CDate(v))
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Decimal OrElse TypeOf v Is Single Then Return CDbl(v)
        Return v
    End Function

    Function FmtDate(d As DateTime) As String
        Return d.ToString(If(d.TimeOfDay.Ticks = 0, "yyyyMMdd", "yyyyMMdd HH:mm:ss"), Inv)
    End Function

    ReadOnly DateForms As String() = {"yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.FFF", "yyyyMMdd HH:mm", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFF", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFF", "yyyy-MM-dd HH:mm"}
    Function ParseDate(v As Object) As Object
        If v Is Nothing OrElse IsDBNull(v) Then Return Nothing
        If TypeOf v Is DateTime Then Return v
        Dim d As DateTime
        ' Text that fits none of these forms gives NULL, instead of the conversion error that SQL
        ' Server raises for such text.
        If DateTime.TryParseExact(Convert.ToString(v, Inv).Trim(), DateForms, Inv, DateTimeStyles.None, d) AndAlso d.Year >= 1753 Then Return d
        Return Nothing
    End Function

    ' T-SQL -> SQLite for one statement. String literals are set aside first so no rule touches them.
    Function Rewrite(st As String, dateFirst As Integer) As String
        Dim lits As New List(Of String)
        Dim s = Regex.Replace(st, "'(?:[^']|'')*'", Function(m)
                                                        lits.Add(m.Value)
                                                        Return ChrW(1) & (lits.Count - 1) & ChrW(2)
                                                    End Function)
        s = Regex.Replace(s, "\bN(?=\x01)", "")
        s = Regex.Replace(s, "\{\s*fn\s+WEEK\s*\(([^{}]*)\)\s*\}", "WEEK($1, " & dateFirst & ")", RO)
        s = Regex.Replace(s, "\{\s*fn\s+(\w+\s*\([^{}]*\))\s*\}", "$1", RO)
        s = Regex.Replace(s, "(?<![\w.\]])(master\s*\.\s*)?(dbo|\[dbo\])\s*\.(?!\s*\.)|\bmaster\s*\.\s*\.", "", RO)
        s = Regex.Replace(s, "\bTOP\s*\(\s*100\s*\)\s*PERCENT\b|\bTOP\s+100\s+PERCENT\b", "", RO)
        s = Regex.Replace(s, "^(\s*DELETE\s+)(?!FROM\b)", "$1FROM ", RO)
        s = Regex.Replace(s, "(\x02\s*)\+|\+(\s*\x01)", "$1||$2")
        s = Regex.Replace(s, "INFORMATION_SCHEMA\s*\.\s*COLUMNS", "(SELECT 'db' TABLE_CATALOG, 'dbo' TABLE_SCHEMA, m.name TABLE_NAME, p.name COLUMN_NAME, p.cid + 1 ORDINAL_POSITION, p.dflt_value COLUMN_DEFAULT, CASE p.""notnull"" WHEN 0 THEN 'YES' ELSE 'NO' END IS_NULLABLE, lower(p.type) DATA_TYPE, NULL CHARACTER_MAXIMUM_LENGTH, NULL CHARACTER_OCTET_LENGTH, NULL NUMERIC_PRECISION, NULL NUMERIC_PRECISION_RADIX, NULL NUMERIC_SCALE, NULL DATETIME_PRECISION, NULL CHARACTER_SET_CATALOG, NULL CHARACTER_SET_SCHEMA, NULL CHARACTER_SET_NAME, NULL COLLATION_CATALOG FROM sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type = 'table' AND m.name NOT LIKE 'sqlite%')", RO)
        s = Regex.Replace(s, "INFORMATION_SCHEMA\s*\.\s*TABLES", "(SELECT 'db' TABLE_CATALOG, 'dbo' TABLE_SCHEMA, name TABLE_NAME, CASE type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END TABLE_TYPE FROM sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite%')", RO)
        s = CreateTable(s)
        s = Regex.Replace(s, "(\bMONTH\s*\([^()]*\)\s*(?:=|<>|!=|<=|>=|<|>)\s*)\x01(\d+)\x02", Function(m) m.Groups(1).Value & If(Regex.IsMatch(lits(CInt(m.Groups(2).Value)), "^'\d+'$"), lits(CInt(m.Groups(2).Value)).Trim("'"c), m.Value.Substring(m.Groups(1).Length)), RO)
        Return Regex.Replace(s, "\x01(\d+)\x02", Function(m)
                                                     Dim l = lits(CInt(m.Groups(1).Value))
                                                     Dim v = l.Substring(1, l.Length - 2)
                                                     If Regex.IsMatch(v, "^(\d{8} \d\d:\d\d(:\d\d(\.\d+)?)?|\d{4}-\d\d-\d\d([ T]\d\d:\d\d(:\d\d(\.\d+)?)?)?)$") Then
                                                         Dim d = ParseDate(v)
                                                         If d IsNot Nothing Then Return "'" & FmtDate(CDate(d)) & "'"
                                                     End If
                                                     Return l
                                                 End Function)
    End Function

    ' CREATE TABLE: SQL Server types -> names of our own (so Mono.Data.Sqlite hands values back as
    ' stored) with the affinity each needs; IDENTITY -> AUTOINCREMENT; text compares as SQL Server's CI_AS.
    Function CreateTable(s As String) As String
        Dim m = Regex.Match(s, "^(\s*CREATE\s+TABLE\s+[^(]+\()(.*)\)\s*$", RO)
        If Not m.Success Then Return s
        Dim defs As New List(Of String), depth = 0, start = 0, body = m.Groups(2).Value, ident = False
        For i = 0 To body.Length
            If i = body.Length OrElse (body(i) = ","c AndAlso depth = 0) Then
                defs.Add(body.Substring(start, i - start).Trim()) : start = i + 1
            ElseIf body(i) = "("c Then
                depth += 1
            ElseIf body(i) = ")"c Then
                depth -= 1
            End If
        Next
        For k = 0 To defs.Count - 1
            Dim c = Regex.Match(defs(k), "^(\[[^\]]+\]|""[^""]+""|\w+)\s+(\w+)\s*(\(\s*[\w\s,]*\))?(.*)$", RO)
            If Not c.Success OrElse Regex.IsMatch(c.Groups(1).Value, "^(CONSTRAINT|PRIMARY|UNIQUE|FOREIGN|CHECK|INDEX)$", RegexOptions.IgnoreCase) Then Continue For
            Dim rest = Regex.Replace(c.Groups(4).Value, "\b(COLLATE\s+\w+|(NON)?CLUSTERED|ROWGUIDCOL)\b", "", RO)
            rest = Regex.Replace(rest, "\bDEFAULT\s+(\w+\s*\(\s*\))", "DEFAULT ($1)", RO)
            Dim a = Regex.Replace(c.Groups(3).Value, "\s", "")
            Dim ty As String
            Select Case c.Groups(2).Value.ToLower()
                Case "int", "integer", "smallint", "tinyint" : ty = "XINT"
                Case "bigint" : ty = "XBIGINT"
                Case "bit" : ty = "XBIT"
                Case "decimal", "numeric" : ty = "XDECREAL" & If(a = "", "(18,0)", a)
                Case "money" : ty = "XDECREAL(19,4)"
                Case "smallmoney" : ty = "XDECREAL(10,4)"
                Case "float", "real", "double" : ty = "XFLOAT"
                Case "datetime", "smalldatetime", "date", "datetime2", "time", "datetimeoffset" : ty = "XDATETEXT"
                Case "char", "nchar", "varchar", "nvarchar" : ty = If(a = "" OrElse a.ToLower().Contains("max"), "XNTEXT", "XNVARCHAR" & a) & " COLLATE CI"
                Case "text", "ntext", "sysname", "xml" : ty = "XNTEXT COLLATE CI"
                Case "uniqueidentifier" : ty = "XNVARCHAR(36)"
                Case "binary", "varbinary", "image", "timestamp", "rowversion" : ty = "XBLOB"
                Case Else : ty = c.Groups(2).Value & c.Groups(3).Value
            End Select
            If Regex.IsMatch(rest, "\bAUTOINCREMENT\b", RO) Then ty = "INTEGER"
            If Regex.IsMatch(rest, "\bIDENTITY\b", RO) Then
                ty = "INTEGER PRIMARY KEY AUTOINCREMENT" : ident = True
                rest = Regex.Replace(rest, "\bIDENTITY\s*(\(\s*\d+\s*,\s*\d+\s*\))?|\bPRIMARY\s+KEY\b", "", RO)
            End If
            defs(k) = c.Groups(1).Value & " " & ty & " " & rest.Trim()
        Next
        If ident Then defs.RemoveAll(Function(x) Regex.IsMatch(x, "^(CONSTRAINT\s+\S+\s+)?PRIMARY\s+KEY", RO))
        For k = 0 To defs.Count - 1
            defs(k) = Regex.Replace(defs(k), "\b(NON)?CLUSTERED\b", "", RO)
        Next
        Return m.Groups(1).Value & String.Join(", ", defs) & ")"
    End Function

    ' TDS kind of a result column: I int, L bigint, F float, D decimal(38,scale), T datetime, B bit, S nvarchar, X varbinary(max).
    Function Kind(r As Result, i As Integer, ByRef scale As Integer) As Char
        Dim d = If(r.Decls(i), "").ToUpper()
        Dim sm = Regex.Match(d, "\(\s*\d+\s*,\s*(\d+)\s*\)")
        If d.Contains("DATE") OrElse d.Contains("TIME") Then Return "T"c
        If d.Contains("DEC") OrElse d.Contains("NUM") OrElse d.Contains("MONEY") Then
            scale = If(sm.Success, CInt(sm.Groups(1).Value), If(d.Contains("MONEY"), 4, 0))
            Return "D"c
        End If
        If d.Contains("FLOA") OrElse d.Contains("REAL") OrElse d.Contains("DOUB") Then Return "F"c
        If d.Contains("CHAR") OrElse d.Contains("TEXT") OrElse d.Contains("CLOB") Then Return "S"c
        If d.Contains("BLOB") OrElse r.Rows.Exists(Function(x) TypeOf x(i) Is Byte()) Then Return "X"c
        Dim nLong = 0, nDbl = 0, nStr = 0, nDate = 0, big = False
        scale = 2
        For Each row In r.Rows
            Dim v = row(i)
            If TypeOf v Is Long Then
                nLong += 1 : big = big OrElse CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue
            ElseIf TypeOf v Is Double Then
                nDbl += 1
                Dim dv = CDec(CDbl(v)) / 1.0000000000000000000000000000D
                scale = Math.Min(8, Math.Max(scale, (Decimal.GetBits(dv)(3) >> 16) And 255))
            ElseIf TypeOf v Is String Then
                nStr += 1
                If Regex.IsMatch(CStr(v), "^\d{8}( \d\d:\d\d:\d\d)?$") AndAlso ParseDate(v) IsNot Nothing Then nDate += 1
            End If
        Next
        If d.Contains("BIGINT") Then Return "L"c
        If d.Contains("BIT") Then Return "B"c
        If d.Contains("INT") Then Return If(big, "L"c, "I"c)
        If nStr > 0 Then Return If(nDate = nStr AndAlso nLong + nDbl = 0, "T"c, "S"c)
        If nDbl > 0 Then Return "D"c
        If nLong > 0 Then Return If(big, "L"c, "I"c)
        Return If(Regex.IsMatch(r.Names(i), "^(SUM|AVG)\(", RegexOptions.IgnoreCase), "D"c, "S"c)
    End Function

    ' A stored value in the form its column's kind sends; Nothing for NULL or what does not convert.
    Function Conv(v As Object, k As Char, scale As Integer) As Object
        If v Is Nothing OrElse IsDBNull(v) Then Return Nothing
        Dim dbl As Double
        Dim isNum = TypeOf v Is Long OrElse TypeOf v Is Double OrElse Double.TryParse(Convert.ToString(v, Inv), NumberStyles.Float, Inv, dbl)
        If isNum AndAlso Not TypeOf v Is String Then dbl = Convert.ToDouble(v)
        Select Case k
            Case "I"c, "L"c : Return If(TypeOf v Is Long, v, If(isNum, CObj(CLng(Math.Round(dbl))), Nothing))
            Case "F"c : Return If(isNum, CObj(dbl), Nothing)
            Case "B"c : Return If(isNum, CObj(dbl <> 0), Nothing)
            Case "D"c
                If Not isNum Then Return Nothing
                Dim dc = If(TypeOf v Is String, Decimal.Parse(CStr(v), NumberStyles.Float, Inv), If(TypeOf v Is Long, CDec(CLng(v)), CDec(dbl)))
                Return Math.Round(dc, scale, MidpointRounding.AwayFromZero)
            Case "T"c : Return ParseDate(v)
            Case "X"c : Return If(TypeOf v Is Byte(), v, Encoding.UTF8.GetBytes(Convert.ToString(v, Inv)))
            Case Else
                If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
                If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
                Return Convert.ToString(v, Inv)
        End Select
    End Function
End Module

' Functions SQL Server has and SQLite lacks, and the CI_AS-like collation.
<SqliteFunction(Name:="MONTH", Arguments:=1, FuncType:=FunctionType.Scalar)>
Class FMonth
    Inherits SqliteFunction
    Public Overrides Function Invoke(a As Object()) As Object
        Dim d = Engine.ParseDate(a(0))
        ' A value that is not a recognisable date gives NULL, whereas SQL Server's MONTH raises a
        ' conversion error.
        Return If(d Is Nothing, DBNull.Value, CObj(CDate(d).Month))
    End Function
End Class
' WEEK(date, datefirst): SQL Server's week of the year, week 1 holding January 1.
<SqliteFunction(Name:="WEEK", Arguments:=2, FuncType:=FunctionType.Scalar)>
Class FWeek
    Inherits SqliteFunction
    Public Overrides Function Invoke(a As Object()) As Object
        Dim o = Engine.ParseDate(a(0))
        If o Is Nothing Then Return DBNull.Value
        Dim d = CDate(o), j1 As New DateTime(d.Year, 1, 1)
        Dim wd = ((CInt(j1.DayOfWeek) + 6) Mod 7 + 1 - CInt(a(1)) + 7) Mod 7
        Return (d.DayOfYear - 1 + wd) \ 7 + 1
    End Function
End Class
<SqliteFunction(Name:="GETDATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
Class FGetDate
    Inherits SqliteFunction
    Public Overrides Function Invoke(a As Object()) As Object
        ' The time comes back as text with whole seconds, or as the date alone at exact midnight.
        ' SQL Server's GETDATE returns a datetime with milliseconds.
        Return Engine.FmtDate(DateTime.Now)
    End Function
End Class
<SqliteFunction(Name:="CI", FuncType:=FunctionType.Collation)>
Class CollCI
    Inherits SqliteFunction
    Public Overrides Function Compare(x As String, y As String) As Integer
        ' Trailing spaces are ignored, as in SQL Server. Because the comparison is ordinal,
        ' accented letters sort after z rather than beside their base letters as in a
        ' Latin1_General collation.
        Return String.Compare(x.TrimEnd(" "c), y.TrimEnd(" "c), StringComparison.OrdinalIgnoreCase)
    End Function
End Class
