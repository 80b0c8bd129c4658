' Runs the end-of-day close for the point-of-sale server and carries the small data-access helpers
' it uses. Proceso_Cierre first refuses to close when it cannot: a backup zip already exists for
' the sale date, the sale date is after today, a manual close finds no sales, or open accounts
' remain while that check is switched on. Each refusal logs, records status "0" through
' Grabar_Cierre and relaunches CiePdv.exe, except the open-accounts case, which only closes the
' form. Otherwise it hands off to Proceso_CierreDiario2 and records the result. The Actualiza_*
' helpers all share the form-level strDatos, strImp, cmdDatos and connection fields, so each
' caller must fill those fields first.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Math
Imports System.Threading

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' intCie selects the mode throughout: 0 is a manual close, which shows message forms and
    ''' checks sales, and 1 is an automatic close, which only logs. Both timers are switched off
    ''' first so their handlers cannot run while the close is in progress.
    ''' </summary>
    Private Sub Proceso_Cierre()
        Timer1.Enabled = False
        Timer2.Enabled = False

        Exhibe_Tpo()
        Exhibe_PosRem()

        ' Verificar_Tickets runs at most once, as soon as any ticket row has "1" at position 71 of
        ' its aVec string.
        For intI = 0 To davTkt.Count - 1
            If Mid(davTkt.Item(intI)("aVec"), 71, 1) = "1" Then
                Verificar_Tickets()
                Exit For
            End If
        Next

        Borrar_BakAnt()
        ' When position 39 of mVecPdv is "1", the code waits intSleep milliseconds after
        ' Cerrar_ImpPdv before it continues.
        If Mid(mVecPdv, 39, 1) = "1" Then
            Cerrar_ImpPdv()
            Thread.Sleep(intSleep)
        End If

        bolProcesoDeCierre = True
        bolCerrar = True

        strSistema = "Punto de Venta"
        strBDPdv = "BDPdv"
        strPath = modPathBD & "\Pdv"
        ' Month and day are padded to two digits, so month 3 becomes "03" and the key is always
        ' eight characters of year, month and day. The same key names both the backup zip and the
        ' dated database in modstrcnnBDPdv2.
        strFechaBk = mdatFecVta.Year & Format(mdatFecVta.Month, "00") & Format(mdatFecVta.Day, "00")
        modAno = mdatFecVta.Year
        ' Verificar_CarpBakAno overwrites strPath, so the value assigned two lines above does not
        ' survive this call.
        Verificar_CarpBakAno()
        strBKaaaammdd = "BK" & strFechaBk & ".zip"
        strFechaG = Format(mdatFecVta.Date, "yyyyMMdd")
        modstrcnnBDPdv2 = "Data Source=" & _
                           modSvrSql & _
                           ";User ID=sa;Password=" & _
                           modPswSql & _
                           ";Initial Catalog=" & modstrBDPdv & _
                           strFechaBk & _
                           ";POOLING=FALSE"
        strBDNva = modstrBDPdv
        strPathBk = strPathBdBk & "\" & modAno & "\" & strBKaaaammdd
        ' bolCierreDia is reset here. The success branch further down runs only if one of the
        ' calls made after this point sets it to True.
        bolCierreDia = False
        intStep = 0

        ' An existing BKyyyyMMdd.zip under the year folder counts as proof that this sale date was
        ' already closed. Any intCie other than 0 or 1 skips both branches and the close
        ' continues.
        If IO.File.Exists(strPathBk) Then
            If intCie = 0 Then
                strMsgLog = "CIERRE MANUAL INTERRUMPIDO - YA HIZO EL CIERRE DEL " & mdatFecVta.ToShortDateString
                Cursor.Current = Cursors.WaitCursor
                mMsg1 = "YA HIZO EL CIERRE"
                mMsg1Aut = "CIERRE  MANUAL  INTERRUMPIDO"
                Dim frm2 = New frmSvr_MsgTemp
                frm2.ShowDialog()
                frm2.Dispose()
                Cursor.Current = Cursors.Default
                Grabar_SvrLog()
                strStaCie = "0"
                intStep = 0
                Grabar_Cierre()
                ' Reiniciar_Servidor ends the process with End once CiePdv.exe starts, so
                ' Application.Exit and Exit Sub only run if that launch failed.
                Reiniciar_Servidor()
                Application.Exit()
                Exit Sub
            ElseIf intCie = 1 Then
                strMsgLog = "CIERRE AUTOMATICO INTERRUMPIDO - YA HIZO EL CIERRE DEL " & mdatFecVta.ToShortDateString
                Grabar_SvrLog()
                strStaCie = "0"
                intStep = 0
                Grabar_Cierre()
                ' Only the automatic path advances the stored dates here. The manual path leaves
                ' them for the user.
                Actualizar_FechaCierre()
                Reiniciar_Servidor()
                Application.Exit()
                Exit Sub
            End If
        End If

        ' A sale date after today stops the close in both modes, and only the manual mode shows a
        ' dialog.
        If mdatFecVta > Today.Date Then
            If intCie = 0 Then
                strMsgLog = "CIERRE MANUAL INTERRUMPIDO - LA FECHA DE VENTA " & mdatFecVta.ToShortDateString & " ES MAYOR AL DIA DE HOY " & Now.ToString
                Cursor.Current = Cursors.WaitCursor
                mMsg1 = "FECHA DE VENTA MAYOR A HOY"
                mMsg1Aut = "CIERRE  MANUAL  INTERRUMPIDO"
                Dim frm2 = New frmSvr_MsgTemp
                frm2.ShowDialog()
                frm2.Dispose()
                Cursor.Current = Cursors.Default
            ElseIf intCie = 1 Then
                strMsgLog = "CIERRE AUTOMATICO INTERRUMPIDO - LA FECHA DE VENTA " & mdatFecVta.ToShortDateString & " ES MAYOR AL DIA DE HOY " & Now.ToString
            End If
            Grabar_SvrLog()
            strStaCie = "0"
            intStep = 0
            Grabar_Cierre()
            Reiniciar_Servidor()
            Application.Exit()
            Exit Sub
        End If

        If intCie = 0 Then
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            ' This counts PdvCta rows whose PdvCta_Fwd is "0". A failing query is treated as a
            ' count of 0, so a manual close then stops with the no-sales message.
            strSum = "SELECT COUNT(PdvCta_Con) FROM PdvCta WHERE PdvCta_Fwd = " & PreparaStr("0")
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                intCta = cmdSum.ExecuteScalar()
            Catch ex As Exception
                intCta = 0
            End Try
            cnnBDSum.Close()
            cnnBDSum.Dispose()
            If intCta = 0 Then
                strMsgLog = "CIERRE MANUAL INTERRUMPIDO - LA FECHA  " & mdatFecVta.ToShortDateString & " NO TIENE VENTAS REGISTRADAS "
                Cursor.Current = Cursors.WaitCursor
                mMsg1 = "NO TIENE VENTAS REGISTRADAS"
                mMsg1Aut = "CIERRE  MANUAL  INTERRUMPIDO"
                Dim frm2 = New frmSvr_MsgTemp
                frm2.ShowDialog()
                frm2.Dispose()
                Cursor.Current = Cursors.Default
                Grabar_SvrLog()
                strStaCie = "0"
                intStep = 0
                Grabar_Cierre()
                Reiniciar_Servidor()
                Application.Exit()
                Exit Sub
            End If
        End If

        ' This open-accounts check runs only when position 30 of strVecPdv is "1". When it fails,
        ' the form closes without calling Grabar_Cierre or Reiniciar_Servidor, and both timers
        ' stay disabled.
        If (Mid(strVecPdv, 30, 1) = "1") Then
            strCta = "SELECT * from vwCta WHERE aStaAbi = " & PreparaStr("0")
            Verificar_Ctas()
            If davCta.Count > 0 Then
                Try
                    ' The Try only guards the date formatting. If that throws, a fixed text is
                    ' logged instead.
                    strMsgLog = "TIENE " & davCta.Count.ToString() & " CUENTAS ABIERTAS  -  NO AUTORIZADO " & Format(mdatFecVta, "dd-MMM-yyyy").ToUpper
                Catch ex As Exception
                    strMsgLog = "mdatFecVta  -  ToUpper"
                End Try
                Grabar_SvrLog()
                Beep()
                Dim Forma1 As New frmSvr_msgConec()
                Forma1.Show("Tiene  " & davCta.Count.ToString & "  cuenta abiertas")
                Thread.Sleep(intSleep)
                Forma1.Close()
                Me.Close()
                Exit Sub
            End If
        End If

        strCta = "SELECT * from vwCta"
        Verificar_Ctas()
        ' bolExisteVta records whether vwCta returns any rows at all, open or closed.
        If davCta.Count = 0 Then
            bolExisteVta = False
        Else
            bolExisteVta = True
        End If

        Timer1.Enabled = False
        Timer2.Enabled = False
        Cerrar_VtaPdv()
        Timer2.Enabled = False
        ' intMax is set before Parametros_ProgressBar so the bar is sized for the steps the close
        ' performs, such as the PerformStep in Actualizar_Fecha.
        intMax = 51
        Parametros_ProgressBar()
        Proceso_CierreDiario2()
        ' When position 55 of mVecPdv is "1", PdvFol_FolSat for key "0001" is reset to 0. The SQL
        ' runs from strDatos on cnnBDPdvInfoBd, which is opened here because Actualiza_datosInfoBd
        ' does not open it.
        If Mid(mVecPdv, 55, 1) = "1" Then
            strPdv = "UPDATE PdvFol SET PdvFol_FolSat = " & PreparaStr(0) & " WHERE PdvFol_Cve = " & PreparaStr("0001")
            dapPdv.UpdateCommand = New SqlCommand(strPdv, cnnBDPdvInfoBd)
            strDatos = strPdv
            cnnBDPdvInfoBd.ConnectionString = modstrcnnBDPdv
            cnnBDPdvInfoBd.Open()
            Actualiza_datosInfoBd()
            cnnBDPdvInfoBd.Close()
            cnnBDPdvInfoBd.Dispose()
        End If
        If bolCierreDia = True Then
            ' Unless position 36 of mVecPdv is "1", each PdvImp row gets its Alt column set back
            ' to its own Cve, both in the view and in the database. Any exception stops the loop
            ' silently, and Finally still closes cnnBDImp.
            If Mid(mVecPdv, 36, 1) <> "1" Then
                Try
                    cnnBDImp.ConnectionString = modstrcnnBDPdv
                    cnnBDImp.Open()
                    Leer_imp()
                    For intImp = 0 To davImp.Count - 1
                        strCve = davImp.Item(intImp)("aCve")
                        davImp.Item(intImp)("aAlt") = strCve
                        strImp = "UPDATE PdvImp SET PdvImp_Alt = " & PreparaStr(strCve) & " WHERE PdvImp_Cve = " & PreparaStr(strCve)
                        dapImp.UpdateCommand = New SqlCommand(strImp, cnnBDImp)
                        Actualiza_datosImp()
                    Next intImp
                Catch exc As Exception
                Finally
                    cnnBDImp.Close()
                    cnnBDImp.Dispose()
                End Try
            End If
            If intCie = 0 Then strMsgLog = "TERMINA CIERRE MANUAL"
            If intCie = 1 Then strMsgLog = "TERMINA CIERRE AUTOMATICO"
            Grabar_SvrLog()
            ' Status "1" is recorded only on a completed close. Every other ending records "0".
            strStaCie = "1"
            Grabar_Cierre()
            strTipo = "P"
            If intCie = 0 Then strActividad = "Cierre manual en Servidor Pos  -  " & modClaveUsuario & " " & modNombreUsuario
            If intCie = 1 Then strActividad = "Cierre automatico en Servidor Pos "
            Registra_seguridad()
            Cursor.Current = Cursors.Default
        Else
            strStaCie = "0"
            Grabar_Cierre()
            strTipo = "P"
            If intCie = 0 Then strActividad = "Cierre manual en Servidor Pos "
            If intCie = 1 Then strActividad = "Cierre automatico en Servidor Pos "
            Registra_seguridad()
        End If
        strMsgLog = "CIERRA SERVIDOR POS"
        Grabar_SvrLog()
        ' A successful relaunch ends the process here, so the timers are re-enabled and the bar
        ' hidden only when CiePdv.exe could not be started.
        Reiniciar_Servidor()
        Timer1.Enabled = True
        Timer2.Enabled = True
        pbar1.Visible = False

    End Sub

    ''' <summary>
    ''' If the sale date is today, the next sale date becomes tomorrow and a manual close sets the
    ''' close date to the day after tomorrow. Otherwise both are based on Now, with the close date
    ''' one day later. An automatic close always uses Now plus one day.
    ''' </summary>
    Private Sub Actualizar_Fecha()
        pbar1.PerformStep()
        If mdatFecVta = Today.Date Then
            datFecVta = Today.AddDays(1)
        Else
            datFecVta = Now
        End If

        If intCie = 0 Then
            If mdatFecVta = Today.Date Then
                datFecCie = Today.AddDays(2)
            Else
                datFecCie = Now.AddDays(1)
            End If
        ElseIf intCie = 1 Then
            datFecCie = Now.AddDays(1)
        End If

        strFechaG = Format(datFecVta, "yyyyMMdd")
        strFechaGc = Format(datFecCie, "yyyyMMdd")

        strDatos = "UPDATE PdvPrm SET PdvPrm_FecVta = " & PreparaStr(strFechaG) _
                & " ,PdvPrm_FecCie = " & PreparaStr(strFechaGc) _
                & " ,PdvPrm_StaFecVta = " & PreparaStr("0") & " WHERE PdvPrm_Cve = " & PreparaStr("0001")
        ' Actualiza_datos executes the text in strDatos on cnnBDPdv2, so the row update comes from
        ' strDatos and not from this command object.
        dapDatos.UpdateCommand = New SqlCommand(strDatos, cnnBDPdv)
        Actualiza_datos()
    End Sub
    ''' <summary>
    ''' The caller must open cnnBDImp first. If Fill throws, the error is logged and davImp keeps
    ''' whatever view it held before.
    ''' </summary>
    Private Sub Leer_imp()
        Try
            strImp = "SELECT * FROM vwImp "
            dapImp.SelectCommand = New SqlCommand(strImp, cnnBDImp)
            dasImp = New DataSet
            dapImp.Fill(dasImp, "tabImp")
            datImp = dasImp.Tables("tabImp")
            If dasImp IsNot Nothing Then
                davImp = New DataView
                davImp = dasImp.Tables("tabImp").DefaultView
            End If
        Catch ex As Exception
            strMsgLog = "ERROR Leer_imp - " & ex.Message
            Grabar_ErrLog()
        Finally
            dapImp.Dispose()
            dasImp.Dispose()
        End Try
    End Sub


    Private Sub Verificar_CarpBakAno()
        ' The drive is taken from the first two characters of the current directory, for example
        ' "C:". The folder year comes from the clock, not from modAno, and a failed
        ' CreateDirectory is ignored.
        strPath = Mid(CurDir(), 1, 2) & "\SierraBDBak\Pdv" & "\" & Today.Year.ToString
        If Not IO.Directory.Exists(strPath) Then
            Try
                IO.Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The restarter receives the license key and SQL server name as its two arguments. End stops
    ''' the whole process at once, without running any further code in the caller.
    ''' </summary>
    Private Sub Reiniciar_Servidor()
        'Reinicia Servidor 
        Try
            proExe = New System.Diagnostics.Process()
            proExe.StartInfo.FileName = strPF & strDirSie & "\Punto de Venta\CiePdv.exe"
            proExe.StartInfo.Arguments = strClaveLicencia & " " & modSvrSql
            proExe.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proExe.Start()
            proExe.Close()
            bolCie = True
        Catch ex As Exception
            bolCie = False
            strMsgLog = "ERROR 08 Reiniciar_Servidor - " & ex.Message
            ' When the launch fails, bolCie stays False, the process keeps running and the
            ' caller's next lines execute.
            Grabar_ErrLog()
        End Try
        'Cerrar aplicacion 
        Try
            If bolCie = True Then
                Try
                    End
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The count of vwCdx rows goes into lblTran as "Tr  n". If the query fails, the label shows
    ''' "Tr  0". An open failure is logged as error 20, and the connection is disposed either way.
    ''' </summary>
    Private Sub Calcular_Trans()
        Try
            'Saca el numero de transacciones del diario de cuentas cerradas
            cnnBDSum2.ConnectionString = modstrcnnBDPdv
            cnnBDSum2.Open()
            strSum2 = "SELECT COUNT(aCve) FROM vwCdx "
            cmdSum2 = New SqlCommand(strSum2, cnnBDSum2)
            Try
                lblTran.Text = "Tr  " & cmdSum2.ExecuteScalar.ToString
            Catch ex As Exception
                lblTran.Text = "Tr  0"
            End Try
        Catch ex As Exception
            strMsgLog = "ERROR 20 Calcular_Trans - " & ex.Message
            Grabar_ErrLog()
        Finally
            cnnBDSum2.Close()
            cnnBDSum2.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Only the first line of the key file is read and decrypted. Every field is then cut from
    ''' fixed character positions of the decrypted text, and a missing or unreadable file sets
    ''' mExisteLicSS to False.
    ''' </summary>
    Private Sub Leer_Licencia_SSkey()
        'lee licencia ss.key
        strLicencia = mPathLic & "\SS" & strClaveLicencia & ".key"
        Try
            objStreamReader = New IO.StreamReader(strLicencia)
            strLinea = objStreamReader.ReadLine()
            strSSKey = strLinea
            objDesencriptado = FuncCls.DecryptPassword(strLinea)
            strLinea = objDesencriptado.ToString
            strLicenciaSS = Mid(strLinea, 1, 6).Trim() : modClaveLicencia = strLicenciaSS
            strNombreFiscalSS = Mid(strLinea, 7, 80).Trim() : modNombreEmpresa = strNombreFiscalSS
            strCodigoSS = Mid(strLinea, 87, 8).Trim()
            strClaveSS = Mid(strLinea, 95, 8).Trim()
            strAutorizacionesSS = Mid(strLinea, 103, 50).Trim()
            strStatusPruebaSS = Mid(strLinea, 153, 50).Trim()
            strFechaPruebaSS = Mid(strLinea, 203, 500).Trim()
            strNumeroAutSS = Mid(strLinea, 703, 2).Trim()
            strNumeroStaSS = Mid(strLinea, 705, 2).Trim()
            mLicAutPc = Mid(strLinea, 710, 6).Trim()
            ' mFecVal is assigned again from position 820 further down, and that later value is
            ' the one that remains.
            mFecVal = Mid(strLinea, 81, 10).Trim()
            mLicPc = Mid(strLinea, 710, 6).Trim()
            mAutorizaciones = Mid(strLinea, 103, 50).Trim()
            mAutorizacionesDemo = Mid(strLinea, 153, 50).Trim()
            mCnr = Mid(strLinea, 707, 3).Trim()
            mCod = Mid(strLinea, 87, 8).Trim()
            mCve = Mid(strLinea, 95, 8).Trim()
            Try
                ' VB Mid returns an empty string when the start position is past the end of the
                ' text, so a line shorter than 816 characters gives "" here.
                mPosAut = Mid(strLinea, 816, 2).Trim()
            Catch ex As Exception
                mPosAut = ""
            End Try
            Try
                mRemAut = Mid(strLinea, 818, 2).Trim()
            Catch ex As Exception
                mRemAut = ""
            End Try
            Try
                mFecVal = Mid(strLinea, 820, 10).Trim()
            Catch ex As Exception
                mFecVal = Today.ToShortDateString
            End Try
            objStreamReader.Close()
            mExisteLicSS = True
        Catch ex As Exception
            mExisteLicSS = False
            strMsgLog = "ERROR Leer_Licencia_SSKey - " & ex.Message.ToString
            Grabar_ErrLog()
        End Try
    End Sub
    Private Sub Grabar_Key()

        ' strSsFsX and strVecAutPdv must be set beforehand. Only the PdvPrm row with key "0001" is
        ' changed.
        strPdv2 = "UPDATE PdvPrm SET PdvPrm_Key = " & PreparaStr(strSsFsX) _
                & " ,PdvPrm_AutPdv = " & PreparaStr(strVecAutPdv) _
                & " WHERE PdvPrm_Cve = " & PreparaStr("0001")
        dapPdv2.UpdateCommand = New SqlCommand(strPdv2, cnnBDPdv2)
        strDatos = strPdv2
        Actualiza_datos()
    End Sub
    Private Sub Grabar_Key2()

        strPdv2 = "UPDATE PdvPrm SET PdvPrm_AutPdv = " & PreparaStr(strVecAutPdv) _
                & " WHERE PdvPrm_Cve = " & PreparaStr("0001")
        dapPdv2.UpdateCommand = New SqlCommand(strPdv2, cnnBDPdv2)
        strDatos = strPdv2
        Actualiza_datos()
    End Sub
    Private Sub Grabar_Version()

        ' datUltVer is formatted as yyyyMMdd into the shared strFechaG, which replaces any value
        ' Proceso_Cierre or Actualizar_Fecha left there.
        strFechaG = Format(datUltVer, "yyyyMMdd")
        strPdv2 = "UPDATE PdvPrm SET PdvPrm_Version = " & PreparaStr(strVerNum) _
                & " ,PdvPrm_FecVersion = " & PreparaStr(strVerFec) _
                & " ,PdvPrm_UltVer = " & PreparaStr(strUltVer) _
                & " ,PdvPrm_UltFec = " & PreparaStr(strFechaG) _
                & " WHERE PdvPrm_Cve = " & PreparaStr("0001")
        dapPdv2.UpdateCommand = New SqlCommand(strPdv2, cnnBDPdv2)
        strDatos = strPdv2
        Actualiza_datos()
    End Sub
    ''' <summary>
    ''' This helper opens its own cnnBDPdv2 from modstrcnnBDPdv and disposes it afterwards. The
    ''' caller only has to put the SQL text in strDatos, and errors are logged as code 09.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            cnnBDPdv2.ConnectionString = modstrcnnBDPdv
            cnnBDPdv2.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDPdv2)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            strMsgLog = "ERROR 09 Actualiza_Datos - " & ex.Message
            Grabar_ErrLog()
        Finally
            cmdDatos.Dispose()
            cnnBDPdv2.Close()
            cnnBDPdv2.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' This runs dapPdv2.UpdateCommand (strPdv2 with its parameters), on a freshly opened cnnBDPdv2.
    ''' </summary>
    Private Sub Actualiza_Sta1()
        Try
            cnnBDPdv2.ConnectionString = modstrcnnBDPdv
            cnnBDPdv2.Open()
            ' The caller must have stored a command in dapPdv2.UpdateCommand before this call,
            ' because that exact object is executed and then disposed.
            cmdDatos = dapPdv2.UpdateCommand
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            strMsgLog = "ERROR 09 Actualiza_Sta1 - " & ex.Message
            Grabar_ErrLog()
        Finally
            cmdDatos.Dispose()
            cnnBDPdv2.Close()
            cnnBDPdv2.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' This helper neither opens nor closes a connection, so the command's connection must already
    ''' be open. Errors are swallowed without any log entry.
    ''' </summary>
    Private Sub Actualiza_Sta()
        Try
            cmdDatos = dapPdv.UpdateCommand
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' strDatos runs on cnnBDPdv, which the caller must already have opened. The connection is left
    ''' open afterwards.
    ''' </summary>
    Private Sub Actualiza_datos2()
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDPdv)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            strMsgLog = "ERROR 10 Actualiza_Datos2 - " & ex.Message
            Grabar_ErrLog()
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Used in Proceso_Cierre between opening and closing cnnBDPdvInfoBd, so the connection's
    ''' lifetime belongs to the caller.
    ''' </summary>
    Private Sub Actualiza_datosInfoBd()
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDPdvInfoBd)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            strMsgLog = "ERROR 10 Actualiza_datosInfoBD - " & ex.Message
            Grabar_ErrLog()
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Each call builds a new command from the current strImp. This lets the loop in Proceso_Cierre
    ''' run one update per row on the one open cnnBDImp, and a failed row is logged without stopping
    ''' the loop.
    ''' </summary>
    Private Sub Actualiza_datosImp()
        Try
            cmdImp = New SqlCommand(strImp, cnnBDImp)
            cmdImp.ExecuteNonQuery()
        Catch ex As Exception
            strMsgLog = "ERROR 10 Actualiza_DatosImp - " & ex.Message
            Grabar_ErrLog()
        Finally
            cmdImp.Dispose()
        End Try
    End Sub

End Class
