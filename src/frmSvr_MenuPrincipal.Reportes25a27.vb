' Builds three reports for the main menu form, each the same way: a Rep_ routine sets the report
' code modRep and a SQL string in a shared form field, calls a loader that fills a data view from
' that string, adds totals from one-off scalar queries on cnnBDSum, then passes the views through
' modDataView and modDataViewPag to frmSvr_ImpReportes, shown modally while minimized. Rep_27 also
' runs the payment and commission helpers, which follow the same pattern: set strPag or strCms
' first, then load, then compute columns in place. Order matters, because each loader reads
' whatever SQL string was last stored in the shared field.
Imports System.Data.SqlClient

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prints accounts whose aStaAbi is "0", writing each account's sales total into its aVtaTot
    ''' column before the report is shown.
    ''' </summary>
    Private Sub Rep_25()
        modRep = 7
        strCdx = "SELECT * FROM vwCta WHERE aStaAbi = " & PreparaStr("0") & " ORDER BY aCta"
        Exhibe_Ctas()
        Try
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            ' Iterates by the view's count but reads rows from the underlying tabCdx table by the
            ' same index.
            For intI = 0 To davCdx.Count - 1
                Try
                    dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                Catch ex As Exception
                End Try
                Try
                    ' A row without a readable aCon gets -1, so its sum query runs with that key
                    ' instead of stopping the loop.
                    mPtr = dr1("aCon")
                Catch ex As Exception
                    mPtr = -1
                End Try
                ' Sums the subtotals of the lines that point at this account, leaving out lines
                ' marked "V".
                strSum = "SELECT SUM(aSub) FROM vwCdx WHERE aPtr = " & PreparaStr(mPtr) & " AND NOT aVod = " & PreparaStr("V")
                cmdSum = New SqlCommand(strSum, cnnBDSum)
                Try
                    ' If the result cannot be assigned (for example no matching lines), the total
                    ' falls back to 0.
                    decTot = cmdSum.ExecuteScalar()
                Catch ex As Exception
                    decTot = 0
                End Try
                ' Writing into the row changes the data behind davCdx, which is what the report
                ' form receives.
                dr1("aVtaTot") = decTot
            Next
        Catch ex As Exception
            ' Any connection or loop failure ends the remaining rows early; Finally still closes
            ' the connection and the report is still shown.
            Exit Try
        Finally
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try
        ' The print form takes its data from modDataView, so it must be set before the form is
        ' created.
        modDataView = davCdx
        Dim frmA As New frmSvr_ImpReportes()
        frmA.WindowState = FormWindowState.Minimized
        frmA.ShowDialog()
        frmA.Dispose()
    End Sub

    Private Sub Rep_26() 'Cuentas Web
        mCtaW = 0
        mImpW = 0
        modRep = 53
        strCdx = "SELECT * FROM vwTpo "
        Exhibe_Ctas()
        Cargar_GridTpo()
        Try
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            ' mCtaW counts accounts with aStaAbi "1" and aStaWeb 1; the next query sums aVtaTot
            ' over the same accounts into mImpW, and each falls back to 0 on its own failure.
            strSum = "SELECT COUNT(aCta) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aStaWeb = " & PreparaStr(1)
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mCtaW = cmdSum.ExecuteScalar()
            Catch ex As Exception
                mCtaW = 0
            End Try
            strSum = "SELECT SUM(aVtaTot) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aStaWeb = " & PreparaStr(1)
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mImpW = cmdSum.ExecuteScalar()
            Catch ex As Exception
                mImpW = 0
            End Try
        Catch ex As Exception
            Exit Try
        Finally
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try
        modDataView = davCdx
        Dim frmA As New frmSvr_ImpReportes()
        frmA.WindowState = FormWindowState.Minimized
        frmA.ShowDialog()
        frmA.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the sales summary report: sales grouped by first PLU digit, payment types with net
    ''' and converted amounts, tips and change rows, tax, and the commission total.
    ''' </summary>
    Private Sub Rep_27()
        modRep = 15
        mTc = "TC:  " & Format(mdecTc, "##0.00")
        ' Example: PLU "12345" falls into group "1"; PLUs starting "88" or higher (string
        ' comparison, so "91101" too), lines marked "V" or "f", and products whose character 47 of
        ' PdvPlu_Vec is not "0" are excluded.
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1) AS aCve, '-' AS aDes, " &
                        "SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, " &
                        "0.00 AS aPor, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) " &
                 "FROM  PdvCdx INNER JOIN " &
                        "PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve " &
                 "WHERE  (NOT (SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2) >= '88'))  " &
                        "AND (NOT (PdvCdx.PdvCdx_Vod = 'V')) " &
                        "AND (NOT (PdvCdx.PdvCdx_Fwd = 'f')) " &
                 "GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1), SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) " &
                 "HAVING (SUBSTRING(dbo.PdvPlu.PdvPlu_Vec, 47, 1) = '0') " &
                 "ORDER BY aCve"
        Exhibe_Ctas()
        Cargar_Grid()
        ' Hides groups whose summed quantity is zero or negative.
        davCdx.RowFilter = "aCan > 0"
        ' aNet and aDls come back as 0.00 placeholders that Exhibe_Pagos fills; payment types
        ' whose total is zero and PLUs starting "929" are left out.
        strPag = "SELECT  TOP (100) PERCENT vwPag.aPlu, vwPag.aNomL, COUNT(vwPag.aPlu) AS aCan, 0.00 AS aNet, 0.00 AS aDls, SUM(vwPag.aImp) AS aImp, " & _
                        "SUM(vwCta.aCam) AS aCam, SUM(vwPag.aTca) AS aTca, SUBSTRING(vwPag.aPlu, 1, 3) AS Expr1 " & _
                 "FROM   vwPag INNER JOIN " & _
                        "vwCta ON vwPag.aPtr = vwCta.aCon " & _
                 "GROUP BY vwPag.aPlu, vwPag.aNomL, SUBSTRING(vwPag.aPlu, 1, 3) " & _
                 "HAVING (NOT (SUM(vwPag.aImp) = '0')) AND (NOT (SUBSTRING(vwPag.aPlu, 1, 3) = " & PreparaStr("929") & ")) " & _
                 "ORDER BY vwPag.aPlu"
        Leer_Pag()
        Exhibe_Pagos()

        intTip = 1
        intInd = 0
        ' mdecPagos, mdecPro and mdecCam are read below after Calcular_Pagos runs, with intTip and
        ' intInd set just before it.
        Calcular_Pagos()
        ' The tips and change rows carry their amount only in aNet and have a blank aPlu, so
        ' Exhibe_Pagos would treat them as having no PLU.
        If mdecPagos > 0 Then
            Try
                Dim dr As DataRowView = davPag.AddNew()
                dr.BeginEdit()
                dr("aPlu") = ""
                dr("aNoml") = "   Propinas"
                dr("aCan") = 0
                dr("aNet") = mdecPro
                dr("aDls") = 0
                dr("aImp") = 0
                dr("aCam") = 0
                dr("aTca") = 0
                dr.EndEdit()
            Catch ex As Exception
            End Try
            Try
                Dim dr As DataRowView = davPag.AddNew()
                dr.BeginEdit()
                dr("aPlu") = ""
                dr("aNoml") = "   Cambio"
                dr("aCan") = 0
                dr("aNet") = mdecCam
                dr("aDls") = 0
                dr("aImp") = 0
                dr("aCam") = 0
                dr("aTca") = 0
                dr.EndEdit()
            Catch ex As Exception
            End Try
        End If

        Try
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            ' Only the group with aStaEsEfe "0" survives the HAVING, so the scalar is that group's
            ' tax sum, or no value when no such accounts exist.
            strSum = "SELECT SUM(aIva) AS aIva, aStaEsEfe FROM  vwCta WHERE aStaAbi = " & PreparaStr("1") & "GROUP BY aStaEsEfe HAVING aStaEsEfe = " & PreparaStr("0")
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mDecIva = cmdSum.ExecuteScalar()
            Catch ex As Exception
                mDecIva = 0
            End Try
        Catch ex As Exception
        Finally
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try
        ' Any positive tax switches the report to code 40 instead of 15.
        If mDecIva > 0 Then modRep = 40

        'Corte por Empleado
        mCorteEmp = ""
        mEmpleado = ""      'Elimina  el uso de corte por empleado
        If mEmpleado <> "" Then
            ' When character 128 of mVecPdv is "1", mdec94 is left out of the base; e.g. 100 + 50
            ' + 20 at mPropPorc 10 gives a payment of 17.00.
            If Mid(mVecPdv, 128, 1) = "1" Then
                decCorte = mdec91 + mdec92 + mdecPro
            Else
                decCorte = mdec91 + mdec92 + mdecPro + mdec94
            End If
            If decCorte > 0 Then
                decPago = decCorte * (mPropPorc / 100)
                If decPago = 0 Then
                    mCorteEmp = ""
                Else
                    mCorteEmp = mPropDes & "    " & Format(decPago, "##0.00")
                End If
            End If
        End If

        'Comisiones
        Calcular_Comision()
        mdecCms = 0
        For intJ = 0 To davCms.Count - 1
            mdecCms = mdecCms + davCms(intJ).Item("aCms")
        Next
        ' Makes the total show as a deduction, e.g. 150 becomes -150; a zero or negative sum is
        ' left as is.
        If mdecCms > 0 Then mdecCms = -1 * mdecCms

        ' Both views must be set before the print form is created.
        modDataViewPag = davPag
        modDataView = davCdx
        Dim frmA As New frmSvr_ImpReportes()
        frmA.WindowState = FormWindowState.Minimized
        frmA.ShowDialog()
        frmA.Dispose()

    End Sub

    ''' <summary>
    ''' Fills aNet and aDls for every payment row, using one connection opened for all PLU price
    ''' lookups.
    ''' </summary>
    Private Sub Exhibe_Pagos()
        cnnBDSum.ConnectionString = modstrcnnBDPdv
        cnnBDSum.Open()
        For intI = 0 To davPag.Count - 1
            decNet = 0
            decDls = 0
            Try
                strPluX = davPag(intI).Item("aPlu")
            Catch ex As Exception
                strPluX = ""
            End Try
            Try
                decImp = CDec(davPag(intI).Item("aImp"))
            Catch ex As Exception
                decImp = 0
            End Try
            Try
                decCam = CDec(davPag(intI).Item("aCam"))
            Catch ex As Exception
                decCam = 0
            End Try
            Try
                decTca = CDec(davPag(intI).Item("aTca"))
            Catch ex As Exception
                decTca = 1
            End Try

            ' Rows with no PLU, including rows where aPlu could not be read, get zero net and zero
            ' converted amount.
            If strPluX <> "" Then
                decDls = 0
                decNet = decImp

                ' Net defaults to aImp; only "91103" adds the aCam amount.
                Select Case strPluX
                    Case "91101", "91102"
                        decNet = decImp
                    Case "91102"
                        decNet = decImp
                    Case "91103"
                        decNet = decImp + decCam
                End Select

                ' Example: PLU "91201" with aImp 500 and aCam 20 gets a net of 480.
                Select Case Mid(strPluX, 1, 3)
                    Case "912"
                        decNet = decImp - decCam
                End Select

                ' Prefixes 92 to 99 keep the plain amount.
                Select Case Mid(strPluX, 1, 2)
                    Case "92", "93", "94", "95", "96", "97", "98", "99"
                        decNet = decImp
                End Select
            Else
                decNet = 0
                decDls = 0
            End If


            ' Only PLUs starting "91" but not "912" get a converted amount; the rate is that PLU's
            ' PdvPlu_Pre1.
            If Mid(strPluX, 1, 3) <> "912" Then
                If Mid(strPluX, 1, 2) = "91" Then
                    strSum = "SELECT SUM(PdvPlu_Pre1) FROM PdvPlu WHERE PdvPlu_Cve = " & PreparaStr(strPluX)
                    cmdSum = New SqlCommand(strSum, cnnBDSum)
                    Try
                        Dim decR As Object = cmdSum.ExecuteScalar()
                        If IsDBNull(decR) Then
                            decTc = 0
                        Else
                            decTc = decR
                        End If
                        Try
                            ' Example: net 1000 at rate 18.50 gives 54.05, rounded to 54 (Decimal
                            ' rounding to even on ties); a zero rate throws, and the catch sets 0.
                            decDls = Math.Round(decNet / decTc)
                        Catch ex As Exception
                            decDls = 0
                        End Try
                    Catch ex As Exception
                        decDls = 0
                    End Try
                End If
            Else
                decDls = 0
            End If

            ' The values are written straight into the payment view that Rep_27 hands to the
            ' report.
            davPag(intI).Item("aNet") = decNet
            davPag(intI).Item("aDls") = decDls
        Next
        cnnBDSum.Close()
        cnnBDSum.Dispose()
    End Sub

    '________________________________________________________________
    'Obtiene la comision que se le debe dar a cada empleado
    'Extrae la comision del PLU o el % de comision parametrizado
    'en Plus Generales.
    Private Sub Calcular_Comision()
        ' Character 31 of mVecPdv selects bonus totals (quantity times aPre9) instead of zero
        ' bonus columns; character 23 adds the aStaCort "0" filter and groups by it.
        If Mid(mVecPdv, 31, 1) = "1" Then
            'hay bonos
            If Mid(mVecPdv, 23, 1) = "1" Then
                ' One row per employee and flag combination; aCms starts at 0.00 and is filled by
                ' Cargar_Cms.
                strCms = "SELECT aAbr, aNomEmpL, aNomEmpC, SUM(aCan) AS aCan, SUM(aSub) AS aSub, " &
                        "0.00 AS aCms, SUM(aCan * aPre9) AS aBon, aStaCms, SUM(aPre9) AS aPre9, aStaCort, aVod, aFwd FROM vwCdx " &
                        "GROUP BY aAbr, aNomEmpL, aNomEmpC, aStaCms, aStaCort, aVod, aFwd " &
                        "HAVING aStaCms = " & PreparaStr("1") & " AND aStaCort = " & PreparaStr("0") &
                            " AND NOT aVod = " & PreparaStr("V") & " AND (NOT aFwd = " & PreparaStr("f") & ")"
            Else
                strCms = "SELECT aAbr, aNomEmpL, aNomEmpC, SUM(aCan) AS aCan, SUM(aSub) AS aSub, 0.00 AS aCms, " & _
                        "SUM(aCan * aPre9) AS aBon, aStaCms, SUM(aPre9) AS aPre9, aVod, aFwd FROM vwCdx " & _
                    "GROUP BY aAbr, aNomEmpL, aNomEmpC, aStaCms, aVod, aFwd " & _
                    "HAVING aStaCms = " & PreparaStr("1") & " AND NOT aVod = " & PreparaStr("V") & " AND (NOT aFwd = " & PreparaStr("f") & ")"
            End If
        Else
            'no hay bonos
            If Mid(mVecPdv, 23, 1) = "1" Then
                strCms = "SELECT aAbr, aNomEmpC, aNomEmpL, SUM(aCan) AS aCan, SUM(aSub) AS aSub, " &
                        "aStaCms, aStaCort, 0.00 AS aBon, 0.00 AS aCms, aVod, aFwd FROM vwCdx " & _
                    "GROUP BY aAbr, aNomEmpC, aNomEmpL, aStaCms, aStaCort, aVod, aFwd " & _
                    "HAVING aStaCms = " & PreparaStr("1") & " AND aStaCort = " & PreparaStr("0") & " AND NOT aVod = " & PreparaStr("V") & " AND (NOT aFwd = " & PreparaStr("f") & ")"
            Else
                strCms = "SELECT aAbr, aNomEmpC, aNomEmpL, SUM(aCan) AS aCan, SUM(aSub) AS aSub, " & _
                        "aStaCms, 0.00 AS aBon, 0.00 AS aCms, aVod, aFwd FROM vwCdx " & _
                    "GROUP BY aAbr, aNomEmpC, aNomEmpL, aStaCms, aVod, aFwd " & _
                    "HAVING aStaCms = " & PreparaStr("1") & " AND NOT aVod = " & PreparaStr("V") & " AND (NOT aFwd = " & PreparaStr("f") & ")"
            End If
        End If
        ' Exhibe_Cms must run first, because Cargar_Cms walks the davCms rows it loads.
        Exhibe_Cms()    'Comisiones
        Cargar_Cms()    'Comisiones
    End Sub

    ''' <summary>
    ''' Loads the query in strCms into davCms through its own connection.
    ''' </summary>
    Private Sub Exhibe_Cms()
        Try
            cnnBDCms.ConnectionString = modstrcnnBDPdv
            cnnBDCms.Open()
            dapCms.SelectCommand = New SqlCommand(strCms, cnnBDCms)
            dasCms = New DataSet
            dapCms.Fill(dasCms, "tabCms")
            datCms = dasCms.Tables("tabCms")
            If Not dasCms Is Nothing Then
                davCms = New DataView()
                davCms = dasCms.Tables("tabCms").DefaultView
            End If
        Catch ex As Exception
            ' On failure the error is shown and davCms keeps whatever view it held before.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            ' The view stays usable afterwards because it refers to the filled table, not to the
            ' adapter or connection.
            dapCms.Dispose()
            dasCms.Dispose()
            cnnBDCms.Close()
            cnnBDCms.Dispose()
        End Try
    End Sub

    Private Sub Cargar_Cms()
        ' For each employee row, loads that employee's individual sales lines and sums the ones
        ' that qualify by schedule into aCms.
        For intI = 0 To davCms.Count - 1
            Try
                strAbr = davCms(intI).Item("aAbr")
            Catch ex As Exception
                strAbr = ""
            End Try
            'Comisiones
            If Mid(mVecPdv, 23, 1) = "1" Then
                ' Same filters as the grouped query, per employee abbreviation; the cut filter is
                ' applied only when character 23 of mVecPdv is "1".
                strCdx2 = "SELECT aAbr, aNomEmpL, aNomEmpC, aCta, aHor, aCan, aNomPluL, aNomPluC, aSub, 0.00 AS aCms, " &
                        "aCan * aPre9 AS aBon, aStaCms, aStaCort, aPre9, aVod, aFwdCdx, aHor FROM vwCdx " &
                        "WHERE aAbr = " & PreparaStr(strAbr) & " AND aStaCms = " & PreparaStr("1") &
                            " AND NOT aVod = " & PreparaStr("V") & " AND aStaCort = " & PreparaStr("0") &
                            " AND NOT aFwdCdx = " & PreparaStr("f")
            Else
                strCdx2 = "SELECT aAbr, aNomEmpL, aNomEmpC, aCta, aHor, aCan, aNomPluL, aNomPluC, aSub, 0.00 AS aCms, " &
                        "aCan * aPre9 AS aBon, aStaCms, aStaCort, aPre9, aVod, aFwdCdx, aHor FROM vwCdx " &
                        "WHERE aAbr = " & PreparaStr(strAbr) & " AND aStaCms = " & PreparaStr("1") &
                            " AND NOT aVod = " & PreparaStr("V") & " AND NOT aFwdCdx = " & PreparaStr("f")
            End If
            ' The loop below reads davCdx2 as loaded from strCdx2.
            Exhibe_Ctas2()

            '__________________________________________________
            decImp = 0
            For intJ = 0 To davCdx2.Count - 1
                Try
                    strHor = davCdx2(intJ).Item("aHor")
                Catch ex As Exception
                    strHor = ""
                End Try

                ' Each line's aHor is placed in strHor before this call, and only lines where
                ' bolStaHor comes back True add to the amount.
                Asignar_ComisionHorario()
                If bolStaHor = True Then
                    ' With bonuses the bonus amount counts as commission directly; otherwise the
                    ' subtotal is summed and turned into a percentage below.
                    If Mid(mVecPdv, 31, 1) = "1" Then
                        Try
                            decImp = decImp + davCdx2(intJ).Item("aBon")
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            decImp = decImp + davCdx2(intJ).Item("aSub")
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next
            '__________________________________________________
            If Mid(mVecPdv, 31, 1) <> "1" Then
                ' Example: subtotals of 2000 at an mdecCmsGrl of 5 give a commission of 100.
                decImp = decImp * mdecCmsGrl / 100
            End If
            ' Rep_27 adds these per-employee values to get its commission total.
            davCms(intI).Item("aCms") = decImp
        Next
    End Sub

End Class
