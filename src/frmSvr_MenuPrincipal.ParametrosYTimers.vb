' Loads the point-of-sale parameter row and the company data row (both keyed "0001") into
' form-level fields, with a fallback default for each column that cannot be read. It also writes
' web authorization values back to the parameter row, refreshes the on-screen clock, prunes old
' backup files, and starts the automatic close. Leer_Parametros sets the values the rest of this
' file depends on: strVecPdv and datFecCie for Timer2_Tick, datFecAnt for Actualizar_Web and
' mDiaBak for Borrar_BakAnt. The two readers share the bolExiste flag, so a caller must check it
' right after each call.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form
#Region " VARIABLES GENERALES "

#End Region

    ''' <summary>
    ''' Resets the shared fields, opens cnnBDPrm, reads row "0001" of PdvPrm and copies columns into
    ''' fields by ordinal position. Each column read has its own Try, so a null or wrongly typed
    ''' column only falls back to its default and the remaining columns are still read. bolExiste
    ''' ends True only when the row was found and read.
    ''' </summary>
    Private Sub Leer_Parametros()

        Try
            ' These resets give known values when no row exists or the query fails. Fields not
            ' reset here, such as mMsgEmi, strVecPdv or mCtaAut, keep whatever an earlier call
            ' left in them.
            bolExiste = False
            lblHorCie.Text = ""
            lblFecCie.Text = ""
            mdecTc = 1D
            mSvrSmtp = ""
            mCveSmtp = ""
            mSegSmtp = ""
            mPtoSmtp = ""
            mDeEmi = ""
            mPswEmi = ""
            mAsuEmi = ""
            mCopia = ""
            mPac = ""
            mUsuario = ""
            mPswUsuario = ""
            ' With 50 zeros as the default, the later Mid reads at positions 47 and 49 yield "00"
            ' even when column 61 is never read.
            mAutPdv = StrDup(50, "0")
            ' The connection string is set on every call because the Finally block disposes the
            ' connection, and disposing a SqlConnection clears its connection string.
            cnnBDPrm.ConnectionString = modstrcnnBDPdv
            cnnBDPrm.Open()
            ' Columns are read by ordinal from SELECT *, so adding, removing or reordering a
            ' PdvPrm column shifts every GetXxx index below.
            strPrm = "SELECT * FROM PdvPrm WHERE PdvPrm_Cve = " & PreparaStr("0001")
            cmdPrm = New SqlCommand(strPrm, cnnBDPrm)
            dapPrm.SelectCommand = New SqlCommand(strPrm, cnnBDPrm)
            darPrm = cmdPrm.ExecuteReader
            If darPrm.HasRows Then
                If darPrm.Read() Then
                    Try
                        mdecTc = darPrm.GetDecimal(1)
                    Catch ex As Exception
                        mdecTc = 1D
                    End Try
                    ' A stored zero is handled like a missing value, so after this point mdecTc is
                    ' never 0.
                    If mdecTc = 0 Then
                        mdecTc = 1D
                    End If
                    Try
                        strVecPdv = darPrm.GetString(2)
                    Catch ex As Exception
                        ' With the 250-zero fallback, character 5 is "0", so the label shows
                        ' "Cierre  NO" and Timer2_Tick will not start a close.
                        strVecPdv = StrDup(250, "0")
                    End Try
                    mVecPdv = strVecPdv
                    ' Character 5 of this flag string is the same one Timer2_Tick tests to decide
                    ' whether the automatic close runs.
                    If Mid(strVecPdv, 5, 1) = "1" Then
                        lblMsgCierre.Text = "Cierre  SI"
                    Else
                        lblMsgCierre.Text = "Cierre  NO"
                    End If
                    Try
                        mSvrSmtp = darPrm.GetString(3).Trim
                    Catch ex As Exception
                        mSvrSmtp = ""
                    End Try
                    Try
                        mCveSmtp = darPrm.GetString(4).Trim
                    Catch ex As Exception
                        mCveSmtp = ""
                    End Try
                    Try
                        mSegSmtp = darPrm.GetString(5).Trim
                    Catch ex As Exception
                        mSegSmtp = ""
                    End Try
                    Try
                        mPtoSmtp = darPrm.GetString(6).Trim
                    Catch ex As Exception
                        mPtoSmtp = ""
                    End Try
                    Try
                        mDeEmi = darPrm.GetString(7).Trim
                    Catch ex As Exception
                        mDeEmi = ""
                    End Try
                    Try
                        mPswEmi = darPrm.GetString(8).Trim
                    Catch ex As Exception
                        mPswEmi = ""
                    End Try
                    Try
                        mAsuEmi = darPrm.GetString(9).Trim
                    Catch ex As Exception
                        mAsuEmi = ""
                    End Try
                    Try
                        mMsgEmi = darPrm.GetString(10).Trim
                    Catch ex As Exception
                        mMsgEmi = ""
                    End Try
                    Try
                        mCopia = darPrm.GetString(11).Trim
                    Catch ex As Exception
                        mCopia = ""
                    End Try
                    Try
                        ' Column 12 is read as an integer, unlike the text columns around it. A
                        ' null or non-integer value leaves mPac empty.
                        mPac = darPrm.GetInt32(12)
                    Catch ex As Exception
                        mPac = ""
                    End Try
                    Try
                        mUsuario = darPrm.GetString(13).Trim
                    Catch ex As Exception
                        mUsuario = ""
                    End Try
                    Try
                        mPswUsuario = darPrm.GetString(14).Trim
                    Catch ex As Exception
                        mPswUsuario = ""
                    End Try
                    Try
                        mCtaAut = darPrm.GetInt32(17)
                    Catch ex As Exception
                        mCtaAut = 1000
                    End Try
                    Try
                        mVecSup = darPrm.GetString(18)
                    Catch ex As Exception
                        mVecSup = StrDup(8, "4")
                    End Try
                    Try
                        strHora = darPrm.GetString(19)
                    Catch ex As Exception
                        strHora = ""
                    End Try
                    Try
                        datFecVta = darPrm.GetDateTime(21)
                    Catch ex As Exception
                        datFecVta = Today.Date
                    End Try
                    ' mdatFecVta keeps this date for the message Timer2_Tick logs when the
                    ' automatic close starts.
                    mdatFecVta = datFecVta
                    Try
                        ' The fallback is today at midnight, which is never later than Now. If
                        ' column 23 is null and flag character 5 is "1", the next Timer2 tick
                        ' starts the close.
                        datFecCie = darPrm.GetDateTime(23)
                    Catch ex As Exception
                        datFecCie = Today.Date
                    End Try
                    lblHorCie.Text = strHora
                    lblFecCie.Text = datFecCie.ToShortDateString
                    Try
                        strVerSvr = darPrm.GetString(24)
                    Catch ex As Exception
                        strVerSvr = ""
                    End Try
                    Try
                        mImpSvr = darPrm.GetString(25).Trim
                    Catch ex As Exception
                        mImpSvr = ""
                    End Try
                    Try
                        mStaFecVta = darPrm.GetString(26)
                    Catch ex As Exception
                        mStaFecVta = "0"
                    End Try
                    Try
                        ' Defaults of 60 and 120 apply only when columns 27 and 28 are null or not
                        ' integers.
                        mintMin1 = darPrm.GetInt32(27)
                    Catch ex As Exception
                        mintMin1 = 60
                    End Try
                    Try
                        mintMin2 = darPrm.GetInt32(28)
                    Catch ex As Exception
                        mintMin2 = 120
                    End Try
                    Try
                        mdecCmsGrl = darPrm.GetDecimal(29)
                    Catch ex As Exception
                        mdecCmsGrl = 0
                    End Try
                    Try
                        mSuc = darPrm.GetString(34)
                    Catch ex As Exception
                        mSuc = "000"
                    End Try
                    Try
                        mSvrCer = darPrm.GetString(35).Trim
                    Catch ex As Exception
                        mSvrCer = ""
                    End Try
                    Try
                        mSvrRec = darPrm.GetString(36).Trim
                    Catch ex As Exception
                        mSvrRec = ""
                    End Try
                    Try
                        strLicSie = darPrm.GetString(41)
                    Catch ex As Exception
                        strLicSie = ""
                    End Try
                    Try
                        mSvrRfc = darPrm.GetString(42).Trim
                    Catch ex As Exception
                        mSvrRfc = ""
                    End Try
                    Try
                        ' Actualizar_Web writes only when its operation date is strictly later
                        ' than this value. The fallback of today blocks any update for dates up to
                        ' today.
                        datFecAnt = darPrm.GetDateTime(46)
                    Catch ex As Exception
                        datFecAnt = Today.Date
                    End Try
                    Try
                        mSvrBak = darPrm.GetString(50).Trim
                    Catch ex As Exception
                        mSvrBak = ""
                    End Try
                    Try
                        ' Together with mHor2 = "24:00", these defaults cover the whole day when
                        ' columns 51 and 52 cannot be read.
                        mHor1 = darPrm.GetString(51).Trim
                    Catch ex As Exception
                        mHor1 = "00:00"
                    End Try
                    Try
                        mHor2 = darPrm.GetString(52).Trim
                    Catch ex As Exception
                        mHor2 = "24:00"
                    End Try
                    Try
                        ' The value is trimmed, so a stored value with trailing spaces can end up
                        ' shorter than 50 characters.
                        mAutPdv = darPrm.GetString(61).Trim
                    Catch ex As Exception
                        mAutPdv = StrDup(50, "0")
                    End Try
                    Try
                        ' Mid returns a shorter or empty string instead of throwing when the text
                        ' is too short, so this Catch does not fire in that case. For example, a
                        ' 47-character mAutPdv gives mCelAut a single character and mTabAut "".
                        mCelAut = Mid(mAutPdv, 47, 2)
                    Catch ex As Exception
                        mCelAut = "00"
                    End Try
                    Try
                        mTabAut = Mid(mAutPdv, 49, 2)
                    Catch ex As Exception
                        mTabAut = "00"
                    End Try
                    Try
                        mSvrNom = darPrm.GetString(65).Trim
                    Catch ex As Exception
                        mSvrNom = ""
                    End Try
                    Try
                        ' Borrar_BakAnt uses this value as the age limit in days for zip backups.
                        ' The fallback is 10.
                        mDiaBak = darPrm.GetInt32(68)
                    Catch ex As Exception
                        mDiaBak = 10
                    End Try
                    Try
                        mdecVtaUltDia = darPrm.GetDecimal(77)
                    Catch ex As Exception
                        mdecVtaUltDia = 0
                    End Try
                    Try
                        mdecVtaUltSem = darPrm.GetDecimal(78)
                    Catch ex As Exception
                        mdecVtaUltSem = 0
                    End Try
                    Try
                        mdecVtaUltMes = darPrm.GetDecimal(79)
                    Catch ex As Exception
                        mdecVtaUltMes = 0
                    End Try
                    Try
                        mdecVtaUltAno = darPrm.GetDecimal(80)
                    Catch ex As Exception
                        mdecVtaUltAno = 0
                    End Try
                    Try
                        mintMaxPer = darPrm.GetInt32(81)
                    Catch ex As Exception
                        mintMaxPer = 0
                    End Try
                    Try
                        mdecVtaUltAno2 = darPrm.GetDecimal(82)
                    Catch ex As Exception
                        mdecVtaUltAno2 = 0
                    End Try
                    Try
                        mdecVtaUltAno3 = darPrm.GetDecimal(83)
                    Catch ex As Exception
                        mdecVtaUltAno3 = 0
                    End Try
                    Try
                        mdecVtaUltAno4 = darPrm.GetDecimal(84)
                    Catch ex As Exception
                        mdecVtaUltAno4 = 0
                    End Try


                    ' This is reached only after the row was read, because every column failure
                    ' above is caught where it happens.
                    bolExiste = True
                End If
            End If

        Catch ex As Exception
            ' Open or query failures land here. The fields keep the defaults from the top of the
            ' method, bolExiste stays False, and the error is written through Grabar_ErrLog.
            strMsgLog = "ERROR 07 Leer_Parametros - " + ex.Message
            Grabar_ErrLog()
        Finally
            ' Closing the connection also ends the reader that is still open on it.
            cmdPrm.Dispose()
            dapPrm.Dispose()
            cnnBDPrm.Close()
            cnnBDPrm.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Reads row "0001" of PdvDat into the six company text fields (columns 1 to 6), trimming each
    ''' one; any column that cannot be read becomes "". It reuses bolExiste, so this call overwrites
    ''' the result of Leer_Parametros.
    ''' </summary>
    Private Sub Leer_DatGrl()

        Try
            mNomEmp = ""
            mDomEmp = ""
            mColEmp = ""
            mCiuEmp = ""
            mRfcEmp = ""
            mNomEmpCom = ""
            bolExiste = False
            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()
            ' As in Leer_Parametros, the fields depend on the column order of SELECT * on PdvDat.
            strPdv = "SELECT * FROM PdvDat WHERE PdvDat_Cve = " & PreparaStr("0001")
            cmdPdv = New SqlCommand(strPdv, cnnBDPdv)
            dapPdv.SelectCommand = New SqlCommand(strPdv, cnnBDPdv)
            darPdv = cmdPdv.ExecuteReader
            If darPdv.HasRows Then
                If darPdv.Read() Then
                    Try
                        mNomEmp = darPdv.GetString(1).Trim
                    Catch ex As Exception
                        mNomEmp = ""
                    End Try
                    Try
                        mDomEmp = darPdv.GetString(2).Trim
                    Catch ex As Exception
                        mDomEmp = ""
                    End Try
                    Try
                        mColEmp = darPdv.GetString(3).Trim
                    Catch ex As Exception
                        mColEmp = ""
                    End Try
                    Try
                        mCiuEmp = darPdv.GetString(4).Trim
                    Catch ex As Exception
                        mCiuEmp = ""
                    End Try
                    Try
                        mRfcEmp = darPdv.GetString(5).Trim
                    Catch ex As Exception
                        mRfcEmp = ""
                    End Try
                    Try
                        mNomEmpCom = darPdv.GetString(6).Trim
                    Catch ex As Exception
                        mNomEmpCom = ""
                    End Try
                    bolExiste = True
                End If
            End If
        Catch ex As Exception
            strMsgLog = "ERROR Leer_DatGrl - " + ex.Message
            Grabar_ErrLog()
        Finally
            cmdPdv.Dispose()
            dapPdv.Dispose()
            ' Unlike Leer_Parametros, this method closes the reader explicitly before it closes
            ' the connection.
            darPdv.Close()
            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Takes one character from each of the two authorization strings and a 10-character date slice
    ''' from strFechaPruebaSS, all indexed by intSisPdvWeb. It writes them to row "0001" only when
    ''' that date is later than datFecAnt.
    ''' </summary>
    Private Sub Actualizar_Web()

        strSisAut = Mid(mAutorizaciones, intSisPdvWeb, 1)
        strSisDem = Mid(mAutorizacionesDemo, intSisPdvWeb, 1)
        ' Each system has a 10-character slot, so intSisPdvWeb = 3 reads characters 21 to 30.
        ' CDate runs outside any Try, so an empty or invalid slice throws to the caller.
        datFecOpe = CDate(Mid(strFechaPruebaSS, (10 * (intSisPdvWeb - 1)) + 1, 10))
        If strSisDem = "1" Then
            datFecOpe = CDate(Mid(strFechaPruebaSS, (10 * (intSisPdvWeb - 1)) + 1, 10))
        Else
            datFecOpe = datFecOpe
        End If
        ' The date is stored as eight digits (year, month, day) with no separators.
        strfechaGOpe = Format(datFecOpe.Date, "yyyyMMdd").ToString
        ' Strictly later: an operation date equal to datFecAnt leaves the row unchanged.
        If datFecOpe > datFecAnt Then
            Try
                ' The statement is built by concatenating PreparaStr results, and it targets the
                ' same "0001" key that Leer_Parametros reads.
                strDatos = "UPDATE PdvPrm SET PdvPrm_WebEmp = " & PreparaStr(modNombreEmpresa) & " ,PdvPrm_WebAut = " & PreparaStr(strSisAut) & " ,PdvPrm_WebDem = " & PreparaStr(strSisDem) & " ,PdvPrm_WebFecOpe = " & PreparaStr(strfechaGOpe) & " WHERE PdvPrm_Cve = " & PreparaStr("0001")
                ' The update runs on cnnBDPdv2, not on the connections the two readers open and
                ' dispose.
                dapDatos.UpdateCommand = New SqlCommand(strDatos, cnnBDPdv2)
                Actualiza_datos()
            Catch ex As Exception
                strMsgLog = "ERROR Actualizar_Web - " + ex.Message
                Grabar_ErrLog()
            Finally
                ' dapDatos is disposed whether or not the update succeeded.
                dapDatos.Dispose()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Refreshes the time and date labels on every Timer1 tick, using the current clock each time.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        lblHora.Text = TimeOfDay.ToLongTimeString
        lblFecha.Text = Now.Date.ToShortDateString

    End Sub

    ''' <summary>
    ''' This deletes .zip files in Cs\&lt;modAno&gt; whose file date is more than mDiaBak days
    ''' old. GetFiles throws if that folder does not exist, and the exception is not caught here.
    ''' </summary>
    Private Sub Borrar_BakAnt()
        ' DateDiff with DateInterval.Day counts calendar-day boundaries, not 24-hour periods. With
        ' mDiaBak = 10, a file 10 boundaries old is kept and one 11 boundaries old is deleted.
        For Each arhZipGnx As String In My.Computer.FileSystem.GetFiles(
        strPathCs + "\" + modAno, FileIO.SearchOption.SearchTopLevelOnly, "*.zip")
            ' FileDateTime returns the file's last-modified time, not its creation time.
            datFec = FileDateTime(arhZipGnx)
            intDias = DateDiff(DateInterval.Day, datFec, Now)
            If intDias > mDiaBak Then
                Try
                    ' A file that cannot be deleted, for example one that is locked, is silently
                    ' skipped, and the loop moves on to the next file.
                    File.Delete(arhZipGnx)
                Catch ex As Exception
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Deletes every file, of any extension, in strPathBd\Bak whose date is more than 7
    ''' calendar-day boundaries old. The 7-day limit is fixed here rather than taken from mDiaBak.
    ''' GetFiles throws if the Bak folder is missing, and this method does not catch that.
    ''' </summary>
    Private Sub Borrar_SierraBdPdvBak()
        For Each arhBdGnx As String In My.Computer.FileSystem.GetFiles(
        strPathBd & "\Bak", FileIO.SearchOption.SearchTopLevelOnly, "*.*")
            datFec = FileDateTime(arhBdGnx)
            intDias = DateDiff(DateInterval.Day, datFec, Now)
            If intDias > 7 Then
                Try
                    File.Delete(arhBdGnx)
                Catch ex As Exception
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Starts the automatic close when flag character 5 of strVecPdv is "1" and the close date and
    ''' time in datFecCie has been reached. It sets intCie to 1, logs the sale date, and then calls
    ''' Proceso_Cierre.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        If Mid(strVecPdv, 5, 1) = "1" Then
            ' Nothing in this method changes strVecPdv or datFecCie, so unless other code updates
            ' them, the condition stays true and the close starts again on later ticks.
            If datFecCie <= Now() Then
                intCie = 1
                strMsgLog = "INICIA CIERRE AUTOMATICO  -  " & mdatFecVta.ToShortDateString
                Grabar_SvrLog()
                Proceso_Cierre()
            Else
            End If
        Else
        End If


    End Sub


End Class
