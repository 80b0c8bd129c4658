' Keeps the shared state and side tasks of the main server form: checked edits of the stored sale
' date, copying the point-of-sale entry/exit rows into that year's payroll database, starting and
' stopping the ImpPdv process and a Windows service, and reading the branch name, disk space and
' temporary files. Methods pass data through form and module fields (strNum, strPue, intDia,
' strDatos, the connection objects) rather than through parameters, so the order of calls matters.
' For example, Registrar_EyS must set intDia and modstrcnnBDNom before Borrar_EyS and Grabar_Eys
' read them. Most failures are swallowed or only written through Grabar_ErrLog, so a caller
' usually sees no error.
#Region " Imports "

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Printing                  ' para escribir en Impresora
Imports ReportsNotas
Imports System.Net.Mail                         ' Librerias para crear mensajes
Imports System.IO                               ' Para poder copiar archivos
Imports System.Convert                          ' Para convertir a Base64
Imports ZipForge    ' Librerias para comprimir archivos
Imports iTextSharp.text.pdf    'Libreria de PDF
Imports iTextSharp.text
Imports CrystalDecisions.Shared
Imports System.Security.Cryptography
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Security.Principal

#End Region

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

#Region " Exhibir "

    ''' <summary>
    ''' Runs whatever query is in strEmp when called against the point-of-sale connection string and
    ''' exposes the result as davEmp. On any failure davEmp keeps its previous value, because the
    ''' Catch does nothing.
    ''' </summary>
    Private Sub Exhibir_Emp()
        Try
            cnnBDEmp.ConnectionString = modstrcnnBDPdv
            cnnBDEmp.Open()
            dapEmp.SelectCommand = New SqlCommand(strEmp, cnnBDEmp)

            dasEmp = New DataSet
            dapEmp.Fill(dasEmp, "tabEmp")
            datEmp = dasEmp.Tables("tabEmp")
            If dasEmp IsNot Nothing Then
                davEmp = New DataView
                davEmp = dasEmp.Tables("tabEmp").DefaultView
            End If
        Catch ex As Exception

        Finally
            dapEmp.Dispose()
            dasEmp.Dispose()
            cnnBDEmp.Close()
            cnnBDEmp.Dispose()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' intMax must already hold the number of steps, since the bar starts at 0 and each step adds
    ''' one.
    ''' </summary>
    Private Sub Parametros_ProgressBar()
        pbar1.Visible = True
        pbar1.Minimum = 0
        pbar1.Maximum = intMax
        pbar1.Value = 0
        pbar1.Step = 1
    End Sub

    Private Sub Asignar_ToolTip()
        'toolTip
        ToolTip1.SetToolTip(lblStatus, "ULTIMO CIERRE: " + vbCr +
                            " 1  Separar BDPdv " + vbCr +
                            " 2  Respaldar BDBak " + vbCr +
                            " 3  Adjuntar BDPdv " + vbCr +
                            " 4  Borrar info BDPdv " + vbCr +
                            " 5  Adjuntar BDBak " + vbCr +
                            " 6  Generar reportes " + vbCr +
                            " 7  Enviar reportes " + vbCr +
                            " 8  Separar BDBak " + vbCr +
                            " 9  Respaldar BDBak " + vbCr +
                            "10  Enviar BDBak")
    End Sub

    ''' <summary>
    ''' Changing the date takes two gates. First the access dialog must set modPassword true, and a
    ''' failed attempt is logged with the user's key and name. Then the 47th character of the option
    ''' vector, loaded by Leer_Opciones for strUsuarioSistema, must be "1". This handler only
    ''' reveals the picker and its button. The change itself is written by btnActFec_Click.
    ''' </summary>
    Private Sub lblFecBd_Click(sender As System.Object, e As System.EventArgs) Handles lblFecBd.Click
        Dim frm2 As New frmSvr_Acceso
        frm2.ShowDialog()
        frm2.Dispose()

        'Verificar si es adminsitrador del sitio o tiene acceso a la opcion
        If Not CBool(modPassword) Then
            strMsgLog = "MODIFICAR FECHA NO AUTORIZADO  -  " & modClaveUsuario & " " & modNombreUsuario
            Grabar_SvrLog()

            modAccesoAutorizado = False

            frm2.Dispose()

            Exit Sub

        End If

        frm2.Dispose()

        ' Leer_Opciones reads the options for this key, so strUsuarioSistema has to be set first.
        strUsuarioSistema = modClaveUsuario & modSistema
        Leer_Opciones()

        If Mid(strVectorOpciones, 47, 1) = "1" Then
            Beep()
            Respuesta = MessageBox.Show("¿ Desea modificar la fecha de venta de la Base de Datos ?" & vbCr & vbCr &
                                        "  Debe tener cuidado al indicar la fecha de la venta." & vbCr &
                                        "  Esta fecha es el nombre con que se respalda la BD" & vbCr & vbCr &
                                        "Confirmar...", "Confirmar...",
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
            If Respuesta = MsgBoxResult.Yes Then
                Cursor.Current = Cursors.WaitCursor

                btnActFec.Visible = True
                dtpFec.Visible = True

                'grabar fecha anterior
                Try
                    ' Keeps the date shown before the edit so btnActFec_Click can log old and new
                    ' values. If the label text is not a date, the picker's current date stands
                    ' in.
                    datFecAnt = CDate(lblFecBd.Text)
                Catch ex As Exception
                    datFecAnt = dtpFec.Value.Date
                End Try

                Try
                    dtpFec.Value = datFecAnt
                Catch ex As Exception
                    'error
                    strMsgLog = "ERROR LblFecBd - " & ex.Message
                    Grabar_ErrLog()
                End Try


            End If

        Else
            Beep()
            MessageBox.Show("Opción no autorizada en Seguridad", "No autorizado...",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Only reachable after lblFecBd_Click has made the button visible, which is also what sets
    ''' datFecAnt for the log lines below.
    ''' </summary>
    Private Sub btnActFec_Click(sender As System.Object, e As System.EventArgs) Handles btnActFec.Click
        mdatFecVta = dtpFec.Value.Date

        Try
            ' The label shows the date as day, abbreviated month and year in upper case, while the
            ' database gets the compact yyyyMMdd form built below.
            lblFecBd.Text = Format$(mdatFecVta, "dd-MMM-yyyy").ToUpper
        Catch ex As Exception
            'error
        End Try

        btnActFec.Visible = False
        dtpFec.Visible = False

        'Obtener la fecha correcta
        mdatFecVta = dtpFec.Value.Date
        strFechaG = Format$(dtpFec.Value.Date, "yyyyMMdd")
        strMsgLog = "MODIFICA FECHA DE VENTA  -  Ant " _
                  & datFecAnt.ToShortDateString & "   Nueva " _
                  & mdatFecVta.ToShortDateString & "  -  " _
                  & modClaveUsuario & " " & modNombreUsuario
        Grabar_SvrLog()

        'Actualizar sistemas
        strDatos = "UPDATE PdvPrm SET PdvPrm_FecVta = " + PreparaStr(strFechaG) +
                   " WHERE PdvPrm_Cve = " + PreparaStr("0001")
        dapDatos.UpdateCommand = New SqlCommand(strDatos, cnnBDPdv)
        Actualiza_datos()

        'Registro en tabla de seguridad
        strTipo = "M"
        strActividad = "Modificó fecha de BD.  Ant " _
                     & datFecAnt.ToShortDateString & "   Nueva " _
                     & mdatFecVta.ToShortDateString & "  -  " _
                     & modClaveUsuario & " " & modNombreUsuario
        Registra_seguridad()
        Beep()
    End Sub

    Private Sub dtpFec_ValueChanged(sender As System.Object, e As System.EventArgs) Handles dtpFec.ValueChanged
        ' Moving focus to the confirm button after each pick leaves it ready to be pressed.
        btnActFec.Focus()
    End Sub

    Private Sub lblStatus_Click(sender As System.Object, e As System.EventArgs) Handles lblStatus.Click
        If fraStatus.Visible = False Then
            fraStatus.Visible = True
        Else
            If fraStatus.Visible = True Then
                fraStatus.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Kills only the first process named ImpPdv. When none is running, indexing the empty array
    ''' throws, and the empty Catch hides it.
    ''' </summary>
    Private Sub Cerrar_ImpPdv()
        Try
            Dim aProc = Diagnostics.Process.GetProcessesByName("ImpPdv")
            aProc(0).Kill()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Iniciar_ImpPdv()
        Try
            ' modSvrSql is passed as the command-line argument. The path is built from strPF and
            ' strDirSie.
            System.Diagnostics.Process.Start(strPF & strDirSie & "\Punto de Venta\ImpPdv.exe", modSvrSql)
        Catch ex As Exception
            strMsgLog = "ERROR 19 Iniciar_ImpPdv - " & ex.Message
            Grabar_ErrLog()
        End Try
    End Sub

    ''' <summary>
    ''' Runs "net stop" for the named service and blocks the UI thread until net exits. Any failure
    ''' is ignored.
    ''' </summary>
    Private Sub Cerrar_SvrTab()
        'Detener Tomcat
        Try
            proProc = New Process
            proProc.StartInfo.FileName = "net"
            proProc.StartInfo.Arguments = "stop Tomcat8"
            proProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            proProc.Start()
            proProc.WaitForExit()
            proProc.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirror of Cerrar_SvrTab using "net start". It also waits for net to finish before returning.
    ''' </summary>
    Private Sub Iniciar_SvrTab()
        'Inciar Tomcat
        Try
            proProc = New Process
            proProc.StartInfo.FileName = "net"
            proProc.StartInfo.Arguments = "start Tomcat8"
            proProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            proProc.Start()
            proProc.WaitForExit()
            proProc.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes every .rpt file in the user's temp folder. A file that is locked or can't be removed
    ''' is skipped silently and the loop goes on.
    ''' </summary>
    Private Sub Borrar_Archivos_Temp()
        Dim aName As String, aDirInfo As DirectoryInfo
        Dim aFileInfo As FileInfo
        aName = My.Computer.FileSystem.SpecialDirectories.Temp
        aDirInfo = New DirectoryInfo(aName)
        For Each aFileInfo In aDirInfo.GetFiles("*.rpt")
            Try
                aFileInfo.Delete()
            Catch ex As Exception

            End Try
        Next
    End Sub

    Private Sub Registrar_EyS()
        ' intDia is reused: first it holds the year that names the database, then the day of the
        ' year that keys the NomEys rows. For example, the 32nd day of the year gives intDia = 32.
        intDia = Year(mdatFecVta)
        modAno = intDia.ToString
        intDia = mdatFecVta.DayOfYear
        strReg = ""

        ' Each year has its own payroll database, named from the license key and the four-digit
        ' year of mdatFecVta.
        modstrBDNom = "BDNom_" & strLicSie & "_" & modAno

        modstrcnnBDNom = "Data Source=" + mSvrNom + ";" _
                        + "User ID=sa;" _
                        + "Password=" + modPswSql + ";" _
                        + "Initial Catalog=" + modstrBDNom + ";" _
                        + "POOLING=FALSE"
        ' An empty string from PruebaConexion_BDNom means the yearly database could be opened. Any
        ' other value is an error message, and then nothing is copied.
        If PruebaConexion_BDNom() = "" Then
            ' The day's rows are read first; when they can't be read, the payroll keeps the rows
            ' it has.
            Leer_EysPdv()
            If davPdvEys Is Nothing Then Exit Sub
            ' Runs while cnnBDNom is still closed, because Actualiza_datosNom opens and disposes
            ' that connection itself. Only after it returns does the code below open cnnBDNom for
            ' the inserts. Deleting the day's rows first means a rerun replaces them instead of
            ' duplicating them.
            Borrar_EyS()

            Try
                cnnBDNom.ConnectionString = modstrcnnBDNom
                cnnBDNom.Open()
                ' A second connection to the same database is kept open for the employee lookups
                ' in Leer_Emp. The inserts run on cnnBDNom.
                cnnBDNomEmp.ConnectionString = modstrcnnBDNom
                cnnBDNomEmp.Open()

                Cursor.Current = Cursors.WaitCursor

                For intI = 0 To davPdvEys.Count - 1
                    Try
                        strNum = davPdvEys.Item(intI).Item("aCve")
                    Catch ex As Exception
                        strNum = ""
                    End Try

                    If strNum <> "" Then
                        ' Left-pads the employee key to five digits, so "42" becomes "00042" to
                        ' match the NomEmp keys.
                        strNum = StrDup(5 - Len(strNum), "0") & strNum

                        'Leer empleado
                        Leer_Emp()
                        ' A found position is trimmed and padded to three digits, so " 7" becomes
                        ' "007". An employee with no position keeps the empty string.
                        Select Case Len(strPue)
                            Case 0
                                strPue = ""
                            Case Else
                                strPue = StrDup(3 - Len(strPue.Trim), "0") & strPue.Trim
                        End Select

                        'Leer Fecha almacenada
                        Try
                            strFecG = Format(mdatFecVta.Date, "yyyyMMdd")
                        Catch ex As Exception
                            strFecG = Format(Now.Date, "yyyyMMdd")
                        End Try

                        Try
                            ' A missing or unparsable entry or exit date falls back to today, so
                            ' the row is still written.
                            datFen = CDate(davPdvEys.Item(intI).Item("aFecE"))
                        Catch ex As Exception
                            datFen = Now.Date
                        End Try
                        strFenG = Format$(datFen.Date, "yyyyMMdd")


                        'Leer Fecha almacenada
                        Try
                            datFsa = CDate(davPdvEys.Item(intI).Item("aFecS"))
                        Catch ex As Exception
                            datFsa = Now.Date
                        End Try
                        strFsaG = Format$(datFsa.Date, "yyyyMMdd")

                        Try
                            strHen = davPdvEys.Item(intI).Item("aHorE")
                            ' Colons are removed, so a time such as "08:30" is stored as "0830".
                            ' Grabar_Eys relies on this HHMM form to compute hours.
                            strHen = Replace(strHen, ":", "")
                        Catch ex As Exception
                            strHen = ""
                        End Try

                        Try
                            strHsa = davPdvEys.Item(intI).Item("aHorS")
                            strHsa = Replace(strHsa, ":", "")
                        Catch ex As Exception
                            strHsa = ""
                        End Try

                        Try
                            strHtr = davPdvEys.Item(intI).Item("aTrab")
                            strHtr = Replace(strHtr, ":", "")
                        Catch ex As Exception
                            strHtr = ""
                        End Try

                        Grabar_Eys()

                    End If
                Next intI

                Cursor.Current = Cursors.Default

            Catch ex As Exception

            Finally
                cnnBDNomEmp.Close()
                cnnBDNomEmp.Dispose()
                cnnBDNom.Close()
                cnnBDNom.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Looks up strNum on cnnBDNomEmp, which the caller must already have opened. strPue comes from
    ''' column index 17 of the employee row and stays empty when the employee is missing or the
    ''' column is not a string.
    ''' </summary>
    Private Sub Leer_Emp()
        strPue = ""
        Try
            strEmp = "SELECT * FROM NomEmp WHERE NomEmp_Cve = " + PreparaStr(strNum)
            cmdEmp = New SqlCommand(strEmp, cnnBDNomEmp)
            dapEmp.SelectCommand = New SqlCommand(strEmp, cnnBDNomEmp)
            darEmp = cmdEmp.ExecuteReader()

            If darEmp.HasRows Then
                If darEmp.Read Then

                    Try
                        strPue = darEmp.GetString(17).Trim
                    Catch ex As Exception
                        strPue = ""
                    End Try
                End If
            End If

        Catch ex As Exception

        Finally
            cmdEmp.Dispose()
            dapEmp.Dispose()
            darEmp.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads every row of vwEys from the point-of-sale database into davPdvEys. On failure
    ''' davPdvEys is set to Nothing, which is the signal Registrar_EyS checks before deleting
    ''' anything.
    ''' </summary>
    Private Sub Leer_EysPdv()
        Try
            cnnBDPdvEys.ConnectionString = modstrcnnBDPdv
            cnnBDPdvEys.Open()
            strPdvEys = "SELECT * FROM vwEys "
            dapPdvEys.SelectCommand = New SqlClient.SqlCommand(strPdvEys, cnnBDPdvEys)

            dasPdvEys = New DataSet
            dapPdvEys.Fill(dasPdvEys, "tabPdvEys")
            datPdvEys = dasPdvEys.Tables("tabPdvEys")

            If dasPdvEys IsNot Nothing Then
                davPdvEys = New DataView
                davPdvEys = dasPdvEys.Tables("tabPdvEys").DefaultView
            End If

        Catch ex As Exception
            strMsgLog = "Leer_EysPdv - " & ex.Message
            Grabar_ErrLog()
            davPdvEys = Nothing
        Finally
            dapPdvEys.Dispose()
            dasPdvEys.Dispose()
            cnnBDPdvEys.Close()
            cnnBDPdvEys.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Worked hours come from the HHMM string: "0830" gives 8 + 30/60 = 8.5. An empty or
    ''' non-numeric value makes CDec throw, and the hours become 0.
    ''' </summary>
    Private Sub Grabar_Eys()
        'Calculo de horas trabajadas
        Try
            decHorTra = CDec(Mid(strHtr, 1, 2)) + CDec(Mid(strHtr, 3, 2)) / 60
        Catch ex As Exception
            decHorTra = 0
        End Try

        Try
            ' Values are listed in column order with no column names, so this list must follow the
            ' NomEys table layout exactly. strReg is always empty here because Registrar_EyS
            ' clears it.
            strNomEys = "INSERT INTO NomEys VALUES (" _
                      + PreparaStr(intDia) + "," _
                      + PreparaStr(strNum) + "," _
                      + PreparaStr(strPue) + "," _
                      + PreparaStr(strReg) + "," _
                      + PreparaStr(strFecG) + "," _
                      + PreparaStr(strFenG) + "," _
                      + PreparaStr(strFsaG) + "," _
                      + PreparaStr(strHen) + "," _
                      + PreparaStr(strHsa) + "," _
                      + PreparaStr(strHtr) + "," _
                      + PreparaStr(CStr(decHorTra)) _
                      + ")"
            dapNomEys.InsertCommand = New SqlCommand(strNomEys, cnnBDNom)

            strDatos = strNomEys
            Actualiza_datosNom2()

        Catch ex As Exception

        Finally
            dapNomEys.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Unlike Actualiza_datosNom, this one expects cnnBDNom to be open already and neither opens
    ''' nor closes it. That lets the row loop insert many rows over one connection.
    ''' </summary>
    Private Sub Actualiza_datosNom2()
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDNom)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            strMsgLog = "Actualiza_datosNom2 - " & ex.Message
            Grabar_ErrLog()
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    Private Sub Borrar_EyS()
        Try
            ' Removes every NomEys row for the current day of the year before that day is copied
            ' again.
            strNom = "DELETE FROM NomEyS WHERE NomEys_Dia = " + PreparaStr(intDia)
            dapNom.InsertCommand = New SqlCommand(strNom, cnnBDNom)
            strDatos = strNom
            Actualiza_datosNom()

        Catch ex As Exception

        Finally
            dapNom.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens cnnBDNom, runs strDatos, then closes and disposes the connection. Calling it while
    ''' cnnBDNom is open would make Open throw, and the error would be swallowed without running the
    ''' command.
    ''' </summary>
    Private Sub Actualiza_datosNom()
        Try
            cnnBDNom.ConnectionString = modstrcnnBDNom
            cnnBDNom.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDNom)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception

        Finally
            cmdDatos.Dispose()
            cnnBDNom.Close()
            cnnBDNom.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" when cnnBDNom is already open or can be opened with modstrcnnBDNom, and otherwise
    ''' returns the exception message. A connection it opens for the test is closed again in
    ''' Finally.
    ''' </summary>
    Public Function PruebaConexion_BDNom(Optional ByVal UserName As String = "",
                                  Optional ByVal Password As String = "",
                                  Optional ByVal DataSource As String = "") As String
        If cnnBDNom.State = ConnectionState.Open Then
        Else
            Try
                cnnBDNom.ConnectionString = modstrcnnBDNom
                cnnBDNom.Open()
                Return ""
            Catch ex As Exception
                Return ex.Message
            Finally
                cnnBDNom.Close()
                cnnBDNom.Dispose()
            End Try
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Only the drive named "C:\" is shown. If that drive is not ready, both labels keep their
    ''' earlier text.
    ''' </summary>
    Private Sub Exhibir_EspacioEnDisco()
        Dim drives() As DriveInfo
        drives = DriveInfo.GetDrives()
        For Each drive As DriveInfo In drives
            If drive.IsReady Then
                If drive.Name = "C:\" Then
                    lblTotal.Text = FormatBytes(drive.TotalSize).ToString
                    lblDisp.Text = FormatBytes(drive.TotalFreeSpace).ToString
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Picks the largest binary unit the size reaches and shows two decimals. For example, 1536
    ''' falls in the 1024 to 1048575 range, and 1536 / 1024 gives "1.50 KB". A negative size matches
    ''' no Case and returns the empty string.
    ''' </summary>
    Public Function FormatBytes(ByVal TheSize As Double)
        Dim FB As Double
        Dim TheResult As String = ""
        Try
            Select Case TheSize
                Case Is >= 1099511627776
                    FB = TheSize / 1099511627776
                    TheResult = FormatNumber(FB, 2) & " TB"
                Case 1073741824 To 1099511627775
                    FB = TheSize / 1073741824
                    TheResult = FormatNumber(FB, 2) & " GB"
                Case 1048576 To 1073741823
                    FB = TheSize / 1048576
                    TheResult = FormatNumber(FB, 2) & " MB"
                Case 1024 To 1048575
                    FB = TheSize / 1024
                    TheResult = FormatNumber(FB, 2) & " KB"
                Case 0 To 1023
                    FB = TheSize
                    TheResult = FormatNumber(FB, 2) & " bytes"
            End Select
            Return TheResult
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Loads the name of branch mSuc from column index 1 of PdvSuc. bolExiste becomes true whenever
    ''' the row is found, even if the name is then cleared.
    ''' </summary>
    Private Sub Leer_Suc()
        Try
            bolExiste = False
            mNomSuc = ""
            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()

            strPdv = "SELECT * FROM PdvSuc WHERE PdvSuc_Cve = " + PreparaStr(mSuc)
            cmdPdv = New SqlClient.SqlCommand(strPdv, cnnBDPdv)
            dapPdv.SelectCommand = New SqlClient.SqlCommand(strPdv, cnnBDPdv)
            darPdv = cmdPdv.ExecuteReader()

            If darPdv.HasRows Then
                If darPdv.Read Then
                    Try
                        mNomSuc = darPdv.GetString(1).Trim
                    Catch ex As Exception
                        mNomSuc = ""
                    End Try
                    ' The name is kept only when the 45th character of mVecPdv is "1". Otherwise
                    ' it is cleared while the branch still counts as existing.
                    If Mid(mVecPdv, 45, 1) <> "1" Then
                        mNomSuc = ""
                    End If
                    bolExiste = True
                End If
            End If

        Catch ex As Exception

        Finally
            cmdPdv.Dispose()
            dapPdv.Dispose()
            If darPdv IsNot Nothing Then darPdv.Close()
            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Switching BDPdv to single-user with ROLLBACK IMMEDIATE ends the other sessions and rolls
    ''' back their open transactions. Switching straight back to multi-user then lets new
    ''' connections in again.
    ''' </summary>
    Private Sub Eliminar_Conexiones_a_BDPdv()
        'Eliminar a todos los usuarios de la BD BDPdv
        Try
            cnnBDPdvBak.ConnectionString = modstrcnnBDPdv
            cnnBDPdvBak.Open()

            ' Each statement goes into strDatos, with its error label in strError, before
            ' Ejecutar_Comando is called.
            strDatos = "USE MASTER ALTER DATABASE BDPdv SET SINGLE_USER WITH ROLLBACK IMMEDIATE;"
            strError = "ERROR 17s = "
            Ejecutar_Comando()

            strDatos = "USE MASTER ALTER DATABASE BDPdv SET MULTI_USER WITH ROLLBACK IMMEDIATE;"
            strError = "ERROR 17t = "
            Ejecutar_Comando()

        Catch ex As Exception

        Finally
            cnnBDPdvBak.Close()
            cnnBDPdvBak.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' When the 48th character of mVecPdv is "1", ImpPdv is started only if no process by that name
    ''' is running, so repeated calls do not launch extra copies.
    ''' </summary>
    Private Sub Verifica_ImpPdv()
        If Mid(mVecPdv, 48, 1) = "1" Then

            Try
                Dim aProc = Process.GetProcessesByName("ImpPdv")

                If aProc.Length = 0 Then
                    Iniciar_ImpPdv()
                End If

            Catch ex As Exception
                strMsgLog = "Verifica_ImpPdv - " & ex.Message
                Grabar_ErrLog()
            End Try
        End If
    End Sub


End Class
