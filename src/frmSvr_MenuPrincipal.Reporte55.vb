' Gathers and computes the figures for one report, then opens frmSvr_ImpReportes as a modal
' dialog. Rep_55 works through shared form fields. It sets a SQL string (strCdx, strPag, strPag2,
' strAnv, strSum), calls a loader, then copies the resulting view into a mod* field before the
' same string and view variable are reused for the next query. Row additions follow the same
' pattern: fields such as strNomLx, strPluX, intCanx, decNetx or strNetx are set, then
' Asignar_vista2 or Asignar_Anv is called, so each field must be assigned before its call.
' Exhibe_Ctas and Exhibe_Ctas2 are parallel loaders, each with its own connection, adapter,
' DataSet and view.
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SqlClient
Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

    'CUENTAS
    'ANALISIS

    Private Sub Rep_55()

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        mTc = "TC:  " + Format(mdecTc, "##0.00")
        modRep = 67
        mEmpleado = ""
        mCorteEmp = ""

        'TIPOS
        strTip = "SELECT * FROM vwTip "
        ' strTip is assigned just before Exhibe_Tipos, which runs the query held in that field.
        ' davTip is read later, in the discount loop near the end.
        Exhibe_Tipos()

        'CLASES
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1) AS aCve, '-' AS aDes, SUM(PdvCdx.PdvCdx_Can) AS aCan, " _
                 + "SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) " _
                 + "FROM  PdvCdx INNER JOIN " _
                 + "PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve " _
                 + "WHERE  (NOT (SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2) >= '88'))  " _
                 + "AND (NOT (PdvCdx.PdvCdx_Vod = 'V')) AND (NOT (PdvCdx.PdvCdx_Fwd = 'f')) " _
                 + "GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1), SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) " _
                 + "HAVING (SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) = '0') " _
                 + "ORDER BY aCve"
        ' Class totals group sales by the first character of the PLU and sum quantity and
        ' subtotal; aDes and aPor are fixed placeholders. Rows are dropped when the PLU's first
        ' two characters compare at or above '88' as text, when Vod is 'V' or when Fwd is 'f'.
        ' Only groups whose PdvPlu_Vec character 47 is '0' are kept.
        Exhibe_Ctas()
        Cargar_Grid()
        ' The filter hides groups with no quantity. It is set after loading, so the view handed on
        ' shows only rows with aCan above zero.
        davCdx.RowFilter = "aCan > 0"
        ' Exhibe_Ctas builds a new DataSet and view on every call. Reusing strCdx and davCdx for
        ' the next query therefore does not alter the view already stored in modDataView.
        modDataView = davCdx

        'TIPOS
        strCdx = "SELECT * FROM vwTip "
        ' The same loader is reused with a new query; the previous view stays in modDataView.
        Exhibe_Ctas()
        Cargar_GridTipo()
        For intI = 0 To davCdx.Count - 1
            Try
                ' Each row is upper-cased inside its own Try, so a row whose aDes cannot be
                ' upper-cased (for example a null value) is skipped and the loop continues. The
                ' loop runs before the RowFilter is set, so it covers every loaded row.
                davCdx.Item(intI)("aDes") = davCdx.Item(intI)("aDes").ToUpper
            Catch ex As Exception
            End Try
        Next
        davCdx.RowFilter = "aCan > 0"
        modDataViewCla = davCdx

        'TPS
        strCdx = "SELECT * FROM vwTpo "
        ' A third query reuses the loader. The view from the previous call has already been saved
        ' in modDataViewCla.
        Exhibe_Ctas()
        Cargar_GridTpo()
        For intI = 0 To davCdx.Count - 1
            Try
                davCdx.Item(intI)("aDes") = davCdx.Item(intI)("aDes").ToUpper
            Catch ex As Exception
            End Try
        Next
        davCdx.RowFilter = "aCan > 0"
        modDataViewTip = davCdx

        'PAGOS
        strPag = "SELECT  TOP (100) PERCENT vwPag.aPlu, vwPag.aNomL, COUNT(vwPag.aPlu) AS aCan, 0.00 AS aNet, " _
                 + "0.00 AS aDls, SUM(vwPag.aImp) AS aImp, SUM(vwCta.aCam) AS aCam, SUM(vwPag.aTca) AS aTca, " _
                 + "SUBSTRING(vwPag.aPlu, 1, 3) AS Expr1 " _
                 + "FROM   vwPag INNER JOIN vwCta ON vwPag.aPtr = vwCta.aCon " _
                 + "GROUP BY vwPag.aPlu, vwPag.aNomL, SUBSTRING(vwPag.aPlu, 1, 3) " _
                 + "HAVING (NOT (SUM(vwPag.aImp) = '0')) AND (NOT (SUBSTRING(vwPag.aPlu, 1, 3) = " + _
                 PreparaStr("929") + ")) ORDER BY vwPag.aPlu"
        ' The payment query groups vwPag joined to vwCta (aPtr = aCon) by PLU and name. It counts
        ' lines and sums aImp, aCam and aTca; aNet and aDls start as 0.00. Groups whose summed
        ' aImp is zero and PLUs beginning with "929" are excluded.
        Leer_Pag()

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        mStaDlls = 0
        Exhibe_Pagos()

        ' intTip and intInd are set immediately before Calcular_Pagos, which is the next call.
        intTip = 1
        intInd = 0
        Calcular_Pagos()

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Summary rows are added to davPag only when mdecPagos is positive. Each one is added only
        ' when its own total is nonzero. Every row has an empty aPlu and zero aDls, aImp, aCam and
        ' aTca; only aCan and aNet carry values.
        If mdecPagos > 0 Then
            If mdecPro <> 0 Then
                ' Each added row has its own Try, so a failure shows the message and the remaining
                ' rows are still attempted.
                Try
                    With davPag.AddNew
                        .BeginEdit()
                        .Item("aPlu") = ""
                        .Item("aNoml") = "   " + "Propinas"
                        .Item("aCan") = intNumPro
                        .Item("aNet") = mdecPro
                        .Item("aDls") = 0
                        .Item("aImp") = 0
                        .Item("aCam") = 0
                        .Item("aTca") = 0
                        .EndEdit()
                    End With
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If

            If mdecCam <> 0 Then
                Try
                    With davPag.AddNew
                        .BeginEdit()
                        .Item("aPlu") = ""
                        .Item("aNoml") = "   " + "Cambio"
                        .Item("aCan") = intNumCam
                        .Item("aNet") = (mdecCam)
                        .Item("aDls") = 0
                        .Item("aImp") = 0
                        .Item("aCam") = 0
                        .Item("aTca") = 0
                        .EndEdit()
                    End With
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If

            ' When mdec97 is nonzero, this row has an empty label and all zeros. It sits between
            ' the tip and change rows and the cash in/out rows; the "Tot E/S Efe" row follows
            ' after them.
            If mdec97 <> 0 Then
                Try
                    With davPag.AddNew
                        .BeginEdit()
                        .Item("aPlu") = ""
                        .Item("aNoml") = ""
                        .Item("aCan") = 0
                        .Item("aNet") = 0
                        .Item("aDls") = 0
                        .Item("aImp") = 0
                        .Item("aCam") = 0
                        .Item("aTca") = 0
                        .EndEdit()
                    End With
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If

            If mdecEntEfe <> 0 Then
                Try
                    With davPag.AddNew
                        .BeginEdit()
                        .Item("aPlu") = ""
                        .Item("aNoml") = "   " + "Ent Efectivo"
                        .Item("aCan") = intNumEntEfe
                        .Item("aNet") = (mdecEntEfe)
                        .Item("aDls") = 0
                        .Item("aImp") = 0
                        .Item("aCam") = 0
                        .Item("aTca") = 0
                        .EndEdit()
                    End With
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If

            If mdecVtaCer <> 0 Then
                Try
                    With davPag.AddNew
                        .BeginEdit()
                        .Item("aPlu") = ""
                        .Item("aNoml") = "   " + "Vta Certif"
                        .Item("aCan") = intNumVtaCer
                        .Item("aNet") = (mdecVtaCer)
                        .Item("aDls") = 0
                        .Item("aImp") = 0
                        .Item("aCam") = 0
                        .Item("aTca") = 0
                        .EndEdit()
                    End With
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If

            If mdecAnticip <> 0 Then
                Try
                    With davPag.AddNew
                        .BeginEdit()
                        .Item("aPlu") = ""
                        .Item("aNoml") = "   " + "Anticipos"
                        .Item("aCan") = intNumAnticip
                        .Item("aNet") = (mdecAnticip)
                        .Item("aDls") = 0
                        .Item("aImp") = 0
                        .Item("aCam") = 0
                        .Item("aTca") = 0
                        .EndEdit()
                    End With
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If

            If mdecSalEfe <> 0 Then
                Try
                    With davPag.AddNew
                        .BeginEdit()
                        .Item("aPlu") = ""
                        .Item("aNoml") = "   " + "Sal Efectivo"
                        .Item("aCan") = intNumSalEfe
                        .Item("aNet") = (mdecSalEfe)
                        .Item("aDls") = 0
                        .Item("aImp") = 0
                        .Item("aCam") = 0
                        .Item("aTca") = 0
                        .EndEdit()
                    End With
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If

            If mdec97 <> 0 Then
                Try
                    With davPag.AddNew
                        .BeginEdit()
                        .Item("aPlu") = ""
                        ' The total row is indented by five spaces, two more than the detail rows
                        ' above it.
                        .Item("aNoml") = "     " + "Tot E/S Efe"
                        .Item("aCan") = 0
                        .Item("aNet") = (mdec97)
                        .Item("aDls") = 0
                        .Item("aImp") = 0
                        .Item("aCam") = 0
                        .Item("aTca") = 0
                        .EndEdit()
                    End With
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If

        End If

        ' Cash total: collected cash, minus change and tips taken as absolute values, plus mdec97.
        ' Example: 1000 collected, change -50, tips 30, mdec97 20 gives 1000 - 50 - 30 + 20 = 940.
        ' The result does not depend on the sign of change or tips, and it is computed even when
        ' mdecPagos is not positive.
        decEfeTot = mdecEfeCob - Math.Abs(mdecCam) - Math.Abs(mdecPro) + mdec97

        modDataViewPag = davPag

        ' This SELECT has no FROM and returns one placeholder row whose columns define the layout
        ' of davPag2. aTca is given four decimals. The row is removed by the Delete(0) further
        ' down.
        strPag2 = "SELECT  '-' As aPlu, '-' As aNomL, 0.00 AS aCan, " _
                           + "0.00 AS aNet, " _
                           + "0.00 AS aDls, 0.00 AS aImp, " _
                           + "0.00 AS aCam, 0.0000 AS aTca, " _
                           + "'-' AS Expr1 "
        Leer_Pag2()

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Each payment type sets the four shared fields and then calls Asignar_vista2, but only
        ' when its net is nonzero. The sequence 91, 92, 93, 94, 95, 96, 98, 99 fixes the order in
        ' which the calls happen. EFECTIVO uses the computed decEfeTot rather than a stored total.
        strNomLx = "EFECTIVO"
        strPluX = "91"
        intCanx = int91
        decNetx = decEfeTot

        If decNetx <> 0 Then
            Asignar_vista2()
        End If

        strNomLx = "TARJETAS"
        strPluX = "92"
        intCanx = int92
        decNetx = mdec92

        If decNetx <> 0 Then
            Asignar_vista2()
        End If

        strNomLx = "CREDITO"
        strPluX = "93"
        intCanx = int93
        decNetx = mdec93

        If decNetx <> 0 Then
            Asignar_vista2()
        End If

        strNomLx = "CORTESIAS"
        strPluX = "94"
        intCanx = int94
        decNetx = mdec94

        If decNetx <> 0 Then
            Asignar_vista2()
        End If

        strNomLx = "CERTIFICADOS"
        strPluX = "95"
        intCanx = int95
        decNetx = mdec95

        If decNetx <> 0 Then
            Asignar_vista2()
        End If

        strNomLx = "RECOMPENSAS"
        strPluX = "96"
        intCanx = int96
        decNetx = mdec96

        If decNetx <> 0 Then
            Asignar_vista2()
        End If

        strNomLx = "CUARTOS"
        strPluX = "98"
        intCanx = int98
        decNetx = mdec98

        If decNetx <> 0 Then
            Asignar_vista2()
        End If

        strNomLx = "VALES"
        strPluX = "99"
        intCanx = int99
        decNetx = mdec99
        If decNetx <> 0 Then
            Asignar_vista2()
        End If

        Try
            ' Index 0 is the placeholder row from strPag2. The Try covers an empty view, where
            ' Delete(0) would throw.
            davPag2.Delete(0)
        Catch ex As Exception
        End Try

        modDataViewTipPag = davPag2

        ' This is the same one-row template pattern for davAnv. Every value column is typed from
        ' the template, and the values passed in strNetx are all strings.
        strAnv = "SELECT  '-' As aCve, '-' As aPlu, '-' As aDes, 0.00 AS aCan, " _
                + "'-' AS aSub, '-' AS aVod, 0.00 AS aTot, 0.00 AS aPor "
        Leer_Anv()

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Calcular_Analisis runs before the analysis lines so that the counters and amounts read
        ' below are filled.
        Calcular_Analisis()

        strNomLx = "FOLIOS"
        strNetx = mintFol.ToString
        Asignar_Anv()

        strNomLx = "  Inicial"
        strNetx = mstrFolIni
        Asignar_Anv()

        strNomLx = "  Final"
        strNetx = mstrFolFin
        Asignar_Anv()

        strNomLx = "CUENTAS"
        strNetx = mCtas.ToString
        Asignar_Anv()

        strNomLx = "  Canceladas totalmente"
        strNetx = mintCtaCanc.ToString
        Asignar_Anv()

        strNomLx = "  Con cortesia o descuento"
        strNetx = mintCtaCort.ToString
        Asignar_Anv()

        strNomLx = "  Promedio por cuenta"
        ' "##0.00" always shows two decimals and at least one integer digit. For example, 0.5
        ' gives "0.50" and 1234.5 gives "1234.50".
        strNetx = Format(mPromCta, "##0.00")
        Asignar_Anv()

        ' mTiePrm is read right after this call.
        Calcular_TiempoPromedio()
        strNomLx = "  Tiempo promedio"
        strNetx = mTiePrm
        Asignar_Anv()

        strNomLx = "  Notas modificadas"
        strNetx = mintNotSep.ToString
        Asignar_Anv()

        strNomLx = "  Plus separados en notas"
        strNetx = mintPluSepNot.ToString
        Asignar_Anv()

        strNomLx = "PERSONAS"
        strNetx = mPers.ToString
        Asignar_Anv()

        ' The men and women breakdown appears only when at least one woman is counted. Otherwise
        ' only the PERSONAS total is shown.
        If mMuj > 0 Then
            strNomLx = "  Hombres"
            strNetx = mHom.ToString
            Asignar_Anv()

            strNomLx = "  Mujeres"
            strNetx = mMuj.ToString
            Asignar_Anv()
        End If

        strNomLx = "  Promedio por personas"
        strNetx = Format(mPromPer, "##0.00")
        Asignar_Anv()

        strNomLx = "CORTESIAS Y DESCUENTOS"
        strNetx = Format(mdecCortDesc, "##0.00")
        Asignar_Anv()

        ' The first five rows of davTip are checked. A missing row throws, and the Catch turns it
        ' into an empty key, so fewer than five types are skipped without error. Keys "1" to "5"
        ' select mDsc1 to mDsc5.
        For intI = 0 To 4

            Try
                strCve = davTip.Item(intI)("aCve")
            Catch ex As Exception
                strCve = ""
            End Try

            If strCve <> "" Then

                Try
                    strNomLx = davTip.Item(intI)("aDes").Trim
                Catch ex As Exception
                    strNomLx = ""
                End Try

                Select Case strCve
                    Case "1"
                        decDsc = mDsc1
                    Case "2"
                        decDsc = mDsc2
                    Case "3"
                        decDsc = mDsc3
                    Case "4"
                        decDsc = mDsc4
                    Case "5"
                        decDsc = mDsc5
                End Select

                strNomLx = "  " + strNomLx
                strNetx = Format(decDsc, "##0.00")
                Asignar_Anv()
            End If

        Next intI

        strNomLx = "CANCELACIONES"
        strNetx = Format(mdecCanc, "##0.00")
        Asignar_Anv()

        strNomLx = "  En cuentas"
        strNetx = mintCancCta.ToString
        Asignar_Anv()

        strNomLx = "  Plus cancelados"
        strNetx = mintCancPlu.ToString
        Asignar_Anv()

        strNomLx = "TRANSFERENCIAS"
        strNetx = Format(mdecTransf, "##0.00")
        Asignar_Anv()

        strNomLx = "  Cuentas transferidas"
        strNetx = mintTransfCta.ToString
        Asignar_Anv()

        strNomLx = "  Plus transferidos"
        strNetx = mintTransfPlu.ToString
        Asignar_Anv()

        strNomLx = "PROPINAS"
        strNetx = Format(mdecProEje, "##0.00")
        Asignar_Anv()

        strNomLx = "  Porcentaje en tarjetas"
        ' The value is rounded to one decimal before being printed. For example, 12.345 becomes
        ' "12.3%".
        mdecPorProp = Math.Round(mdecPorProp, 1)
        strNetx = mdecPorProp.ToString + "%"
        Asignar_Anv()

        ' The audit block appears when any one of the three counts is positive. All three lines
        ' are then written, even those that are zero. The cancelled folio count is placed in the
        ' label and the amount in the value.
        If (mTotFolCan > 0) Or (mintFolMod > 0) Or (mintCtaAbi > 0) Then
            strNomLx = "AUDITORIA"
            strNetx = " "
            Asignar_Anv()

            strNomLx = "  Folios cancelados             " + mTotFolCan.ToString
            strNetx = Format(mImpFolCan, "##0.00")
            Asignar_Anv()

            strNomLx = "  Forma de pago modificada"
            strNetx = mintFolMod.ToString
            Asignar_Anv()

            strNomLx = "  Cuentas abiertas"
            strNetx = mintCtaAbi.ToString
            Asignar_Anv()
        End If

        Try
            ' This removes the strAnv placeholder row at index 0. The Try covers an empty view.
            davAnv.Delete(0)
        Catch ex As Exception
        End Try

        modDataViewAnv = davAnv

        cnnBDSum.ConnectionString = modstrcnnBDPdv
        cnnBDSum.Open()

        ' The query sums aIva for vwCta rows with aStaAbi '1' and keeps only the aStaEsEfe '0'
        ' group. ExecuteScalar returns that group's sum.
        strSum = "SELECT SUM(aIva) AS aIva, aStaEsEfe " _
                  + "FROM  vwCta " _
                  + "WHERE aStaAbi = " + PreparaStr("1") _
                  + "GROUP BY aStaEsEfe HAVING aStaEsEfe = " + PreparaStr("0")

        cmdSum = New SqlCommand(strSum, cnnBDSum)

        Try
            ' No matching group returns Nothing, which converts to 0. A query error is caught and
            ' also leaves 0.
            mDecIva = cmdSum.ExecuteScalar
        Catch ex As Exception
            mDecIva = 0
        End Try

        cnnBDSum.Close()
        cnnBDSum.Dispose()

        mCorteEmp = ""
        If mEmpleado <> "" Then
            ' When character 128 of mVecPdv is "1", mdec94 is left out of the base. Example:
            ' mdec91 500, mdec92 300, tips 50 and mdec94 100 give 850 with the flag and 950
            ' without it. At mPropPorc 10, the payment is 85.00 or 95.00.
            If Mid(mVecPdv, 128, 1) = "1" Then 'Cobro propina por permiso
                decCorte = mdec91 + mdec92 + mdecPro
            Else
                decCorte = mdec91 + mdec92 + mdecPro + mdec94
            End If

            If decCorte > 0 Then
                decPago = decCorte * (mPropPorc / 100)
                If decCorte = 0 Then
                    mCorteEmp = ""
                Else
                    ' The amount is appended after mPropDes and four spaces, formatted with two
                    ' decimals.
                    mCorteEmp = mPropDes + "    " + Format(decPago, "##0.00")
                End If

            End If
        End If

        Calcular_Comision()

        mdecCms = 0

        ' The aCms values of every davCms row are added up after Calcular_Comision.
        For intJ = 0 To davCms.Count - 1
            mdecCms = mdecCms + davCms(intJ)("aCms")
        Next intJ

        ' A positive total is made negative, so 120 becomes -120. A total that is zero or already
        ' negative is left as it is.
        If mdecCms > 0 Then
            mdecCms = -1 * mdecCms
        End If

        If Mid(mVecPdv, 38, 1) = "1" Then 'Zona Libre
            ' On this path, IVA comes from decTotIvax, and the total adds the mDecIva read by the
            ' query above to the subtotal reduced by mdec94.
            mdecSub = decSubVtax - Math.Abs(mdec94)
            mdecIvaT = decTotIvax
            mdecTot = mdecSub + mDecIva
        Else
            ' Otherwise the net amount already includes tax and is split. Example: net 1160 with
            ' mPorIva 16 gives subtotal 1160 / 1.16 = 1000, IVA 160 and total 1160.
            decSubNet = decSubVtax - Math.Abs(mdec94)
            mdecSub = decSubNet / (1 + (mPorIva / 100))
            mdecIvaT = decSubNet - mdecSub
            mdecTot = decSubNet
        End If

        ' This second run of Calcular_Analisis comes after mdecSub, mdecIvaT and mdecTot have been
        ' set.
        Calcular_Analisis()

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' ShowDialog blocks until the report form closes, and the form is then disposed. All mod*
        ' views and totals above are assigned before it opens.
        Dim frmRep As New frmSvr_ImpReportes
        frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
    ''' <summary>
    ''' Each call opens a connection, fills a new DataSet from strCdx and points davCdx at its
    ''' default view. A failure is logged and leaves davCdx with the previous view's columns and
    ''' no rows, so the caller's row loops and the report find no data.
    ''' </summary>
    Private Sub Exhibe_Ctas()
        Try
            cnnBDCdx.ConnectionString = modstrcnnBDPdv
            cnnBDCdx.Open()

            ' A new command is built from the current strCdx on every call, so callers set strCdx
            ' first, as Rep_55 does before each call.
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDCdx)
            dasCdx = New DataSet
            dapCdx.Fill(dasCdx, "tabCdx")

            datCdx = dasCdx.Tables("tabCdx")
            If Not dasCdx Is Nothing Then
                davCdx = New DataView
                davCdx = dasCdx.Tables.Item("tabCdx").DefaultView

            End If

        Catch ex As Exception
            strMsgLog = "Exhibe_Ctas - " & ex.Message
            Grabar_ErrLog()
            If Not davCdx.Table Is Nothing Then davCdx = davCdx.Table.Clone.DefaultView
        Finally
            ' The connection is disposed on every call, which is why the connection string is
            ' assigned again before each Open. davCdx keeps its reference to the filled table
            ' after this block.
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDCdx.Close()
            cnnBDCdx.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' This mirrors Exhibe_Ctas but uses strCdx2, its own connection, adapter and DataSet, and
    ''' davCdx2. Calling it leaves davCdx and the views saved from it untouched. On failure it logs
    ''' with its own prefix and leaves davCdx2 with the earlier view's columns and no rows.
    ''' </summary>
    Private Sub Exhibe_Ctas2()
        Try
            cnnBDCdx2.ConnectionString = modstrcnnBDPdv
            cnnBDCdx2.Open()

            ' The command is built from the current strCdx2, so that field must be set before the
            ' call.
            dapCdx2.SelectCommand = New SqlCommand(strCdx2, cnnBDCdx2)
            dasCdx2 = New DataSet
            dapCdx2.Fill(dasCdx2, "tabCdx2")

            datCdx2 = dasCdx2.Tables("tabCdx2")
            If Not dasCdx2 Is Nothing Then
                davCdx2 = New DataView
                davCdx2 = dasCdx2.Tables.Item("tabCdx2").DefaultView

            End If

        Catch ex As Exception
            strMsgLog = "Exhibe_Ctas2 - " & ex.Message
            Grabar_ErrLog()
            If Not davCdx2.Table Is Nothing Then davCdx2 = davCdx2.Table.Clone.DefaultView
        Finally
            ' Because the connection is disposed here on every call, its connection string is
            ' assigned again before the next Open.
            dapCdx2.Dispose()
            dasCdx2.Dispose()
            cnnBDCdx2.Close()
            cnnBDCdx2.Dispose()
        End Try
    End Sub
End Class
