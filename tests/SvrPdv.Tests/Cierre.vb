Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Reflection.Emit

''' <summary>
''' The daily close, manual (menu) and automatic (Timer2). A close ends the program with End
''' once it has started CiePdv, so each one runs in a child process whose Main calls Hijo: the window
''' behind the licence and the job's own entry. The test then reads what the close left behind.
''' </summary>
Public Class Cierre
    ''' <summary>
    ''' Today's stamp as yyyyMMdd; the backup, copy and archive names the close is expected to write
    ''' are built from it.
    ''' </summary>
    Private Shared ReadOnly Dia As String = Format(Today, "yyyyMMdd")
    Private Shared ReadOnly Pf As String = Environment.GetEnvironmentVariable("programfiles")
    ''' <summary>
    ''' Dia_de_venta points PdvPrm_SvrBak at Raiz/Espejo, so the mirror copies are looked for below
    ''' it, in BakPdv/&lt;year&gt;.
    ''' </summary>
    Private Shared ReadOnly Zip As String = Raiz & "/SierraBDBak/Pdv/" & Today.Year & "/BK" & Dia & ".zip"
    Private Shared ReadOnly ZipCs As String = Raiz & "/Cs/" & Today.Year & "/BK" & Dia & ".zip"
    Private Shared ReadOnly Espejo As String = Raiz & "/Espejo/BakPdv/" & Today.Year & "/"
    ''' <summary>
    ''' Collects the child's standard output and error for assertion messages; Correr clears it
    ''' before each run, and writes are locked because the data handlers fire on other threads.
    ''' </summary>
    Private Shared Salida As New Text.StringBuilder

    ''' <summary>The child's work: a(0) "manual" (menu, login, Yes) or "auto" (Timer2 at the close time); a(1) "sinCie": CiePdv cannot be started.</summary>
    Public Shared Sub Hijo(ByVal a As String())
        ' Menu sets the connections and licence key and reads the parameters, so the window starts
        ' in the state the start leaves once the licence has passed.
        Dim f As frmSvr_MenuPrincipal = Menu()
        ' Any second argument, not only "sinCie", sends strPF to a folder under program files
        ' where the close cannot start CiePdv.
        Asignar(f, "strPF", If(a.Length > 1, Pf & "/sinCie", Pf))
        Asignar(f, "intSleep", 200) ' the close's pauses for the server, shortened
        modClaveUsuarioAcceso = "9999" : modNombreUsuarioAcceso = "Servidor POS" : modNombreEmpresa = "Fonda Prueba"
        Llamar(f, "Verifica_CarpetasPdv")
        ' Joins the parameters' close date with strHora, so datFecCie holds the close moment; for
        ' example, a close date of today and a time of 23:00 give today at 23:00.
        Asignar(f, "datFecCie", CDate(CDate(Campo(f, "datFecCie")).ToShortDateString & " " & CStr(Campo(f, "strHora"))))
        ' A message loop with no form keeps the process alive so Timer2 can tick; only the program
        ' ending the process stops it.
        If a(0) = "auto" Then
            f.Timer2.Enabled = True
            Windows.Forms.Application.Run()
        Else
            ' The login is answered with user CIE and password cie1, which Dia_de_venta creates,
            ' and any Yes/No box is answered Yes.
            Responder("CIE", "cie1")
            Llamar(f, "CierreManualToolStripMenuItem_Click", f, EventArgs.Empty)
        End If
        ' Control only gets here if the close returned without ending the program; the windows it
        ' showed are printed into Salida, and exit code 3 tells this case apart from 0.
        Console.WriteLine("VOLVIO " & String.Join(" | ", Vistos))
        Environment.Exit(3)
    End Sub

    ''' <summary>Runs Hijo in a child process (exit 0: the program ended itself); kills the CiePdv it started.</summary>
    Private Shared Function Correr(ByVal caso As String, Optional ByVal antesDe As Date = Nothing) As Integer
        Dim dir As String = Path.GetDirectoryName(GetType(Cierre).Assembly.Location)
        ' A small CierreHijo.exe is saved beside the test assembly, and its Main passes its
        ' arguments to Hijo. Running it as a separate process lets the program's End finish that
        ' process instead of the test runner.
        Dim ab = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("CierreHijo"), AssemblyBuilderAccess.Save, dir)
        Dim tb = ab.DefineDynamicModule("CierreHijo", "CierreHijo.exe").DefineType("Programa")
        Dim m = tb.DefineMethod("Main", MethodAttributes.Static Or MethodAttributes.Public, Nothing, {GetType(String())})
        Dim il = m.GetILGenerator()
        il.Emit(OpCodes.Ldarg_0) : il.Emit(OpCodes.Call, GetType(Cierre).GetMethod("Hijo")) : il.Emit(OpCodes.Ret)
        tb.CreateType() : ab.SetEntryPoint(m) : ab.Save("CierreHijo.exe")
        ' Records the CiePdv processes already running, so that only the ones started by this
        ' close are killed afterwards.
        Dim cies As List(Of Integer) = Process.GetProcessesByName("CiePdv").Select(Function(x) x.Id).ToList()
        Salida.Clear()
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", """" & dir & "/CierreHijo.exe"" " & caso) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = CurDir()})
        Dim leer As DataReceivedEventHandler = Sub(s, e)
                                                   SyncLock Salida
                                                       Salida.AppendLine(e.Data)
                                                   End SyncLock
                                               End Sub
        AddHandler p.OutputDataReceived, leer
        AddHandler p.ErrorDataReceived, leer
        p.BeginOutputReadLine() : p.BeginErrorReadLine()
        ' With antesDe set, the child must still be running until one second before that moment;
        ' Math.Max keeps the wait from going negative. For example, a close time 10 s away gives a
        ' wait of about 9 s, and exiting within it fails with "cerró antes de la hora".
        If antesDe <> Nothing Then Assert.False(p.WaitForExit(Math.Max(0, CInt((antesDe - Now).TotalMilliseconds) - 1000)), "cerró antes de la hora")
        ' The child gets at most 180 s, and is killed after that.
        If Not p.WaitForExit(180000) Then p.Kill()
        ' Polls up to 20 times, 250 ms apart (about 5 s), for a CiePdv the close started. It stops
        ' early once one has been killed, or when the child exited with a code other than 0 (3
        ' means no CiePdv was started).
        For i As Integer = 1 To 20
            Dim nuevos = Process.GetProcessesByName("CiePdv").Where(Function(x) Not cies.Contains(x.Id)).ToList()
            nuevos.ForEach(Sub(x) x.Kill())
            If nuevos.Count > 0 OrElse p.ExitCode <> 0 Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Return p.ExitCode
    End Function

    Private Shared Function Ejecuciones() As String
        ' Ejecuciones.log lives beside the first CiePdv.exe found under program files; a missing
        ' CiePdv.exe makes the (0) index throw. Callers take its length before a run and read
        ' Substring(antes) to see only the new lines.
        Dim f As String = Path.Combine(Path.GetDirectoryName(Directory.GetFiles(Pf, "CiePdv.exe", SearchOption.AllDirectories)(0)), "Ejecuciones.log")
        Return If(File.Exists(f), File.ReadAllText(f), "")
    End Function

    Private Shared Function Cuenta(ByVal bd As String, ByVal tabla As String) As Long
        ' The table name goes straight into the SQL text; it is only called with fixed names.
        Return CLng(Escalar(bd, "SELECT COUNT(*) FROM " & tabla))
    End Function

    ''' <summary>
    ''' A day on BDPdv: terminals 01 and 02, waiters 00001 and 00002, a manager 00009 who gets the mails,
    ''' three paid accounts (with lines and payments) unless sinVentas, one more left open if abierta.
    ''' </summary>
    Private Shared Sub Dia_de_venta(ByVal vector As String, ByVal fecVta As Date, Optional ByVal sinVentas As Boolean = False, Optional ByVal abierta As Boolean = False, Optional ByVal horCie As String = "23:00")
        Ejecutar("BDPdv", "UPDATE PdvPrm SET PdvPrm_VecPdv = @v, PdvPrm_FecVta = @f, PdvPrm_FecCie = @c, PdvPrm_HorCie = @h, PdvPrm_SvrSmtp = '127.0.0.1', PdvPrm_PtoSmtp = '1', PdvPrm_SegSmtp = '1', PdvPrm_SvrBak = @b",
                 "@b", Raiz & "/Espejo", "@v", vector, "@f", Format(fecVta, "yyyyMMdd"), "@c", Dia, "@h", horCie)
        ' Clears accounts, lines, payments, terminals and employees, so each case begins from the
        ' same day whatever the last test left.
        For Each t As String In {"PdvCta", "PdvCdx", "PdvPag", "PdvPos", "PdvEmp"}
            Ejecutar("BDPdv", "DELETE FROM " & t)
        Next
        Ejecutar("BDPdv", "INSERT INTO PdvPos (PdvPos_Cve, PdvPos_Des, PdvPos_Sta, PdvPos_Vec, PdvPos_Ip) VALUES ('01', 'Barra', '1', @v, '127.0.0.1'), ('02', 'Salon', '1', @v, '127.0.0.1')", "@v", StrDup(200, "0"))
        Ejecutar("BDPdv", "INSERT INTO PdvEmp (PdvEmp_Cve, PdvEmp_NomL, PdvEmp_NomC, PdvEmp_Aut, PdvEmp_Sta, PdvEmp_Turno, PdvEmp_Vec, PdvEmp_Email) VALUES " &
                 "('00001', 'Ana Mesera', 'ANA', '1', '1', '1', @c, ''), ('00002', 'Luis Mesero', 'LUIS', '1', '1', '1', @c, ''), ('00009', 'Gerente', 'GER', '7', '0', '0', @u, 'gerente@localhost')",
                 "@c", StrDup(200, "0"), "@u", StrDup(200, "1"))
        Dim n As Integer = 0
        ' Each entry reads "account terminal waiter status", where 1 is paid and 0 is open. With n
        ' = 1 to 3, the paid accounts total 116, 232 and 348, which is 696, the sum checked in the
        ' attached copy.
        Dim ctas As String = If(sinVentas, "", "101 01 00001 1;102 02 00002 1;103 01 00002 1;") & If(abierta, "104 02 00001 0", "")
        For Each c As String() In ctas.Split({";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) x.Split(" "c))
            n += 1
            Ejecutar("BDPdv", "INSERT INTO PdvCta (PdvCta_Hor, PdvCta_Fec, PdvCta_Pos, PdvCta_Cta, PdvCta_Per, PdvCta_Abr, PdvCta_Caj, PdvCta_Sub, PdvCta_Iva, PdvCta_91, PdvCta_StaAbi, PdvCta_FolTxt, PdvCta_Fwd, PdvCta_Tip) " &
                     "VALUES ('14:0' || @n, @f, @p, @c, 2, @m, '00009', 100 * @n, 16 * @n, 116 * @n, @s, @c, '0', 1)", "@n", n, "@f", Format(fecVta, "yyyyMMdd"), "@p", c(1), "@c", c(0), "@m", c(2), "@s", c(3))
            ' Two lines per account, so three paid accounts give the 6 lines the copy must hold.
            Ejecutar("BDPdv", "INSERT INTO PdvCdx (PdvCdx_Cta, PdvCdx_Pos, PdvCdx_Hor, PdvCdx_Plu, PdvCdx_NomC, PdvCdx_Can, PdvCdx_Uni, PdvCdx_Sub, PdvCdx_StaAbi, PdvCdx_Abr) " &
                     "VALUES (@c, @p, '14:00', '00010', 'TACOS', 2, 50 * @n, 100 * @n, @s, @m), (@c, @p, '14:05', '00020', 'AGUA', 1, 0, 0, @s, @m)", "@c", c(0), "@p", c(1), "@n", n, "@s", c(3), "@m", c(2))
            ' Only paid accounts get a payment, so the open account 104 adds none and the count
            ' stays 3.
            If c(3) = "1" Then Ejecutar("BDPdv", "INSERT INTO PdvPag (PdvPag_Cta, PdvPag_Pos, PdvPag_Hor, PdvPag_Plu, PdvPag_Imp, PdvPag_Abr) VALUES (@c, @p, '15:00', '91', 116 * @n, @m)", "@c", c(0), "@p", c(1), "@n", n, "@m", c(2))
        Next
        ' The CIE rows are deleted before being inserted again, so repeated runs do not add
        ' duplicates.
        Ejecutar("BDSeg", "DELETE FROM SegUsuarios WHERE SegUsuarios_Clave = 'CIE'")
        Ejecutar("BDSeg", "DELETE FROM SegOpciones WHERE SegOpciones_ClaveUsuarioSistema = 'CIE45'")
        Ejecutar("BDSeg", "INSERT INTO SegUsuarios VALUES ('CIE', 'Cajero Cierre', @p)", "@p", New EncDecMD5().EncryptPassword("cie1"))
        Ejecutar("BDSeg", "INSERT INTO SegOpciones VALUES ('CIE45', 'Cajero Cierre', @v)", "@v", StrDup(100, "1"))
        ' Removes the outputs whose existence and contents the tests check, so each result comes
        ' from this run alone.
        For Each z As String In {Zip, ZipCs, Espejo & "BK" & Dia & ".zip", Espejo & "Notas_" & Today.Year & ".zip", Raiz & "/SierraDocs/Pdv/Bitacora_Cierre.log", Raiz & "/SierraDocs/Pdv/Bitacora_SvrPdv.log"}
            File.Delete(z)
        Next
    End Sub

    Private Shared Function Vector(ByVal ParamArray unos() As Integer) As String
        ' Builds 250 '0' characters and sets the 1-based positions given to '1'; for example,
        ' Vector(5) puts '1' at index 4, and a position above 250 throws.
        Dim v As Char() = StrDup(250, "0").ToCharArray()
        For Each i As Integer In unos : v(i - 1) = "1"c : Next
        Return New String(v)
    End Function

    <Fact>
    Public Sub El_cierre_manual_guarda_el_dia_purga_BDPdv_respalda_y_reinicia_aunque_falle_el_correo()
        Dia_de_venta(Vector(), Today)
        Dim antes As Integer = Ejecuciones().Length
        ' Exit 0 means the program ended itself after starting CiePdv; the child's output is shown
        ' if it did not.
        Assert.True(0 = Correr("manual"), Salida.ToString())

        ' After a full close, BDPdv holds no accounts, lines or payments, and the sale date has
        ' moved on one day.
        Assert.Equal({0L, 0L, 0L}, {Cuenta("BDPdv", "PdvCta"), Cuenta("BDPdv", "PdvCdx"), Cuenta("BDPdv", "PdvPag")})
        Assert.Equal(Today.AddDays(1), CDate(Escalar("BDPdv", "SELECT PdvPrm_FecVta FROM PdvPrm")))
        Assert.Equal(0L, CLng(Escalar("BDPdv", "SELECT COUNT(*) FROM PdvPos WHERE PdvPos_Ip IS NOT NULL OR PdvPos_Sta <> '0'")))
        Dim log As String = Bitacora("Bitacora_Cierre.log")
        Assert.StartsWith("1", log)
        Assert.Contains("|" & Format(Today, "dd-MMM-yyyy").ToUpper, log)
        Assert.Contains("TERMINA CIERRE MANUAL", Bitacora("Bitacora_SvrPdv.log"))
        ' CiePdv must have been started with the licence key and the server as its arguments.
        Assert.Contains(vbTab & "CiePdv" & vbTab & "000001 " & Servidor, Ejecuciones().Substring(antes))
        Assert.True(File.Exists(Raiz & "/SierraBD/Pdv/Bak/BDPdv" & Dia & "_Data.MDF"))
        Assert.True(File.Exists(Espejo & "BK" & Dia & ".zip") AndAlso File.Exists(Espejo & "Notas_" & Today.Year & ".zip"))
        Using z As ZipArchive = ZipFile.OpenRead(ZipCs)
            Assert.Equal({"BDPdv" & Dia & "_Data.MDF", "BDPdv" & Dia & "_Log.LDF"}, z.Entries.Select(Function(e) e.Name).OrderBy(Function(x) x))
        End Using

        ' The day's copy BDPdv<yyyyMMdd>, as the zip keeps it, attached again to read it back.
        Dim copia As String = Raiz & "/SierraBD/Pdv/Cierre7_Data.MDF"
        ' The day's data file is taken from the backup zip and attached as Cierre7. That proves
        ' the purged rows were saved: 3 accounts, 6 lines, 3 payments, two waiters, two terminals
        ' and a total of 696.
        Using z As ZipArchive = ZipFile.OpenRead(Zip)
            z.Entries.First(Function(e) e.FullName.EndsWith("BDPdv" & Dia & "_Data.MDF")).ExtractToFile(copia, True)
        End Using
        ' A Cierre7 left attached by an earlier failed run is detached first; an error there is
        ' ignored.
        Try : Ejecutar("master", "EXEC sp_detach_db 'Cierre7'") : Catch : End Try
        Ejecutar("master", "EXEC sp_attach_db 'Cierre7', '" & copia & "'")
        Try
            Assert.Equal({3L, 6L, 3L}, {Cuenta("Cierre7", "PdvCta"), Cuenta("Cierre7", "PdvCdx"), Cuenta("Cierre7", "PdvPag")})
            Assert.Equal(2L, CLng(Escalar("Cierre7", "SELECT COUNT(DISTINCT PdvCta_Abr) FROM PdvCta")))
            Assert.Equal(2L, CLng(Escalar("Cierre7", "SELECT COUNT(DISTINCT PdvCdx_Pos) FROM PdvCdx")))
            Assert.Equal(696D, CDec(Escalar("Cierre7", "SELECT SUM(PdvPag_Imp) FROM PdvPag")))
        Finally
            ' Detaching in Finally releases the file, so the next run can overwrite it even when
            ' an assertion fails.
            Ejecutar("master", "EXEC sp_detach_db 'Cierre7'")
        End Try

        ' A notes archive that can't be built is not copied over the last good one.
        Dim notas As String = Raiz & "/SierraDocs/Pdv/Pdf/Notas/" & Today.Year
        Directory.CreateDirectory(notas)
        File.Delete(notas & "/roto.pdf")
        ' A symbolic link to a target that does not exist makes building the notes archive fail.
        Process.Start("ln", "-s nada """ & notas & "/roto.pdf""").WaitForExit()
        File.WriteAllText(Espejo & "Notas_" & Today.Year & ".zip", "previo")
        ' The current directory is saved and restored in Finally, because Correr starts children
        ' in CurDir().
        Dim f As frmSvr_MenuPrincipal = Menu(), dir As String = CurDir()
        ' modAno is set to the same year that names the notes folder and archive here.
        modAno = Today.Year.ToString
        Try
            Llamar(f, "Respaldar_Notas")
        Finally
            File.Delete(notas & "/roto.pdf")
            ChDir(dir)
        End Try
        Assert.Equal("previo", File.ReadAllText(Espejo & "Notas_" & Today.Year & ".zip"))
    End Sub

    <Fact>
    Public Sub El_cierre_se_detiene_si_ya_se_hizo_si_la_fecha_es_futura_sin_ventas_o_con_cuentas_abiertas()
        ' caso: vector, sale date, no sales, an open account, message logged, exit code (0: restarted)
        For Each caso As Object() In {New Object() {Vector(), Today, False, False, "YA HIZO EL CIERRE DEL", 0},
                                      New Object() {Vector(), Today.AddDays(1), False, False, "ES MAYOR AL DIA DE HOY", 0},
                                      New Object() {Vector(), Today, True, False, "NO TIENE VENTAS REGISTRADAS", 0},
                                      New Object() {Vector(30), Today, False, True, "CUENTAS ABIERTAS  -  NO AUTORIZADO", 3}}
            Dia_de_venta(CStr(caso(0)), CDate(caso(1)), CBool(caso(2)), CBool(caso(3)))
            If caso(4).ToString().StartsWith("YA") Then Directory.CreateDirectory(Path.GetDirectoryName(Zip)) : File.WriteAllText(Zip, "")
            Dim cuentas As Long = Cuenta("BDPdv", "PdvCta")
            Dim antes As Integer = Ejecuciones().Length
            ' The three stops that write a reason still end the program through CiePdv (exit 0);
            ' the case with Vector(30) and an open account returns without ending it (exit 3).
            Assert.True(CInt(caso(5)) = Correr("manual"), caso(4) & Salida.ToString())
            Assert.Contains(CStr(caso(4)), Bitacora("Bitacora_SvrPdv.log"))
            Assert.Equal(cuentas, Cuenta("BDPdv", "PdvCta"))
            Assert.Equal(CDate(caso(1)), CDate(Escalar("BDPdv", "SELECT PdvPrm_FecVta FROM PdvPrm")))
            Assert.Equal(CInt(caso(5)) = 0, Ejecuciones().Substring(antes).Contains(vbTab & "CiePdv" & vbTab))
            ' Cases that exit 0 write a close log starting with "0"; in the exit-3 case the log
            ' deleted by Dia_de_venta is not written again.
            Assert.Equal(If(CInt(caso(5)) = 0, "0", ""), Left(Bitacora("Bitacora_Cierre.log"), 1))
            Assert.Equal(caso(4).ToString().StartsWith("YA"), File.Exists(Zip))
        Next
        ' when CiePdv cannot be started the program does not end, and the close still stops
        For Each fecha As Date In {Today, Today.AddDays(1)}
            Dia_de_venta(Vector(), fecha)
            ' The backup folder already exists here, because the first case of the loop above
            ' created it.
            If fecha = Today Then File.WriteAllText(Zip, "")
            ' When CiePdv cannot start, the program does not end, whether the close was already
            ' done or the date is in the future, and no data is touched.
            Assert.True(3 = Correr("manual sinCie"), Salida.ToString())
            Assert.Equal(3L, Cuenta("BDPdv", "PdvCta"))
            Assert.Equal(fecha, CDate(Escalar("BDPdv", "SELECT PdvPrm_FecVta FROM PdvPrm")))
        Next
    End Sub

    <Fact>
    Public Sub Sin_la_copia_del_dia_el_cierre_se_interrumpe_sin_purgar_BDPdv()
        Dia_de_venta(Vector(), Today)
        ' A directory placed where the close writes its copy of the day makes that copy fail.
        Dim estorbo As String = Raiz & "/SierraDocs/Pdv/Pdf/BdPdv/BDPdv" & Dia & "_Data.MDF"
        File.Delete(estorbo) : Directory.CreateDirectory(estorbo)
        Try
            Assert.True(0 = Correr("manual"), Salida.ToString())
        Finally
            ' The directory is removed in Finally, so later closes can write their copy there.
            Directory.Delete(estorbo, True)
        End Try
        Assert.Contains("CIERRE INTERRUMPIDO - 2", Bitacora("Bitacora_SvrPdv.log"))
        ' The close log starts with 0 and carries stop code 2.
        Assert.Matches("^0.*  2\|", Bitacora("Bitacora_Cierre.log"))
        Assert.Equal({3L, 6L, 3L}, {Cuenta("BDPdv", "PdvCta"), Cuenta("BDPdv", "PdvCdx"), Cuenta("BDPdv", "PdvPag")})
    End Sub

    <Fact>
    Public Sub El_cierre_automatico_empieza_solo_a_la_hora_de_cierre()
        ' The close time is 10 s ahead, written as HH:mm:ss into PdvPrm_HorCie; unlike the manual
        ' case, this day has no sales and the close is still expected to complete.
        Dim hora As Date = Now.AddSeconds(10)
        Dia_de_venta(Vector(5), Today, sinVentas:=True, horCie:=Format(hora, "HH:mm:ss"))
        Dim antes As Integer = Ejecuciones().Length
        ' Passing hora makes Correr fail if the child exits more than about a second before the
        ' close time.
        Assert.True(0 = Correr("auto", hora), Salida.ToString())
        Dim log As String = Bitacora("Bitacora_SvrPdv.log")
        Assert.Contains("INICIA CIERRE AUTOMATICO", log)
        Assert.Contains("TERMINA CIERRE AUTOMATICO", log)
        Assert.StartsWith("1", Bitacora("Bitacora_Cierre.log"))
        ' The automatic close moves both the sale date and the close date on to tomorrow.
        Assert.Equal(Today.AddDays(1), CDate(Escalar("BDPdv", "SELECT PdvPrm_FecVta FROM PdvPrm")))
        Assert.Equal(Today.AddDays(1), CDate(Escalar("BDPdv", "SELECT PdvPrm_FecCie FROM PdvPrm")))
        Assert.Contains(vbTab & "CiePdv" & vbTab & "000001 " & Servidor, Ejecuciones().Substring(antes))
    End Sub
End Class
