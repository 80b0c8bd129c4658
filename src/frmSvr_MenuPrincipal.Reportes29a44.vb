' Builds and shows one report per routine. Each routine puts a report number in modRep, and Rep_32
' and Rep_44 also set mtipRep. It puts a SQL string in strCdx and calls Exhibe_Ctas, then reads or
' changes the resulting rows through davCdx (Rep_29 reads them through dasCdx). Some routines also
' run scalar queries on cnnBDSum to fill form-level totals. Rep_33 and Rep_36 also tally rows from
' a second query in strCdx2 and davCdx2. All of this shared state, including the loop counters
' intI and intJ, is set before modDataView is assigned and the report form is opened.
Imports System
Imports System.Data
Imports System.Windows.Forms
Imports System.Data.SqlClient

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

#Region "Rep_29"
    ''' <summary>
    ''' Report 17 lists accounts whose aNumImp exceeds 1. It refills aVtaTot for accounts with a
    ''' blank aFolTxt, then computes a collected total and an open total from vwCdx.
    ''' </summary>
    Private Sub Rep_29()

        modRep = 17

        strCdx = "SELECT * FROM vwCta WHERE aNumImp > " & PreparaStr("1") & "ORDER BY aFolTxt, aCta"
        Exhibe_Ctas()

        Try
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()

            ' The loop counts rows in davCdx but reads each row from dasCdx table tabCdx at the
            ' same index, so it relies on the view and the table having the same rows in the same
            ' order.
            For intI = 0 To davCdx.Count - 1

                ' When this lookup fails, the error is swallowed and dr1 keeps the row from the
                ' previous pass.
                Try
                    dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                Catch ex As Exception

                End Try

                Try
                    mPtr = dr1.Item("aCon")
                Catch ex As Exception
                    ' An account number that is missing or can't be converted becomes -1, and that
                    ' value is still used in the sum query below.
                    mPtr = -1
                End Try

                Try
                    strFol = dr1.Item("aFolTxt").Trim
                Catch ex As Exception
                    strFol = ""
                End Try

                ' Only rows with a blank or null aFolTxt get their total recomputed. Every other
                ' row keeps the aVtaTot that came from vwCta.
                If strFol = "" Then
                    'Calcular Total
                    strSum = "SELECT SUM(aSub) FROM vwCdx " _
                        & "WHERE aPtr = " & PreparaStr(mPtr)
                    cmdSum = New SqlCommand(strSum, cnnBDSum)
                    Try
                        ' When SUM matches no lines it returns NULL, which ExecuteScalar hands
                        ' back as DBNull. The failed conversion drops to the catch, so the account
                        ' total becomes 0.
                        decTot = cmdSum.ExecuteScalar()
                    Catch ex As Exception
                        decTot = 0
                    End Try

                    ' The new total is written into the table row itself, so it appears through
                    ' davCdx once that view is handed to the report.
                    dr1.Item("aVtaTot") = decTot
                End If

            Next

            'Total Cobrado
            strSum = "SELECT SUM(aSub) FROM vwCdx " _
                    & "WHERE aStaAbi = " & PreparaStr("1") & " AND NOT aVod = " _
                    & PreparaStr("V")

            ' The collected total takes lines with aStaAbi '1', and the open total below takes
            ' lines with '0'. Both leave out lines whose aVod is 'V'.
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mdecTotCob = cmdSum.ExecuteScalar()
            Catch ex As Exception
                mdecTotCob = 0
            End Try

            'Total Abierto
            strSum = "SELECT SUM(aSub) FROM vwCdx " _
                    & "WHERE aStaAbi = " & PreparaStr("0") & " AND NOT aVod = " _
                    & PreparaStr("V")

            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mdecTotAbi = cmdSum.ExecuteScalar()
            Catch ex As Exception
                mdecTotAbi = 0
            End Try
        Catch ex As Exception
            ' This outer handler catches a failure to open the connection or one outside the inner
            ' handlers. It logs the message and zeroes both totals.
            strMsgLog = "Rep_29 - " & ex.Message
            Grabar_ErrLog()
            mdecTotCob = 0
            mdecTotAbi = 0
        Finally
            ' Runs whether or not a query failed; a failure is logged and leaves both totals at
            ' zero, and the report still opens.
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try

        modDataView = davCdx

        ' ShowDialog blocks until the report form closes, so Dispose runs only after the user is
        ' done with it. Every routine below ends the same way.
        Dim frmRep As New frmSvr_ImpReportes
        frmRep.WindowState = FormWindowState.Minimized
        Call frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
