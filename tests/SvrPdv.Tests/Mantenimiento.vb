''' <summary>Hours to payroll at the close, the yearly statistics and the database upkeep at start.</summary>
Public Class Mantenimiento
    ''' <summary>
    ''' Runs each statement through Ejecutar against the one database, in the order given, so later
    ''' inserts can rely on the deletes before them.
    ''' </summary>
    Private Shared Sub Sql(ByVal bd As String, ByVal ParamArray lineas() As String)
        For Each s As String In lineas
            Ejecutar(bd, s)
        Next
    End Sub

    ''' <summary>
    ''' Returns the whole server log; callers keep its Length before an action and read Substring
    ''' from there, so only lines written afterwards are checked.
    ''' </summary>
    Private Shared Function Log() As String
        Return Bitacora("Bitacora_SvrPdv.log")
    End Function

    ''' <summary>
    ''' Runs this same test in a child runner whose clock (libfaketime) starts at the date given, and
    ''' asserts that it passed there.
    ''' </summary>
    Private Shared Sub EnFecha(ByVal metodo As String, ByVal fecha As String)
        ' Starts the current runner executable again on this test assembly, with -method limiting
        ' it to the one test named and parallelism off; standard output is redirected so the
        ' child's summary can be read.
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -noshadow -parallel none -method SvrPdv.Tests.Mantenimiento.{2}",
            Environment.GetCommandLineArgs()(0), GetType(Mantenimiento).Assembly.Location, metodo)) With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = CurDir()}
        Dim libreria As String = "/usr/lib/x86_64-linux-gnu/faketime/libfaketime.so.1"
        Assert.True(IO.File.Exists(libreria), "needs Debian's libfaketime")
        ' libfaketime is preloaded into the child only; with the "@" prefix its clock starts at
        ' the given date at 10:00 and then runs forward, so "2027-01-04" puts the start in the
        ' first week of 2027.
        psi.EnvironmentVariables("LD_PRELOAD") = libreria
        psi.EnvironmentVariables("FAKETIME") = "@" & fecha & " 10:00:00"
        Dim p As Process = Process.Start(psi)
        ' Reads all output before WaitForExit so a child that fills the pipe cannot block while
        ' the parent waits.
        Dim salida As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        ' Passes only if the child exited with 0 and ran exactly one test with no error or
        ' failure; the child's output becomes the assertion message.
        Assert.True(p.ExitCode = 0 AndAlso salida.Contains("Total: 1, Errors: 0, Failed: 0"), salida)
    End Sub

    <Fact>
    Public Sub El_cierre_pasa_las_entradas_y_salidas_del_dia_a_la_nomina_y_las_reemplaza()
        Dim nom As String = "BDNom_000001_2026"
        ' Points payroll at this test server and gives licence 000001, which with the year 2026
        ' matches the payroll database set up below.
        Ejecutar("BDPdv", "UPDATE PdvPrm SET PdvPrm_SvrNom = @s, PdvPrm_LicSie = '000001' WHERE PdvPrm_Cve = '0001'", "@s", Servidor)
        ' In the point-of-sale data, employee 42 has a finished shift of 8 h 30 min and employee 7
        ' only an entry at 22:15.
        Sql("BDPdv", "DELETE FROM PdvEys",
            "INSERT INTO PdvEys (PdvEys_Cve, PdvEys_FecE, PdvEys_HorE, PdvEys_FecS, PdvEys_HorS, PdvEys_Trab) VALUES ('42', '20261214', '08:00', '20261214', '16:30', '08:30')",
            "INSERT INTO PdvEys (PdvEys_Cve, PdvEys_FecE, PdvEys_HorE) VALUES ('7', '20261214', '22:15')")
        ' The payroll already holds a day-348 row for 00042 that the close must replace and a
        ' day-347 row it must leave alone; 14 Dec 2026 is day 348 (334 days through November plus
        ' 14).
        Sql(nom, "DELETE FROM NomEmp", "DELETE FROM NomEys",
            "INSERT INTO NomEmp (NomEmp_Cve, NomEmp_Nom, NomEmp_Pue) VALUES ('00042', 'ANA', '5')",
            "INSERT INTO NomEys (NomEys_Dia, NomEys_Cve, NomEys_Tra) VALUES (348, '00042', '9999')",
            "INSERT INTO NomEys (NomEys_Dia, NomEys_Cve, NomEys_Tra) VALUES (347, '00042', '0700')")

        Dim f As frmSvr_MenuPrincipal = Menu()
        ' Menu must have read the payroll server from PdvPrm at start, or Registrar_EyS would
        ' write elsewhere.
        Assert.Equal(Servidor, mSvrNom)
        ' The sale date picks which day's entries are copied.
        mdatFecVta = New Date(2026, 12, 14)
        Llamar(f, "Registrar_EyS")
        ' A second identical call checks that the day is replaced, not added to: the count stays
        ' at 3.
        Llamar(f, "Registrar_EyS")

        Dim t As DataTable = Tabla(nom, "SELECT * FROM NomEys ORDER BY NomEys_Dia, NomEys_Cve")
        Assert.Equal(3, t.Rows.Count)
        ' Column 9 holds the worked time; the day-347 row keeps its old 0700.
        Assert.Equal({347, "00042", "0700"}, {t.Rows(0)(0), t.Rows(0)(1), t.Rows(0)(9)})
        Dim r As DataRow = t.Rows(1)
        ' Employee 7 becomes 00007, padded to five digits; with no NomEmp row column 2 is null,
        ' and with no exit the exit and worked time are null and the hours are 0.
        Assert.Equal({348, "00007", DBNull.Value, "2215", DBNull.Value, DBNull.Value, 0D}, {r(0), r(1), r(2), r(7), r(8), r(9), r(10)})
        r = t.Rows(2)
        ' For 00042 the position 5 from NomEmp comes back as 005, times lose their colon, and
        ' 08:30 worked becomes 8.5 hours in column 10.
        Assert.Equal({348, "00042", "005", New Date(2026, 12, 14), New Date(2026, 12, 14), New Date(2026, 12, 14), "0800", "1630", "0830", 8.5D},
                     {r(0), r(1), r(2), r(4), r(5), r(6), r(7), r(8), r(9), r(10)})

        ' When BDPdv cannot be read, the day's rows in the payroll stay as they were, and the error is logged.
        Dim cnn As String = modstrcnnBDPdv, n As Integer = Log().Length
        modstrcnnBDPdv = Ayuda.Cnn("BDNoExiste")
        Try
            Llamar(f, "Registrar_EyS")
        Finally
            ' Restored in Finally so a failing call cannot leave later tests pointed at a missing
            ' database.
            modstrcnnBDPdv = cnn
        End Try
        ' Still three rows: a failed read of BDPdv deletes nothing from the payroll day.
        Assert.Equal(3, Tabla(nom, "SELECT * FROM NomEys").Rows.Count)
        Assert.Contains("Leer_EysPdv - ", Log().Substring(n))
    End Sub

    <Fact>
    Public Sub Sin_BDPdv_la_lectura_de_parametros_no_aborta_el_arranque()
        Dim cnn As String = modstrcnnBDPdv
        ' With no readable BDPdv the test passes only if Leer_PrmPdv returns without throwing.
        modstrcnnBDPdv = Ayuda.Cnn("BDNoExiste")
        Try
            Dim f As New frmSvr_MenuPrincipal
            Llamar(f, "Leer_PrmPdv")
        Finally
            modstrcnnBDPdv = cnn
        End Try
    End Sub

    <Fact>
    Public Sub El_arranque_de_la_primera_semana_recorre_los_totales_del_ano_anterior_una_vez()
        ' Outside libfaketime the test only relaunches itself in a child started on 4 Jan 2027 and
        ' returns; the body below runs in that child.
        If Environment.GetEnvironmentVariable("FAKETIME") Is Nothing Then
            EnFecha("El_arranque_de_la_primera_semana_recorre_los_totales_del_ano_anterior_una_vez", "2027-01-04")
            Return
        End If
        ' The archive database of the year before, named with licence 123456, which PdvPrm_VecLic
        ' gets below; its files end up in the Anv folder.
        Dim bd As String = "BDAnv_123456_2026", anv As String = Raiz & "/SierraBD/Anv/"
        Try
            ' Detaches any copy left by an earlier run; the SqlException when none is attached is
            ' ignored.
            Ejecutar("master", "EXEC sp_detach_db @n", "@n", bd)
        Catch ex As SqlException
        End Try
        IO.Directory.CreateDirectory(anv)
        ' Removes old files of that database in both folders so it is built fresh.
        For Each a As String In IO.Directory.GetFiles(anv, bd & "_*").Concat(IO.Directory.GetFiles(Raiz & "/SierraBD/Pdv", bd & "_*"))
            IO.File.Delete(a)
        Next
        ' Groups of month, day and two amounts for 16 Nov, 24 Dec, 30 Dec and 31 Dec 2026, one row
        ' per step of 4.
        Dim v() As Integer = {11, 16, 90, 100, 12, 24, 180, 200, 12, 30, 225, 250, 12, 31, 270, 300}
        For i As Integer = 0 To 12 Step 4
            Ejecutar(bd, "INSERT INTO AnvVtaTot VALUES (@f, @i, @b)", "@f", New Date(2026, v(i), v(i + 1)), "@i", CDec(v(i + 2)), "@b", CDec(v(i + 3)))
        Next
        ' Detached so its files can be moved into Anv under the _Data.mdf and _Log.ldf names.
        Ejecutar("master", "EXEC sp_detach_db @n", "@n", bd)
        For Each a As String In IO.Directory.GetFiles(Raiz & "/SierraBD/Pdv", bd & "_*")
            IO.File.Move(a, anv & bd & If(a.ToLower().EndsWith(".mdf"), "_Data.mdf", "_Log.ldf"))
        Next
        Dim vec As String = Escalar("BDPdv", "SELECT PdvPrm_VecPdv FROM PdvPrm")
        ' Position 60 of PdvPrm_VecPdv at 0 marks the year-end pass as not yet done.
        Mid(vec, 60, 1) = "0"
        ' Licence 123456 sits at positions 37 to 42 of the 90-character PdvPrm_VecLic; the yearly
        ' totals 100, 90, 80 and 70 are there to be shifted.
        Ejecutar("BDPdv", "UPDATE PdvPrm SET PdvPrm_VecPdv = @v, PdvPrm_VecLic = @l, PdvPrm_SvrAnv = @s, PdvPrm_VtaUltDia = 0, PdvPrm_VtaUltSem = 0, PdvPrm_VtaUltMes = 0, " &
                  "PdvPrm_VtaUltAno = 100, PdvPrm_VtaUltAno2 = 90, PdvPrm_VtaUltAno3 = 80, PdvPrm_VtaUltAno4 = 70 WHERE PdvPrm_Cve = '0001'",
                  "@v", vec, "@l", Space(36) & "123456" & Space(48), "@s", Servidor)

        Llamar(Menu(), "Actualizar_Estadistica")

        Dim sel As String = "SELECT PdvPrm_VtaUltDia, PdvPrm_VtaUltSem, PdvPrm_VtaUltMes, PdvPrm_VtaUltAno, PdvPrm_VtaUltAno2, PdvPrm_VtaUltAno3, PdvPrm_VtaUltAno4, PdvPrm_VecPdv FROM PdvPrm"
        Dim r As DataRow = Tabla("BDPdv", sel).Rows(0)
        ' Sums of the last amount column: day 300 (31 Dec), week 250 + 300 = 550 with 24 Dec
        ' outside, month 200 + 250 + 300 = 750, year 100 + 750 = 850; old yearly totals move down
        ' one place and 70 drops off.
        Assert.Equal({300D, 550D, 750D, 850D, 100D, 90D, 80D}, r.ItemArray.Take(7).Select(Function(o) CDec(o)))
        ' Flag 60 set to 1 keeps the pass from running twice.
        Assert.Equal("1", Mid(r(7), 60, 1))
        ' A second start in the same week reads the totals back and shifts nothing.
        Dim g As frmSvr_MenuPrincipal = Menu()
        ' A new Menu reads the stored totals back into the shared fields.
        Assert.Equal({300D, 550D, 750D, 850D, 100D, 90D, 80D}, {mdecVtaUltDia, mdecVtaUltSem, mdecVtaUltMes, mdecVtaUltAno, mdecVtaUltAno2, mdecVtaUltAno3, mdecVtaUltAno4})
        Llamar(g, "Actualizar_Estadistica")
        ' The row is compared whole, flag included, to show nothing changed.
        Assert.Equal(r.ItemArray, Tabla("BDPdv", sel).Rows(0).ItemArray)
    End Sub

    <Fact>
    Public Sub Del_8_al_15_de_enero_el_arranque_deja_listo_el_recorrido_del_ano_siguiente()
        If Environment.GetEnvironmentVariable("FAKETIME") Is Nothing Then
            ' Relaunched on 12 Jan 2027, inside the window in the test's name.
            EnFecha("Del_8_al_15_de_enero_el_arranque_deja_listo_el_recorrido_del_ano_siguiente", "2027-01-12")
            Return
        End If
        Dim vec As String = Escalar("BDPdv", "SELECT PdvPrm_VecPdv FROM PdvPrm")
        ' Flag 60 at 1, as the first-week pass leaves it.
        Mid(vec, 60, 1) = "1"
        Ejecutar("BDPdv", "UPDATE PdvPrm SET PdvPrm_VecPdv = @v, PdvPrm_VtaUltAno = 100, PdvPrm_VtaUltAno2 = 90 WHERE PdvPrm_Cve = '0001'", "@v", vec)
        Llamar(Menu(), "Actualizar_Estadistica")
        Mid(vec, 60, 1) = "0"
        ' The flag is back to 0 and the yearly totals are not shifted again.
        Assert.Equal({vec, 100D, 90D}, Tabla("BDPdv", "SELECT PdvPrm_VecPdv, PdvPrm_VtaUltAno, PdvPrm_VtaUltAno2 FROM PdvPrm").Rows(0).ItemArray)
    End Sub

    <Fact>
    Public Sub El_arranque_agrega_a_BDPdv_las_tablas_y_columnas_que_faltan()
        ' Leaves PdvEvoCfg in an older shape of two columns and one row, and PdvEvoCdx missing.
        Sql("BDPdv", "DROP TABLE IF EXISTS PdvEvoCdx", "DROP TABLE IF EXISTS PdvEvoCfg",
            "CREATE TABLE PdvEvoCfg (PdvEvoCfg_POS varchar(10), PdvEvoCfg_IP varchar(20))",
            "INSERT INTO PdvEvoCfg VALUES ('01', '10.0.0.9')")
        Dim f As frmSvr_MenuPrincipal = Menu()
        ' An older PdvEvoCfg keeps its row and gets the new column; the missing PdvEvoCdx is made.
        Assert.True(f.RevisarBDPdv())
        ' The existing row gets 65000 in the added PdvEvoCfg_TunnelTimeout column.
        Assert.Equal({"01", "10.0.0.9", 65000}, Tabla("BDPdv", "SELECT PdvEvoCfg_POS, PdvEvoCfg_IP, PdvEvoCfg_TunnelTimeout FROM PdvEvoCfg").Rows(0).ItemArray)
        ' Selecting these columns fails unless PdvEvoCdx was made; it must be empty.
        Assert.Equal(0, Tabla("BDPdv", "SELECT PdvEvoCdx_CtaPtr, PdvEvoCdx_trn_string_respuesta, PdvEvoCdx_trn_fii FROM PdvEvoCdx").Rows.Count)

        ' Without them, the start's tail (as in Load) makes both, PdvEvoCfg with its one row.
        Sql("BDPdv", "DROP TABLE PdvEvoCdx", "DROP TABLE PdvEvoCfg")
        ' The log is deleted so the table-count line checked below comes from this start.
        IO.File.Delete(Raiz & "/SierraDocs/Pdv/Bitacora_SvrPdv.log")
        f.RevisarBDPdv()
        Llamar(f, "Leer_TabBas")
        ' intCta is the number of base tables Leer_TabBas counted, which must match the catalogue.
        Dim n As Integer = CInt(Campo(f, "intCta"))
        Assert.Equal(CInt(Escalar("BDPdv", "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE'")), n)
        If n < 130 Then Llamar(f, "Actualiza_TablaBase")
        Assert.Contains("BDPdv  " & n & " tablas base", Log())
        Dim c As DataTable = Tabla("BDPdv", "SELECT PdvEvoCfg_POS, PdvEvoCfg_Puerto, PdvEvoCfg_TunnelTimeout FROM PdvEvoCfg")
        ' The remade PdvEvoCfg has exactly one row: POS 00, port 30001, timeout 65000.
        Assert.Equal({"00", "30001", 65000}, c.Rows.Cast(Of DataRow).Single().ItemArray)
        Ejecutar("BDPdv", "INSERT INTO PdvEvoCdx (PdvEvoCdx_CtaPtr, PdvEvoCdx_trn_fii) VALUES (5, 'x')")
        ' Inserted without date or id, the row still gets a date and a positive id from the table.
        Assert.Equal(1, CInt(Escalar("BDPdv", "SELECT COUNT(*) FROM PdvEvoCdx WHERE PdvEvoCdx_Fec IS NOT NULL AND PdvEvoCdx_id > 0")))
    End Sub

    <Fact>
    Public Sub El_arranque_registra_una_BDPdv_de_otra_version()
        Dim f As frmSvr_MenuPrincipal = Menu()
        IO.File.Delete(Raiz & "/SierraDocs/Pdv/Bitacora_SvrPdv.log")
        ' A version vector whose database version differs from the software's, which the window
        ' keeps in intVersionSft.
        Ejecutar("BDPdv", "UPDATE PdvVersion SET PdvVersion_Vec = @v", "@v", "1101" & StrDup(246, "0"))
        f.Verifica_Version()
        Assert.Contains("ERROR versión de BDPdv 3 <> 0", Log())
        ' Matching the software version to 3 makes the next check silent.
        Asignar(f, "intVersionSft", 3)
        IO.File.Delete(Raiz & "/SierraDocs/Pdv/Bitacora_SvrPdv.log")
        f.Verifica_Version()
        ' The vector is reset before asserting so a failed assertion cannot leave BDPdv at the
        ' other version.
        Ejecutar("BDPdv", "UPDATE PdvVersion SET PdvVersion_Vec = @v", "@v", StrDup(250, "0"))
        Assert.DoesNotContain("versión de BDPdv", Log())
        ' An update this BDPdv cannot take is reported as failed.
        Asignar(f, "strVersion", "UPDATE PdvVersion SET PdvVersion_Nueva = '1'")
        Llamar(f, "Actualiza_BDPdv")
        Assert.True(CBool(Campo(f, "bolError")))
    End Sub

    <Fact>
    Public Sub Una_bitacora_de_mas_de_50_MB_pasa_a_BitacoraBak()
        Dim dir As String = Raiz & "/SierraDocs/Pdv/", hoy As String = Format(Today, "yyyyMMdd") & ".log"
        For Each b As String In {"Avt", "Iar"}
            ' Any backup from an earlier run today is removed so only this run's move is seen.
            IO.File.Delete(dir & "BitacoraBak/Bitacora_" & b & hoy)
            Using s As New IO.FileStream(dir & "Bitacora_" & b & ".log", IO.FileMode.Create)
                ' Avt is 51 MB and Iar exactly 50 MB, so only a size above 50 MB is moved.
                s.SetLength(If(b = "Avt", 51, 50) * 1048576L)
            End Using
        Next
        Llamar(Menu(), "Verifica_Bitacora")
        Assert.False(IO.File.Exists(dir & "Bitacora_Avt.log"))
        ' Moved whole under Bitacora_<name><yyyyMMdd>.log, length unchanged.
        Assert.Equal(51 * 1048576L, New IO.FileInfo(dir & "BitacoraBak/Bitacora_Avt" & hoy).Length)
        Assert.True(IO.File.Exists(dir & "Bitacora_Iar.log"))
        Assert.False(IO.File.Exists(dir & "BitacoraBak/Bitacora_Iar" & hoy))
        ' Removes what the test made.
        IO.File.Delete(dir & "BitacoraBak/Bitacora_Avt" & hoy)
        IO.File.Delete(dir & "Bitacora_Iar.log")
    End Sub
End Class
