' Tests of the point-of-sale server's terminal handling, driven through its main window
' frmSvr_MenuPrincipal and the PdvPos table. Cajas seeds the terminal rows, Caja plays a terminal
' listening on its own port, Registrar plays a terminal registering, and Sta reads a row back as
' "status|ip". Arrancar and Parar start and stop the form's listener and poll threads around a
' test. Esperar polls a condition while pumping window messages, so assertions on state the
' threads write wait for it instead of racing it. The tests set the shared mPosAut before
' registering, and the expected answers change with it.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms

''' <summary>Terminals register on port 9000, are polled on 9000+N and show on the main window.</summary>
Public Class Terminales
    ''' <summary>
    ''' One shared instance encrypts what the simulated terminals send and decrypts what they
    ''' receive; every Caja listener thread uses it too.
    ''' </summary>
    Private Shared ReadOnly Cif As New EncDecMD5

    ''' <summary>The form behind its licence check, its two threads started as Load starts them.</summary>
    Private Shared Function Arrancar(ByVal posAut As String) As frmSvr_MenuPrincipal
        Dim f As frmSvr_MenuPrincipal = Menu()
        ' Reading Handle forces the window handle to exist before either thread starts.
        Dim h As IntPtr = f.Handle
        mPosAut = posAut
        ' Cleared before the threads start, since both run against the form's private fields.
        Asignar(f, "bolCierreThread", False)
        For Each n As String In {"thrListen", "trhActualizarCnxPos"}
            Dim t As Thread = Campo(f, n)
            t.IsBackground = True
            t.Start()
        Next
        Return f
    End Function

    ''' <summary>Ends both threads (the listener never ends by itself) and frees port 9000.</summary>
    Private Shared Sub Parar(ByVal f As frmSvr_MenuPrincipal)
        Asignar(f, "bolRunning", False)
        ' Aborted while it waits in Accept: once the socket is stopped it spins on the failed
        ' Accept, and Mono can crash aborting a thread that is throwing.
        Dim t As Thread = Campo(f, "thrListen")
        t.Abort()
        ' The wait is bounded at 5 seconds so a thread that ignores the abort cannot hang the test
        ' run.
        t.Join(5000)
        Dim s As TcpListener = Campo(f, "ServerSocket")
        If s IsNot Nothing Then s.Stop()
        ' Waits up to 20 seconds, pumping messages, for the poll thread to leave; a False result
        ' is ignored and the form is disposed anyway.
        Esperar(Function() Not CType(Campo(f, "trhActualizarCnxPos"), Thread).IsAlive, 20)
        f.Dispose()
    End Sub

    ''' <summary>Waits (pumping the window's messages) until the condition holds.</summary>
    Private Shared Function Esperar(ByVal cond As Func(Of Boolean), ByVal segundos As Integer) As Boolean
        ' The condition is checked before the deadline, so a condition already true returns True
        ' at once. With 10 seconds, that is at most about 200 checks 50 ms apart.
        Dim fin As Date = Now.AddSeconds(segundos)
        Do Until cond()
            If Now > fin Then Return False
            Application.DoEvents()
            Thread.Sleep(50)
        Loop
        Return True
    End Function

    ''' <summary>A terminal registering: sends its encrypted number to port 9000, returns the status.</summary>
    Private Shared Function Registrar(ByVal num As String) As String
        ' Only SocketException, such as a refused connect while the server is not yet listening,
        ' is retried: 100 tries 100 ms apart, about 10 seconds. Any other failure propagates.
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", 9000)
                    Dim b() As Byte = Encoding.ASCII.GetBytes(Cif.EncryptPassword(num))
                    c.GetStream().Write(b, 0, b.Length)
                    ' ReadToEnd blocks until the server closes the connection, so the whole status
                    ' string is read.
                    Return Cif.DecryptPassword(New IO.StreamReader(c.GetStream()).ReadToEnd())
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Return "sin servidor"
    End Function

    ''' <summary>A terminal's own listener on 9000+N, answering the server's poll with its number.</summary>
    Private Class Caja
        ''' <summary>
        ''' Count of answered polls, bumped on the listener thread after each reply and read by the
        ''' test thread.
        ''' </summary>
        Public Pedidos As Integer
        Private ReadOnly l As TcpListener, num As String
        Sub New(ByVal num As String)
            Me.num = num
            ' The port is 9000 plus the number, so "01" listens on 9001.
            l = New TcpListener(IPAddress.Loopback, 9000 + CInt(num))
            l.Start()
            Dim t As New Thread(AddressOf Atender) With {.IsBackground = True}
            t.Start()
        End Sub
        Private Sub Atender()
            Try
                Do
                    Using c As TcpClient = l.AcceptTcpClient()
                        ' A single Read of at most 1024 bytes is taken as the whole request.
                        Dim r(1023) As Byte, n As Integer = c.GetStream().Read(r, 0, r.Length)
                        ' Replies with its own number only when the decrypted request matches it,
                        ' otherwise "XX", both encrypted.
                        Dim b() As Byte = Encoding.ASCII.GetBytes(Cif.EncryptPassword(If(Cif.DecryptPassword(Encoding.ASCII.GetString(r, 0, n)) = num, num, "XX")))
                        c.GetStream().Write(b, 0, b.Length)
                    End Using
                    ' Counted only after the reply is written and the connection closed.
                    Interlocked.Increment(Pedidos)
                Loop
            Catch ex As Exception
            End Try
        End Sub
        Sub Parar()
            ' Stopping the listener makes AcceptTcpClient throw, which ends the Atender loop
            ' through its catch.
            l.Stop()
        End Sub
    End Class

    ''' <summary>
    ''' Replaces every PdvPos row with one per "number|status|ip" string. "01|0|" splits into "01",
    ''' "0" and "", and the empty ip is stored as NULL. PdvPos_Vec gets 200 zeros.
    ''' </summary>
    Private Shared Sub Cajas(ByVal ParamArray filas() As String)
        Ejecutar("BDPdv", "DELETE FROM PdvPos")
        For Each fila As String In filas
            Dim c() As String = fila.Split("|"c)
            Ejecutar("BDPdv", "INSERT INTO PdvPos (PdvPos_Cve, PdvPos_Des, PdvPos_Sta, PdvPos_Ip, PdvPos_Vec) VALUES (@c, @d, @s, @i, @v)",
                     "@c", c(0), "@d", "Caja " & c(0), "@s", c(1), "@i", If(c(2) = "", CObj(DBNull.Value), c(2)), "@v", StrDup(200, "0"))
        Next
    End Sub

    Private Shared Function Sta(ByVal num As String) As String
        ' A NULL ip reads back as "", so an unregistered row with no ip gives "0|".
        Return CStr(Escalar("BDPdv", "SELECT PdvPos_Sta || '|' || IFNULL(PdvPos_Ip, '') FROM PdvPos WHERE PdvPos_Cve = @c", "@c", num))
    End Function

    <Fact>
    Public Sub Registro_de_terminales()
        Cajas("01|0|", "02|0|")
        Dim caja As New Caja("01")
        Dim f As frmSvr_MenuPrincipal = Arrancar("2")
        Try
            ' the first poll round, run as the thread starts, writes every row (Ip NULL -> "")
            Assert.True(Esperar(Function() CInt(Escalar("BDPdv", "SELECT COUNT(*) FROM PdvPos WHERE PdvPos_Ip IS NULL")) = 0, 10))
            ' A number with no row is answered "01".
            Assert.Equal("01", Registrar("77"))
            ' A first registration of a known number gets "00" and marks the row active with the
            ' caller's loopback ip.
            Assert.Equal("00", Registrar("01"))
            Assert.Equal("1|127.0.0.1", Sta("01"))
            Assert.True(Esperar(Function() f.lblTotPos.Text = "1", 10))
            Assert.Equal("01", CType(f.grdPos.DataSource, DataView)(0)("aCve"))
            ' Registering an already active number again gets "02".
            Assert.Equal("02", Registrar("01"))
            ' With the limit lowered to one and terminal 01 active, terminal 02 is refused with
            ' "03" and its row stays inactive.
            mPosAut = "1"
            Assert.Equal("03", Registrar("02"))
            Assert.Equal("0|", Sta("02"))
        Finally
            Parar(f)
            caja.Parar()
        End Try
    End Sub

    <Fact>
    Public Sub El_registro_deja_la_ip_del_sondeo_en_curso()
        Cajas("01|0|", "02|1|127.0.0.2")
        Dim f As frmSvr_MenuPrincipal = Menu()
        Dim h As IntPtr = f.Handle
        Try
            mPosAut = "2"
            ' Calls Verificar_Pos with no threads running, so it alone decides whether the shared
            ' strIpPosCnx survives.
            Asignar(f, "strIpPosCnx", "127.0.0.2") ' the poll thread, between reading terminal 02 and writing it back
            Llamar(f, "Verificar_Pos", "01")
            Assert.Equal("127.0.0.2", Campo(f, "strIpPosCnx"))
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Sondeo_mantiene_y_suelta_terminales()
        ' Each vector is 200 characters with a single "1": v83 at position 83 (82 zeros before
        ' it), v72 at position 72.
        Dim v83 As String = StrDup(82, "0") & "1" & StrDup(117, "0"), v72 As String = StrDup(71, "0") & "1" & StrDup(128, "0")
        Cajas("01|1|127.0.0.1", "02|1|127.0.0.1", "03|1|127.0.0.1", "04|1|127.0.0.1")
        Ejecutar("BDPdv", "UPDATE PdvPos SET PdvPos_Vec = @v WHERE PdvPos_Cve = '03'", "@v", v83)
        Ejecutar("BDPdv", "UPDATE PdvPos SET PdvPos_Vec = @v WHERE PdvPos_Cve = '04'", "@v", v72)
        Dim c1 As New Caja("01"), c2 As New Caja("02")
        Dim f As frmSvr_MenuPrincipal = Arrancar("1")
        Try
            ' Two answers from terminal 01 mean at least two poll rounds have finished before the
            ' rows are checked.
            Assert.True(Esperar(Function() c1.Pedidos >= 2, 20))
            Assert.Equal("1|127.0.0.1", Sta("01"))
            ' Terminal 02 listens and answers, yet is expected to be dropped while 01 is kept
            ' under a limit of one.
            Assert.Equal("0|127.0.0.1", Sta("02"))
            ' Terminals 03 and 04 have no listener but keep status 1, the only difference from the
            ' others being their vector flags.
            Assert.Equal("1|127.0.0.1", Sta("03"))
            Assert.Equal("1|127.0.0.1", Sta("04"))
            c1.Parar()
            ' Once its listener stops, terminal 01 must be dropped within a later round.
            Assert.True(Esperar(Function() Sta("01") = "0|127.0.0.1", 15))
        Finally
            Parar(f)
            c1.Parar()
            c2.Parar()
        End Try
    End Sub

    <Fact>
    Public Sub Ventana_principal()
        Cajas("01|1|127.0.0.1", "02|0|")
        Ejecutar("BDPdv", "DELETE FROM PdvEmp")
        Ejecutar("BDPdv", "INSERT INTO PdvEmp (PdvEmp_Cve, PdvEmp_NomC, PdvEmp_Turno) VALUES ('E1', 'Ana', '1'), ('E2', 'Luis', '1'), ('E3', 'Eva', '0')")
        Ejecutar("BDPdv", "DELETE FROM PdvCta")
        Ejecutar("BDPdv", "INSERT INTO PdvCta (PdvCta_Cta, PdvCta_StaAbi) VALUES ('10', '0'), ('11', '1')")
        Ejecutar("BDPdv", "DELETE FROM PdvCdx")
        Ejecutar("BDPdv", "INSERT INTO PdvCdx (PdvCdx_Cta, PdvCdx_Plu) VALUES ('10', '100'), ('10', '101'), ('11', '100')")
        Dim f As frmSvr_MenuPrincipal = Menu()
        Try
            ' shown without its Load (the start behind the licence) so that panels can show
            f.GetType().GetEvent("Load").RemoveEventHandler(f, [Delegate].CreateDelegate(GetType(EventHandler), f, "frmSvr_MenuPrincipal_Load"))
            f.Show()
            Llamar(f, "Actualiza_Pantalla")
            ' The seeded counts: one active terminal, two employees with Turno "1", one open
            ' account, and three PdvCdx rows shown as "Tr  3".
            Assert.Equal({"1", "2", "1", "Tr  3"}, {f.lblTotPos.Text, f.lblTotEmp.Text, f.lblTotCta.Text, f.lblTran.Text})
            Assert.Equal("01", CType(f.grdPos.DataSource, DataView)(0)("aCve"))
            Assert.Equal("10", CType(f.grdCta.DataSource, DataView)(0)("aCta"))
            Llamar(f, "Timer1_Tick", f, EventArgs.Empty)
            Assert.Equal(Now.Date.ToShortDateString, f.lblFecha.Text)
            ' Allows 5 seconds between the tick and the check.
            Assert.True(Math.Abs((CDate(f.lblHora.Text).TimeOfDay - Now.TimeOfDay).TotalSeconds) < 5)
            ' Two clicks in a row show the status frame and then hide it.
            Llamar(f, "lblStatus_Click", f.lblStatus, EventArgs.Empty)
            Assert.True(f.fraStatus.Visible)
            Llamar(f, "lblStatus_Click", f.lblStatus, EventArgs.Empty)
            Assert.False(f.fraStatus.Visible)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub La_ventana_no_arranca_otra_impresion_si_ya_corre_una()
        Dim venta As String = Environment.GetEnvironmentVariable("programfiles") & "/Sistemas SIERRA/Punto de Venta/"
        Dim imp As Process = Process.Start(venta & "ImpPdv.exe", Servidor)
        ' Marker file the started ImpPdv is expected to create under a temp folder named with its
        ' process id.
        Dim marca As String = IO.Path.Combine(IO.Path.GetTempPath(), "ImpPdv" & imp.Id, "ImpPdv")
        Try
            Assert.True(Esperar(Function() IO.File.Exists(marca) AndAlso Process.GetProcessesByName("ImpPdv").Length > 0, 20))
            Dim f As frmSvr_MenuPrincipal = Menu()
            Asignar(f, "strPF", Environment.GetEnvironmentVariable("programfiles"))
            ' Mid as a statement overwrites character 48 of the shared mPosAut vector in place.
            Mid(mVecPdv, 48, 1) = "1"
            Dim antes As Integer = IO.File.ReadAllLines(venta & "Ejecuciones.log").Length
            Llamar(f, "Verifica_ImpPdv")
            ' Esperar returning False means no new log line appeared in 5 seconds, so no second
            ' ImpPdv was started.
            Assert.False(Esperar(Function() IO.File.ReadAllLines(venta & "Ejecuciones.log").Length > antes, 5))
        Finally
            ' Ends only the copy of sleep this test's ImpPdv waits on, and with it that ImpPdv.
            For Each p As Process In Process.GetProcessesByName("ImpPdv")
                ' In /proc stat the text after ")" begins " S ppid", so after splitting on spaces
                ' index 2 is the parent id. ") S 1234 …" gives "", "S", "1234", and a process is
                ' killed only when that is imp's id.
                If IO.File.Exists("/proc/" & p.Id & "/stat") AndAlso IO.File.ReadAllText("/proc/" & p.Id & "/stat").Split(")"c)(1).Split(" "c)(2) = imp.Id.ToString Then p.Kill()
            Next
            ' Bounded so a process that outlives its child does not hang the test.
            imp.WaitForExit(15000)
        End Try
    End Sub
End Class