#End Region

#Region "Rep_30"
    ''' <summary>
    ''' Report 18 groups sale lines by the first character of their PLU, keeping only items whose
    ''' PLU vector has '0' at position 47. It then fills form-level totals, percentages and averages
    ''' for the report.
    ''' </summary>
    Private Sub Rep_30()                     'Reporte de Vtas y Abo Tot

        modRep = 18

        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1) AS aCve, '-' AS aDes, " _
            & "SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, " _
            & "0.00 AS aPor, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) " _
            & "FROM   PdvCdx INNER JOIN " _
            & "PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve " _
            & "WHERE  (NOT (SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2) >= '88'))  " _
            & "AND (NOT (PdvCdx.PdvCdx_Vod = 'V')) " _
            & "AND (NOT (PdvCdx.PdvCdx_Fwd = 'f')) " _
            & "GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1), " _
            & "SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) " _
            & "HAVING (SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) = '0') " _
            & "ORDER BY aCve"

        Exhibe_Ctas()

        Cargar_Grid()

        Try           'Calcular Total
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()

            decTot = 0

            ' decTot is the sum of aSub over the grouped rows, and a row with a missing aSub adds
            ' 0. Every average and percentage below uses this sum.
            For intI = 0 To davCdx.Count - 1

                Try
                    dr1 = dasCdx.Tables("tabCdx").Rows(intI)

                    Try
                        decTotVta = dr1.Item("aSub")
                    Catch ex As Exception
                        decTotVta = 0
                    End Try

                    decTot += decTotVta
                Catch ex As Exception
                End Try

            Next

            ' There is no WHERE clause, so a94 is summed over every row of vwCta.
            strSum = "SELECT SUM(a94) FROM vwCta "

            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mdec94 = cmdSum.ExecuteScalar()
            Catch ex As Exception
                mdec94 = 0
            End Try

            ' The absolute value keeps the percentage positive whatever sign a94 is stored with,
            ' and the negation afterwards makes it show as a deduction. For example, a sum of -50
            ' against decTot 1000 gives mPorCor 5, and mdec94 ends as -50.
            mdec94 = Math.Abs(mdec94)

            If decTot = 0 Then
                mPorCor = 0
            Else
                mPorCor = mdec94 / decTot * 100
            End If
            mdec94 = -mdec94

            'Calcular Ctas, Per y Prom
            strSum = "SELECT COUNT(aCta) AS aCan FROM vwCta " _
                    & "WHERE aStaEsEfe = " & PreparaStr("0") & " AND NOT aFwd = " _
                    & PreparaStr("f")

            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mCtas = cmdSum.ExecuteScalar()
            Catch ex As Exception
                mCtas = 0
            End Try

            strSum = "SELECT COUNT(aCta) AS aCan FROM vwCta " _
                        & "WHERE aFolTxt = " & PreparaStr("Cancel")

            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                intCtaCanc = cmdSum.ExecuteScalar()
            Catch ex As Exception
                intCtaCanc = 0
            End Try

            ' Accounts whose aFolTxt is 'Cancel' are subtracted. Their count has none of the
            ' aStaEsEfe or aFwd filters of the first count. For example, 40 accounts minus 3
            ' cancelled gives 37.
            mCtas = mCtas - intCtaCanc

            ' The aPer, aHom and aMuj figures below follow the same pattern as the count: a
            ' filtered sum minus the sum over 'Cancel' rows.
            strSum = "SELECT SUM(aPer) AS aCan FROM vwCta " _
                    & "WHERE aStaEsEfe = " & PreparaStr("0") & " AND NOT aFwd = " _
                    & PreparaStr("f")

            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mPers = cmdSum.ExecuteScalar()
            Catch ex As Exception
                mPers = 0
            End Try

            strSum = "SELECT SUM(aPer) AS aCan FROM vwCta " _
                        & "WHERE aFolTxt = " & PreparaStr("Cancel")

            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                intPerCanc = cmdSum.ExecuteScalar()
            Catch ex As Exception
                intPerCanc = 0
            End Try

            mPers = mPers - intPerCanc

            strSum = "SELECT SUM(aHom) AS aCan FROM vwCta " _
                    & "WHERE aStaEsEfe = " & PreparaStr("0") & " AND NOT aFwd = " _
                    & PreparaStr("f")

            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mHom = cmdSum.ExecuteScalar()
            Catch ex As Exception
                mHom = 0
            End Try

            strSum = "SELECT SUM(aHom) AS aCan FROM vwCta " _
                        & "WHERE aFolTxt = " & PreparaStr("Cancel")

            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                intHomCanc = cmdSum.ExecuteScalar()
            Catch ex As Exception
                intHomCanc = 0
            End Try

            mHom = mHom - intHomCanc

            strSum = "SELECT SUM(aMuj) AS aCan FROM vwCta " _
                    & "WHERE aStaEsEfe = " & PreparaStr("0") & " AND NOT aFwd = " _
                    & PreparaStr("f")

            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mMuj = cmdSum.ExecuteScalar()
            Catch ex As Exception
                mMuj = 0
            End Try

            strSum = "SELECT SUM(aMuj) AS aCan FROM vwCta " _
                        & "WHERE aFolTxt = " & PreparaStr("Cancel")

            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                intMujCanc = cmdSum.ExecuteScalar()
            Catch ex As Exception
                intMujCanc = 0
            End Try

            mMuj = mMuj - intMujCanc

            ' With 50 persons, 20 in aHom and 30 in aMuj, the shares are 40 and 60. They sum to
            ' 100 only if aHom plus aMuj equals aPer.
            If mPers = 0 Then
                mPorHom = 0
                mPorMuj = 0
            Else
                mPorHom = mHom / mPers * 100
                mPorMuj = mMuj / mPers * 100
            End If

            If mCtas = 0 Then
                mPromCta = 0
            Else
                ' For example, decTot 1000 over 37 accounts gives an average of about 27.03. Both
                ' averages use the grid total, not a total from vwCta.
                mPromCta = decTot / mCtas
            End If

            If mPers = 0 Then
                mPromPer = 0
            Else
                mPromPer = decTot / mPers
            End If

            'Total Abierto
            strSum = "SELECT SUM(aSub) FROM vwCdx " _
                    & "WHERE aStaAbi = " & PreparaStr("0") & " AND NOT aVod = " _
                    & PreparaStr("V")

            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                mdecTotAbi = cmdSum.ExecuteScalar()
            Catch ex As Exception
                mdecTotAbi = 0
            End Try
        Catch ex As Exception
            ' Any failure outside the inner handlers logs the message and zeroes every figure this
            ' report sets, so no partial results are shown.
            strMsgLog = "Rep_30 - " & ex.Message
            Grabar_ErrLog()
            mdec94 = 0
            mCtas = 0
            mPers = 0
            mHom = 0
            mMuj = 0
            mPromCta = 0
            mPromPer = 0
            mPorCor = 0
            mPorHom = 0
            mPorMuj = 0
            mdecTotAbi = 0
        Finally
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try

        modDataView = davCdx

        Dim frmRep As New frmSvr_ImpReportes
        frmRep.WindowState = FormWindowState.Minimized
        Call frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
#End Region

#Region "Rep_31"
    ''' <summary>
    ''' Report 20 joins PdvTfp to PdvPlu. aCve repeats the PLU column and aDes repeats the long
    ''' name, and Reasignar_NombreLargo2 runs on the rows before they go to the report. No totals
    ''' are computed here.
    ''' </summary>
    Private Sub Rep_31()

        modRep = 20

        strCdx = "SELECT PdvTfp.PdvTfp_Hrt AS aHrt, " _
            & "PdvTfp.PdvTfp_Gte AS aGte, PdvTfp.PdvTfp_Plu AS aPlu, " _
            & "PdvPlu.PdvPlu_NomL AS aNomL, PdvPlu.PdvPlu_NomC AS aNomC, " _
            & "PdvTfp.PdvTfp_Ct1 AS aCt1, PdvTfp.PdvTfp_Me1 AS aMe1, " _
            & "PdvTfp.PdvTfp_Ct2 AS aCt2, PdvTfp.PdvTfp_Me2 AS aMe2, " _
            & "PdvTfp.PdvTfp_Pos AS aPos, PdvTfp.PdvTfp_Loc AS aLoc, " _
            & "PdvTfp.PdvTfp_Tip AS aTip, PdvTfp.PdvTfp_Can AS aCan, " _
            & "PdvTfp.PdvTfp_Ext AS aExt, PdvPlu.PdvPlu_Vec AS aVec, " _
            & "PdvTfp.PdvTfp_Plu AS aCve, PdvPlu.PdvPlu_NomL AS aDes " _
            & "FROM    PdvTfp INNER JOIN PdvPlu ON " _
            & "PdvTfp.PdvTfp_Plu = PdvPlu.PdvPlu_Cve"

        Exhibe_Ctas()

        Reasignar_NombreLargo2()

        modDataView = davCdx

        Dim frmRep As New frmSvr_ImpReportes
        frmRep.WindowState = FormWindowState.Minimized
        Call frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
