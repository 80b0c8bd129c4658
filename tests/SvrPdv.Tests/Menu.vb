''' <summary>
''' The menu's jobs behind the login (release concurrency, show sales, show the logs, mirror server,
''' sale date, exit), each run through its own handler with the login answered.
''' </summary>
Public Class MenuJobs
    ''' <summary>
    ''' Program files folder from the environment; Venta is the sale program folder under it.
    ''' </summary>
    Private Shared ReadOnly Pf As String = Environment.GetEnvironmentVariable("programfiles")
    Private Shared ReadOnly Venta As String = Pf & "/Sistemas SIERRA/Punto de Venta/"

    ''' <summary>A BDSeg user (password "clave" & key) with the rights at the positions given; none: no SegOpciones row.</summary>
    Private Shared Sub Usuario(ByVal cve As String, ByVal ParamArray derechos() As Integer)
        ' The user row is replaced each time so reruns and later tests start from the same
        ' password.
        Ejecutar("BDSeg", "DELETE FROM SegUsuarios WHERE SegUsuarios_Clave = @c", "@c", cve)
        Ejecutar("BDSeg", "INSERT INTO SegUsuarios VALUES (@c, @n, @p)", "@c", cve, "@n", "Usuario " & cve, "@p", New EncDecMD5().EncryptPassword("clave" & cve))
        ' Rights live in SegOpciones under the user key followed by 45; the old row is removed
        ' first in every case.
        Ejecutar("BDSeg", "DELETE FROM SegOpciones WHERE SegOpciones_ClaveUsuarioSistema = @c", "@c", cve & "45")
        ' With no rights given the user is left with no SegOpciones row at all.
        If derechos.Length = 0 Then Return
        ' A 100-character vector of 0s with 1 at each 1-based position given: right 44 sets index
        ' 43.
        Dim v As Char() = StrDup(100, "0").ToCharArray()
        For Each d As Integer In derechos : v(d - 1) = "1"c : Next
        Ejecutar("BDSeg", "INSERT INTO SegOpciones VALUES (@c, @n, @v)", "@c", cve & "45", "@n", "Usuario " & cve, "@v", New String(v))
    End Sub

    ''' <summary>The main window with what its start sets beside the licence.</summary>
    Private Shared Function Ventana() As frmSvr_MenuPrincipal
        Dim f As frmSvr_MenuPrincipal = Menu()
        ' Sets the logged-in user the start would set and the program files path the handlers use
        ' to find other programs.
        modClaveUsuarioAcceso = "9999" : modNombreUsuarioAcceso = "Servidor POS"
        Asignar(f, "strPF", Pf)
        Return f
    End Function

    ''' <summary>Runs a handler with the login answered and returns what it wrote to the server log.</summary>
    Private Shared Marca As Long

    ''' <summary>
    ''' The server log is deleted first so the returned text is only what the handler wrote; Marca
    ''' keeps the highest audit number so Auditado counts only later rows; no makes Responder answer
    ''' No, atender handles any other window opened, and e defaults to EventArgs.Empty.
    ''' </summary>
    Private Shared Function Correr(ByVal f As Object, ByVal handler As String, ByVal cve As String, ByVal clave As String, Optional ByVal no As Boolean = False, Optional ByVal e As EventArgs = Nothing, Optional ByVal atender As Func(Of Windows.Forms.Form, Boolean) = Nothing) As String
        IO.File.Delete(Raiz & "/SierraDocs/Pdv/Bitacora_SvrPdv.log")
        ' IFNULL gives 0 on an empty SegBitacora.
        Marca = CLng(Escalar("BDSeg", "SELECT IFNULL(MAX(SegBitacora_Con), 0) FROM SegBitacora"))
        Responder(cve, clave, no, atender)
        Llamar(f, handler, Nothing, If(e, EventArgs.Empty))
        Return Bitacora("Bitacora_SvrPdv.log")
    End Function

    ''' <summary>Audit rows written since the last Correr whose activity starts so.</summary>
    Private Shared Function Auditado(ByVal actividad As String) As Long
        ' An empty actividad matches every new row, so Auditado("") counts all audit writes since
        ' Correr.
        Return CLng(Escalar("BDSeg", "SELECT COUNT(*) FROM SegBitacora WHERE SegBitacora_Con > @m AND SegBitacora_Actividad LIKE @a", "@m", Marca, "@a", actividad & "%"))
    End Function

    ''' <summary>Waits for a program started by the server to be running under its name.</summary>
    Private Shared Function Proceso(ByVal nombre As String) As Process
        ' Polls up to 300 times at 100 ms, about 30 seconds, and gives Nothing if the program
        ' never shows up.
        For i As Integer = 1 To 300
            Dim p() As Process = Process.GetProcessesByName(nombre)
            If p.Length > 0 Then Return p(0)
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Marks employee 60, account 6060 and terminal 60 with an IP as busy; the deletes let it run
    ''' again on the same keys.
    ''' </summary>
    Private Shared Sub Ocupados()
        Ejecutar("BDPdv", "DELETE FROM PdvEmp WHERE PdvEmp_Cve = '60'")
        Ejecutar("BDPdv", "DELETE FROM PdvPos WHERE PdvPos_Cve = '60'")
        Ejecutar("BDPdv", "DELETE FROM PdvCta WHERE PdvCta_Cta = '6060'")
        Ejecutar("BDPdv", "INSERT INTO PdvEmp (PdvEmp_Cve, PdvEmp_Sta) VALUES ('60', '1')")
        Ejecutar("BDPdv", "INSERT INTO PdvPos (PdvPos_Cve, PdvPos_Sta, PdvPos_Ip) VALUES ('60', '1', '127.0.0.1')")
        Ejecutar("BDPdv", "INSERT INTO PdvCta (PdvCta_Cta, PdvCta_Sta) VALUES ('6060', '1')")
    End Sub

    Private Shared Function Libres() As String
        ' Concatenates the three statuses and the terminal IP: 000 means all freed and the IP
        ' cleared, 111127.0.0.1 means untouched.
        Return Escalar("BDPdv", "SELECT (SELECT PdvEmp_Sta FROM PdvEmp WHERE PdvEmp_Cve = '60') || (SELECT PdvCta_Sta FROM PdvCta WHERE PdvCta_Cta = '6060') || (SELECT PdvPos_Sta || IFNULL(PdvPos_Ip, '') FROM PdvPos WHERE PdvPos_Cve = '60')").ToString()
    End Function

    <Fact>
    Public Sub Liberar_concurrencia_libera_empleados_cuentas_y_terminales()
        ' Right 44 is the one this job checks.
        Usuario("601", 44)
        Ocupados()
        Dim log As String = Correr(Ventana(), "LiberarConcurrenciaToolStripMenuItem_Click", "601", "clave601")
        Assert.Equal("000", Libres())
        Assert.Contains(": Concurrencia liberada...", String.Join("|", Vistos))
        Assert.Contains("CONCURRENCIA LIBERADA  -  601 Usuario 601", log)
        Assert.Equal(1L, Auditado("Se liberó concurrencia en Servidor Pos"))
    End Sub

    <Fact>
    Public Sub Los_trabajos_rehusan_sin_clave_o_sin_derecho()
        Usuario("602", 45, 46, 47, 48, 64)
        Usuario("603")
        Ocupados()
        Dim f As frmSvr_MenuPrincipal = Ventana()
        Dim log As String = Correr(f, "LiberarConcurrenciaToolStripMenuItem_Click", "601", "mala")
        ' A wrong password is only logged: no message box and no audit row.
        Assert.Contains("LIBERAR CONCURRENCIA NO AUTORIZADA  -  601", log)
        Assert.Empty(Vistos)
        Assert.Equal(0L, Auditado(""))
        ' User 602 holds rights 45 to 48 and 64 but not 44.
        Correr(f, "LiberarConcurrenciaToolStripMenuItem_Click", "602", "clave602")
        Assert.Contains("No autorizado...: Opción no autorizada en Seguridad", Vistos.Single())
        Assert.Equal("111127.0.0.1", Libres())
        ' A user with the right used the window before: one with no SegOpciones row must not inherit it.
        Usuario("601", 44)
        Correr(f, "LiberarConcurrenciaToolStripMenuItem_Click", "601", "clave601")
        ' Marks the rows busy again after 601 freed them, so 603's refusal shows in Libres.
        Ocupados()
        Correr(f, "LiberarConcurrenciaToolStripMenuItem_Click", "603", "clave603")
        Assert.Contains("No autorizado...: Opción no autorizada en Seguridad", Vistos.Single())
        Assert.Equal("111127.0.0.1", Libres())
    End Sub

    <Fact>
    Public Sub Exhibir_ventas_detiene_el_visor_y_lo_vuelve_a_iniciar()
        Usuario("604", 45)
        Dim f As frmSvr_MenuPrincipal = Ventana()
        ' Stops any viewer still running and clears the run log, so only this test's runs are
        ' counted.
        Llamar(f, "Cerrar_VtaPdv")
        IO.File.Delete(Venta & "Ejecuciones.log")
        Correr(f, "ToolStripMenuItem1_Click", "604", "clave604")
        Dim primero As Process = Proceso("VtaPdv")
        Assert.NotNull(primero)
        ' The second click must stop the first viewer; the loop waits up to 30 seconds for its id
        ' to go away.
        Dim log As String = Correr(f, "ToolStripMenuItem1_Click", "604", "clave604")
        Dim espera As Integer = 0
        While Process.GetProcessesByName("VtaPdv").Any(Function(v) v.Id = primero.Id) And espera < 300
            Threading.Thread.Sleep(100) : espera += 1
        End While
        Assert.True(espera < 300)
        Dim segundo As Process = Proceso("VtaPdv")
        ' The viewer is stopped before the remaining asserts.
        Llamar(f, "Cerrar_VtaPdv")
        Assert.NotNull(segundo)
        ' A new process, not the first one left running.
        Assert.NotEqual(primero.Id, segundo.Id)
        Dim corridas() As String = IO.File.ReadAllLines(Venta & "Ejecuciones.log").Where(Function(l) l.Contains("VtaPdv")).ToArray()
        Assert.Equal(2, corridas.Length)
        ' The restart passes licence 000001 and the server as arguments.
        Assert.EndsWith(vbTab & "VtaPdv" & vbTab & "000001 " & Servidor, corridas(1))
        Assert.Contains("EXHIBIR VENTAS EN SERVIDOR  -  604 Usuario 604", log)
        Assert.Equal(1L, Auditado("Exhibir Ventas en Servidor Pos"))
    End Sub

    <Fact>
    Public Sub Exhibir_bitacora_abre_las_dos_bitacoras_una_tras_otra()
        Usuario("605", 46)
        Dim visor As String = Pf & "/Utilerias SIERRA/Utilerias de Base de Datos SQL/Ejecuciones.log"
        IO.File.Delete(visor)
        Correr(Ventana(), "ToolStripMenuItem2_Click", "605", "clave605")
        Dim corridas() As String = IO.File.ReadAllLines(visor)
        ' One notepad run per log, the close log first and the server log second, both with
        ' backslash paths.
        Assert.Equal(2, corridas.Length)
        Assert.EndsWith(vbTab & "notepad" & vbTab & Raiz & "\SierraDocs\Pdv\Bitacora_Cierre.log", corridas(0))
        Assert.EndsWith(vbTab & "notepad" & vbTab & Raiz & "\SierraDocs\Pdv\Bitacora_SvrPdv.log", corridas(1))
    End Sub

    <Fact>
    Public Sub Servidor_espejo_se_graba_y_se_lee_de_vuelta()
        Usuario("606", 64)
        Dim docs As String = Raiz & "/SierraDocs/Pdv/"
        IO.File.Delete(docs & "SvrBak.txt")
        ' The point-of-sale server file the mirror window loads and saves back.
        IO.File.WriteAllText(docs & "SvrPdv.txt", Servidor & vbCrLf)
        Dim f As frmSvr_MenuPrincipal = Ventana()
        ' Only the backup server is edited; a window left open after an error is closed.
        Dim grabar As Func(Of Windows.Forms.Form, Boolean) =
            Function(v)
                ' Called for each window shown while the handler runs; False leaves windows other
                ' than frmSvr_BakSvr to the default answer.
                Dim b As frmSvr_BakSvr = TryCast(v, frmSvr_BakSvr)
                If b Is Nothing Then Return False
                ' Tag marks the first visit: the instance is typed and Grabar clicked through
                ' BeginInvoke, so the click runs once the window's own message loop is going.
                If b.Tag Is Nothing Then
                    b.Tag = "grabando"
                    b.txtInstanciaBak.Text = "127.0.0.1,14399"
                    b.BeginInvoke(New Action(Sub() Llamar(b.tbaPrincipal, "OnButtonClick", New Windows.Forms.ToolBarButtonClickEventArgs(b.Grabar))))
                ElseIf Vistos.Count > 0 Then
                    b.Close()
                End If
                Return True
            End Function
        Try
            Correr(f, "DefinirSvrBakToolStripMenuItem_Click", "606", "clave606", atender:=grabar)
            Assert.Contains("Autorizado: Servidor de respaldo registrado...", Vistos.Single())
            ' The saved line is the licence 000001 followed by the instance.
            Assert.Equal("000001127.0.0.1,14399", IO.File.ReadAllText(docs & "SvrBak.txt").TrimEnd())
            ' The point-of-sale server the window loaded is saved back unchanged.
            Assert.Equal(Servidor, IO.File.ReadAllText(docs & "SvrPdv.txt").TrimEnd())
            Llamar(f, "Leer_SvrBak")
            ' Reading the file back and choosing the SQL server yields the backup instance;
            ' modSvrSql is then reset for later steps.
            Llamar(f, "Asignar_modSvrSql")
            Assert.Equal("127.0.0.1,14399", modSvrSql)
            modSvrSql = Servidor
            ' A file that cannot be written (a folder stands in its place) is not reported as saved.
            IO.File.Delete(docs & "SvrBak.txt")
            ' A folder with the file's name makes the write fail.
            IO.Directory.CreateDirectory(docs & "SvrBak.txt")
            Correr(f, "DefinirSvrBakToolStripMenuItem_Click", "606", "clave606", atender:=grabar)
            Assert.StartsWith("Error: ", Vistos.Single())
        Finally
            ' Restores modSvrSql and removes whichever of folder or file is left.
            modSvrSql = Servidor
            If IO.Directory.Exists(docs & "SvrBak.txt") Then IO.Directory.Delete(docs & "SvrBak.txt") Else IO.File.Delete(docs & "SvrBak.txt")
        End Try
    End Sub

    <Fact>
    Public Sub Cambiar_fecha_de_venta_graba_la_nueva_fecha()
        Usuario("607", 47)
        ' Old sale date, restored in Finally.
        Dim antes As Object = Escalar("BDPdv", "SELECT PdvPrm_FecVta FROM PdvPrm WHERE PdvPrm_Cve = '0001'")
        Dim f As frmSvr_MenuPrincipal = Ventana()
        ' The label shows today in the window's own form; the click must open the picker at that
        ' date.
        f.lblFecBd.Text = Format(Today, "dd-MMM-yyyy").ToUpper
        Try
            Correr(f, "lblFecBd_Click", "607", "clave607")
            Assert.Equal(Today, f.dtpFec.Value.Date)
            f.dtpFec.Value = Today.AddDays(-1)
            ' Saving writes the picked date to PdvPrm and back to the label.
            Llamar(f, "btnActFec_Click", Nothing, EventArgs.Empty)
            Assert.Equal(Today.AddDays(-1), CDate(Escalar("BDPdv", "SELECT PdvPrm_FecVta FROM PdvPrm WHERE PdvPrm_Cve = '0001'")))
            Assert.Equal(Format(Today.AddDays(-1), "dd-MMM-yyyy").ToUpper, f.lblFecBd.Text)
            Assert.Contains("MODIFICA FECHA DE VENTA  -  Ant " & Today.ToShortDateString & "   Nueva " & Today.AddDays(-1).ToShortDateString & "  -  607 Usuario 607", Bitacora("Bitacora_SvrPdv.log"))
            ' The audit text carries the old date.
            Assert.Equal(1L, Auditado("Modificó fecha de BD.  Ant " & Today.ToShortDateString))
        Finally
            Ejecutar("BDPdv", "UPDATE PdvPrm SET PdvPrm_FecVta = @f WHERE PdvPrm_Cve = '0001'", "@f", antes)
        End Try
    End Sub

    <Fact>
    Public Sub Salir_con_No_sigue_y_con_Si_cierra_deteniendo_visor_e_impresion()
        Usuario("608", 48)
        Dim f As frmSvr_MenuPrincipal = Ventana()
        ' With bolExisteCryRep True, Iniciar_ImpPdv starts the print program; the viewer is
        ' started here with licence and server.
        Asignar(f, "bolExisteCryRep", True)
        Llamar(f, "Iniciar_ImpPdv")
        Process.Start(Venta & "VtaPdv.exe", "000001 " & Servidor)
        Dim imp As Process = Proceso("ImpPdv"), vta As Process = Proceso("VtaPdv")
        Dim e As New Windows.Forms.FormClosingEventArgs(Windows.Forms.CloseReason.UserClosing, False)
        ' Answered No: Cancel stays True and both programs keep running.
        Correr(f, "frmSvr_MenuPrincipal_FormClosing", "608", "clave608", True, e)
        Assert.True(e.Cancel)
        ' Or evaluates both sides, so each process is checked.
        Assert.False(imp.HasExited Or vta.HasExited)
        e = New Windows.Forms.FormClosingEventArgs(Windows.Forms.CloseReason.UserClosing, False)
        ' Answered Yes: the window may close and both programs must end within 15 seconds each.
        Dim log As String = Correr(f, "frmSvr_MenuPrincipal_FormClosing", "608", "clave608", False, e)
        Assert.False(e.Cancel)
        Assert.True(imp.WaitForExit(15000) And vta.WaitForExit(15000))
        Assert.Contains("CIERRA SERVIDOR POS  -  608 Usuario 608", log)
        Assert.Equal(1L, Auditado("CIERRA SERVIDOR POS"))
    End Sub
End Class
