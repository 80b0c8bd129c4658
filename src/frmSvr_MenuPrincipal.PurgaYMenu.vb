' Clears the point-of-sale database for a new cycle and handles the main form's server menu
' options. Borrar_InfoBD resets the database: it empties or trims the account, payment and related
' working tables, restarts identity numbering and resets status columns. It puts each SQL
' statement in the shared strPdv field and sends it over the open connection cnnBDPdvInfoBd,
' either through Borrar_Tabla or by setting dapPdv.UpdateCommand, with strDatos set and
' Actualiza_datosInfoBd called. The menu handlers all follow the same order of calls: show
' frmSvr_Acceso, check modPassword, build strUsuarioSistema, call Leer_Opciones, then test one
' character of strVectorOpciones before acting. Verifica_Version only logs a version mismatch.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports System.Runtime.InteropServices

Partial Public Class frmSvr_MenuPrincipal

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in two phases on separate connections: the first only takes the count that picks a
    ''' branch, and the second runs every change in order. Errors are handled differently by path.
    ''' Deletes, truncates and reseeds go through Borrar_Tabla, which logs and carries on. The
    ''' UPDATE steps run with no local handler, so the first one that fails jumps to the outer Catch
    ''' and skips every statement after it.
    ''' </summary>
    Private Sub Borrar_InfoBD()
        '  Este PROCED borra registros viejos de PdvCta, PdvPag etc.   15.Sep.2010
        pbar1.PerformStep()
        ' This first pass only counts PdvCta rows whose PdvCta_StaAbi is "0". That count chooses
        ' between the partial and the full clear below; -1 stands for a count that could not be
        ' taken, so only a real count of 0 leads to the full clear.
        intCta = -1
        Try     '    1a. RUTINA         15.Sep.2010
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            strSum = "SELECT COUNT(PdvCta_Cta) FROM PdvCta " & _
                     " WHERE PdvCta_StaAbi = " & PreparaStr("0")
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                ' A failed count leaves intCta at -1, which keeps the run off the branch that
                ' truncates PdvCta and PdvCdx completely.
                intCta = cmdSum.ExecuteScalar
            Catch ex As Exception
                intCta = -1
            End Try
        Catch ex As Exception
            ' A failure opening the connection or running the query lands here and is logged,
            ' while intCta stays -1, so phase two takes the partial branch.
            strMsgLog = "ERROR Borrar_InfoBD (PdvCta) - " & ex.ToString
            Grabar_SvrLog()
        Finally
            ' The count connection is closed and disposed whatever happens, before phase two opens
            ' its own connection.
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try
        Try     '  2a. RUTINA      15.Sep.2010
            cnnBDPdvInfoBd.ConnectionString = modstrcnnBDPdv
            cnnBDPdvInfoBd.Open()
            ' When rows with StaAbi "0" exist, or their count failed, only the "1" rows are
            ' deleted, and the rows that remain get Fwd set to "f".
            If intCta <> 0 Then
                strPdv = "DELETE PdvCta" & _
                         " WHERE PdvCta_StaAbi = " & PreparaStr("1")
                Borrar_Tabla()
                ' This UPDATE has no WHERE clause, so every PdvCta row left after the delete gets
                ' Fwd "f".
                strPdv = "UPDATE PdvCta SET " & _
                         "PdvCta_Fwd = " & PreparaStr("f")
                ' Updates are placed in UpdateCommand and sent through Actualiza_datosInfoBd
                ' directly, not through Borrar_Tabla, so their failures are not caught per
                ' statement.
                dapPdv.UpdateCommand = New SqlCommand(strPdv, cnnBDPdvInfoBd)
                strDatos = strPdv
                Actualiza_datosInfoBd()

                ' The certificate-style Cer tables are emptied on both branches; only the handling
                ' of PdvCta and PdvCdx differs.
                strPdv = "TRUNCATE TABLE PdvCtaCer "
                Borrar_Tabla()
                ' Each TRUNCATE of a table with identity numbering is followed by DBCC CHECKIDENT
                ' with RESEED 0, so numbering restarts from the reseed value rather than
                ' continuing.
                strPdv = "DBCC CHECKIDENT(PdvCtaCer,RESEED,0)"
                Borrar_Tabla()
                ' PdvCdx gets the same treatment as PdvCta: delete the "1" rows, then mark every
                ' row left with Fwd "f".
                strPdv = "DELETE PdvCdx" & _
                         " WHERE PdvCdx_StaAbi = " & PreparaStr("1")
                Borrar_Tabla()
                strPdv = "UPDATE PdvCdx SET " & _
                         "PdvCdx_Fwd = " & PreparaStr("f")
                dapPdv.UpdateCommand = New SqlCommand(strPdv, cnnBDPdvInfoBd)
                strDatos = strPdv
                Actualiza_datosInfoBd()

                strPdv = "TRUNCATE TABLE PdvCdxCer "
                Borrar_Tabla()
                strPdv = "DBCC CHECKIDENT(PdvCdxCer,RESEED,0)"
                Borrar_Tabla()
            Else
                ' Reached only when the count returned exactly 0. Example: a count of 0 truncates
                ' PdvCta, PdvCdx and their Cer tables. A count of 3 deletes the "1" rows and keeps
                ' those 3 rows flagged "f". A count of -1 takes the same path as 3.
                strPdv = "TRUNCATE TABLE PdvCta "
                Borrar_Tabla()
                strPdv = "DBCC CHECKIDENT(PdvCta,RESEED,0)"
                Borrar_Tabla()
                strPdv = "TRUNCATE TABLE PdvCtaCer "
                Borrar_Tabla()
                strPdv = "DBCC CHECKIDENT(PdvCtaCer,RESEED,0)"
                Borrar_Tabla()
                strPdv = "TRUNCATE TABLE PdvCdx "
                Borrar_Tabla()
                strPdv = "DBCC CHECKIDENT(PdvCdx,RESEED,0)"
                Borrar_Tabla()
                strPdv = "TRUNCATE TABLE PdvCdxCer "
                Borrar_Tabla()
                strPdv = "DBCC CHECKIDENT(PdvCdxCer,RESEED,0)"
                Borrar_Tabla()
            End If
            ' No WHERE clause: every employee row is reset to Sta "0", Turno "0" and UltCta "0".
            ' The PdvEys loop below depends on this blanket reset running first.
            strPdv = "UPDATE PdvEmp SET PdvEmp_Sta = " & PreparaStr("0") & _
                     " ,PdvEmp_Turno = " & PreparaStr("0") & _
                     " ,PdvEmp_UltCta = " & PreparaStr(CStr(0))
            dapPdv.UpdateCommand = New SqlCommand(strPdv, cnnBDPdvInfoBd)
            strDatos = strPdv
            Actualiza_datosInfoBd()
            ' Character 127 of mVecPdv decides whether PdvEys rows are partly kept ("1") or the
            ' table is emptied and reseeded (anything else, including a vector shorter than 127).
            If Mid(mVecPdv, 127, 1) = "1" Then    ''  EYS
                ' Only rows with HorS set are removed, so rows whose HorS is still NULL survive.
                strPdv = "DELETE FROM PdvEys " & _
                         "WHERE PdvEys_HorS IS NOT NULL"
                Borrar_Tabla()
                ' davEys is walked after Leer_Eys. For each row with a readable aCve, that
                ' employee's Turno is set back to "1" after the blanket reset above.
                Leer_Eys()
                For intI = 0 To davEys.Count - 1
                    Try
                        ' Any exception reading aCve, such as a DBNull value, gives an empty key,
                        ' and that row is skipped.
                        strEmpX = davEys(intI).Item("aCve")
                    Catch ex As Exception
                        strEmpX = ""
                    End Try
                    If strEmpX <> "" Then
                        strPdv = "UPDATE PdvEmp SET PdvEmp_Turno = " & PreparaStr("1") & _
                                 "WHERE PdvEmp_Cve = " & PreparaStr(strEmpX)
                        dapPdv.UpdateCommand = New SqlCommand(strPdv, cnnBDPdvInfoBd)
                        strDatos = strPdv
                        Actualiza_datosInfoBd()
                    End If
                Next
            Else
                strPdv = "TRUNCATE TABLE PdvEys "
                Borrar_Tabla()
                strPdv = "DBCC CHECKIDENT(PdvEys,RESEED,0)"
                Borrar_Tabla()
            End If
            Try
                ' If reading mCtaAut throws, 1000 is used. The result becomes FolCta of the PdvFol
                ' row with key "0001".
                intCtaAut = mCtaAut
            Catch ex As Exception
                intCtaAut = 1000
            End Try
            strPdv = "UPDATE PdvFol SET PdvFol_FolCta = " & PreparaStr(CStr(intCtaAut)) & " WHERE PdvFol_Cve = " & PreparaStr("0001")
            dapPdv.UpdateCommand = New SqlCommand(strPdv, cnnBDPdvInfoBd)
            strDatos = strPdv
            Actualiza_datosInfoBd()
            ' No WHERE clause: every PdvImp row gets Env "0", and every PdvPos row below gets Sta
            ' "0" and an empty Ip.
            strPdv = "UPDATE PdvImp SET PdvImp_Env = " & PreparaStr(CStr(0))
            dapPdv.UpdateCommand = New SqlCommand(strPdv, cnnBDPdvInfoBd)
            strDatos = strPdv
            Actualiza_datosInfoBd()
            strPdv = "UPDATE PdvPos SET PdvPos_Sta = " & PreparaStr("0") & _
                     " ,PdvPos_Ip = " & PreparaStr("")
            dapPdv.UpdateCommand = New SqlCommand(strPdv, cnnBDPdvInfoBd)
            strDatos = strPdv
            Actualiza_datosInfoBd()
            ' From here on the truncations run unconditionally. Only some of them are followed by
            ' a reseed, such as PdvPag, PdvNot and PdvCmx; PdvTfc, PdvArq, PdvAut and others are
            ' only truncated.
            strPdv = "TRUNCATE TABLE PdvPag "
            Borrar_Tabla()
            strPdv = "DBCC CHECKIDENT(PdvPag,RESEED,0)"
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvPagCer "
            Borrar_Tabla()
            strPdv = "DBCC CHECKIDENT(PdvPagCer,RESEED,0)"
            Borrar_Tabla()

            strPdv = "TRUNCATE TABLE PdvTfc "
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvTfp "
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvNot "
            Borrar_Tabla()
            strPdv = "DBCC CHECKIDENT(PdvNot,RESEED,0)"
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvPsn "
            Borrar_Tabla()
            strPdv = "DBCC CHECKIDENT(PdvPsn,RESEED,0)"
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvTcr "
            Borrar_Tabla()
            strPdv = "DBCC CHECKIDENT(PdvTcr,RESEED,0)"
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvArq "
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvCmc "
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvCmx "
            Borrar_Tabla()
            strPdv = "DBCC CHECKIDENT(PdvCmx,RESEED,0)"
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvAut "
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvCor "
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvCtaTab "
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvCtaTabX "
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvCdxTab "
            Borrar_Tabla()
            strPdv = "DBCC CHECKIDENT(PdvCdxTab,RESEED,0)"
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvRed "
            Borrar_Tabla()
            strPdv = "DBCC CHECKIDENT(PdvRed,RESEED,0)"
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvRep "
            Borrar_Tabla()
            strPdv = "DBCC CHECKIDENT(PdvRep,RESEED,0)"
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvTkn "
            Borrar_Tabla()
            strPdv = "DBCC CHECKIDENT(PdvTkn,RESEED,0)"
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvImpTab "
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvEvoCdx "
            Borrar_Tabla()
            strPdv = "TRUNCATE TABLE PdvReEnv "
            Borrar_Tabla()
            strPdv = "DBCC CHECKIDENT(PdvReEnv,RESEED,0)"
            Borrar_Tabla()
            ' This last reset has its own Try with an empty Catch, so a failure here is neither
            ' logged nor passed to the outer handler.
            Try
                strPdv = "UPDATE PdvEmp SET PdvEmp_EfeCaj = " & PreparaStr(CStr(0))
                dapPdv.UpdateCommand = New SqlCommand(strPdv, cnnBDPdvInfoBd)
                strDatos = strPdv
                Actualiza_datosInfoBd()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Logs the full exception text to the server log. Any step after the failing one was
            ' not run.
            strMsgLog = "ERROR Borrar_InfoBD - " & ex.ToString
            Grabar_SvrLog()
        Finally
            ' Closed whatever happens, so Borrar_InfoBD never leaves cnnBDPdvInfoBd open, even
            ' after a failure in the middle.
            cnnBDPdvInfoBd.Close()
            cnnBDPdvInfoBd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs whatever statement is in strPdv (DELETE, TRUNCATE or DBCC) over cnnBDPdvInfoBd, which
    ''' the caller must already have opened. A failure is logged to the error log with only its
    ''' message and then swallowed, so the caller goes on to its next statement. dapPdv is disposed
    ''' after every call, and callers then assign new commands to it.
    ''' </summary>
    Private Sub Borrar_Tabla()
        Try
            dapPdv.DeleteCommand = New SqlCommand(strPdv, cnnBDPdvInfoBd)
            strDatos = strPdv
            Actualiza_datosInfoBd()
        Catch ex As Exception
            strMsgLog = "ERROR 18 Borrar_Tabla - " & ex.Message
            Grabar_ErrLog()
        Finally
            dapPdv.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Ends only the first process named VtaPdv. When none is running, indexing the empty array
    ''' throws, and that exception, like a failed Kill, is ignored.
    ''' </summary>
    Private Sub Cerrar_VtaPdv()
        '  Este PROCED cierra Consulta Exhibir Ventas en Servidor      19.Ago.2012
        Dim pProceso As Process
        Try
            pProceso = Process.GetProcessesByName("VtaPdv")(0)
            pProceso.Kill()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Access flow: a modal password dialog, then the option check at position 44, then the
    ''' release, a message, a security record and a log line.
    ''' </summary>
    Private Sub LiberarConcurrenciaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LiberarConcurrenciaToolStripMenuItem.Click
        '  Este PROCED activa proceso para Liberar la Concurrencia       17.Mar.2010
        '                                                     Actualizado   12.Mar.2012
        Beep()
        ' frmSvr_Acceso reports its result through modPassword, not through a dialog result. The
        ' form is disposed right after it closes.
        Dim frmPswd As New frmSvr_Acceso
        frmPswd.ShowDialog()
        frmPswd.Dispose()
        If modPassword = False Then
            strMsgLog = "LIBERAR CONCURRENCIA NO AUTORIZADA  -  " & modClaveUsuario & " " & modNombreUsuario
            Grabar_SvrLog()
            ' A failed login clears modAccesoAutorizado and writes the refusal with the current
            ' user key and name to the server log.
            modAccesoAutorizado = False
            frmPswd.Dispose()
            Exit Sub
        End If
        frmPswd.Dispose()
        ' The SegOpciones lookup key is the user key concatenated with modSistema. Leer_Opciones
        ' reads strUsuarioSistema, so it must be set first.
        strUsuarioSistema = modClaveUsuario & modSistema
        Leer_Opciones()
        ' If the options vector is shorter than 44 characters, Mid returns "" and access is
        ' denied, the same as a "0".
        If Mid(strVectorOpciones, 44, 1) = "1" Then
            Beep()
            Liberar_Concurrencia()
            Dim frmMsg As New frmSvr_Msg
            mMensaje = "Concurrencia liberada..."
            frmMsg.ShowDialog()
            frmMsg.Dispose()
            strTipo = "M"
            strActividad = "Se liberó concurrencia en Servidor Pos "
            Registra_seguridad()
            strMsgLog = "CONCURRENCIA LIBERADA  -  " & modClaveUsuario & " " & modNombreUsuario
            Grabar_SvrLog()
            Cursor.Current = Cursors.Default
        Else
            Beep()
            MessageBox.Show("Opción no autorizada en Seguridad", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        '  Este PROCED activa proceso para
        '                                   Exhibir Ventas en segundo plano del Servidor POS   29.Ago.2012

        Beep()
        Dim frmPswd As New frmSvr_Acceso
        frmPswd.ShowDialog()
        frmPswd.Dispose()

        If modPassword = False Then
            strMsgLog = "EXHIBIR VENTAS NO AUTORIZADA  -  " & modClaveUsuario & " " & modNombreUsuario
            Grabar_SvrLog()
            modAccesoAutorizado = False
            frmPswd.Dispose()
            Exit Sub
        End If
        frmPswd.Dispose()
        strUsuarioSistema = modClaveUsuario & modSistema
        Leer_Opciones()
        ' Position 45 authorizes starting VtaPdv.
        If Mid(strVectorOpciones, 45, 1) = "1" Then
            ' Ends a running VtaPdv before launching a new one.
            Cerrar_VtaPdv()
            Try
                ' The executable path joins strPF, strDirSie and a fixed subfolder. The arguments
                ' are the licence key and modSvrSql separated by one space. A failed start is
                ' logged as error 19, yet the security record and log line below are still
                ' written.
                Process.Start(strPF & strDirSie & "\Punto de Venta\VtaPdv.exe", strClaveLicencia & " " & modSvrSql)
            Catch ex As Exception
                strMsgLog = "ERROR 19 Iniciar VtaPdv - " & ex.Message
                Grabar_ErrLog()
            End Try
            strTipo = "P"
            strActividad = "Exhibir Ventas en Servidor Pos "
            Registra_seguridad()
            strMsgLog = "EXHIBIR VENTAS EN SERVIDOR  -  " & modClaveUsuario & " " & modNombreUsuario
            Grabar_SvrLog()
            Cursor.Current = Cursors.Default
        Else
            Beep()
            MessageBox.Show("Opción no autorizada en Seguridad", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        '  Este PROCED abre archivos log                   10.Jul.2011

        Beep()
        Dim frmPswd As New frmSvr_Acceso
        frmPswd.ShowDialog()
        frmPswd.Dispose()

        If modPassword = False Then
            strMsgLog = "EXHIBIR BITACORA NO AUTORIZADO  -  " & modClaveUsuario & " " & modNombreUsuario
            Grabar_SvrLog()
            modAccesoAutorizado = False
            frmPswd.Dispose()
            Exit Sub
        End If
        frmPswd.Dispose()
        strUsuarioSistema = modClaveUsuario & modSistema
        Leer_Opciones()
        ' Position 46 authorizes viewing the logs.
        If Mid(strVectorOpciones, 46, 1) = "1" Then
            Try
                ' The drive comes from the first two characters of the current directory:
                ' "D:\Apps" gives "D:". The path is wrapped in quotes so spaces stay inside one
                ' argument.
                strTxt = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Bitacora_Cierre.log"
                proProc = New Process()
                proProc.StartInfo.FileName = strPF & strDirUti & "\notepad.exe"
                proProc.StartInfo.Arguments = """" & strTxt & """"
                proProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                proProc.Start()
                ' WaitForExit blocks this form until Notepad is closed, so the second log opens
                ' only after the first is closed. Each file has its own Try, so a failure on one
                ' does not stop the other.
                proProc.WaitForExit()
                proProc.Close()
            Catch ex As Exception
            End Try
            Try
                strTxt = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Bitacora_SvrPdv.log"
                proProc = New Process()
                proProc.StartInfo.FileName = strPF & strDirUti & "\notepad.exe"
                proProc.StartInfo.Arguments = """" & strTxt & """"
                proProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                proProc.Start()
                proProc.WaitForExit()
                proProc.Close()
            Catch ex As Exception
            End Try
        Else
            Beep()
            MessageBox.Show("Opción no autorizada en Seguridad", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub ListadoDeErroresToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Beep()
        Dim frmPswd As New frmSvr_Acceso
        frmPswd.ShowDialog()
        frmPswd.Dispose()

        If modPassword = False Then
            strMsgLog = "EXHIBIR DESCRIPCION DE ERRORES NO AUTORIZADO  -  " & modClaveUsuario & " " & modNombreUsuario
            Grabar_SvrLog()
            modAccesoAutorizado = False
            frmPswd.Dispose()
            Exit Sub
        End If
        frmPswd.Dispose()
        strUsuarioSistema = modClaveUsuario & modSistema
        Leer_Opciones()
        ' Uses position 46, the same right as the log viewer above.
        If Mid(strVectorOpciones, 46, 1) = "1" Then
            Try
                strTxt = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\DescErrCiePdv.txt"
                proProc = New Process()
                proProc.StartInfo.FileName = strPF & strDirUti & "\notepad.exe"
                proProc.StartInfo.Arguments = strTxt
                proProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                proProc.Start()
                proProc.WaitForExit()
                proProc.Close()
            Catch ex As Exception
            End Try
        Else
            Beep()
            MessageBox.Show("Opción no autorizada en Seguridad", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub CierreManualToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CierreManualToolStripMenuItem.Click
        Dim frmPswd As New frmSvr_Acceso
        frmPswd.ShowDialog()
        frmPswd.Dispose()
        If modPassword = False Then
            strMsgLog = "CIERRE MANUAL NO AUTORIZADO  -  " & modClaveUsuario & " " & modNombreUsuario
            Grabar_SvrLog()
            modAccesoAutorizado = False
            frmPswd.Dispose()
            Exit Sub
        End If
        frmPswd.Dispose()
        strUsuarioSistema = modClaveUsuario & modSistema
        Leer_Opciones()
        ' Position 48 authorizes the manual close.
        If Mid(strVectorOpciones, 48, 1) = "1" Then
            Beep()
            ' The confirmation shows the terminal, open-account and on-shift employee counts taken
            ' from the form's labels. The default button is No, so pressing Enter cancels.
            Respuesta = MessageBox.Show("¿ Desea hacer el cierre manual ?" & vbCr & vbCr & _
                                        "Hay " & lblTotPos.Text & " Terminales pos conectadas" & vbCr & _
                                        "Hay " & lblTotCta.Text & " Cuentas abiertas" & vbCr & _
                                        "Hay " & lblTotEmp.Text & " Empleados en turno" & vbCr & vbCr & _
                                        "Sugerencia antes de hacer el cierre:" & vbCr & _
                                        "  Verificar que no estén ordenando en las Terminales Pos" & vbCr & _
                                        "  Enviar a Cxc las cuentas abiertas" & vbCr & _
                                        "  Dar salida a empleados" & vbCr & vbCr & _
                                        "Confirmar...", "Confirmar Cierre Manual...", _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
            ' The DialogResult is compared with MsgBoxResult.Yes; both Yes values are 6, so the
            ' test holds.
            If Respuesta = MsgBoxResult.Yes Then
                Cursor.Current = Cursors.WaitCursor
                ' Proceso_Cierre is entered with intCie and intSta both at 0, after the start of
                ' the close has been logged with the sales date.
                intCie = 0
                strMsgLog = "INICIA CIERRE MANUAL  -  " & mdatFecVta.ToShortDateString & "  -  " & modClaveUsuario & " " & modNombreUsuario
                Grabar_SvrLog()
                intSta = 0
                Proceso_Cierre()
            End If
        Else
            Beep()
            MessageBox.Show("Opción no autorizada en Seguridad", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub CerrarServidorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CerrarServidorToolStripMenuItem.Click
        ' Closes the form directly, with no password or option check.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Uses the same login and position-48 check as the manual close, but its only result is
    ''' bolCerrar set to True when the user confirms. A refusal, a failed login or a No answer
    ''' leaves bolCerrar unchanged.
    ''' </summary>
    Private Sub Solicitar_Usuario()
        Dim frmPswd As New frmSvr_Acceso
        frmPswd.ShowDialog()
        frmPswd.Dispose()
        If modPassword = False Then
            strMsgLog = "CERRAR SERVIDOR NO AUTORIZADO  -  " & modClaveUsuario & " " & modNombreUsuario
            Grabar_SvrLog()
            modAccesoAutorizado = False
            frmPswd.Dispose()
            Exit Sub
        End If
        frmPswd.Dispose()
        strUsuarioSistema = modClaveUsuario & modSistema
        Leer_Opciones()
        If Mid(strVectorOpciones, 48, 1) = "1" Then
            Beep()
            Respuesta = MessageBox.Show("¿ Desea cerrar el servidor ?" & vbCr & vbCr & _
                                        "Confirmar...", "Cerrar servidor...", _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
            If Respuesta = MsgBoxResult.Yes Then
                bolCerrar = True
            End If
        Else
            Beep()
            MessageBox.Show("Opción no autorizada en Seguridad", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Loads the option vector for strUsuarioSistema from SegOpciones: column 1 is the name and
    ''' column 2 the vector. intOpc adds the digits in positions 1 to intMaxOpc. For example,
    ''' "10110" with intMaxOpc 5 gives 3; non-digit characters count as 0 through Val.
    ''' </summary>
    Private Sub Leer_Opciones()
        '  Este PROCED busca si usuario tiene autorizadas opciones del reporte   28.Oct.2011
        Try
            cnnBDSEG.ConnectionString = modstrcnnBDSeg
            cnnBDSEG.Open()
            strOpciones = "SELECT * FROM SegOpciones " & _
                          "WHERE SegOpciones_ClaveUsuarioSistema = " & PreparaStr(strUsuarioSistema)
            cmdDatos = New SqlCommand(strOpciones, cnnBDSEG)
            darTemp = cmdDatos.ExecuteReader
            If darTemp.HasRows = True Then
                If darTemp.Read Then
                    strNombre = darTemp.GetString(1)
                    strNombre = strNombre.Trim
                    strVectorOpciones = darTemp.GetString(2)
                    intOpc = 0
                    For intI = 1 To intMaxOpc
                        intOpc = intOpc + Val(Mid(strVectorOpciones, intI, 1))
                    Next
                End If
            Else
                ' No matching row: intOpc and the name are cleared, and the vector is replaced
                ' below.
                intOpc = 0
                strNombre = ""
            End If
        Catch ex As Exception
            strMsgLog = "ERROR 21 Leer_Opciones - " & ex.Message
            Grabar_ErrLog()
        Finally
            cmdDatos.Dispose()
            darTemp.Close()
            cnnBDSEG.Close()
            cnnBDSEG.Dispose()
        End Try
        ' An empty name means there is no record: the vector becomes 100 "0" characters, so every
        ' Mid check in the menu handlers denies.
        If strNombre = "" Then
            bolExisteRegistro = False
            strVectorOpciones = StrDup(100, "0")
        Else
            bolExisteRegistro = True
            ' A record with an empty vector is still marked as existing but also gets all zeros.
            If strVectorOpciones = "" Then
                strVectorOpciones = StrDup(100, "0")
            End If
        End If
        ' modOpciones receives the same vector that the menu handlers test through
        ' strVectorOpciones.
        modOpciones = strVectorOpciones
    End Sub

    Private Sub Exhibir_Mensaje()
        ' The wait cursor is shown while frmSvr_Mensaje is being built and shown, and is restored
        ' after it is disposed.
        Cursor.Current = Cursors.WaitCursor
        Dim frmMsg As New frmSvr_Mensaje
        frmMsg.ShowDialog()
        frmMsg.Dispose()
        Cursor.Current = Cursors.Default
    End Sub

    Public Sub Verifica_Version()
        ' The flags set in PdvVersion must number intVersionSft, the updates this program knows.
        Leer_TablaVersion()
        Validar_Version()
        ' A mismatch is only logged with both version numbers; the caller's work goes on either
        ' way.
        If bolError Then
            strMsgLog = "ERROR versión de BDPdv " & intVerSvr.ToString & " <> " & intVersionSft.ToString
            Grabar_ErrLog()
        End If
    End Sub
End Class
