' Runs the end-of-day closing for the point-of-sale server, together with the file logging and
' backup helpers it depends on. Proceso_CierreDiario2 drives the sequence: it detaches, copies and
' reattaches the databases, updates the sale date, produces and mails reports, zips the backup and
' cleans up temporary files. The methods share form-level fields rather than passing parameters.
' Paths, dates and file names (strBKaaaammdd, strFechaBk, strPathBD2), the step counter intStep
' and the status flags bolCierreDia and bolCierreThread are all set or read across calls. Every
' log writer ends by calling Verifica_Bitacora.
Imports System.Data.SqlClient
Imports ComponentAce.Compression.Libs.zlib
Imports ComponentAce.Compression.ZipForge
Imports ComponentAce.Compression.Archiver
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Net.Mail

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads the first line of VecBak.txt into mAutPdv. A missing or empty file makes ReadLine or
    ''' TrimEnd throw, and the exception is swallowed. If mAutPdv is then Nothing or empty (VB
    ''' treats both as equal to ""), it becomes fifty "0" characters.
    ''' </summary>
    Private Sub Leer_AutBak()
        strFecBak = ""
        Try
            objStreamReader = New StreamReader(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\VecBak.txt")
            mAutPdv = objStreamReader.ReadLine.TrimEnd
            objStreamReader.Close()
        Catch ex As Exception
        End Try
        If mAutPdv = "" Then
            mAutPdv = StrDup(50, "0")
        End If
    End Sub

    ''' <summary>
    ''' Only tests that BDPdv can be reached: the connection is opened and then always closed and
    ''' disposed in Finally. If the open fails, the message is logged and End terminates the whole
    ''' process.
    ''' </summary>
    Private Sub Conectar_BdPdv()

        modstrCnnBDPdv = "Data Source=" & modSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=BDPdv;POOLING=FALSE"
        Try
            cnnBDPdvCnx.ConnectionString = modstrCnnBDPdv
            cnnBDPdvCnx.Open()
            bolErrCnx = False
        Catch Err As Exception
            bolErrCnx = True
        Finally
            cnnBDPdvCnx.Close()
            cnnBDPdvCnx.Dispose()
        End Try
        If bolErrCnx = True Then
            strMsgLog = "CIERRA SERVIDOR POS - No hay conexión a la Base de Datos BDPdv..."
            Grabar_ErrLog()
            End
        End If
    End Sub

    ''' <summary>
    ''' Logs strMsgLog, shows it in a message window for intSleep milliseconds, then ends the
    ''' process, so nothing after a call to this method runs.
    ''' </summary>
    Private Sub Cerrar_Svr()
        Beep()
        Grabar_SvrLog()
        Dim frmSvr_msgConecBox As New frmSvr_msgConec
        frmSvr_msgConecBox.Show(strMsgLog)
        Threading.Thread.Sleep(intSleep)
        frmSvr_msgConecBox.Close()
        End
    End Sub

    ''' <summary>
    ''' strLinea stays "" when SvrBak.txt is missing or empty, because the exception from ReadLine
    ''' or TrimEnd is swallowed.
    ''' </summary>
    Private Sub Leer_SvrBak()
        strLinea = ""
        Try
            objStreamReader = New StreamReader(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\SvrBak.txt")
            strLinea = objStreamReader.ReadLine.TrimEnd
            objStreamReader.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deleting the file first means Bitacora_Cierre.log only ever holds the single line written
    ''' below. Kill raises an error when the file does not exist, and that error is ignored.
    ''' </summary>
    Private Sub Grabar_Cierre()
        Try
            Kill((Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Bitacora_Cierre.log"))
        Catch Err As Exception
        End Try
        Try
            ' The leading 0 or 1 in the date pattern is copied into the line as a literal status
            ' marker. Status "0" also records intStep, separated from the sale date by "|". Any
            ' other strStaCie value writes nothing and leaves the log deleted.
            Select Case strStaCie
                Case "0"
                    Dim objskFileLog As StreamWriter
                    objskFileLog = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Bitacora_Cierre.log", True)
                    strLin = Format(Now, "0dd-MMM-yyyy  HH:mm:ss  ") & intStep.ToString & "|" & Format(mdatFecVta, "dd-MMM-yyyy")
                    strLin = strLin.ToUpper
                    objskFileLog.WriteLine(strLin, True)
                    objskFileLog.Close()
                Case "1"
                    Dim objskFileLog As StreamWriter
                    objskFileLog = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Bitacora_Cierre.log", True)
                    strLin = Format(Now, "1dd-MMM-yyyy  HH:mm:ss") & "|" & Format(mdatFecVta, "dd-MMM-yyyy")
                    strLin = strLin.ToUpper
                    objskFileLog.WriteLine(strLin, True)
                    objskFileLog.Close()
            End Select
        Catch ex As Exception
        End Try
        Verifica_Bitacora()
    End Sub

    ''' <summary>
    ''' Appends one upper-cased timestamped line with strMsgLog to Bitacora_SvrPdv.log.
    ''' Grabar_ErrLog below writes to the same file in the same format, so errors and events share
    ''' one log.
    ''' </summary>
    Private Sub Grabar_SvrLog()
        Try
            Dim objskFileLog As StreamWriter
            objskFileLog = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Bitacora_SvrPdv.log", True)
            objskFileLog.WriteLine(Format(Now, "dd-MMM-yyyy  HH:mm:ss  ").ToUpper & strMsgLog, False)
            objskFileLog.Close()
        Catch ex As Exception
        End Try
        Verifica_Bitacora()
    End Sub

    Private Sub Grabar_ErrLog()
        Try
            Dim objskFileLog As StreamWriter
            objskFileLog = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Bitacora_SvrPdv.log", True)
            objskFileLog.WriteLine(Format(Now, "dd-MMM-yyyy  HH:mm:ss  ").ToUpper & strMsgLog, False)
            objskFileLog.Close()
        Catch ex As Exception
        End Try
        Verifica_Bitacora()
    End Sub

    ''' <summary>
    ''' The steps must keep this order: connections are dropped before detaching, files are copied
    ''' only while detached, and databases are reattached before any query. The Sleep calls give the
    ''' server time between detach, copy and attach. After each critical phase bolCierreDia is
    ''' checked; Respaldar_BDPdv clears it when its copy fails. Every exit path, early or final,
    ''' resets bolCierreThread to False. intStep goes into the log, e.g. "CIERRE INTERRUMPIDO - 5".
    ''' </summary>
    Private Sub Proceso_CierreDiario2()

        strTipo = "P"
        strActividad = "Proceso automático Operación: Cierre diario. Se creó " & strBKaaaammdd
        Registra_seguridad()
        ' Marks a closing in progress; cleared on every return from this method.
        bolCierreThread = True
        '\\\\\\\\\\\\\\\\\\\\\\ZONA CRITICA\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\
        intStep = 1
        Asignar_conexion()
        Eliminar_Conexiones_a_BDPdv()
        Threading.Thread.Sleep(intSleep)
        Separar_BD()
        Threading.Thread.Sleep(intSleep)
        Respaldar_BDPdv()
        Adjuntar_BD()
        Threading.Thread.Sleep(intSleep)
        Borrar_SierraBdPdvBak()
        intStep = 2
        pbar1.PerformStep()
        Borrar_BDPdvTemp()
        Borrar_BKPdv()
        Asignar_conexion2()
        Separar_BD2()
        Threading.Thread.Sleep(intSleep)
        Copiar_BD2()
        Threading.Thread.Sleep(intSleep)
        Separar_BD2()
        Threading.Thread.Sleep(intSleep)
        Respaldar_CopSeg()
        Threading.Thread.Sleep(intSleep)
        Adjuntar_BD()
        Threading.Thread.Sleep(intSleep)
        ' On failure after the copy phase, the main connection is reattached and the date restored
        ' before leaving, so the point of sale can keep working.
        If bolCierreDia = False Then
            strMsgLog = "CIERRE INTERRUMPIDO - " & intStep.ToString
            Grabar_SvrLog()
            Asignar_conexion()
            Adjuntar_BD()
            Actualizar_FechaBD()
            bolCierreThread = False
            Exit Sub
        End If
        '\\\\\\\\\\\\\\\\\\\\\\ ZONA CRITICA HASTA AQUI-ABRIR DELIVERY \\\\\\\\\\\\\\\\\\\\\\\\\\\\\
        intStep = 3
        Actualizar_FechaBD()
        intStep = 4
        ' Borrar_InfoBD runs only when the dated copy of the data file exists; without it the
        ' closing stops after restoring the date.
        strPathBak = strPathSierraDocs & strPathBD2 & "BDPdv" & strFechaBk & "_Data.MDF"
        If File.Exists(strPathBak) Then
            Borrar_InfoBD()
        Else
            ' The "a" suffix tells this exit ("4a") apart from a failure logged at step 4
            ' elsewhere.
            strMsgLog = "CIERRE INTERRUMPIDO - " & intStep.ToString & "a"
            Grabar_SvrLog()
            Actualizar_FechaBD()
            bolCierreThread = False
            Exit Sub
        End If
        Asignar_conexion2()
        intStep = 5
        Separar_BD2()
        Threading.Thread.Sleep(intSleep)
        Adjuntar_BD()
        Threading.Thread.Sleep(intSleep)
        If bolCierreDia = False Then
            strMsgLog = "CIERRE INTERRUMPIDO - " & intStep.ToString
            Grabar_SvrLog()
            Actualizar_FechaBD()
            bolCierreThread = False
            Exit Sub
        End If
        ' Reports and later steps run against the second database; the previous string is put back
        ' near the end, or before the date is updated at the exit at step 8.
        modstrcnnBDPdvAnt = modstrcnnBDPdv
        modstrcnnBDPdv = modstrcnnBDPdv2
        If bolExisteVta = True Then
            intStep = 6
            Generar_Reportes()
            intStep = 7
            Enviar_ReportesPos()
        End If
        ' Character 43 of mVecPdv acts as a "1"/other switch for running Registrar_EyS.
        If Mid(mVecPdv, 43, 1) = "1" Then
            Registrar_EyS()
        End If
        intStep = 8
        Separar_BD()
        Threading.Thread.Sleep(intSleep)
        If bolCierreDia = False Then
            strMsgLog = "CIERRE INTERRUMPIDO - " & intStep.ToString
            Grabar_SvrLog()
            modstrcnnBDPdv = modstrcnnBDPdvAnt
            Actualizar_FechaBD()
            bolCierreThread = False
            Exit Sub
        End If
        ' With sales, the zip is built and mailed. Without sales, it is built only when character
        ' 29 of mVecPdv is "1", and it is never mailed.
        If bolExisteVta = True Then
            intStep = 9
            Respaldar_BD()
            intStep = 10
            Enviar_Respaldo()
            Threading.Thread.Sleep(intSleep)
        Else
            If Mid(mVecPdv, 29, 1) = "1" Then
                intStep = 9
                Respaldar_BD()
            End If
        End If
        ' Runs after the zip may have been mailed, so the attachment has been released by
        ' Enviar_EmailBak before the file is deleted.
        Borrar_BKPdv()
        Asignar_conexion()
        modstrcnnBDPdv = modstrcnnBDPdvAnt
        bolCierreThread = False
        '\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\ FIN CIERRE DIARIO \\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\
        Beep()
        ' Set only when the closing reaches its end.
        bolCierreDia = True

    End Sub

    ''' <summary>
    ''' Overwrites FechaVenta.txt with the sale date in the current culture's short date format.
    ''' Opening the writer is inside the Try, so it may not exist when Close runs in the Catch.
    ''' </summary>
    Private Sub Crear_FechaVenta()
        strRuta = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\Reps\"
        strLinea = ""
        Try
            objStreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strRuta & "FechaVenta.txt", False)
            strLinea = mdatFecVta.ToShortDateString
            objStreamWriter.WriteLine(strLinea)
            objStreamWriter.Close()
        Catch Err As Exception
            objStreamWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Copies the dated data and log files from the fixed C: drive folders into Bak under undated
    ''' names. On failure it logs, and it leaves bolCierreDia unchanged instead of clearing it.
    ''' </summary>
    Private Sub Respaldar_BDenBak()
        strBDData = strBDPdv & "_Data.MDF"
        strBDLdf = strBDPdv & "_Log.LDF"
        '--------------------------------------Respaldo de archivos.
        Try
            FileCopy("c:\SierraDocs\Pdv\Pdf\BdPdv\BdPdv" & strFechaBk & "_Data.MDF", "C:\SierraBD\Pdv\Bak\BdPdv_Data.MDF")
            FileCopy("c:\SierraDocs\Pdv\Pdf\BdPdv\BdPdv" & strFechaBk & "_Log.LDF", "C:\SierraBD\Pdv\Bak\BdPdv_Log.Ldf")
            bolCierreDia = True
        Catch Err As Exception
            strMsgLog = "ERROR 17 Respaldar BDenBak - " & Err.Message
            Grabar_ErrLog()
        End Try
    End Sub

    ''' <summary>
    ''' Copies the live data and log files into the Bak folder, inserting strFechaBk before the
    ''' suffix: strBDPdv "BDPdv" gives "BDPdv" &amp; strFechaBk &amp; "_Data.MDF". The success or
    ''' failure sets bolCierreDia, which Proceso_CierreDiario2 checks after the first critical
    ''' phase.
    ''' </summary>
    Private Sub Respaldar_BDPdv()
        pbar1.PerformStep()
        strBDData = strBDPdv & "_Data.MDF"
        strBDLdf = strBDPdv & "_Log.LDF"
        '--------------------------------------Respaldo de archivos.
        Try
            FileCopy(modPathBD & "\Pdv\" & strBDData, strPathBd & "\Bak\" & strBDPdv & strFechaBk & "_Data.MDF")
            FileCopy(modPathBD & "\Pdv\" & strBDLdf, strPathBd & "\Bak\" & strBDPdv & strFechaBk & "_Log.LDF")
            bolCierreDia = True
        Catch Err As Exception
            strMsgLog = "ERROR 17 Respaldar_BDPdv - " & Err.Message
            Grabar_ErrLog()
            bolCierreDia = False
        End Try
    End Sub

    ''' <summary>
    ''' Resets to the main connection before updating the date, so the update always targets it
    ''' whichever connection string was active.
    ''' </summary>
    Private Sub Actualizar_FechaBD()
        Asignar_conexion()
        Actualizar_Fecha()
    End Sub

    ''' <summary>
    ''' Selects employees with aAut "7" and walks them in aCve order. It mails the backup to each
    ''' one with an email whose report flag is set. Failures show only in the log and in strMensaje.
    ''' </summary>
    Private Sub Enviar_Respaldo()
        pbar1.PerformStep()
        Cursor.Current = Cursors.WaitCursor
        strEmp = "SELECT * FROM vwEmp  WHERE aAut = " & PreparaStr("7") & " ORDER BY aCve"
        Exhibir_Emp()
        strVector = ""
        For intI = 0 To davEmp.Count - 1
            Try
                dr1 = dasEmp.Tables("tabEmp").Rows(intI)
                Try
                    strNumEmp = dr1.Item("aCve")
                Catch ex As Exception
                    strNumEmp = ""
                End Try
                Try
                    strVecEmp = dr1.Item("aVec")
                    ' The 54-character strVecRep joins aVec characters 11–49, 100–111 and 123–125.
                    ' Position 47 therefore falls in the second piece: 47 − 39 = 8, which is aVec
                    ' character 107.
                    strVecRep = Mid(strVecEmp, 11, 39) & Mid(strVecEmp, 100, 12) & Mid(strVecEmp, 123, 3)
                Catch ex As Exception
                    strVecEmp = StrDup(200, "0")
                    strVecRep = StrDup(54, "0")
                End Try
                Try
                    strEmail1 = dr1.Item("aEmail").trim
                Catch ex As Exception
                    strEmail1 = ""
                End Try
            Catch Err As Exception
                strMsgLog = "ERROR Enviar_Respaldo - " & Err.Message
                Grabar_ErrLog()
            End Try
            If strEmail1 <> "" Then
                ' The first employee with an email is always added to strVector. Later ones are
                ' added only when their flag at position 47 is "1".
                If strVector = "" Then
                    strVector = strNumEmp
                Else
                    If Mid(strVecRep, 47, 1) = "1" Then
                        strVector = strVector & "," & strNumEmp
                    End If
                End If
                bolInter = False
                modNombreEmpresa = modNombreEmpresa.Trim
                If Mid(strVecRep, 47, 1) = "1" Then
                    Enviar_EmailBak()
                    mMsgEmi = mMsgEmi.Trim
                    If bolInter = True Then
                        strMensaje = ""
                    Else
                        Beep()
                        strMensaje = "No se envió correo.  Error en internet - Pol."
                        strMsgLog = "ERROR No se envió correo - Problema de internet"
                        Grabar_ErrLog()
                    End If
                End If
            End If
        Next
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sends the zip named strBKaaaammdd to strEmail1. bolInter ends True only when Send succeeds,
    ''' which is what Enviar_Respaldo checks. Every failure is logged instead of raised.
    ''' </summary>
    Private Sub Enviar_EmailBak()
        Dim mailMessage As MailMessage
        Dim mailClient As SmtpClient
        Dim attached As Attachment = Nothing
        Cursor.Current = Cursors.WaitCursor
        Try
            bolInter = False
            modNombreEmpresa = modNombreEmpresa.Trim
            intSsl = mSegSmtp
            ' mSegSmtp 1 turns SSL off. 0 and any other value turn it on.
            Select Case intSsl
                Case 0
                    bolSsl = True
                Case 1
                    bolSsl = False
                Case Else
                    bolSsl = True
            End Select
            Try
                mailClient = New SmtpClient()
                mailMessage = New MailMessage()
                mailClient.Credentials = New System.Net.NetworkCredential(mDeEmi, mPswEmi)
                mailClient.Port = mPtoSmtp
                mailClient.Host = mSvrSmtp
                mailClient.EnableSsl = bolSsl

                mailMessage = New MailMessage
                With mailMessage
                    .From = New MailAddress(mDeEmi)
                    .To.Add(strEmail1)
                    .Subject = "Respaldo venta del " & mdatFecVta.ToShortDateString   'Asunto del correo
                    .Body = "Respaldo venta del " & mdatFecVta.ToShortDateString & "  " & vbCrLf & mMsgEmi
                    strPath1 = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\" & strBKaaaammdd
                    ' If the zip cannot be attached, the error is logged and the mail is still
                    ' sent without it.
                    Try
                        attached = New Attachment(strPath1)
                        .Attachments.Add(attached)
                    Catch Err As Exception
                        strMsgLog = "ERROR 25 1.enviar_EmailBak - " & Err.Message
                        Grabar_ErrLog()
                    End Try
                End With
                Try
                    mailClient.Send(mailMessage)
                    bolInter = True
                Catch Err As Exception
                    strMsgLog = "ERROR 25 2.enviar_EmailBak - " & Err.ToString
                    Grabar_SvrLog()
                Finally
                    ' Disposing the attachments releases the zip file so Borrar_BKPdv can delete
                    ' it later, whether or not the mail was sent.
                    mailMessage.Attachments.Dispose()
                    mailClient.Dispose()
                End Try
            Catch ex As Exception
                strMsgLog = "ERROR 25 3.enviar_EmailBak - " & ex.ToString
                Grabar_SvrLog()
            End Try
        Catch ex As Exception
            strMsgLog = "ERROR 25 4.enviar_EmailBak - " & ex.ToString
            Grabar_SvrLog()
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Removes today's zip, the RepsAnt folder with its contents, and then every remaining
    ''' top-level .zip in the Pdf folder, whatever its date. Each failed deletion is ignored.
    ''' </summary>
    Private Sub Borrar_BKPdv()

        strRuta = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf"
        Try
            Kill(strRuta & "\" & strBKaaaammdd)
        Catch Err As Exception
        End Try
        strRuta = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\Reps\RepsAnt"
        Try
            Directory.Delete(strRuta, True)
        Catch
        End Try
        Dim lista As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf", FileIO.SearchOption.SearchTopLevelOnly, "*.zip")
        For Each s As String In lista
            datFec = FileDateTime(s)
            intDias = DateDiff(DateInterval.Day, datFec, Now)
            Try
                System.IO.File.Delete((s))
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Deletes every file in the temporary database folder. Kill raises an error when nothing
    ''' matches, and that error is ignored.
    ''' </summary>
    Private Sub Borrar_BDPdvTemp()
        Try
            Kill(strPathSierraDocs & strPathBD2 & "*.*")
        Catch Err As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the zip strBKaaaammdd from subfolders of Pdf, copies it to the yearly backup folder
    ''' and, if configured, to mSvrBak. It then empties the temporary database folder and calls
    ''' Respaldar_Notas.
    ''' </summary>
    Private Sub Respaldar_BD()
        pbar1.PerformStep()
        strRuta = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf"
        Change_Perms(strRuta)
        ' The zip is created relative to the current directory. strRuta starts with the same drive
        ' letter, so later Mid(CurDir(), 1, 2) calls still return that drive.
        ChDir(strRuta)                                      'Poner ruta desde donde se realizan los zip.
        Try
            With ZipForge
                .FileName = strBKaaaammdd
                .OpenArchive(FileMode.Create)
                .BaseDir = strRuta
                Dim dir As String
                For Each dir In My.Computer.FileSystem.GetDirectories(strRuta)
                    ' Rebuilds each folder path on the current drive. For example,
                    ' "C:\SierraDocs\Pdv\Pdf\Reps" under a D: current directory becomes
                    ' "D:\SierraDocs\Pdv\Pdf\Reps", so it matches the Case values below.
                    strArch = Mid(CurDir(), 1, 2) & Mid(dir, 3).Replace("/", "\")
                    ' intSta 0 zips the BdPdv and Reps folders, 1 zips only BdPdv, and any other
                    ' value produces an archive with no folders added.
                    Select Case intSta
                        Case 0
                            Select Case strArch
                                Case Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\BdPdv", Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\Reps"
                                    Try
                                        .AddFiles(strArch)
                                    Catch Err As Exception
                                        strMsgLog = "ERROR Respaldar_BD - " & Err.Message
                                        Grabar_ErrLog()
                                    End Try
                                Case Else
                            End Select
                        Case 1
                            Select Case strArch
                                Case Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\BdPdv"
                                    Try
                                        .AddFiles(strArch)
                                    Catch Err As Exception
                                        strMsgLog = "ERROR Respaldar_BD - " & Err.Message
                                        Grabar_ErrLog()
                                    End Try
                                Case Else
                            End Select
                    End Select
                Next
            End With
        Catch Err As Exception
            strMsgLog = "ERROR Respaldar_BD - " & Err.Message
            Grabar_ErrLog()
        Finally
            ' Closing in Finally finalizes the archive even after an error, so the copies below
            ' see a complete file.
            ZipForge.CloseArchive()
        End Try
        Try
            ' The yearly copy overwrites a same-named file. The copy to mSvrBak below does not, so
            ' an existing file there fails and is logged.
            File.Copy(strRuta & "\" & strBKaaaammdd, strPathBdBk & "\" & modAno & "\" & strBKaaaammdd, True)
        Catch Err As Exception
            strMsgLog = "ERROR 24 Respaldar_BD - " & Err.Message
            Grabar_ErrLog()
        End Try

        If mSvrBak <> "" Then
            Try
                File.Copy(strRuta & "\" & strBKaaaammdd, mSvrBak & "\BakPdv\" & modAno & "\" & strBKaaaammdd, False)
            Catch Err As Exception
                strMsgLog = "ERROR 24 Respaldar_BD - " & Err.Message
                Grabar_ErrLog()
            End Try
        End If
        strRuta = Mid(CurDir(), 1, 2) & "\SierraDocs" & strPathBD2
        Try
            Kill(strRuta & "*.*")           'Borrar archivos en Bd
        Catch Err As Exception
        End Try
        Respaldar_Notas()
    End Sub

End Class
