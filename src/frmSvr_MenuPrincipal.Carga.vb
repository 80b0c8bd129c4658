Imports System
Imports System.Environment
Imports System.Security
Imports System.Security.Permissions
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports System.Reflection.Assembly
Imports System.Diagnostics.Process

Partial Public Class frmSvr_MenuPrincipal
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Start-up sequence for the form. Each failed check logs the error, clears bolAut and closes
   ''' the form, which makes FormClosing skip the user prompt. The checks are a second instance, the
   ''' report runtime, the SQL instance, licence, date, machine and version. Once all pass, it
   ''' builds the connection strings, probes the optional databases, fills the status bar, and
   ''' starts the listener thread, the connection thread and the timers.
   ''' </summary>
   Private Sub frmSvr_MenuPrincipal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      ' With cross-thread checks off, the background threads started below can update controls
      ' directly.
      System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
      Dim fiA As FileInfo
      Dim clsLeerResolucionA As New claseLeerResolucion
      clsLeerResolucionA.Leer_Resolucion()
      ' mRes takes the third character of mResolucion and is later compared with 1 to decide on
      ' resizing. Any error falls back to 0, which leaves the form at its design size.
      Try
         mRes = Mid(mResolucion, 3, 1)
      Catch ex As Exception
         mRes = 0
      End Try
      Verifica_Bitacora()

      ' More than one process with this executable's name means another copy is running.
      ' bolProcesoDeCierre True keeps FormClosing from asking for a user.
      If GetProcessesByName(GetCurrentProcess.ProcessName).Length > 1 Then
         Beep()
         strMsgLog = "ERROR el sistema ya está en ejecución"
         Grabar_ErrLog()
         bolProcesoDeCierre = True
         bolAut = False
         Me.Close()
         Exit Sub
      End If

      ' On a 64-bit processor the 32-bit Program Files folder is used. Both the runtime marker and
      ' SvrPdv.Exe are looked up there.
      strPF = Environment.GetEnvironmentVariable("processor_architecture")
      If strPF = "AMD64" Then
         strPF = Environment.GetEnvironmentVariable("programfiles(x86)")
      Else
         strPF = Environment.GetEnvironmentVariable("programfiles")
      End If

      bolExisteCryRep = True

      strSft = strPF & "\Business Objects\Common\2.8\bin\Crystal_Runtime2008.txt"
      ' The Crystal Reports runtime counts as installed if its marker file exists under either
      ' Program Files folder. bolExisteCryRep False skips the user prompt, and bolCerrar True lets
      ' the close go through.
      If Not File.Exists(strSft) Then
         If Not File.Exists(Environment.GetEnvironmentVariable("programfiles") & "\Business Objects\Common\2.8\bin\Crystal_Runtime2008.txt") Then
            Beep()
            strMsgLog = "ERROR Requiere instalar crystal reports "
            Grabar_ErrLog()
            bolExisteCryRep = False
            bolCerrar = True
            Application.Exit()
            Exit Sub
         End If
      End If

      ' On the first day of the year, strAnoX and the notes path point to the previous year, and
      ' Verifica_CarpNotas runs; on any other day the current year's folder is used.
      If Today.Day = 1 And Today.Month = 1 Then
         strAnoX = (Today.Year - 1).ToString
         Verifica_CarpNotas()
         strPathNotas = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\Notas\" & (Today.Year - 1).ToString & "\"
      Else
         strPathNotas = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\Notas\" & Today.Year.ToString & "\"
      End If

      Asignar_ToolTip()

      intK = 0
      ' Both authorization vectors start as 50 zeros. Later, a difference between strVecAutPdv and
      ' mAutPdv makes Grabar_Key2 store the new vector.
      mAutPdv = StrDup(50, "0")
      strVecAutPdv = StrDup(50, "0")

      strSsFsX = ""

      strVerNum = "1.4.5.10502"

      Leer_Instancia()
      ' An empty modSvrSql after Leer_Instancia means no SQL Server instance was found, so
      ' start-up stops.
      If modSvrSql = "" Then
         Beep()
         strMsgLog = "ERROR No existe instancia de Sql "
         Grabar_ErrLog()
         bolAut = False
         Me.Close()
         Exit Sub
      End If

      modstrBDPdv = "BDPdv"
      modstrcnnBDPdv = "Data Source=" & modSvrSql & _
                                      ";User ID=sa;Password=" & modPswSql & _
                                      ";Initial Catalog=" & modstrBDPdv & _
                                      ";POOLING=FALSE"
      Verifica_cnxBdPdv2()

      modstrBDSeg = "BDSeg"
      modstrcnnBDSeg = "Data Source=" & modSvrSql & _
                                      ";User ID=sa;Password=" & modPswSql & _
                                      ";Initial Catalog=" & modstrBDSeg & _
                                      ";POOLING=FALSE"

      Leer_VectorAnos()

      Try
         ' strVecAnos holds 4-character years, one slot per system number, and strSis picks the
         ' slot. For example, strSis 3 reads characters 9 to 12. An empty or blank slot falls back
         ' to the current year.
         strAno = Mid(strVecAnos, 4 * (strSis - 1) + 1, 4)
      Catch ex As Exception
         strAno = ""
      End Try

      If strAno = "" Or strAno = "    " Then
         strAno = Now.Year.ToString
      End If

      claValUtiKeyDoc.ValidarUtiKeyDoc()
      If mBolValUtiKeyDoc = True Then
         bolAut = False
         Me.Close()
         Exit Sub
      End If

      InstServSierra.Instalar_ServicioSierra()

      Leer_Licencia_SSkey()
      If Not mExisteLicSS Then
         bolAut = False
         Me.Close()
         Exit Sub
      End If

      Leer_Parametros()
      Crear_AutPdv()
      Leer_DatGrl()
      Leer_Mensajes()
      Leer_Suc()

      strStaAct = "1"
      bolError = False
      ' Licence status, usage, licence data and the latest published version come from the BDAut
      ' database. Any failure here, including the connection, sets bolError, which skips the key
      ' rewrite below but does not stop start-up.
      Try 'Nuevo 07102009
         strCnnBDAut = "Data Source=licserver.example,1433;User ID=sa;Password=" & modPswSql & ";Initial Catalog=BDAut"
         cnnBDAut.ConnectionString = strCnnBDAut
         cnnBDAut.Open()

         Leer_StatusActivo()
         ' strStaAct was preset to "1", so start-up stops only when Leer_StatusActivo sets it to
         ' "0".
         If strStaAct = "0" Then
            strMsgLog = "ERROR Licencia no activa"
            Grabar_ErrLog()

            bolAut = False
            cnnBDAut.Close()
            cnnBDAut.Dispose()
            Me.Close()
            Exit Sub
         End If

         Verificar_Uso()
         Leer_LicEnSvrSie()
         Leer_UltimaVersion()

         cnnBDAut.Close()
         cnnBDAut.Dispose()

         mNvaVer = "Nueva versión  " & strUltVer & "  " & datUltVer.ToShortDateString

         strPath = "\Soluciones NIMBO\Punto de Venta\"
         strSft = "SvrPdv.Exe"
         strSft = strPF & strPath & strSft
         ' Before Grabar_Version stores them, strVerNum is replaced by the installed executable's
         ' file version and strVerFec by its last write date in yyyyMMdd form.
         strVerNum = FileVersionInfo.GetVersionInfo(strSft).FileVersion

         fiA = New FileInfo(strSft)
         strVerFec = fiA.LastWriteTime.ToShortDateString

         strVerFec = Format(CDate(strVerFec), "yyyyMMdd")
         Grabar_Version()
      Catch ex As Exception
         strMsgLog = "ERROR 11 Leer_LicEnSvrSie - " & ex.Message.ToString
         Grabar_ErrLog()
         bolError = True
      End Try

      If Not bolError Then
         ' When strSsFs differs from strSSKey, the local SS<licence>.key file is deleted and
         ' rewritten with strSsFs. The key is then re-read, and start-up stops if it is no longer
         ' valid.
         If strSsFs <> strSSKey Then
            If strSsFs = "" Then
               strSsFsX = strSSKey
            Else
               strSsFsX = strSsFs
            End If

            strLicSie = mPathLic & "\SS" & strClaveLicencia & ".key"
            Try
               Microsoft.VisualBasic.FileSystem.Kill(strLicSie)
            Catch ex As Exception
            End Try

            ' FileClose runs even if Print fails, so the handle is released before
            ' Leer_Licencia_SSkey reads the file.
            FileOpen(1, strLicSie, OpenMode.Output)
            Try
               Print(1, strSsFs)
            Catch ex As Exception
               strMsgLog = "ERROR 01 frmSvr_MenuPrincipal - " & ex.Message.ToString
               Grabar_ErrLog()
            End Try
            FileClose(1)
            Leer_Licencia_SSkey()

            If Not mExisteLicSS Then
               bolAut = False
               Me.Close()
               Exit Sub
            End If

            strFue = Mid(CurDir(), 1, 2) & "\NimboLics\SS" & strClaveLicencia & ".key"
            strDes = Mid(CurDir(), 1, 2) & "\WinLic\SS000000.key"
            Try
               FileCopy(strFue, strDes)
               bolError = False
            Catch ex As Exception
            End Try
         End If

         If strVecAutPdv <> mAutPdv Then
            mAutPdv = strVecAutPdv
            Grabar_Key2()
         End If
      End If

      ' The remaining gates run in order: date format, a clock not earlier than mFecVal, machine
      ' licence, licence authorization, then version authorization. The first failure closes the
      ' form.
      claValFormatoFecha.ValidaFormatoFecha()
      bolAutorizaFecha = claValFormatoFecha.bolAutorizaFecha
      If Not bolAutorizaFecha Then
         bolAut = False
         Me.Close()
         Exit Sub
      End If

      Try
         datFecVal = mFecVal
      Catch ex As Exception
         datFecVal = Today.Date
      End Try

      ' A system date earlier than the stored validation date is treated as a wrong computer
      ' clock.
      If Today.Date < datFecVal Then
         Beep()
         strMsgLog = "ERROR fecha de computadora incorrecta "
         Grabar_ErrLog()
         bolAut = False
         Me.Close()
         Exit Sub
      End If

      modCnx = 0

      claLeerLicmacAdr.Leer_LicenciaMac()

      If mLicPc <> mLicAutPc Then
         strMsgLog = "ERROR sistema no autorizado LicPc " & mLicPc.ToString
         Grabar_ErrLog()
         bolAut = False
         Me.Close()
         Exit Sub
      End If

      modAutorizaLicencia = False

      claLic.ClaveLicencia = strLicenciaSS
      claLic.NombreFiscal = strNombreFiscalSS
      claLic.Codigo = strCodigoSS
      claLic.Sistema = modSistema
      claLic.Autoriza_Licencia()
      bolAutorizaLicencia = claLic.bolAutorizaLicencia

      lblDiasNum.Text = mintDias.ToString & "d"
      ' mintDias is the number of operating days left. 0 and 1 get their own messages, values
      ' below 8 show the count, and 8 or more hide the warning.
      Select Case mintDias
         Case 0
            lblDiasAviso.Text = "El tiempo autorizado terminó"
         Case 1
            lblDiasAviso.Text = "Ultimo día de operación"
         Case Is < 8
            lblDiasAviso.Text = "Quedan " & mintDias.ToString & " días de operación"
         Case Else
            lblDiasAviso.Visible = False
      End Select
      If Not bolAutorizaLicencia Then
         modAccesoAutorizado = False
         bolAut = False
         Me.Close()
         Exit Sub
      End If

      claVersionAut.Validar_VersionAut()
      If Not CBool(modAccesoAutorizado) Then
         bolAut = False
         Me.Close()
         Exit Sub
      End If

      ' Writes the licence key and company name into BDPdv through Actualiza_datos.
      ' Leer_Parametros then re-reads the parameters so they include these values.
      strPdv2 = "UPDATE PdvPrm SET PdvPrm_LicSie = " & PreparaStr(strClaveLicencia)
      dapPdv2.UpdateCommand = New SqlCommand(strPdv2, cnnBDPdv2)
      strDatos = strPdv2
      Actualiza_datos()

      strPdv2 = "UPDATE PdvDat SET PdvDat_Nom = " & PreparaStr(modNombreEmpresa) & " WHERE PdvDat_Cve = " & PreparaStr("0001")
      dapPdv2.UpdateCommand = New SqlCommand(strPdv2, cnnBDPdv2)
      strDatos = strPdv2
      Actualiza_datos()

      Leer_Parametros()

      Try
         lblFecBd.Text = Format(mdatFecVta, "dd-MMM-yyyy").ToUpper
      Catch ex As Exception
      End Try

      Actualizar_Web()

      modstrBDCer = "BDCer"
      modstrcnnBDCer = "Data Source=" & mSvrCer & _
                                      ";User ID=sa;Password=" & modPswSql & _
                                      ";Initial Catalog=" & modstrBDCer & _
                                      ";POOLING=FALSE"

      modstrBDVip = "BDVip"
      modstrcnnBDVip = "Data Source=" & mSvrRec & _
                                      ";User ID=sa;Password=" & modPswSql & _
                                      ";Initial Catalog=" & modstrBDVip & _
                                      ";POOLING=FALSE"

      ' Characters 24, 25 and 26 of mVecPdv enable BDCer, BDVip and BDRfc. Each label shows 1 only
      ' when its database is enabled and a test connection opens.
      If Mid(mVecPdv, 24, 1) = "1" Then
         If PruebaConexion_BDCer = "" Then
            lblBDCer.Text = "BDCer = 1"
            lblBDCer.ForeColor = Color.Black
         Else
            lblBDCer.Text = "BDCer = 0"
            lblBDCer.ForeColor = Color.Red
         End If
      Else
         lblBDCer.Text = "BDCer = 0"
         lblBDCer.ForeColor = Color.Red
      End If

      If Mid(mVecPdv, 25, 1) = "1" Then
         If PruebaConexion_BDVip("", "", "") = "" Then
            lblBDVip.Text = "BDVip = 1"
            lblBDVip.ForeColor = Color.Black
         Else
            lblBDVip.Text = "BDVip = 0"
            lblBDVip.ForeColor = Color.Red
         End If
      Else
         lblBDVip.Text = "BDVip = 0"
         lblBDVip.ForeColor = Color.Red
      End If

      strLicSie = strClaveLicencia

      If Mid(mVecPdv, 26, 1) = "1" Then
         ' The RFC database name joins licence key and year, so licence L and year Y give
         ' BDRfc_L_Y. When disabled, the label uses the current year instead of strAno.
         modstrBDRfc = "BDRfc_" & strLicSie & "_" & strAno
         modstrcnnBDRfc = "Data Source=" & mSvrRfc & _
                                         ";User ID=sa;Password=" & modPswSql & _
                                         ";Initial Catalog=" & modstrBDRfc & _
                                         ";POOLING=FALSE"
         If PruebaConexion_BDRfc = "" Then
            lblBDRfc.Text = modstrBDRfc & " = 1"
            lblBDRfc.ForeColor = Color.Black
         Else
            lblBDRfc.Text = modstrBDRfc & " = 0"
            lblBDRfc.ForeColor = Color.Red
         End If
      Else
         lblBDRfc.Text = "BDRfc_" & strLicSie & "_" & Now.Year.ToString & " = 0"
         lblBDRfc.ForeColor = Color.Red
      End If

      ' Combines the stored closing date with strHora into datFecCie and formats it into strFechaG
      ' as yyyyMMdd HH:mm:ss.
      strFecCie = datFecCie.ToShortDateString & " " & strHora
      datFecCie = CDate(strFecCie)
      strFechaG = Format(datFecCie, "yyyyMMdd HH:mm:ss")

      Me.BeginInvoke(invActualiza_Pantalla)

      lblEmpresa.Text = strNombreFiscalSS

      strPath = "\Soluciones NIMBO\Punto de Venta\"
      strSft = "SvrPdv.Exe"
      strSft = strPF & strPath & strSft
      fiA = New FileInfo(strSft)
      strVerFec = fiA.LastWriteTime.ToShortDateString
      strVerNum = FileVersionInfo.GetVersionInfo(strSft).FileVersion
      lblVersion.Text = "Versión  " & strVerNum & "  " & strVerFec

      strNomPC = SystemInformation.ComputerName
      Dim objVerUlt, objVerNum As System.Version
      ' The new-version label is shown only when both strings parse as System.Version and the
      ' published one is higher. The comparison is numeric per component, so 2.10 counts above
      ' 2.9.
      If System.Version.TryParse(strUltVer, objVerUlt) AndAlso System.Version.TryParse(strVerNum, objVerNum) AndAlso objVerUlt > objVerNum Then
         lblNvaVer.Visible = True
         lblNvaVer.Text = mNvaVer
      Else
         lblNvaVer.Visible = False
         lblNvaVer.Text = ""
      End If
      Verifica_Version()
      Verifica_CarpetasPdv()

      Leer_strCnx()
      sbaPrincipal.Panels(0).Text = strClaveLicencia
      sbaPrincipal.Panels(1).Text = mLicAutPc
      sbaPrincipal.Panels(2).Text = mPosAut & " " & mTabAut
      sbaPrincipal.Panels(3).Text = mRemAut
      sbaPrincipal.Panels(4).Text = modSvrSql
      sbaPrincipal.Panels(5).Text = strNomPC

      ' From here on, the server acts as user 9999 in logs and security records, and mEmp and mCaj
      ' below take the same value.
      modClaveUsuarioAcceso = "9999"
      modNombreUsuarioAcceso = "Servidor POS"


      Liberar_Concurrencia()

      strMsgLog = "INICIA SERVIDOR POS"
      Grabar_SvrLog()

      ' Characters 9, 6, 11 and 10 of strVecPdv control the concurrency release, two numbered menu
      ' items and the manual close. Any character other than "1" disables the item.
      If Mid(strVecPdv, 9, 1) <> "1" Then
         LiberarConcurrenciaToolStripMenuItem.Enabled = False
      End If

      If Mid(strVecPdv, 6, 1) <> "1" Then
         ToolStripMenuItem1.Enabled = False
      End If

      If Mid(strVecPdv, 11, 1) <> "1" Then
         ToolStripMenuItem2.Enabled = False
      End If

      If Mid(strVecPdv, 10, 1) <> "1" Then
         CierreManualToolStripMenuItem.Enabled = False
      End If

      mNomEmp = strNombreFiscalSS
      mEmp = modClaveUsuarioAcceso
      mCaj = mEmp
      mNomEmpL = modNombreUsuarioAcceso
      mPos = "99"
      mLoc = "0"
      mPdf = 0
      strMiPc = Environment.MachineName
      mPathPdf = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\"

      ' AutVerPdv returning True means the software version is not authorized. Reusing bolError
      ' here overwrites the BDAut result.
      bolError = ActualizaBDPdv.AutVerPdv(modstrcnnBDPdv)

      If bolError Then
         Beep()
         strMsgLog = "ERROR versión de software no autorizada "
         Grabar_ErrLog()
         bolAut = False
         Me.Close()
         Exit Sub
      End If

      bolCierreThread = False

      ' Both threads run in the background, so they do not keep the process alive after the form
      ' closes.
      thrListen.IsBackground = True
      thrListen.Start()

      trhActualizarCnxPos.IsBackground = True
      trhActualizarCnxPos.Start()

      lblStatus.Text = ""
      lblStatus.ForeColor = Color.Black
      lblStatus.BackColor = Color.WhiteSmoke
      ' The closing log's first line is expected as <status char><text>|<sale date>. Status 0
      ' means interrupted and 1 means successful; for any other status, strMsgLog keeps whatever
      ' it held before. A missing file or a line without "|" raises an error that leaves the label
      ' text empty.
      Try
         Using srCierre As StreamReader = _
            New StreamReader(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Bitacora_Cierre.log")
            strLinea = srCierre.ReadLine()
         End Using
         Dim arrLin() As String
         Dim strStatus As String
         arrLin = Split(strLinea, "|")
         strStatus = Mid(arrLin(0), 1, 1)
         Select Case strStatus
            Case "0"
               lblStatus.BackColor = Color.Red
               lblStatus.ForeColor = Color.White
               strMsgLog = "CIERRE  INTERRUMPIDO"
            Case "1"
               lblStatus.BackColor = Color.Blue
               lblStatus.ForeColor = Color.White
               strMsgLog = "CIERRE  EXITOSO"
         End Select
         GroupBox7.Text = "Ultimo cierre  -  Venta del día " & arrLin(1)

         lblStatus.Text = Mid(arrLin(0), 2) & "  " & strMsgLog
      Catch ex As Exception
      End Try

      ' When mRes is 1, the form is scaled, and then the three grids, each passed through mGrdView
      ' before ResizeGridView, before the form is centred.
      If mRes = 1 Then

         Dim objResizeForm As New claseResizeForm

         objResizeForm.ResizeForm(Me, mWidht, mHeight)

         mGrdView = grdEmp
         objResizeForm.ResizeGridView()
         mGrdView = grdPos
         objResizeForm.ResizeGridView()
         mGrdView = grdCta
         objResizeForm.ResizeGridView()
         Me.CenterToScreen()
      End If

      Borrar_Archivos_Temp()

      ' When character 39 of mVecPdv is "1", the print process starts, followed by a pause of
      ' intSleep milliseconds.
      If Mid(mVecPdv, 39, 1) = "1" Then
         Iniciar_ImpPdv()
         Thread.Sleep(intSleep)
      End If

      ' The date picker cannot select a date after today.
      dtpFec.MaxDate = Today.Date

      Actualizar_Estadistica()
      Timer1.Enabled = True
      Timer2.Enabled = True

      Exhibir_EspacioEnDisco()
      RevisarBDPdv()

      strAnoX = "2020"
      Verifica_CarpCs()
      Leer_TabBas()
      ' When intCta, filled by Leer_TabBas, is below 130, Actualiza_TablaBase runs.
      If intCta < 130 Then
         Actualiza_TablaBase()
      End If

   End Sub

   ''' <summary>
   ''' Closing is intercepted only when bolAut is True. Unless a close process is already running
   ''' and the report runtime exists, the user is asked through Solicitar_Usuario. The close is
   ''' cancelled unless bolCerrar ends up True; otherwise the sale and print processes stop, the
   ''' event is logged and recorded, and the timers stop.
   ''' </summary>
   Private Sub frmSvr_MenuPrincipal_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      If bolAut Then
         If bolProcesoDeCierre = False Then
            If bolExisteCryRep = True Then
               Solicitar_Usuario()
            End If
         End If

         If bolCerrar = False Then
            e.Cancel = True
         Else
            Cerrar_VtaPdv()
            Cerrar_ImpPdv()
            strMsgLog = "CIERRA SERVIDOR POS  -  " & modClaveUsuario & " " & modNombreUsuario
            Grabar_SvrLog()
            strTipo = "S"
            strActividad = "CIERRA SERVIDOR POS"
            Registra_seguridad()

            Cursor.Current = System.Windows.Forms.Cursors.Default
            Timer1.Enabled = False
            Timer2.Enabled = False
         End If
      End If
   End Sub

   ''' <summary>
   ''' Tests the connection by opening cnnBDVip with modstrcnnBDVip. It returns "" on success or the
   ''' error message on failure, and closes and disposes the connection either way. If the
   ''' connection is already open, nothing is tested and "" is returned.
   ''' </summary>
   Public Function PruebaConexion_BDVip(Optional ByVal UserName As String = "", Optional ByVal Password As String = "", Optional ByVal DataSource As String = "") As String

      If cnnBDVip.State <> ConnectionState.Open Then
         Try
            cnnBDVip.ConnectionString = modstrcnnBDVip
            cnnBDVip.Open()
            PruebaConexion_BDVip = ""

         Catch ex As Exception
            strMsgLog = "ERROR PruebaConexion_BDVip - " & ex.Message
            Grabar_ErrLog()
            PruebaConexion_BDVip = ex.Message

         Finally
            cnnBDVip.Close()
            cnnBDVip.Dispose()
         End Try
      Else
         Return ""
      End If

   End Function

   ''' <summary>
   ''' Runs the same open-and-close test for cnnBDCer with modstrcnnBDCer, returning "" or the error
   ''' text.
   ''' </summary>
   Public Function PruebaConexion_BDCer(Optional ByVal UserName As String = "", Optional ByVal Password As String = "", Optional ByVal DataSource As String = "") As String

      If cnnBDCer.State <> ConnectionState.Open Then
         Try
            cnnBDCer.ConnectionString = modstrcnnBDCer
            cnnBDCer.Open()
            PruebaConexion_BDCer = ""

         Catch ex As Exception
            strMsgLog = "ERROR PruebaConexion_BDCer - " & ex.Message
            Grabar_ErrLog()
            PruebaConexion_BDCer = ex.Message

         Finally
            cnnBDCer.Close()
            cnnBDCer.Dispose()
         End Try
      Else
         Return ""
      End If

   End Function

   ''' <summary>
   ''' Runs the same test for cnnBDRfc. During Load it is only called when position 26 of mVecPdv is
   ''' "1", right after modstrcnnBDRfc is built.
   ''' </summary>
   Public Function PruebaConexion_BDRfc(Optional ByVal UserName As String = "", Optional ByVal Password As String = "", Optional ByVal DataSource As String = "") As String

      If cnnBDRfc.State <> ConnectionState.Open Then
         Try
            cnnBDRfc.ConnectionString = modstrcnnBDRfc
            cnnBDRfc.Open()
            PruebaConexion_BDRfc = ""

         Catch ex As Exception
            strMsgLog = "ERROR PruebaCOnexiin_BDRfc - " & ex.Message
            Grabar_ErrLog()
            PruebaConexion_BDRfc = ex.Message

         Finally
            cnnBDRfc.Close()
            cnnBDRfc.Dispose()
         End Try
      Else
         Return ""
      End If

   End Function


End Class
