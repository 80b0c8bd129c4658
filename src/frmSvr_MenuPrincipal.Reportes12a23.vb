' Builds and shows the point-of-sale reports. Each Rep_ routine sets the shared report-mode fields
' (modRep, and mtipRep in some), puts a SQL query in strCdx and calls Exhibe_Ctas. It then works
' with davCdx, sometimes adjusting rows or adding totals, and passes it to frmSvr_ImpReportes
' through modDataView. Rep_14 and Calcular_FoliosCancelados open cnnBDSum to run scalar totals
' into form-level fields, and close and dispose it in Finally. Rep_21 relies on Cargar_ComisionR,
' which runs a detail query per row through strCdx2 and Exhibe_Ctas2 and filters lines by time
' with Asignar_ComisionHorario. Characters 23 and 31 of mVecPdv act as on/off flags that pick
' query variants.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Security.Cryptography

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Totals quantity and subtotal per seller code (PdvCdx_Abr), named from PdvEmp. The grouping
    ''' also includes Vod and Fwd, so one seller can produce several rows if those columns hold
    ''' different values. aPor starts at 0.00 in the query.
    ''' </summary>
    Private Sub Rep_12()
        modRep = 11
        mtipRep = 10

        ' The '>= '88'' test compares text, so PLU codes starting with '88', '89' or '94' are
        ' excluded and '87' is kept. The HAVING clause keeps only PLUs whose PdvPlu_Vec has '0' at
        ' position 47.
        strCdx = "SELECT TOP (100) PERCENT PdvCdx.PdvCdx_Abr AS aCve, PdvEmp.PdvEmp_NomL AS aDes, SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub)" & _
        " AS aSub, 0.00 AS aPor, PdvCdx.PdvCdx_Vod AS aVod, PdvCdx.PdvCdx_Fwd, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1)" & _
        " FROM  PdvCdx INNER JOIN PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve INNER JOIN" & _
        " PdvEmp ON PdvCdx.PdvCdx_Abr = PdvEmp.PdvEmp_Cve" & _
        " WHERE (NOT (PdvCdx.PdvCdx_Vod = 'V')) AND (NOT (PdvCdx.PdvCdx_Fwd = 'f')) AND (NOT (SUBSTRING(PdvPlu.PdvPlu_Cve, 1, 2) >= '88'))" & _
        " GROUP BY PdvCdx.PdvCdx_Vod, PdvCdx.PdvCdx_Abr, PdvEmp.PdvEmp_NomL, PdvCdx.PdvCdx_Fwd, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1)" & _
        " HAVING (SUBSTRING(dbo.PdvPlu.PdvPlu_Vec, 47, 1) = '0')" & _
        " ORDER BY aCve"
        Exhibe_Ctas()
        Cargar_GridEmp()
        modDataView = davCdx
        ' The report form opens minimized and modal, and it is disposed once ShowDialog returns.
        Dim objfrm As New frmSvr_ImpReportes
        objfrm.WindowState = FormWindowState.Minimized
        objfrm.ShowDialog()
        objfrm.Dispose()

    End Sub

    ''' <summary>
    ''' Same query as Rep_12, but it groups and joins on PdvCdx_Ord instead of PdvCdx_Abr, with
    ''' mtipRep 11.
    ''' </summary>
    Private Sub Rep_13()
        modRep = 11
        mtipRep = 11
        strCdx = "SELECT TOP (100) PERCENT PdvCdx.PdvCdx_Ord AS aCve, PdvEmp.PdvEmp_NomL AS aDes, SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub)" & _
        " AS aSub, 0.00 AS aPor, PdvCdx.PdvCdx_Vod AS aVod, PdvCdx.PdvCdx_Fwd, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1)" & _
        " FROM   PdvCdx INNER JOIN PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve INNER JOIN" & _
        " PdvEmp ON PdvCdx.PdvCdx_Ord = PdvEmp.PdvEmp_Cve" & _
        " WHERE (NOT (PdvCdx.PdvCdx_Vod = 'V')) AND (NOT (PdvCdx.PdvCdx_Fwd = 'f')) AND (NOT (SUBSTRING(PdvPlu.PdvPlu_Cve, 1, 2) >= '88'))" & _
        " GROUP BY PdvCdx.PdvCdx_Vod, PdvCdx.PdvCdx_Ord, PdvEmp.PdvEmp_NomL, PdvCdx.PdvCdx_Fwd, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1)" & _
        " HAVING (SUBSTRING(dbo.PdvPlu.PdvPlu_Vec, 47, 1) = '0')" & _
        " ORDER BY aCve"
        Exhibe_Ctas()
        Cargar_GridEmp()
        modDataView = davCdx
        Dim objfrm As New frmSvr_ImpReportes
        objfrm.WindowState = FormWindowState.Minimized
        objfrm.ShowDialog()
        objfrm.Dispose()
    End Sub

    Private Sub Rep_14()
        modRep = 6
        ' Runs before this method opens cnnBDSum, because it opens, closes and disposes the same
        ' connection itself.
        Calcular_FoliosCancelados()
        strCdx = "SELECT * FROM vwCta ORDER BY aFolTxt, aCta"
        Exhibe_Ctas()

        Try
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            ' Walks the rows by index, taking each row from tabCdx by the same position.
            For intI = 0 To davCdx.Count - 1
                Try
                    dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                Catch ex As Exception
                End Try

                Try
                    ' A missing or unconvertible aCon becomes -1 as the pointer.
                    mPtr = dr1.Item("aCon")
                Catch ex As Exception
                    mPtr = -1
                End Try
                Try
                    strFol = dr1.Item("aFolTxt")
                Catch ex As Exception
                    strFol = ""
                End Try
                ' Only rows with no folio text get aVtaTot recomputed. It becomes the sum of
                ' non-void vwCdx subtotals whose aPtr equals the row's aCon.
                If strFol = "" Then
                    strSum = "SELECT SUM(aSub) FROM vwCdx WHERE aPtr = " & PreparaStr(mPtr) & _
                    " AND NOT aVod = " & PreparaStr("V")
                    cmdSum = New SqlCommand(strSum, cnnBDSum)
                    Try
                        ' If the query or the conversion of its result fails, the total becomes 0.
                        decTot = cmdSum.ExecuteScalar
                    Catch ex As Exception
                        decTot = 0
                    End Try
                    dr1.Item("aVtaTot") = decTot
                End If
            Next

            ' Subtotal of rows with aStaAbi '1' whose aStaEsEfe is '0'. ExecuteScalar takes the
            ' first column of the first row.
            strSum = "SELECT SUM(aSub) AS aSub, aStaEsEfe FROM  vwCta WHERE aStaAbi = " & PreparaStr("1") & _
            "GROUP BY aStaEsEfe HAVING aStaEsEfe = " & PreparaStr("0")
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mdecTotCob = cmdSum.ExecuteScalar
            Catch ex As Exception
                mdecTotCob = 0
            End Try

            ' The portion of that subtotal belonging to folios marked 'Cancel', which is removed
            ' below.
            strSum = "SELECT     SUM(aSub) AS aSub, aStaEsEfe, aFolTxt FROM         dbo.vwCta WHERE     (aStaAbi = '1') GROUP BY aStaEsEfe, aFolTxt HAVING      (aStaEsEfe = '0') AND (aFolTxt = 'Cancel')"
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                decCtaCanc = cmdSum.ExecuteScalar
            Catch ex As Exception
                decCtaCanc = 0
            End Try

            strSum = "SELECT SUM(aIva) AS aIva, aStaEsEfe FROM  vwCta WHERE aStaAbi = " & PreparaStr("1") & _
            "GROUP BY aStaEsEfe HAVING aStaEsEfe = " & PreparaStr("0")
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mDecIva = cmdSum.ExecuteScalar
            Catch ex As Exception
                mDecIva = 0
            End Try
            ' Example: subtotal 1000, canceled 150 and tax 160 give (1000 - 150) + 160 = 1010.
            mdecTotCob = (mdecTotCob - decCtaCanc) + mDecIva


            ' Sum of non-void line subtotals where aStaAbi is '0'.
            strSum = "SELECT SUM(aSub) FROM vwCdx WHERE aStaAbi = " & PreparaStr("0") & _
            " AND NOT aVod = " & PreparaStr("V")
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mdecTotAbi = cmdSum.ExecuteScalar
            Catch ex As Exception
                mdecTotAbi = 0
            End Try

            strSum = "SELECT SUM(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mdec97 = cmdSum.ExecuteScalar
            Catch ex As Exception
                mdec97 = 0
            End Try

        Catch ex As Exception
            ' A failure outside the inner Try blocks is logged with the Rep_14 prefix and zeroes
            ' these three totals. The cancel and tax values keep whatever they had.
            strMsgLog = "Rep_14 - " & ex.Message
            Grabar_ErrLog()
            mdecTotCob = 0
            mdecTotAbi = 0
            mdec97 = 0
        Finally
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try

        ' Final row adjustment after the connection closes. Folio text is trimmed, so ' Cancel '
        ' still matches.
        For intI = 0 To davCdx.Count - 1
            Try
                strFolTxt = davCdx.Item(intI).Item("aFolTxt").Trim()
            Catch ex As Exception
                strFolTxt = ""
            End Try
            Try
                Select Case strFolTxt
                    ' Canceled folios show a sale total of 0.
                    Case Is = "Cancel"
                        davCdx.Item(intI).Item("aVtaTot") = 0
                    ' For 'SalEfe' rows, a positive total such as 250 becomes -250. Zero and
                    ' negative totals are left as they are.
                    Case Is = "SalEfe"
                        If davCdx.Item(intI).Item("aVtaTot") > 0 Then
                            davCdx.Item(intI).Item("aVtaTot") = -1 * davCdx.Item(intI).Item("aVtaTot")
                        End If
                End Select
            Catch ex As Exception
            End Try
        Next
        modDataView = davCdx
        Dim objfrm As New frmSvr_ImpReportes
        objfrm.WindowState = FormWindowState.Minimized
        objfrm.ShowDialog()
        objfrm.Dispose()
    End Sub
    ''' <summary>
    ''' Sums and counts aVtaTot over vwCtaCer. COUNT skips nulls, so rows with a null aVtaTot do not
    ''' add to the count.
    ''' </summary>
    Private Sub Calcular_FoliosCancelados()
        Try
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()

            strSum = "SELECT SUM(aVtaTot) FROM  vwCtaCer"
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mImpFolCan = cmdSum.ExecuteScalar
            Catch ex As Exception
                mImpFolCan = 0
            End Try

            strSum = "SELECT COUNT(aVtaTot) FROM  vwCtaCer"
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mTotFolCan = cmdSum.ExecuteScalar
            Catch ex As Exception
                mTotFolCan = 0
            End Try

        Catch ex As Exception
            strMsgLog = "Calcular_FoliosCancelados - " & ex.Message
            Grabar_ErrLog()
            mImpFolCan = 0
            mTotFolCan = 0
        Finally
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try
        ' The message appears only when at least one folio was counted. For example, 3 folios
        ' totalling 1234.5 give "Folios Cancelados:     3    /    1234.50".
        If mTotFolCan > 0 Then
            mMsgFolCan = "Folios Cancelados:     " & mTotFolCan.ToString & "    /    " & Format(mImpFolCan, "##0.00")
        Else
            mMsgFolCan = ""
        End If
    End Sub
    Private Sub Rep_16()
        modRep = 9
        ' Payment rows whose aPlu starts with '94', ordered by aHor.
        strCdx = "SELECT * FROM vwPag WHERE SUBSTRING(aPlu,1,2) = " & PreparaStr("94") & "ORDER BY aHor"
        Exhibe_Ctas()
        modDataView = davCdx
        Dim objfrm As New frmSvr_ImpReportes
        objfrm.WindowState = FormWindowState.Minimized
        objfrm.ShowDialog()
        objfrm.Dispose()
    End Sub

    ''' <summary>
    ''' Runs two queries in sequence, each with its own modRep value set before Exhibe_Ctas.
    ''' </summary>
    Private Sub Rep_17()
        modRep = 22
        strCdx = "SELECT * FROM vwMca  ORDER BY aCve"

        Exhibe_Ctas()
        ' The vwMca result is handed over as modDataViewCan before strCdx is replaced for the
        ' second query.
        modDataViewCan = davCdx

        modRep = 10
        ' Void lines ('V') with aMod '0', leaving out PLUs that start with '889'.
        strCdx = "SELECT * FROM vwCdx WHERE aVod = " & PreparaStr("V") & _
        " AND aMod = " & PreparaStr("0") & _
        " AND NOT SUBSTRING(aPlu, 1, 3) = " & PreparaStr("889") & _
        " ORDER BY aCve"
        Exhibe_Ctas()
        modDataView = davCdx
        Dim objfrm As New frmSvr_ImpReportes
        objfrm.WindowState = FormWindowState.Minimized
        objfrm.ShowDialog()
        objfrm.Dispose()
    End Sub

    Private Sub Rep_18()
        modRep = 19
        strCdx = "SELECT * FROM vwTfc"
        Exhibe_Ctas()
        modDataView = davCdx
        Dim objfrm As New frmSvr_ImpReportes
        objfrm.WindowState = FormWindowState.Minimized
        objfrm.ShowDialog()
        objfrm.Dispose()
     End Sub

    ''' <summary>
    ''' Totals PdvPag_Pro per PdvPag_Abr, with employee names. aPor starts at 0.00, before
    ''' Cargar_GridPro runs.
    ''' </summary>
    Private Sub Rep_19()
        modRep = 13
        strCdx = "SELECT PdvPag.PdvPag_Abr AS aCve, PdvEmp.PdvEmp_NomL AS aDes, SUM(PdvPag.PdvPag_Pro) AS aSub, 0.00 AS aPor" & _
        " FROM   PdvPag INNER JOIN PdvEmp ON PdvPag.PdvPag_Abr = PdvEmp.PdvEmp_Cve" & _
        " GROUP BY PdvEmp.PdvEmp_NomL, PdvPag.PdvPag_Abr "
        Exhibe_Ctas()
        Cargar_GridPro()
        modDataView = davCdx
        Dim objfrm As New frmSvr_ImpReportes
        objfrm.WindowState = FormWindowState.Minimized
        objfrm.ShowDialog()
        objfrm.Dispose()
    End Sub

    Private Sub Rep_21()
        modRep = 27
        ' Mid is 1-based. If mVecPdv is shorter than the position, Mid returns an empty string, so
        ' the flag reads as off. Flag 31 adds aBon = SUM(aCan * aPre9), and flag 23 adds the
        ' aStaCort = '0' filter.
        If Microsoft.VisualBasic.Mid(mVecPdv, 31, 1) = "1" Then
            If Microsoft.VisualBasic.Mid(mVecPdv, 23, 1) = "1" Then
                strCdx = "SELECT aAbr, aNomEmpL, aNomEmpC, SUM(aCan) AS aCan, SUM(aSub) AS aSub, 0.00 AS aCms, SUM(aCan * aPre9) AS aBon, aStaCms," & _
                " SUM(aPre9) AS aPre9, aStaCort, aVod, aFwd FROM vwCdx GROUP BY aAbr, aNomEmpL, aNomEmpC, aStaCms, aStaCort, aVod, aFwd" & _
                " HAVING aStaCms = " & PreparaStr("1") & _
                " AND aStaCort = " & PreparaStr("0") & _
                " AND NOT aVod = " & PreparaStr("V") & _
                " AND (NOT aFwd = " & PreparaStr("f") & ")"
            Else
                strCdx = "SELECT aAbr, aNomEmpL, aNomEmpC, SUM(aCan) AS aCan, SUM(aSub) AS aSub, 0.00 AS aCms, SUM(aCan * aPre9) AS aBon, aStaCms," & _
                " SUM(aPre9) AS aPre9, aVod, aFwd FROM vwCdx GROUP BY aAbr, aNomEmpL, aNomEmpC, aStaCms, aVod, aFwd" & _
                " HAVING aStaCms = " & PreparaStr("1") & _
                " AND NOT aVod = " & PreparaStr("V") & _
                " AND (NOT aFwd = " & PreparaStr("f") & ")"
            End If
        Else
            If Microsoft.VisualBasic.Mid(mVecPdv, 23, 1) = "1" Then
                strCdx = "SELECT aAbr, aNomEmpC, aNomEmpL, SUM(aCan) AS aCan, SUM(aSub) AS aSub, aStaCms, aStaCort," & _
                " 0.00 AS aBon, 0.00 AS aCms, aVod, aFwd FROM vwCdx GROUP BY aAbr, aNomEmpC, aNomEmpL, aStaCms, aStaCort, aVod, aFwd" & _
                " HAVING aStaCms = " & PreparaStr("1") & _
                " AND aStaCort = " & PreparaStr("0") & _
                " AND NOT aVod = " & PreparaStr("V") & _
                " AND (NOT aFwd = " & PreparaStr("f") & ")"
            Else
                strCdx = "SELECT aAbr, aNomEmpC, aNomEmpL, SUM(aCan) AS aCan, SUM(aSub) AS aSub, aStaCms," & _
                " 0.00 AS aBon, 0.00 AS aCms, aVod, aFwd FROM vwCdx GROUP BY aAbr, aNomEmpC, aNomEmpL, aStaCms, aVod, aFwd" & _
                " HAVING aStaCms = " & PreparaStr("1") & _
                " AND NOT aVod = " & PreparaStr("V") & _
                " AND (NOT aFwd = " & PreparaStr("f") & ")"
            End If
        End If
        Exhibe_Ctas()
        ' Fills the aCms column of every davCdx row, which the queries above set to 0.00.
        Cargar_ComisionR()
        modDataView = davCdx
        Dim objfrm As New frmSvr_ImpReportes
        objfrm.WindowState = FormWindowState.Minimized
        objfrm.ShowDialog()
        objfrm.Dispose()
    End Sub

    ''' <summary>
    ''' For each employee row, loads that employee's detail lines with the same filters used in
    ''' Rep_21. It sums the lines that fall inside the configured hours and writes the result into
    ''' aCms.
    ''' </summary>
    Private Sub Cargar_ComisionR()
        For intI = 0 To davCdx.Count - 1
            Try
                strAbr = davCdx.Item(intI).Item("aAbr")
            Catch ex As Exception
                strAbr = ""
            End Try
            If Microsoft.VisualBasic.Mid(mVecPdv, 23, 1) = "1" Then
                strCdx2 = "SELECT aAbr, aNomEmpL, aNomEmpC, aCta, aHor, aCan, aNomPluL, aNomPluC, aSub," & _
                " 0.00 AS aCms, aCan * aPre9 AS aBon, aStaCms, aStaCort, aPre9, aVod, aFwdCdx, aHor" & _
                " FROM vwCdx WHERE aAbr = " & PreparaStr(strAbr) & " AND aStaCms = " & PreparaStr("1") & _
                " AND NOT aVod = " & PreparaStr("V") & _
                " AND aStaCort = " & PreparaStr("0") & _
                " AND NOT aFwdCdx = " & PreparaStr("f")
            Else
                strCdx2 = "SELECT aAbr, aNomEmpL, aNomEmpC, aCta, aHor, aCan, aNomPluL, aNomPluC, aSub," & _
                " 0.00 AS aCms, aCan * aPre9 AS aBon, aStaCms, aStaCort, aPre9, aVod, aFwdCdx, aHor" & _
                " FROM vwCdx WHERE aAbr = " & PreparaStr(strAbr) & " AND aStaCms = " & PreparaStr("1") & _
                " AND NOT aVod = " & PreparaStr("V") & _
                " AND NOT aFwdCdx = " & PreparaStr("f")
            End If
            Exhibe_Ctas2()
            ' The accumulator is reset for each employee, so sums never carry over between rows.
            decImp = 0
            For intJ = 0 To davCdx2.Count - 1
                Try
                    strHor = davCdx2.Item(intJ).Item("aHor")
                Catch ex As Exception
                    strHor = ""
                End Try
                ' Works through the shared fields strHor and bolStaHor rather than parameters, so
                ' strHor must be set before the call.
                Asignar_ComisionHorario()
                If bolStaHor = True Then
                    If Microsoft.VisualBasic.Mid(mVecPdv, 31, 1) = "1" Then
                        Try
                            ' With flag 31 on, the commission is the summed bonus amount as it
                            ' stands. A line whose value cannot be added is skipped.
                            decImp = decImp + davCdx2.Item(intJ).Item("aBon")
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            decImp = decImp + davCdx2.Item(intJ).Item("aSub")
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next
            If Not Microsoft.VisualBasic.Mid(mVecPdv, 31, 1) = "1" Then
                ' Otherwise the in-window subtotal is turned into a percentage. For example, 1100
                ' with mdecCmsGrl 5 gives 55.
                decImp = (decImp * mdecCmsGrl) / 100
            End If
            davCdx.Item(intI).Item("aCms") = decImp
        Next
    End Sub

    ''' <summary>
    ''' The times are compared as strings, so the ordering matches clock times only when all values
    ''' share one zero-padded format.
    ''' </summary>
    Private Sub Asignar_ComisionHorario()
        bolStaHor = False
        ' A window that crosses midnight has an end earlier than its start. With 22:00 to 06:00,
        ' '23:30' and '03:00' fall inside and '12:00' falls outside. An empty strHor sorts before
        ' both bounds, so it also counts as inside.
        If mHor2 < mHor1 Then 'Nocturno
            'menores y mayores de 12 AM
            If (strHor >= mHor1 And strHor >= mHor2) Or (strHor <= mHor1 And strHor <= mHor2) Then
                bolStaHor = True
            End If
        Else
            ' A same-day window includes both bounds. With 08:00 to 16:00, '16:00' counts. When
            ' the two bounds are equal, only that exact time counts.
            If strHor >= mHor1 And strHor <= mHor2 Then
                bolStaHor = True
            End If
        End If
    End Sub

    Private Sub Rep_23()
        modRep = 29
        ' Flag 23 selects the vwBonR rows with aStaCort '0'. When it is off, the report uses
        ' per-seller totals of quantity, subtotal and bonus from vwBonPlu.
        If Microsoft.VisualBasic.Mid(mVecPdv, 23, 1) = "1" Then
            strCdx = "SELECT * FROM vwBonR WHERE aStaCort = " & PreparaStr("0")
        Else
            strCdx = "SELECT aNumVen, NomVenL, SUM(aCan) AS aCan, SUM(aSub) AS aSub, SUM(aBon) AS aBon" & _
            " FROM vwBonPlu GROUP BY aNumVen, NomVenL"
        End If
        Exhibe_Ctas()
        modDataView = davCdx
        Dim objfrm As New frmSvr_ImpReportes
        objfrm.WindowState = FormWindowState.Minimized
        objfrm.ShowDialog()
        objfrm.Dispose()
    End Sub

End Class
