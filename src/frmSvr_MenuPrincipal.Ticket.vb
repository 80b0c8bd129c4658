' Builds the customer receipt for the current folio as a Crystal Reports document and exports it
' to a PDF file. Crear_Ticket drives the work: it turns character flags in strVecPos into labels,
' loads each section through Carga_Cdx into the shared dasCdx/davCdx view, copies it with ToTable
' and binds the copy to the main report or a named subreport, then fills the report parameters.
' Helpers such as Asignar_PropinaSugerida and Cargar_Iva add computed rows to whichever view is
' current, so they must run right after the load they extend and before the copy is taken.
' Crear_Ticket also relies on strVecPos and mNomImpNot from Leer_PosT and on strNomEmpC from
' Leer_EmpT.
Imports System.IO
Imports System.Data.SqlClient
'Imports System.Data.SqlDbType
Imports System.Drawing.Color
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Windows.Forms

Partial Public Class frmSvr_MenuPrincipal
    Inherits Form

#Region " Variables y procedimientos Generales "

#End Region

    ''' <summary>
    ''' Produces one receipt for strFol from module-level sale totals and flags, binding a fresh
    ''' table to each subreport in turn. Any exception is logged through Grabar_ErrLog and no PDF is
    ''' written, but the report document is still closed.
    ''' </summary>
    Private Sub Crear_Ticket()
        Dim rdTkt As ReportDocument
        ' Reset on each call, which selects the cyrNotaC layout files, adds the Iva subreport and
        ' skips the Iva parameter further down.
        mBolStaNR = False

        strNomCta = ""
        strMsgDup = ""
        strMsgCopCli = ""
        strCodBar = ""
        strTel = ""
        strDesTel = ""
        strCertificado = ""
        strPuntos = ""
        ' strFecn is shared: it holds dd/MM/yyyy only until Leer_CodigoBarra overwrites it with
        ' MMddyy, so strMsg01 has to be built here first.
        strFecn = Format(datFec, "dd/MM/yyyy")
        strMsg01 = "Venta del " & strFecn & " " & strHrc

        Try
            ' mTip is treated as 1-based, so mTip = 1 reads row 0. A missing row or column leaves
            ' the sale-type text empty.
            strDesTel = mdavTpo(mTip - 1)("aDes").Trim
        Catch ex As Exception
            strDesTel = ""
        End Try

        Dim drNvo As DataRowView

        ' Position 6 turns on the "tip included" line. Position 66 = "1" switches every printed
        ' label in this file to English.
        If Mid(strVecPos, 6, 1) = "1" Then
            Select Case Mid(strVecPos, 66, 1)
                Case "1"
                    strPropInc = "Tip Included       " & Format(decPro, "##0.00")
                Case Else
                    strPropInc = "Propina Incluida   " & Format(decPro, "##0.00")
            End Select

        Else
            strPropInc = ""
        End If

        ' With position 16 set, dollar amounts and dollar change are zeroed so nothing in dollars
        ' reaches the receipt.
        If Mid(strVecPos, 16, 1) = "1" Then
            strMsgDlls = ""
            decDlls = 0
            decCamDl = 0
        Else
            strMsgDlls = "Dlls USA"
        End If

        ' A zero tip blanks strPropInc as well, overriding whatever the position-6 check set
        ' above.
        If decPro = 0 Then
            strTitPro = ""
            strPropInc = ""
        Else
            Select Case Mid(strVecPos, 66, 1)
                Case "1"
                    strTitPro = "Tip"
                Case Else
                    strTitPro = "Propina"
            End Select
        End If

        If Mid(strVecPos, 18, 1) = "1" Then
            strTipCam = "Tc:  " & Format(mdecTc, "###.00")
        Else
            strTipCam = ""
        End If

        Try
            rdTkt = New ReportDocument
            ' A layout file named with mForNot is used if present; otherwise the "000" layout is
            ' the fallback.
            strRep = strPF & strDirSie & strDirPdv & "\cyrNotaC" & mForNot & ".rpt"
            Select Case mBolStaNR

                Case False
                    If File.Exists(strRep) Then
                        strRep = strPF & strDirSie & strDirPdv & "\cyrNotaC" & mForNot & ".rpt"
                    Else
                        strRep = strPF & strDirSie & strDirPdv & "\cyrNotaC" & "000" & ".rpt"
                    End If

                Case True
                    If File.Exists(strRep) Then
                        strRep = strPF & strDirSie & strDirPdv & "\cyrNotaCN" & mForNot & ".rpt"
                    Else
                        strRep = strPF & strDirSie & strDirPdv & "\cyrNotaCN" & "000" & ".rpt"
                    End If

            End Select
            rdTkt.Load(strRep)

            ' Item lines for the folio only. PLUs starting with 88 and rows with aVod = 'V' are
            ' left off the receipt.
            strCdx = "SELECT aCan, aNomPluL AS aNomL, aUni, aSub AS aExt, aTabIva, aPlu, aVod, aFolTxt, aIva " & _
                 "FROM   vwCdx " & _
                 "WHERE  NOT (SUBSTRING(aPlu, 1, 2) = '88') AND NOT (aVod = 'V') " & _
                 "AND aFoltxt = " & PreparaStr(strFol)
            Carga_Cdx()

            decPlus = 0
            For intI = 0 To davCdx.Count - 1

                Try
                    decIvaX = davCdx(intI)("aIva")
                Catch ex As Exception
                    decIvaX = 0
                End Try

                ' Only items that carry IVA get the "g" marker, and only when position 25 is set.
                ' Every other row is blanked, so no value from the view survives.
                If decIvaX > 0 Then
                    If Mid(strVecPos, 25, 1) = "1" Then
                        davCdx(intI)("aTabIva") = "g"
                    Else
                        davCdx(intI)("aTabIva") = ""
                    End If

                Else
                    davCdx(intI)("aTabIva") = ""
                End If

                ' decPlus totals item quantities (aCan) and is printed as the Plus parameter.
                decPlus = decPlus + davCdx(intI)("aCan")
            Next intI
            ' ToTable copies the rows now, because the next Carga_Cdx clears dasCdx and reloads
            ' davCdx.
            datTabla = davCdx.ToTable()
            rdTkt.SetDataSource(datTabla)

            ' Payments are split by PLU prefix: rows not starting with 94 go to Pagos, and those
            ' starting with 94 go to Descuentos below.
            strCdx = "SELECT aPlu, aNomL, '-' AS aDls, aExt, aFolTxt " & _
                 "FROM   vwPag " & _
                 "WHERE  NOT SUBSTRING(aPlu, 1, 2) = '94' " & _
                 "AND aFoltxt = " & PreparaStr(strFol)
            Carga_Cdx()

            For intI = 0 To davCdx.Count - 1
                ' Only PLU 91102 gets a dollar figure, aExt divided by the exchange rate; for
                ' example 500 / 20 = 25. If the division fails, for instance with a zero rate, the
                ' cell is left blank.
                If davCdx(intI)("aPlu") = "91102" Then
                    Try
                        davCdx(intI)("aDls") = davCdx(intI)("aExt") / mdecTc
                    Catch ex As Exception
                        davCdx(intI)("aDls") = ""
                    End Try

                End If
            Next intI
            datTabla = davCdx.ToTable()
            rdTkt.Subreports("Pagos").SetDataSource(datTabla)

            datTabla = mdavMsg.ToTable()
            rdTkt.Subreports("Mensaje").SetDataSource(datTabla)

            strCdx = "SELECT aPlu, aNomL, '-' AS aDls, aExt, aFolTxt " & _
                 "FROM   vwPag " & _
                 "WHERE  SUBSTRING(aPlu, 1, 2) = '94' " & _
                 "AND aFoltxt = " & PreparaStr(strFol)
            Carga_Cdx()
            datTabla = davCdx.ToTable()
            rdTkt.Subreports("Descuentos").SetDataSource(datTabla)

            ' These loads filter on a fixed literal instead of the folio, so each subreport
            ' receives a table with the view's columns.
            strCdx = "SELECT * FROM vwCla " & _
                 "WHERE aDes = " & PreparaStr("xxx")
            Carga_Cdx()
            datTabla = davCdx.ToTable()
            rdTkt.Subreports("Clasificacion").SetDataSource(datTabla)

            ' Leer_CodigoBarra leaves its rows in davCodBar, not davCdx, so it does not disturb
            ' the shared view.
            Leer_CodigoBarra()
            datTabla = davCodBar.ToTable()
            rdTkt.Subreports("CodBar").SetDataSource(datTabla)

            strCdx = "SELECT * FROM vwCliGrl " & _
                 "WHERE aDes = " & PreparaStr("xxx")
            Carga_Cdx()
            datTabla = davCdx.ToTable()
            rdTkt.Subreports("DatosCli").SetDataSource(datTabla)

            strCdx = "SELECT * FROM vwTarjCre " & _
                 "WHERE aDes = " & PreparaStr("xxx")
            Carga_Cdx()
            datTabla = davCdx.ToTable()
            rdTkt.Subreports("TarjCred").SetDataSource(datTabla)

            ' With a tip, one row holding the label and decPro is appended to the fixed-literal
            ' result. A failure while adding it is ignored.
            If decPro > 0 Then
                strCdx = "SELECT * FROM vwPag " & _
                     "WHERE aFolTxt = " & PreparaStr("xxx")
                Carga_Cdx()
                Try
                    drNvo = davCdx.AddNew()
                    drNvo.BeginEdit()
                    Select Case Mid(strVecPos, 66, 1)
                        Case "1"
                            drNvo("aNomL") = "Tip"
                        Case Else
                            drNvo("aNomL") = "Propina"
                    End Select
                    drNvo("aPro") = decPro
                    drNvo.EndEdit()
                Catch ex As Exception

                End Try

            End If
            datTabla = davCdx.ToTable()
            rdTkt.Subreports("Propina").SetDataSource(datTabla)

            strCdx = "SELECT * FROM vwSalCert " & _
                 "WHERE aDes = " & PreparaStr("xxx")
            Carga_Cdx()
            datTabla = davCdx.ToTable()
            rdTkt.Subreports("SaldoCertificado").SetDataSource(datTabla)

            strCdx = "SELECT * FROM vwSalPun " & _
                 "WHERE aDes = " & PreparaStr("xxx")
            Carga_Cdx()
            datTabla = davCdx.ToTable()
            rdTkt.Subreports("SaldoPuntos").SetDataSource(datTabla)

            ' Position 7 turns on the suggested-tip table; its rows are computed by
            ' Asignar_PropinaSugerida.
            If Mid(strVecPos, 7, 1) = "1" Then
                strCdx = "SELECT * FROM vwProSug " & _
                     "WHERE aDes = " & PreparaStr("xxx")
                Carga_Cdx()
                Asignar_PropinaSugerida()
                datTabla = davCdx.ToTable()
                rdTkt.Subreports("PropinaSug").SetDataSource(datTabla)
            End If

            ' Cargar_Iva may recompute decSub, which only works because the Subtotal parameter is
            ' set after this point.
            If Not mBolStaNR Then
                strCdx = "SELECT * FROM vwProSug " & _
                        "WHERE aDes = " & PreparaStr("xxx")
                Carga_Cdx()
                Cargar_Iva()
                datTabla = davCdx.ToTable()
                rdTkt.Subreports("Iva").SetDataSource(datTabla)
            End If

            rdTkt.SetParameterValue("NombreComercial", mNomEmpCom)
            rdTkt.SetParameterValue("NombreEmpresa", mNomEmp)
            rdTkt.SetParameterValue("Domicilio", mDomEmp)
            rdTkt.SetParameterValue("Colonia", mColEmp)
            rdTkt.SetParameterValue("Ciudad", mCiuEmp)
            rdTkt.SetParameterValue("Rfc", "RFC  " & mRfcEmp)

            ' English layout prints no amount-in-words text and uses "Table"/"ID #" instead of
            ' "Cuenta"/"Folio".
            Select Case Mid(strVecPos, 66, 1)
                Case "1"
                    rdTkt.SetParameterValue("ImporteEnTexto", "")
                    rdTkt.SetParameterValue("Cuenta", "Table  " & strCtaX)
                    rdTkt.SetParameterValue("Folio", "ID #:  " & strFol)
                Case Else
                    rdTkt.SetParameterValue("ImporteEnTexto", modImpTxt)
                    rdTkt.SetParameterValue("Cuenta", "Cuenta  " & strCtaX)
                    rdTkt.SetParameterValue("Folio", "Folio  " & strFol)
            End Select

            rdTkt.SetParameterValue("Mesero", strEmpX)
            rdTkt.SetParameterValue("NombreM", strNomEmpC)
            rdTkt.SetParameterValue("Personas", strPer & "p")
            rdTkt.SetParameterValue("Notas", "N" & strNot)
            rdTkt.SetParameterValue("Pos", strPosX & "t")
            rdTkt.SetParameterValue("MsgDlls", strMsgDlls)
            rdTkt.SetParameterValue("Dlls", decDlls)
            rdTkt.SetParameterValue("CambioMn", decCamMn)
            rdTkt.SetParameterValue("CambioDl", decCamDl)
            rdTkt.SetParameterValue("Subtotal", decSub)

            If mBolStaNR Then
                rdTkt.SetParameterValue("Iva", decIva)
            End If

            rdTkt.SetParameterValue("Total", decTotTot)
            rdTkt.SetParameterValue("Plus", decPlus)
            rdTkt.SetParameterValue("NomCta", strNomCta)
            rdTkt.SetParameterValue("Propina", decPro)
            rdTkt.SetParameterValue("TitProp", strTitPro)
            rdTkt.SetParameterValue("Duplicado", strMsgDup)
            rdTkt.SetParameterValue("CopiaCliente", strMsgCopCli)
            rdTkt.SetParameterValue("PropinaInc", strPropInc)
            rdTkt.SetParameterValue("CodBar", strCodBarX)
            rdTkt.SetParameterValue("Telefono", strTel)
            rdTkt.SetParameterValue("TipVta", strDesTel)
            rdTkt.SetParameterValue("Tca", strTipCam)
            rdTkt.SetParameterValue("Certificado", strCertificado)
            rdTkt.SetParameterValue("Puntos", strPuntos)
            rdTkt.SetParameterValue("Td01", strMsg01)
            rdTkt.SetParameterValue("Td02", "")
            rdTkt.SetParameterValue("Td03", mHorImp)
            rdTkt.SetParameterValue("Td04", "")
            rdTkt.SetParameterValue("Td05", mNomSuc)
            rdTkt.SetParameterValue("Td06", "")
            rdTkt.SetParameterValue("Td07", "")
            rdTkt.SetParameterValue("Td08", "")
            rdTkt.SetParameterValue("Td09", "")
            rdTkt.SetParameterValue("Td10", "")

            ' The PDF is named after the folio and saved under a folder for the current year. The
            ' printer name is assigned, but the output here is only the exported file.
            mRep = mPathPdf & "Notas\" & Now.Year.ToString & "\" & strFol & ".pdf"
            rdTkt.PrintOptions.PrinterName = mNomImpNot
            rdTkt.ExportToDisk(ExportFormatType.PortableDocFormat, mRep)
        Catch ex As Exception

            strMsgLog = "Crear_Tkt - " & ex.Message
            Grabar_ErrLog()

        Finally
            ' Runs on success and on error, so the report engine resources are released either
            ' way.
            rdTkt.Close()
            rdTkt.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Runs the SQL that the caller put in strCdx and exposes the result as davCdx, the default
    ''' view of table tabCdx. On failure the error is logged and davCdx keeps its old view, whose
    ''' rows Clear has already removed.
    ''' </summary>
    Private Sub Carga_Cdx()
        Try
            ' Clear empties the previous result, so a caller must copy any rows it needs before
            ' loading again.
            dasCdx.Clear()
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDCdx)
            dapCdx.Fill(dasCdx, "tabCdx")
            davCdx = New DataView
            davCdx = dasCdx.Tables("tabCdx").DefaultView

        Catch ex As Exception

            strMsgLog = "Carga_Cdx - " & ex.Message
            Grabar_ErrLog()

        Finally
            dapCdx.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Loads the point-of-sale configuration for strPos: the flag string strVecPos and the receipt
    ''' printer name. Only the first matching row is read.
    ''' </summary>
    Private Sub Leer_PosT()

        Try
            strPdv = "SELECT * FROM PdvPos WHERE PdvPos_Cve = " + PreparaStr(strPos)

            cmdPdv = New SqlCommand(strPdv, cnnBDPdv)

            dapPdv.SelectCommand = New SqlCommand(strPdv, cnnBDPdv)
            darPdv = cmdPdv.ExecuteReader

            If darPdv.HasRows Then
                If darPdv.Read() Then
                    Try
                        ' Columns are read by ordinal from SELECT *, so changing PdvPos's column
                        ' order changes what lands here. A NULL or non-string value gives an empty
                        ' result.
                        strVecPos = darPdv.GetString(4)
                    Catch ex As Exception
                        strVecPos = ""
                    End Try
                    Try
                        mNomImpNot = darPdv.GetString(8).Trim
                    Catch ex As Exception
                        mNomImpNot = ""
                    End Try
                End If
            End If

        Catch ex As Exception
            strMsgLog = "Leer_PosT - " + ex.Message
            Grabar_ErrLog()

        Finally
            cmdPdv.Dispose()
            dapPdv.Dispose()
            ' The reader is closed even after an error, so later commands on cnnBDPdv can run.
            darPdv.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Reads the waiter's display name for strEmpX from column 2 of the first matching PdvEmp row.
    ''' A NULL value leaves it empty.
    ''' </summary>
    Private Sub Leer_EmpT()

        Try
            strPdv = "SELECT * FROM PdvEmp WHERE PdvEmp_Cve = " + PreparaStr(strEmpX)

            cmdPdv = New SqlCommand(strPdv, cnnBDPdv)

            dapPdv.SelectCommand = New SqlCommand(strPdv, cnnBDPdv)
            darPdv = cmdPdv.ExecuteReader

            If darPdv.HasRows Then
                If darPdv.Read() Then
                    Try
                        strNomEmpC = darPdv.GetString(2).Trim
                    Catch ex As Exception
                        strNomEmpC = ""
                    End Try
                End If
            End If

        Catch ex As Exception
            strMsgLog = "Leer_EmpT - " + ex.Message
            Grabar_ErrLog()

        Finally
            cmdPdv.Dispose()
            dapPdv.Dispose()
            darPdv.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Adds up to five suggested-tip rows to davCdx. Each rate is a two-digit percent taken from
    ''' mVecPdv at positions 13, 15, 17, 19 and 21; text that is not numeric counts as 0.
    ''' </summary>
    Private Sub Asignar_PropinaSugerida()
        Try
            intPs1 = Mid(mVecPdv, 13, 2)
        Catch ex As Exception
            intPs1 = 0
        End Try
        Try
            intPs2 = Mid(mVecPdv, 15, 2)
        Catch ex As Exception
            intPs2 = 0
        End Try
        Try
            intPs3 = Mid(mVecPdv, 17, 2)
        Catch ex As Exception
            intPs3 = 0
        End Try
        Try
            intPs4 = Mid(mVecPdv, 19, 2)
        Catch ex As Exception
            intPs4 = 0
        End Try
        Try
            intPs5 = Mid(mVecPdv, 21, 2)
        Catch ex As Exception
            intPs5 = 0
        End Try

        ' Position 35 picks the base: decTotDeb when set, otherwise decSubTot. With "15" and a
        ' base of 200, the row reads "15%  " plus mPs1 and 30.00.
        If Mid(strVecPos, 35, 1) = "1" Then
            decTem = decTotDeb
        Else
            decTem = decSubTot
        End If

        For intI = 1 To 5
            Select Case intI
                Case 1
                    decProSug = intPs1 / 100 * decTem
                    strDes = Mid(mVecPdv, 13, 2) & "%  " & mPs1
                    strTot = Format(decProSug, "##0.00")
                Case 2
                    decProSug = intPs2 / 100 * decTem
                    strDes = Mid(mVecPdv, 15, 2) & "%  " & mPs2
                    strTot = Format(decProSug, "##0.00")
                Case 3
                    decProSug = intPs3 / 100 * decTem
                    strDes = Mid(mVecPdv, 17, 2) & "%  " & mPs3
                    strTot = Format(decProSug, "##0.00")
                Case 4
                    decProSug = intPs4 / 100 * decTem
                    strDes = Mid(mVecPdv, 19, 2) & "%  " & mPs4
                    strTot = Format(decProSug, "##0.00")
                Case 5
                    decProSug = intPs5 / 100 * decTem
                    strDes = Mid(mVecPdv, 21, 2) & "%  " & mPs5
                    strTot = Format(decProSug, "##0.00")
            End Select

            ' Zero-percent slots add no row, so the table can hold anywhere from 0 to 5 lines.
            If decProSug > 0 Then
                Call Asignar_PropSug()
            End If

        Next intI

    End Sub

    ''' <summary>
    ''' Appends one row from strDes and strTot, which the caller must set just before the call.
    ''' </summary>
    Private Sub Asignar_PropSug()
        Try
            Dim drNvo As DataRowView = davCdx.AddNew()
            drNvo.BeginEdit()
            drNvo("aDes") = strDes
            drNvo("aTot") = strTot
            drNvo.EndEdit()

        Catch ex As Exception
            strMsgLog = "Asignar_PropSug - " & ex.Message
            Grabar_ErrLog()

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Adds the single tax line to the Iva table, labelled TAX or IVA by position 66.
    ''' </summary>
    Private Sub Cargar_Iva()

        Select Case Mid(strVecPos, 66, 1)
            Case "1"
                strDes = "TAX"
            Case Else
                strDes = "IVA"
        End Select

        ' With no tax amount recorded, the line stays blank unless position 62 is set. In that
        ' case the tax is backed out of the total: for mdecTot 116 and mPorIva 16, the subtotal is
        ' 100.00 and, with decTotTot 116, the tax is 16.00.
        If decIva = 0 Then
            strTot = ""
            If Mid(strVecPos, 62, 1) = "1" Then
                decSub62 = mdecTot / (1 + (mPorIva / 100))
                decSub62 = Math.Round(decSub62, 2)
                ' Overwrites the sale subtotal, so the Subtotal parameter printed later shows the
                ' recomputed value.
                decSub = decSub62
                decIva62 = decTotTot - decSub62
                strTot = Format(decIva62, "##0.00")
            End If

        Else
            strTot = Format(decIva, "##0.00")
        End If

        Call Asignar_GridIva()

    End Sub

    ''' <summary>
    ''' Same append as Asignar_PropSug, writing strDes and strTot into the current davCdx.
    ''' </summary>
    Private Sub Asignar_GridIva()
        Try
            Dim drNvo As DataRowView = davCdx.AddNew()
            drNvo.BeginEdit()
            drNvo("aDes") = strDes
            drNvo("aTot") = strTot
            drNvo.EndEdit()

        Catch ex As Exception
            strMsgLog = "Asignar_GridIva - " & ex.Message
            Grabar_ErrLog()

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Fills davCodBar for the CodBar subreport and strCodBarX for the CodBar parameter. Either
    ''' way, vwCodBar is loaded so the subreport always gets a table.
    ''' </summary>
    Private Sub Leer_CodigoBarra()
        strCodBarX = ""
        If Mid(strVecPos, 8, 1) = "1" Then

            strFoln = strFol
            strFecn = Format(datFec, "MMddyy")
            Calcular_DigVer()
            ' The code is the branch code, then the folio, then the MMddyy date, then one check
            ' digit computed from the folio and the date.
            strCodBarX = mSuc & strFoln & strFecn & intDig.ToString()
            mCodBar = strCodBarX
            Leer_CodBar()
            Crear_CodigoDeBarra()
            Call Cargar_Imagen()
            ' Reads the code back from mCodBar after the image steps, so any change made there is
            ' what gets printed.
            strCodBarX = mCodBar

        Else
            mCodBar = ""
            Leer_CodBar()
        End If

    End Sub

    ''' <summary>
    ''' Loads vwCodBar rows with aCve '9' into tabCodBar and points davCodBar at its default view.
    ''' </summary>
    Private Sub Leer_CodBar()

        Try
            dasCodBar.Clear()
            strCodBar = "SELECT * FROM vwCodBar WHERE aCve = " & PreparaStr("9")
            dapCodBar.SelectCommand = New SqlCommand(strCodBar, cnnBDCodBar)
            dapCodBar.Fill(dasCodBar, "tabCodBar")
            davCodBar = New DataView
            davCodBar = dasCodBar.Tables("tabCodBar").DefaultView

        Catch ex As Exception
            strMsgLog = "Leer_CodBar - " & ex.Message
            Grabar_ErrLog()

        Finally
            dapCodBar.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Check digit over the first 12 characters of folio plus date. Weights alternate 1, 3, 1, ...
    ''' starting with 1, and the digit is whatever brings the weighted sum up to the next multiple
    ''' of ten.
    ''' </summary>
    Private Sub Calcular_DigVer()
        strCven = strFoln & strFecn

        intSum = 0
        intK = 0

        For intI = 1 To 12
            If intK = 1 Then
                intK = 3
            Else
                intK = 1
            End If
            intSum = intSum + (intK * Val(Mid(strCven, intI, 1)))
        Next intI

        strSuma = intSum.ToString.Trim

        ' The next multiple of ten is built from the leading digits. A sum of 47 gives 50 and
        ' digit 3; 123 gives 130 and digit 7.
        Select Case Len(strSuma)
            Case 2
                intSup = (Val(Mid(strSuma, 1, 1)) * 10) + 10
            Case 3
                intSup = (Val(Mid(strSuma, 1, 1)) * 100) + (Val(Mid(strSuma, 2, 1)) * 10) + 10
        End Select

        intDig = intSup - intSum
        ' A sum that is already a multiple of ten, such as 40, gives 50 - 40 = 10, which is turned
        ' into 0.
        If intDig = 10 Then
            intDig = 0
        End If

    End Sub

    ''' <summary>
    ''' Adds a row with aCve "1" to the barcode table, then stores the bytes of CodBar.jpg into the
    ''' table's first row.
    ''' </summary>
    Private Sub Cargar_Imagen()

        Try
            Dim drNvo As DataRowView = davCodBar.AddNew()
            drNvo.BeginEdit()
            drNvo("aCve") = "1"
            drNvo("aCodBar") = Nothing
            drNvo.EndEdit()

        Catch ex As Exception
            strMsgLog = "Cargar_Imagen - " & ex.Message
            Grabar_ErrLog()

        End Try

        Try
            ' Rows(0) is the first row loaded from vwCodBar if there is one; otherwise it is the
            ' row just added.
            dr1 = dasCodBar.Tables("tabCodBar").Rows(0)

        Catch ex As Exception

        End Try

        Try
            ' The image path is built on the drive of the current directory, using the first two
            ' characters such as "C:". A missing file leaves the image column unset and the error
            ' unlogged.
            fs = New FileStream(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\CodBar.jpg", FileMode.Open)
            br = New BinaryReader(fs)
            Dim b(fs.Length) As Byte
            b = br.ReadBytes(fs.Length)
            dr1("aCodBar") = b
        Catch ex As Exception
        Finally
            If br IsNot Nothing Then br.Close()
            If fs IsNot Nothing Then fs.Close()
        End Try

    End Sub

End Class