#End Region

#Region "Rep_32"
    Private Sub Rep_32()

        ' Report 11 is shared with Rep_44, and mtipRep (12 here, 14 there) tells the two apart.
        modRep = 11
        mtipRep = 12

        ' Lines are grouped by SKU together with their aVod and aFwd flags. In SQL, NOT (NULL =
        ' 'V') is not true, so lines whose flag is NULL are also left out.
        strCdx = "SELECT TOP (100) PERCENT PdvCdx_Sku AS aCve, '-' AS aDes, " _
            & "PdvCdx_NomC AS aNomC, SUM(PdvCdx_Can) AS aCan, " _
            & "SUM(PdvCdx_Sub) AS aSub, 0.00 AS aPor, PdvCdx_Vod AS aVod, " _
            & "PdvCdx_Fwd AS aFwd " _
            & "FROM PdvCdx " _
            & "GROUP BY PdvCdx_NomC, PdvCdx_Sku, PdvCdx_Vod, PdvCdx_Fwd " _
            & "HAVING (NOT (PdvCdx_Sku IS NULL)) AND (NOT (PdvCdx_Vod = " _
            & PreparaStr("V") & ")) AND (NOT (PdvCdx_Fwd = " _
            & PreparaStr("f") & ")) ORDER BY aSub DESC"

        Exhibe_Ctas()

        Cargar_GridSku()

        ' The view's filter drops rows with no quantity. Its sort by aDes replaces the aSub
        ' ordering from the query.
        davCdx.RowFilter = "aCan > 0"
        davCdx.Sort = "aDes"

        modDataView = davCdx

        Dim frmRep As New frmSvr_ImpReportes
        frmRep.WindowState = FormWindowState.Minimized
        Call frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
