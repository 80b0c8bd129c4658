Imports System.IO
Imports System.Data.SqlClient
Imports ComponentAce.Compression.ZipForge
Imports ComponentAce.Compression.Archiver
Imports dllActualizaBDPdv.comercio
Imports System.Security.AccessControl

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grants the account running the process full control over the given folder, inherited by its
    ''' subfolders and files. It reads the folder's current ACL, adds an allow rule and writes the
    ''' ACL back. Any failure, such as lacking the right to change permissions or a missing folder,
    ''' is swallowed, so callers always continue.
    ''' </summary>
    Public Sub Change_Perms(ByVal strCarpeta As String)
        Try
            Dim strUsuario As String = System.Security.Principal.WindowsIdentity.GetCurrent().Name
            Dim dirInfo As DirectoryInfo

            dirInfo = New DirectoryInfo(strCarpeta)

            Dim dirSecurity As New DirectorySecurity
            ' The rule is added to the folder's existing ACL rather than replacing it, because the
            ' empty DirectorySecurity created above is overwritten here.
            dirSecurity = dirInfo.GetAccessControl
            dirSecurity.AddAccessRule(New FileSystemAccessRule(strUsuario, FileSystemRights.FullControl,
                    InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit,
                    PropagationFlags.None, AccessControlType.Allow))
            ' Nothing changes on disk until SetAccessControl writes the modified ACL back.
            dirInfo.SetAccessControl(dirSecurity)

        Catch ex As Exception
        End Try

        Try
            Dim strUsuario As String = System.Security.Principal.WindowsIdentity.GetCurrent().Name
            Dim dirInfo As DirectoryInfo

            dirInfo = New DirectoryInfo(strCarpeta)

            Dim dirSecurity As New DirectorySecurity
            dirSecurity = dirInfo.GetAccessControl
            dirSecurity.AddAccessRule(New FileSystemAccessRule(strUsuario, FileSystemRights.FullControl,
                    InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit,
                    PropagationFlags.None, AccessControlType.Allow))
            dirInfo.SetAccessControl(dirSecurity)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Zips the notes folder for year modAno into Notas_&lt;modAno&gt;.zip inside the Notas folder.
    ''' It then copies the archive to BakNotas on the current drive and, when mSvrBak is set, to the
    ''' backup server's folder for that year. Finally it deletes the zip files in the Notas folder.
    ''' </summary>
    Private Sub Respaldar_Notas()

        ' Mid(CurDir(), 1, 2) takes the drive letter and colon of the current directory, so
        ' "D:\App" gives "D:". Every path here is therefore on the working directory's drive.
        strRuta = Mid(CurDir(), 1, 2) + "\SierraDocs\Pdv\Pdf\Notas\"
        ' Changing directory keeps the drive unchanged, so later CurDir prefixes still match. The
        ' copies below look for the archive in strRuta, the folder set here.
        ChDir(strRuta)

        Try
            ZipForge.FileName = "Notas_" + modAno + ".zip"
            ZipForge.OpenArchive(FileMode.Create)
            ZipForge.BaseDir = strRuta
            ' Each subdirectory path is rebuilt with the drive prefix and backslashes, then
            ' compared with Notas\<modAno>. Only an exact match is added, so folders for other
            ' years stay out of this archive.
            For Each strActualDir As String In My.Computer.FileSystem.GetDirectories(strRuta)

                strArch = Mid(CurDir(), 1, 2) & Mid(strActualDir, 3).Replace("/", "\")
                Select Case strArch
                    Case Mid(CurDir(), 1, 2) + "\SierraDocs\Pdv\Pdf\Notas\" + modAno
                        ZipForge.AddFiles(strArch)
                End Select
            Next
        Catch ex As Exception
            strMsgLog = "ERROR Respaldar_notas - " + ex.Message
            Grabar_ErrLog()
            ' A broken archive is neither copied over the last good backup nor followed by the delete.
            Exit Sub
        Finally
            ' Finally also runs on the Exit Sub in the Catch, so the archive is closed on both
            ' paths.
            ZipForge.CloseArchive()
        End Try
        ' strArch is reused and now holds only the zip file name for the copies.
        strArch = "Notas_" + modAno + ".zip"

        Try
            ' FileCopy replaces an existing file of the same name, so BakNotas holds one archive
            ' per year, refreshed on each run.
            FileCopy(strRuta + "\" + strArch, Mid(CurDir(), 1, 2) + "\BakNotas\" + strArch)
        Catch ex As Exception
            strMsgLog = "ERROR 24 Respaldar_notas - " + ex.Message
            Grabar_ErrLog()
        End Try

        ' An empty mSvrBak means no backup server is set. The BakPdv\<modAno> folder must already
        ' exist there; otherwise the copy fails and is only logged.
        If mSvrBak <> "" Then
            Try
                FileCopy(strRuta + "\" + strArch, mSvrBak + "\BakPdv\" + modAno + "\" + strArch)
            Catch ex As Exception
                strMsgLog = "ERROR 24 Respaldar_notas - " + ex.Message
                Grabar_ErrLog()
            End Try
        End If

        strRuta = Mid(CurDir(), 1, 2) + "\SierraDocs\Pdv\Pdf\Notas\"
        Try
            ' The local archive is removed whether or not the copies above succeeded. A failed
            ' delete is ignored.
            Kill(strRuta + "\*.zip")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the attach and detach statements for the live BDPdv database and two connection
    ''' strings, one to BDPdv and one to master. Separar_BD and Adjuntar_BD run their statements
    ''' through the master string.
    ''' </summary>
    Private Sub Asignar_conexion()
        pbar1.PerformStep()

        ' The attach expects the data and log files to be named <db>_Data.mdf and <db>_Log.ldf
        ' inside strPathBd.
        strConecBD = "EXEC sp_attach_db '" + modstrBDPdv + "', '" + strPathBd + "\" + modstrBDPdv + "_Data.mdf', '" + strPathBd + "\" + modstrBDPdv + "_Log.ldf'"
        ' The 'true' argument to sp_detach_db skips updating statistics before the detach.
        strDesconecBD = "EXEC sp_detach_db '" + modstrBDPdv + "', 'true'"

        strServer = modSvrSql
        ' POOLING=FALSE makes Close end the server session, so no idle pooled connection keeps the
        ' database in use.
        strCnnBD = "Data Source=" + modSvrSql + ";User ID=sa;Password=" + modPswSql + ";Initial Catalog=" + modstrBDPdv + ";POOLING=FALSE"
        strCnnBDm = "Data Source=" + modSvrSql + ";User ID=sa;Password=" + modPswSql + ";Initial Catalog=master"
    End Sub

    ''' <summary>
    ''' Does the same as Asignar_conexion for the dated copy BDPdv&lt;strFechaBk&gt;. It overwrites
    ''' strConecBD, strDesconecBD and strCnnBDm, so whichever of the two ran last decides which
    ''' database Separar_BD and Adjuntar_BD act on.
    ''' </summary>
    Private Sub Asignar_conexion2()
        pbar1.PerformStep()
        modstrBDPdv2 = "BDPdv" + strFechaBk
        ' The data file path uses strPathBD2, while the log path is fixed to \Pdv\Pdf\BdPdv\. Both
        ' point to the same folder only when strPathBD2 holds that folder.
        strConecBD = "EXEC sp_attach_db '" + modstrBDPdv2 + "', '" + strPathSierraDocs + strPathBD2 + modstrBDPdv2 + "_Data.mdf', '" + strPathSierraDocs + "\Pdv\Pdf\BdPdv\" + modstrBDPdv2 + "_Log.ldf'"
        strDesconecBD = "EXEC sp_detach_db '" + modstrBDPdv2 + "', 'true'"

        strServer = modSvrSql
        strCnnBD2 = "Data Source=" + modSvrSql + ";User ID=sa;Password=" + modPswSql + ";Initial Catalog=" + modstrBDPdv2 + ";POOLING=FALSE"
        strCnnBDm = "Data Source=" + modSvrSql + ";User ID=sa;Password=" + modPswSql + ";Initial Catalog=master"
    End Sub

    ''' <summary>
    ''' Runs strDesconecBD through a connection to master. It reports the outcome through
    ''' bolCierreDia instead of a return value, and a failure is logged as error 22.
    ''' </summary>
    Private Sub Separar_BD()
        pbar1.PerformStep()
        cnnBD.ConnectionString = strCnnBDm
        Try
            cnnBD.Open()
            cmdDatos.Connection = cnnBD
            cmdDatos.CommandText = strDesconecBD
            cmdDatos.ExecuteNonQuery()
            bolCierreDia = True
        Catch ex As Exception
            strMsgLog = "ERROR 22 Separar_BD - " + ex.Message
            Grabar_ErrLog()
            bolCierreDia = False
        Finally
            cmdDatos.Dispose()
        End Try
        cmdDatos.Dispose()
        ' The master connection is closed after the Try, so it is also closed when the detach
        ' fails.
        cnnBD.Close()
        cnnBD.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the same detach as Separar_BD, but a failure, such as the database not being attached,
    ''' writes no log and leaves bolCierreDia unchanged.
    ''' </summary>
    Private Sub Separar_BD2()
        pbar1.PerformStep()
        cnnBD.ConnectionString = strCnnBDm
        Try
            cnnBD.Open()
            cmdDatos.Connection = cnnBD
            cmdDatos.CommandText = strDesconecBD
            cmdDatos.ExecuteNonQuery()
            bolCierreDia = True
        Catch ex As Exception
        Finally
            cmdDatos.Dispose()
        End Try
        cmdDatos.Dispose()
        cnnBD.Close()
        cnnBD.Dispose()
    End Sub


    ''' <summary>
    ''' Runs strConecBD through master, so Asignar_conexion or Asignar_conexion2 must have built the
    ''' statement first. bolCierreDia reports the result, and a failure is logged as error 23.
    ''' </summary>
    Private Sub Adjuntar_BD()
        pbar1.PerformStep()
        cnnBD.ConnectionString = strCnnBDm
        Try
            cnnBD.Open()
            cmdDatos.Connection = cnnBD
            cmdDatos.CommandText = strConecBD
            cmdDatos.ExecuteNonQuery()
            bolCierreDia = True
        Catch ex As Exception
            strMsgLog = "ERROR 23 Adjuntar_BD - " + ex.Message
            Grabar_ErrLog()
            bolCierreDia = False
        Finally
            cmdDatos.Dispose()
        End Try
        cmdDatos.Dispose()
        cnnBD.Close()
        cnnBD.Dispose()
    End Sub
    ''' <summary>
    ''' Copies the live data and log files from modPathBD\Pdv twice. One pair goes to the SierraDocs
    ''' backup folder under dated names; the other goes to strPathBd\Bak under the plain names,
    ''' replacing the previous pair. SQL Server holds the files open while the database is attached,
    ''' so these copies succeed only after a detach.
    ''' </summary>
    Private Sub Copiar_BD()
        pbar1.PerformStep()
        ' With strBDPdv "BDPdv", the source files are BDPdv_Data.MDF and BDPdv_Log.LDF, and the
        ' dated copies become BDPdv<strFechaBk>_Data.MDF and BDPdv<strFechaBk>_Log.LDF.
        strBDData = strBDPdv + "_Data.MDF"
        strBDLdf = strBDPdv + "_Log.LDF"

        Try
            FileCopy(modPathBD + "\Pdv\" + strBDData, strPathSierraDocs + strPathBD2 + strBDPdv + strFechaBk + "_Data.MDF")
            FileCopy(modPathBD + "\Pdv\" + strBDLdf, strPathSierraDocs + strPathBD2 + strBDPdv + strFechaBk + "_Log.LDF")

            FileCopy(modPathBD + "\Pdv\" + strBDData, strPathBd + "\Bak\" + strBDPdv + "_Data.MDF")
            FileCopy(modPathBD + "\Pdv\" + strBDLdf, strPathBd + "\Bak\" + strBDPdv + "_Log.LDF")
            ' A failure in any of the four copies skips the rest and sets bolCierreDia to False.
            bolCierreDia = True
        Catch ex As Exception
            strMsgLog = "ERROR 17 Copiar_BD - " + ex.Message
            Grabar_ErrLog()
            bolCierreDia = False
        End Try
    End Sub

    ''' <summary>
    ''' Zips the BdPdv backup folder into the archive named by strBKaaaammdd. It copies the archive
    ''' into the year folders under strPathCs and strPathBdBk, then calls Borrar_BKPdv even if both
    ''' copies failed.
    ''' </summary>
    Private Sub Respaldar_CopSeg()

        strRuta = Mid(CurDir(), 1, 2) + "\SierraDocs\Pdv\Pdf"

        ' Permissions on the Pdf folder are widened before the archive is written into it.
        Change_Perms(strRuta)

        ChDir(strRuta)

        Try
            ZipForge.FileName = strBKaaaammdd
            ZipForge.OpenArchive(FileMode.Create)
            ZipForge.BaseDir = strRuta
            For Each strActualDir As String In My.Computer.FileSystem.GetDirectories(strRuta)

                strArch = Mid(CurDir(), 1, 2) & Mid(strActualDir, 3).Replace("/", "\")
                ' Only the BdPdv subfolder is archived. A failed AddFiles is logged and the loop
                ' goes on.
                Select Case strArch
                    Case Mid(CurDir(), 1, 2) + "\SierraDocs\Pdv\Pdf\BdPdv"
                        Try
                            ZipForge.AddFiles(strArch)
                        Catch ex As Exception
                            strMsgLog = "ERROR Respaldar CopSeg - " + ex.Message
                            Grabar_ErrLog()
                        End Try
                End Select
            Next
        Catch ex As Exception
            strMsgLog = "ERROR Respaldar CopSeg - " + ex.Message
            Grabar_ErrLog()
        Finally
            ZipForge.CloseArchive()
        End Try

        Try
            ' With overwrite set to False, the copy fails and is only logged when an archive with
            ' the same name already exists for that year.
            System.IO.File.Copy(strRuta + "\" & strBKaaaammdd, strPathCs + "\" + modAno + "\" & strBKaaaammdd, False)
        Catch ex As Exception
            strMsgLog = "ERROR 24 Respaldar CopSeg - " + ex.Message
            Grabar_ErrLog()
        End Try
        Try
            System.IO.File.Copy(strRuta + "\" & strBKaaaammdd, strPathBdBk + "\" + modAno + "\" & strBKaaaammdd, False)
        Catch ex As Exception
            strMsgLog = "ERROR 24 Respaldar CopSeg - " + ex.Message
            Grabar_ErrLog()
        End Try
        Borrar_BKPdv()
    End Sub

    ''' <summary>
    ''' Makes a dated copy of BDPdv on the same server. It takes a copy-only backup to a .bak file,
    ''' restores it as BDPdv&lt;strFechaBk&gt; with its files moved into the BdPdv folder, and
    ''' deletes the .bak. Each statement goes through Ejecutar_Comando over cnnBDPdvBak, which is
    ''' opened first.
    ''' </summary>
    Private Sub Copiar_BD2()

        Try
            Try
                'Conexion con la BDPdv
                cnnBDPdvBak.ConnectionString = modstrcnnBDPdv
                cnnBDPdvBak.Open()

                'Copia de la Base de Datos en Disco c:
                strFecBak = "BDPdv" + strFechaBk + ".bak"

                ' Single-user mode with ROLLBACK IMMEDIATE disconnects other sessions and rolls
                ' back their open transactions. The next statement returns the database to
                ' multi-user mode at once.
                strDatos = "USE MASTER ALTER DATABASE BDPdv SET SINGLE_USER WITH ROLLBACK IMMEDIATE;"
                strError = "ERROR 17a = "
                Ejecutar_Comando()

                strDatos = "USE MASTER ALTER DATABASE BDPdv SET MULTI_USER WITH ROLLBACK IMMEDIATE;"
                strError = "ERROR 17d = "
                Ejecutar_Comando()

                ' COPY_ONLY keeps this backup out of the regular backup chain, so later
                ' differential and log backups are unaffected. RESTORE FILELISTONLY in the same
                ' batch only lists the backup's logical files. These SQL paths are fixed to drive
                ' C:.
                strDatos = "USE MASTER BACKUP DATABASE BDPdv TO DISK = 'c:\SierraDocs\Pdv\Pdf\BdPdv\" + strFecBak + "' WITH COPY_ONLY; RESTORE FILELISTONLY FROM DISK = 'c:\SierraDocs\Pdv\Pdf\BdPdv\BDPdv" + strFechaBk + ".bak'"
                strError = "ERROR 17b = "
                Ejecutar_Comando()

                ' The MOVE clauses need the backup's logical file names to be BDPdv and BDPdv_log.
                ' REPLACE overwrites any existing database with the target name. For example,
                ' strFechaBk "X" gives database BDPdvX with files BDPdvX_Data.MDF and
                ' BDPdvX_Log.LDF.
                strDatos = "USE MASTER RESTORE DATABASE BDPdv" + strFechaBk + " FROM DISK = 'c:\SierraDocs\Pdv\Pdf\BdPdv\" + strFecBak + "' WITH REPLACE, MOVE 'BDPdv' TO 'c:\SierraDocs\Pdv\Pdf\BdPdv\BDPdv" + strFechaBk + "_Data.MDF', MOVE 'BDPdv_log' TO 'c:\SierraDocs\Pdv\Pdf\BdPdv\BDPdv" + strFechaBk + "_Log.LDF'"
                strError = "ERROR 17c = "
                ' Ejecutar_Comando logs a failure and returns, so the following statements still
                ' run. bolCierreDia ends up holding only the result of the last statement.
                Ejecutar_Comando()

                strDatos = "USE MASTER ALTER DATABASE BDPdv" + strFechaBk + " SET MULTI_USER WITH ROLLBACK IMMEDIATE;"
                strError = "ERROR 17d = "
                Ejecutar_Comando()

                Try
                    Kill(strPathSierraDocs + strPathBD2 + strFecBak)
                Catch e As Exception
                End Try

            Catch ex As Exception
                strMsgLog = "ERROR Copiar_BD2 - " + ex.ToString
                Grabar_SvrLog()
            End Try

        Finally
            ' The Finally runs even when Open failed, so the connection object is always closed
            ' and disposed.
            cnnBDPdvBak.Close()
            cnnBDPdvBak.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs strDatos on cnnBDPdvBak, using strError as the log prefix, so callers set both fields
    ''' before each call. No exception leaves this routine; bolCierreDia carries the result.
    ''' </summary>
    Private Sub Ejecutar_Comando()

        ' Esta subrutina ejecuta el comando SQL.

        Try
            ' Ejecuta el comando de SQL.
            cmdDatos = New SqlCommand(strDatos, cnnBDPdvBak)
            cmdDatos.ExecuteNonQuery()
            bolCierreDia = True

        Catch ex As Exception

            ' Error al actualizar.
            strMsgLog = strError + ex.Message
            Grabar_ErrLog()
            bolCierreDia = False

        Finally

            ' Libera recursos.
            cmdDatos.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Copies the access user's number and name, plus strTipo and strActividad, into claRegSeg and
    ''' has it record the event. Callers set strTipo and strActividad first.
    ''' </summary>
    Public Sub Registra_seguridad()
        claRegSeg.NumeroUsuario = modClaveUsuarioAcceso
        claRegSeg.NombreUsuario = modNombreUsuarioAcceso.Trim
        claRegSeg.Tipo = strTipo
        claRegSeg.Actividad = strActividad.Trim
        claRegSeg.Registra_Seguridad()
    End Sub

End Class
