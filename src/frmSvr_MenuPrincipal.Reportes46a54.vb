' Each Rep_ routine builds one report the same way: it sets modRep and a SELECT in strCdx, then
' calls Exhibe_Ctas, whose rows the code then reads from davCdx and dasCdx. Some reports adjust
' those rows, either by filling percentages and counts from extra scalar queries or by recomputing
' totals and elapsed hours. The routine then points modDataView at davCdx and opens
' frmSvr_ImpReportes modally and minimized. The helper queries share cnnBDSum, cmdSum and strSum,
' so each one expects cnnBDSum to be open and overwrites the previous command.
Imports System.Data.SqlClient

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sets mtipRep to 15 so that Calcular_TotalPromotores sums vwPro with the same
    ''' SUBSTRING(aVecEmp, 84, 1) = "1" filter as this row query, keeping each aPor share relative
    ''' to the same group of rows.
    ''' </summary>
    Private Sub Rep_46()
        modRep = 11 ' 11 ( Ventas por promotor)
        mtipRep = 15
        strCdx = "SELECT * FROM vwPro  WHERE SUBSTRING(aVecEmp, 84, 1) = " & PreparaStr("1")
        Exhibe_Ctas()
        Cargar_GridPromotor()

        ' Sorting and filtering come after Cargar_GridPromotor has written aPor and aCan, so rows
        ' hidden by aSub > 0 still took part in that pass and in the total used for the
        ' percentages.
        davCdx.Sort = "aSub DESC"
        davCdx.RowFilter = "aSub > 0"
        modDataView = davCdx

        ' modRep and modDataView are both set before ShowDialog, and the form is built without
        ' arguments. Dispose runs once the modal dialog closes.
        Dim frm1 As New frmSvr_ImpReportes
        frm1.WindowState = FormWindowState.Minimized
        frm1.ShowDialog()
        frm1.Dispose()
    End Sub

    ''' <summary>
    ''' Same flow as Rep_46 but without per-row calculations: the view rows go to the report
    ''' unchanged.
    ''' </summary>
    Private Sub Rep_47()
        modRep = 44 ' 44( Ventas por corretaje)
        strCdx = "SELECT * FROM vwCor"
        Exhibe_Ctas()
        modDataView = davCdx

        Dim frm1 As New frmSvr_ImpReportes
        frm1.WindowState = FormWindowState.Minimized
        frm1.ShowDialog()
        frm1.Dispose()
    End Sub

    Private Sub Rep_48()
        modRep = 45 ' 45 (Ventas por red )
        strCdx = "SELECT * FROM vwRed"
        Exhibe_Ctas()
        modDataView = davCdx

        Dim frm1 As New frmSvr_ImpReportes
        frm1.WindowState = FormWindowState.Minimized
        frm1.ShowDialog()
        frm1.Dispose()
    End Sub

    ''' <summary>
    ''' The ORDER BY in the query sets the row order the report receives, since no DataView sort is
    ''' applied here.
    ''' </summary>
    Private Sub Rep_49()
        modRep = 49 ' 49 ( Lista de cuentas certificadas )
        strCdx = "SELECT * FROM vwCtaCer ORDER BY aFolTxt"
        Exhibe_Ctas()
        modDataView = davCdx

        Dim frm1 As New frmSvr_ImpReportes
        frm1.WindowState = FormWindowState.Minimized
        frm1.ShowDialog()
        frm1.Dispose()
    End Sub

    Private Sub Rep_50()
        modRep = 50
        strCdx = "SELECT * FROM vwApm "
        Exhibe_Ctas()
        modDataView = davCdx

        Dim frm1 As New frmSvr_ImpReportes
        frm1.WindowState = FormWindowState.Minimized
        frm1.ShowDialog()
        frm1.Dispose()
    End Sub

    ''' <summary>
    ''' Lists every PdvCta row joined to its type description (PdvTpo) and to PdvEmp by aAbr. It
    ''' then rewrites aVtaTot for rows without a folio and for "Cancel" rows, computes the elapsed
    ''' time aHorTot, and fills the module totals mdecTotCob, mdecTotAbi and mdec97.
    ''' </summary>
    Private Sub Rep_52()
        modRep = 62
        strCdx = "SELECT  PdvCta.PdvCta_Con AS aCon, PdvCta.PdvCta_Hor AS aHor, PdvCta.PdvCta_Fec AS aFec, PdvCta.PdvCta_Pos AS aPos, " & _
                 "PdvCta.PdvCta_Cta AS aCta, PdvCta.PdvCta_Per AS aPer, PdvCta.PdvCta_Not AS aNot, PdvCta.PdvCta_Abr AS aAbr, " & _
                 "PdvCta.PdvCta_Cla AS aCla, PdvCta.PdvCta_Cli AS aCli, PdvCta.PdvCta_Sub AS aSub, PdvCta.PdvCta_Iva AS aIva, " & _
                 "PdvCta.PdvCta_Cre AS aCre, PdvCta.PdvCta_Cam AS aCam, PdvCta.PdvCta_Caj AS aCaj, PdvCta.PdvCta_Fol AS aFol, " & _
                 "PdvCta.PdvCta_Loc AS aLoc, PdvCta.PdvCta_Hrc AS aHrc, PdvCta.PdvCta_Sta AS aStaCta, PdvEmp.PdvEmp_NomL AS aNomL, " & _
                 "PdvEmp.PdvEmp_NomC AS aNomC, PdvEmp.PdvEmp_Sta AS aStaEmp, PdvCta.PdvCta_Env AS aEnv, PdvCta.PdvCta_NomCta AS aNomCta, " & _
                 "'-' AS aMinEsp, PdvCta.PdvCta_NumImp AS aNumImp, PdvCta.PdvCta_TipVxt AS aTipVxt, PdvCta.PdvCta_StaAbi AS aStaAbi, " & _
                 "PdvCta.PdvCta_FolTxt AS aFolTxt, PdvCta.PdvCta_Dia AS aDia, PdvCta.PdvCta_Pro AS aPro, PdvCta.PdvCta_91 AS a91, " & _
                 "PdvCta.PdvCta_92 AS a92, PdvCta.PdvCta_93 AS a93, PdvCta.PdvCta_94 AS a94, PdvCta.PdvCta_95 AS a95, PdvCta.PdvCta_96 AS a96, " & _
                 "PdvCta.PdvCta_97 AS a97, PdvCta.PdvCta_98 AS a98, PdvCta.PdvCta_99 AS a99, PdvCta.PdvCta_Sub + PdvCta.PdvCta_Iva AS aVtaTot, " & _
                 "PdvCta.PdvCta_Sub + PdvCta.PdvCta_Iva - PdvCta.PdvCta_94 AS aVtaNet, PdvCta.PdvCta_91 + PdvCta.PdvCta_Cam AS aEfeNet, " & _
                 "PdvCta.PdvCta_Tip AS aTip, PdvTpo.PdvTpo_Des AS aDesTip, PdvCta.PdvCta_Hom AS aHom, " & _
                  "PdvCta.PdvCta_Per - PdvCta.PdvCta_Hom AS aMuj, PdvCta.PdvCta_Fwd AS aFwd, PdvCta.PdvCta_Nota AS aNota, " & _
                 "PdvCta.PdvCta_StaEsEfe AS aStaEsEfe, PdvCta.PdvCta_NumPro AS aNumPro, PdvCta.PdvCta_SubCalc AS aSubCalc, " & _
                 "PdvCta.PdvCta_IvaCalc AS aIvaCalc, PdvCta.PdvCta_StaWeb AS aStaWeb, PdvCta.PdvCta_FecImp AS aFecImp, " & _
                 "PdvCta.PdvCta_TarCer AS aTarCer, PdvCta.PdvCta_SalCer AS aSalCer, PdvCta.PdvCta_PagCer AS aPagCer, PdvCta.PdvCta_TarPun AS aTarPun, " & _
                 "PdvCta.PdvCta_SalPun AS aSalPun, PdvCta.PdvCta_StaMan AS aStaMan, '-' AS aHorTot " & _
                "FROM    PdvCta LEFT OUTER JOIN PdvTpo ON PdvCta.PdvCta_Tip = PdvTpo.PdvTpo_Cve LEFT OUTER JOIN " & _
                "PdvEmp ON PdvCta.PdvCta_Abr = PdvEmp.PdvEmp_Cve ORDER BY aFolTxt, aCta"
        ' The query defines aVtaTot as aSub + aIva and aHorTot as the constant "-", so both
        ' columns exist and can be overwritten below.
        Exhibe_Ctas()

        ' One connection serves every scalar query in this routine and is closed only after the
        ' last of them.
        cnnBDSum.ConnectionString = modstrcnnBDPdv
        cnnBDSum.Open()

        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
            Catch ex As Exception

            End Try
            ' If aCon cannot be read, mPtr becomes -1, so the sum below is looked up for aPtr =
            ' "-1".
            Try
                mPtr = CInt(dr1.Item("aCon"))
            Catch ex As Exception
                mPtr = -1
            End Try

            Try
                strFol = dr1.Item("aFolTxt").Trim
            Catch ex As Exception
                strFol = ""
            End Try

            ' Only rows with a blank aFolTxt get aVtaTot replaced by the sum of their vwCdx lines,
            ' excluding lines whose aVod is "V". A NULL sum (no matching lines) or a failed query
            ' stores 0.
            If strFol = "" Then
                strSum = "SELECT SUM(aSub) FROM vwCdx WHERE aPtr = " & PreparaStr(CStr(mPtr)) & " AND NOT aVod = " & PreparaStr("V")
                cmdSum = New SqlCommand(strSum, cnnBDSum)
                Try
                    Dim objTot As Object
                    objTot = cmdSum.ExecuteScalar
                    If IsDBNull(objTot) = True Then
                        decTot = 0.0
                    Else
                        decTot = CDec(objTot)
                    End If
                Catch ex As Exception
                    decTot = 0.0
                End Try
                dr1.Item("aVtaTot") = decTot
            End If

        Next intI

        ' ExecuteScalar returns the first column of the first row, which is SUM(aSub) for the
        ' single group aStaEsEfe = "0" among rows with aStaAbi = "1". If that group has no rows,
        ' the result is Nothing and CDec turns it into 0.
        strSum = "SELECT SUM(aSub) AS aSub, aStaEsEfe FROM  vwCta WHERE aStaAbi = " & PreparaStr("1") & "GROUP BY aStaEsEfe HAVING aStaEsEfe = " & PreparaStr("0")
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            Dim objTot As Object
            objTot = cmdSum.ExecuteScalar
            If IsDBNull(objTot) = True Then
                mdecTotCob = 0.0
            Else
                mdecTotCob = CDec(objTot)
            End If
        Catch ex As Exception
            mdecTotCob = 0.0
        End Try

        ' The same sum restricted to folio "Cancel". It is subtracted from mdecTotCob below.
        strSum = "SELECT     SUM(aSub) AS aSub, aStaEsEfe, aFolTxt FROM         vwCta WHERE     (aStaAbi = '1') GROUP BY aStaEsEfe, aFolTxt HAVING      (aStaEsEfe = '0') AND (aFolTxt = 'Cancel')"
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            Dim objTot As Object
            objTot = cmdSum.ExecuteScalar
            If IsDBNull(objTot) = True Then
                decCtaCanc = 0.0
            Else
                decCtaCanc = CDec(objTot)
            End If
        Catch ex As Exception
            decCtaCanc = 0.0
        End Try

        strSum = "SELECT SUM(aIva) AS aIva, aStaEsEfe FROM  vwCta WHERE aStaAbi = " & PreparaStr("1") & "GROUP BY aStaEsEfe HAVING aStaEsEfe = " & PreparaStr("0")
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            Dim objIva As Object
            objIva = cmdSum.ExecuteScalar
            If IsDBNull(objIva) = True Then
                mDecIva = 0.0
            Else
                mDecIva = CDec(objIva)
            End If
        Catch ex As Exception
            mDecIva = 0.0
        End Try
        ' The steps must run in this order, because the three sums above are combined only here.
        ' Example: aSub total 1000, cancelled 200 and IVA 128 give mdecTotCob = 1000 - 200 + 128 =
        ' 928.
        mdecTotCob -= decCtaCanc
        mdecTotCob += mDecIva


        '06/nov/2007>>
        strSum = "SELECT SUM(aSub) FROM vwCdx WHERE aStaAbi = " & PreparaStr("0") & " AND NOT aVod = " & PreparaStr("V")
        ' mdecTotAbi sums vwCdx lines with aStaAbi = "0", again excluding aVod = "V".
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            Dim objAbi As Object
            objAbi = cmdSum.ExecuteScalar
            If IsDBNull(objAbi) = True Then
                mdecTotAbi = 0.0
            Else
                mdecTotAbi = CDec(objAbi)
            End If
        Catch ex As Exception
            mdecTotAbi = 0.0
        End Try
        '06/nov/2007<<
        '15/jul/2011>>
        strSum = "SELECT SUM(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
        ' mdec97 totals column a97 over rows with aStaAbi = "1". A NULL result or an error leaves
        ' it at 0.
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            Dim obj97 As Object
            obj97 = cmdSum.ExecuteScalar
            If IsDBNull(obj97) = True Then
                mdec97 = 0.0
            Else
                mdec97 = CDec(obj97)
            End If
        Catch ex As Exception
            mdec97 = 0.0
        End Try
        '15/jul/2011<<

        cnnBDSum.Close()
        cnnBDSum.Dispose()

        ' CALCULAR HORAS DE TRABAJO
        For intI = 0 To davCdx.Count - 1

            ' A "Cancel" folio forces aVtaTot to 0, which also overrides any sum written in the
            ' first loop.
            Try
                strFolTxt = davCdx(intI).Item("aFolTxt").Trim
            Catch ex As Exception
                strFolTxt = ""
            End Try
            If strFolTxt = "Cancel" Then
                davCdx(intI).Item("aVtaTot") = 0
            End If

            Try
                strHor1 = davCdx(intI).Item("aHor").Trim
            Catch ex As Exception
                strHor1 = ""
            End Try
            Try
                strHor2 = davCdx(intI).Item("aHrc").Trim
            Catch ex As Exception
                strHor2 = ""
            End Try
            strHrsTra = ""

            Try
                ' aHor and aHrc are read as "HH:MM": characters 1–2 give the hours and 4–5 the
                ' minutes. If either is blank, or parsing throws, aHorTot becomes "".
                If strHor1 <> "" AndAlso strHor2 <> "" Then
                    decHor1 = CDec(Mid(strHor1, 1, 2)) + (CDec(Mid(strHor1, 4, 2)) / 60)
                    decHor2 = CDec(Mid(strHor2, 1, 2)) + (CDec(Mid(strHor2, 4, 2)) / 60)
                    ' An end time earlier than the start time is treated as crossing midnight.
                    ' Example: 22:30 to 01:15 gives 22.5 and 1.25, so (24 - 22.5) + 1.25 = 2.75
                    ' hours. Equal times give 0.
                    If decHor1 > decHor2 Then
                        decHrsTra = (24 - decHor1) + decHor2
                    Else
                        decHrsTra = decHor2 - decHor1
                    End If
                    decHtr = Int(decHrsTra)
                    ' The fraction becomes whole minutes, and 0.005 absorbs the Decimal rounding
                    ' of values such as 20/60. For 2.75 this gives Int(45.005) = 45.
                    decMtr = Int(((decHrsTra - Int(decHrsTra)) * 60) + 0.005)
                    ' Pads to two digits, so 2 and 45 become "02:45".
                    strHtr = StrDup((2 - Len(decHtr.ToString)), "0") & decHtr.ToString
                    strMtr = StrDup((2 - Len(decMtr.ToString)), "0") & decMtr.ToString
                    strHrsTra = strHtr & ":" & strMtr
                End If
            Catch ex As Exception

            End Try

            davCdx(intI).Item("aHorTot") = strHrsTra
        Next intI

        modDataView = davCdx

        Dim frm1 As New frmSvr_ImpReportes
        frm1.WindowState = FormWindowState.Minimized
        frm1.ShowDialog()
        frm1.Dispose()
    End Sub

    ''' <summary>
    ''' Same flow as Rep_47, with rows ordered by aCve and then aHorE.
    ''' </summary>
    Private Sub Rep_53()
        '06/ago/2014
        '19 - Listado de Ventas y Cancelaciones por clave del promotor (vwEys)
        modRep = 63
        strCdx = "SELECT * FROM vwEys  ORDER BY aCve, aHorE"
        Exhibe_Ctas()
        modDataView = davCdx

        Dim frm1 As New frmSvr_ImpReportes
        frm1.WindowState = FormWindowState.Minimized
        frm1.ShowDialog()
        frm1.Dispose()
    End Sub

    ''' <summary>
    ''' Runs only when the view has rows. It opens both connections, gets the group total once, then
    ''' writes each row's aPor and aCan. The Finally block closes and disposes both connections even
    ''' if a step fails.
    ''' </summary>
    Private Sub Cargar_GridPromotor()

        If davCdx.Count > 0 Then
            Try
                cnnBDSum.ConnectionString = modstrcnnBDPdv
                cnnBDSum.Open()
                cnnBDPlu.ConnectionString = modstrcnnBDPdv
                cnnBDPlu.Open()

                ' decTotVta has to be set before the loop, because every aPor in the loop divides
                ' by it.
                Calcular_TotalPromotores()

                For intI = 0 To davCdx.Count - 1
                    Try
                        dr1 = dasCdx.Tables("tabCdx").Rows(intI)

                        Try
                            strCve = dr1.Item("aCve").Trim
                        Catch ex As Exception
                            strCve = ""
                        End Try
                        Try
                            decTot = CDec(dr1.Item("aSub"))
                        Catch ex As Exception
                            decTot = 0.0
                        End Try
                        ' Example: aSub 250 against decTotVta 1000 stores 25. A total of 0 stores
                        ' 0 to avoid dividing by zero.
                        If decTotVta <> 0.0 Then
                            dr1.Item("aPor") = (decTot / decTotVta) * 100
                        Else
                            dr1.Item("aPor") = 0
                        End If

                        ' Calcular_CanPromotor reads strCve, so it has to run after strCve is set
                        ' for this row. A failure on one row is swallowed, and the loop moves on
                        ' to the next row.
                        Calcular_CanPromotor()
                        dr1.Item("aCan") = decTotCan

                    Catch ex As Exception

                    End Try
                Next intI

            Catch ex As Exception
                strMsgLog = "Cargar_GridPromotor - " & ex.Message
                Grabar_ErrLog()
            Finally
                cnnBDSum.Close()
                cnnBDSum.Dispose()
                cnnBDPlu.Close()
                cnnBDPlu.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' mtipRep 14 sums rows whose aVecEmp character 84 is "0", and 15 sums rows where it is "1". A
    ''' NULL sum makes CDec throw, and the Catch then sets decTotVta to 0.
    ''' </summary>
    Private Sub Calcular_TotalPromotores()

        Select Case mtipRep
            Case 14 ' 14 ventas por promotor (hombre)
                strSum = "SELECT SUM(aSub) FROM vwPro WHERE SUBSTRING(aVecEmp, 84, 1) = " & PreparaStr("0")
            Case 15 ' 15 ventas por promotor (mujer)
                strSum = "SELECT SUM(aSub) FROM vwPro WHERE SUBSTRING(aVecEmp, 84, 1) = " & PreparaStr("1")
        End Select

        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            decTotVta = CDec(cmdSum.ExecuteScalar)
        Catch ex As Exception
            decTotVta = 0.0
        End Try
    End Sub

    ''' <summary>
    ''' Counts rows with aStaAbi = "1" whose aNumPro equals the current strCve. The value is passed
    ''' as a parameter, and Nothing is sent as "". COUNT returns 0 when nothing matches.
    ''' </summary>
    Private Sub Calcular_CanPromotor()
        strSum = "SELECT COUNT(aCta) FROM vwCta WHERE aNumPro = @aNumPro AND aStaAbi = " & PreparaStr("1")
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        cmdSum.Parameters.AddWithValue("@aNumPro", If(strCve, ""))
        Try
            decTotCan = CDec(cmdSum.ExecuteScalar)
        Catch ex As Exception
            decTotCan = 0.0
        End Try
    End Sub

    ''' <summary>
    ''' Fills aPor as each row's share of the vwRotMes total of aCan. Example: aCan 30 out of 120
    ''' gives 25. If the connection or query fails, the total is 0 and every aPor becomes 0.
    ''' </summary>
    Private Sub Cargar_PorcRot()

        Try
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()

            strSum = "SELECT SUM(aCan) FROM vwRotMes"
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                decTotCan = CDec(cmdSum.ExecuteScalar)
            Catch ex As Exception
                decTotCan = 0.0
            End Try

        Catch ex As Exception
            strMsgLog = "Cargar_PorcRot - " & ex.Message
            Grabar_ErrLog()
            decTotCan = 0.0
        Finally
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try

        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                Try
                    decTot = CDec(dr1.Item("aCan"))
                Catch ex As Exception
                    decTot = 0.0
                End Try
                If decTotCan <> 0.0 Then
                    dr1.Item("aPor") = (decTot / decTotCan) * 100
                Else
                    dr1.Item("aPor") = 0
                End If
            Catch ex As Exception

            End Try
        Next intI
    End Sub

    ''' <summary>
    ''' The database name combines strLicAnv with the current calendar year, so the data read
    ''' depends on the year on the day the report runs.
    ''' </summary>
    Private Sub Rep_54()
        modstrBDANV = "BDAnv_" & strLicAnv & "_" & Today.Year.ToString
        modstrcnnBDANV = "Data Source=" & strSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & modstrBDANV & ";POOLING=FALSE"

        ' A non-empty result from PruebaConexion_BDAnv logs the error and ends the routine before
        ' any report state is changed.
        If PruebaConexion_BDAnv("", "", "") = "" Then
        Else
            Beep()
            strMsgLog = "ERROR No hay conexión a BDAnv - "
            Grabar_ErrLog()
            Exit Sub
        End If

        modRep = 64
        ' A SELECT without FROM returns one row of default values, so Exhibe_Ctas receives the
        ' columns aPer, aAnt, aAct, aDif and aPor before Cargar_DavCdx and Cargar_CompVta run.
        strCdx = "SELECT '-' AS aPer, 0.00 AS aAnt, 0.00 AS aAct, 0.00 AS aDif, 0.00 AS aPor"
        Exhibe_Ctas()
        Cargar_DavCdx()
        Cargar_CompVta()

        modDataView = davCdx

        Dim frm1 As New frmSvr_ImpReportes
        frm1.WindowState = FormWindowState.Minimized
        frm1.ShowDialog()
        frm1.Dispose()
    End Sub


End Class