#End Region

#Region "Rep_33"
    ''' <summary>
    ''' Report 48 totals the checks of each cashier. The first query gives one zeroed row per
    ''' cashier in vwCta. Checks from PdvCta with PdvCta_97 = 0 that are not 'Cancel' are then added
    ''' into their cashier's row, and Calcular_FoliosCancelados runs before all of it.
    ''' </summary>
    Private Sub Rep_33()

        Calcular_FoliosCancelados()

        modRep = 48

        strCdx = "SELECT TOP (100) PERCENT vwCta.aCaj, PdvEmp.PdvEmp_NomL AS aDes, " _
            & "0 AS aCan, 0.00 AS aSub, 0.00 AS aPor " _
            & "FROM  vwCta LEFT OUTER JOIN " _
            & "PdvEmp ON vwCta.aCaj = PdvEmp.PdvEmp_Cve " _
            & "GROUP BY vwCta.aCaj, PdvEmp.PdvEmp_NomL " _
            & "ORDER BY vwCta.aCaj DESC"

        Exhibe_Ctas()

        strCdx2 = "SELECT PdvCta_Cta AS aCta, PdvCta_Per AS aPer, PdvCta_Sub AS aImp, " _
            & "PdvCta_97 AS a97, PdvCta_FolTxt AS aFolTxt, PdvCta_Caj as aCaj " _
            & "FROM   PdvCta " _
            & "WHERE (PdvCta_97 = 0) AND (NOT (PdvCta_FolTxt = 'Cancel')) " _
            & "ORDER BY PdvCta_Cta"

        Exhibe_Ctas2()

        decTot = 0

        ' Each check is added to the first cashier row with a matching aCaj. A check whose cashier
        ' has no row adds to neither that row nor decTot, so the percentages cover matched checks
        ' only.
        For intI = 0 To davCdx2.Count - 1

            Try
                strCaj = davCdx2.Item(intI).Item("aCaj")
            Catch ex As Exception
                strCaj = ""
            End Try

            Try
                decImp = davCdx2.Item(intI).Item("aImp")
            Catch ex As Exception
                decImp = 0
            End Try

            For intJ = 0 To davCdx.Count - 1
                If davCdx.Item(intJ).Item("aCaj") = strCaj Then
                    davCdx.Item(intJ).Item("aCan") += 1
                    davCdx.Item(intJ).Item("aSub") += decImp
                    decTot += decImp
                    Exit For
                End If
            Next

        Next

        For intI = 0 To davCdx.Count - 1
            Try
                ' Each cashier's share is its amount over the matched total. For example, 250 of
                ' 1000 gives 25. If the division fails, for instance because decTot is 0, the
                ' share becomes 0.
                davCdx.Item(intI).Item("aPor") = (davCdx.Item(intI).Item("aSub") / decTot) * 100
            Catch ex As Exception
                davCdx.Item(intI).Item("aPor") = 0
            End Try
        Next

        ' Cashiers with no checks are hidden only after every share has been computed.
        davCdx.RowFilter = "aSub > 0"

        modDataView = davCdx

        Dim frmRep As New frmSvr_ImpReportes
        frmRep.WindowState = FormWindowState.Minimized
        Call frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
#End Region

#Region "Rep_34"
    Private Sub Rep_34()

        ' Report 21 lists employees from vwEmp, leaving out those whose aAut is '7'.
        modRep = 21

        strCdx = "SELECT * FROM vwEmp " _
            & " WHERE (NOT (aAut = " & PreparaStr("7") & ")) ORDER BY aCve"

        Exhibe_Ctas()

        modDataView = davCdx

        Dim frmRep As New frmSvr_ImpReportes
        frmRep.WindowState = FormWindowState.Minimized
        Call frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
#End Region

#Region "Rep_35"
    Private Sub Rep_35()

        ' Report 22 lists every row of vwMca in aCve order, with no further processing.
        modRep = 22

        strCdx = "SELECT * FROM vwMca " _
            & " ORDER BY aCve"

        Exhibe_Ctas()

        modDataView = davCdx

        Dim frmRep As New frmSvr_ImpReportes
        frmRep.WindowState = FormWindowState.Minimized
        Call frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
#End Region

#Region "Rep_36"
    ''' <summary>
    ''' Report 23 counts how often each account number appears among checks with PdvCta_97 = 0 that
    ''' are not 'Cancel', adding up their persons and amounts. It then sorts the numbers by how
    ''' often they appear.
    ''' </summary>
    Private Sub Rep_36()

        modRep = 23

        strCdx = "SELECT PdvCta_Cta AS aCta, 0 AS aCan, 0 AS aPer, 0.00 AS aImp, " _
                & "0.00 AS aPor " _
                & "FROM   PdvCta " _
                & "GROUP BY PdvCta_Cta ORDER BY PdvCta_Cta"

        Exhibe_Ctas()

        strCdx2 = "SELECT PdvCta_Cta AS aCta, PdvCta_Per AS aPer, PdvCta_Sub AS aImp, " _
            & "PdvCta_97 AS a97, PdvCta_FolTxt AS aFolTxt " _
            & "FROM   PdvCta WHERE (PdvCta_97 = 0) AND (NOT (PdvCta_FolTxt = 'Cancel')) " _
            & "ORDER BY PdvCta_Cta"

        Exhibe_Ctas2()

        For intI = 0 To davCdx2.Count - 1

            Try
                strCta = davCdx2.Item(intI).Item("aCta")
            Catch ex As Exception
                strCta = ""
            End Try

            Try
                intPer = davCdx2.Item(intI).Item("aPer")
            Catch ex As Exception
                ' A missing person count counts as one person, while a missing amount counts as 0.
                intPer = 1
            End Try

            Try
                decImp = davCdx2.Item(intI).Item("aImp")
            Catch ex As Exception
                decImp = 0
            End Try

            For intJ = 0 To davCdx.Count - 1
                ' Each check updates only the first row with its account number. The first query
                ' groups by that number, so there is one row per number.
                If davCdx.Item(intJ).Item("aCta") = strCta Then
                    davCdx.Item(intJ).Item("aCan") += 1
                    davCdx.Item(intJ).Item("aPer") += intPer
                    davCdx.Item(intJ).Item("aImp") += decImp
                    Exit For
                End If
            Next

        Next

        For intI = 0 To davCdx.Count - 1
            Try
                ' The share divides by the number of checks counted above. Example: a number seen
                ' 3 times among 20 checks gives 15.
                davCdx.Item(intI).Item("aPor") = (davCdx.Item(intI).Item("aCan") / davCdx2.Count) * 100
            Catch ex As Exception
                davCdx.Item(intI).Item("aPor") = 0
            End Try
        Next

        davCdx.Sort = "aCan DESC"

        modDataView = davCdx

        Dim frmRep As New frmSvr_ImpReportes
        frmRep.WindowState = FormWindowState.Minimized
        Call frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
#End Region

#Region "Rep_37"
    Private Sub Rep_37()

        ' Report 24 passes the rows of vwNotSep to the report unchanged.
        modRep = 24

        strCdx = "SELECT * FROM vwNotSep"

        Exhibe_Ctas()

        modDataView = davCdx

        Dim frmRep As New frmSvr_ImpReportes
        frmRep.WindowState = FormWindowState.Minimized
        Call frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
#End Region

#Region "Rep_38"
    Private Sub Rep_38()

        ' Report 25 passes the rows of vwPsn to the report unchanged.
        modRep = 25

        strCdx = "SELECT * FROM vwPsn "

        Exhibe_Ctas()

        modDataView = davCdx

        Dim frmRep As New frmSvr_ImpReportes
        frmRep.WindowState = FormWindowState.Minimized
        Call frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
#End Region

#Region "Rep_42"
    Private Sub Rep_42()

        ' Report 42 takes vwCdx lines whose aNomPluC starts with an underscore and whose aStaAbi
        ' is '1'.
        modRep = 42

        strCdx = "SELECT * FROM vwCdx " _
            & "WHERE substring(aNomPluC,1,1) = " & PreparaStr("_") _
            & " AND aStaAbi = " & PreparaStr("1")

        Exhibe_Ctas()

        modDataView = davCdx

        Dim frmRep As New frmSvr_ImpReportes
        frmRep.WindowState = FormWindowState.Minimized
        Call frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
#End Region

#Region "Rep_44"
    ''' <summary>
    ''' Report 11 with mtipRep 14 takes vwPro rows that have '0' at position 84 of aVecEmp. It
    ''' passes them through Cargar_GridPromotor, then lists them from largest aSub down and hides
    ''' rows with an aSub of 0 or less.
    ''' </summary>
    Private Sub Rep_44()

        modRep = 11
        mtipRep = 14

        strCdx = "SELECT * FROM vwPro " _
            & " WHERE SUBSTRING(aVecEmp, 84, 1) = " & PreparaStr("0")

        Exhibe_Ctas()

        Cargar_GridPromotor()

        davCdx.Sort = "aSub DESC"
        davCdx.RowFilter = "aSub > 0"

        modDataView = davCdx

        Dim frmRep As New frmSvr_ImpReportes
        frmRep.WindowState = FormWindowState.Minimized
        Call frmRep.ShowDialog()
        frmRep.Dispose()

    End Sub
#End Region

End Class
