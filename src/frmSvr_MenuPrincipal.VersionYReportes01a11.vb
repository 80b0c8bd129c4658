' Runs version checks, license-usage bookkeeping and batch report generation for the main menu
' form, passing everything through shared form fields instead of parameters. Leer_TablaVersion
' loads a flag string from PdvVersion into strVector, and Validar_Version compares its count of
' '1' characters with intVersionSft; both report through bolError. The Actualiza methods run
' whatever statement the caller left in strVersion. Leer_StatusActivo and Verificar_Uso query
' through cnnBDAut, which they never open or close, so it must already be open. Generar_Reportes
' walks report numbers up to intMaxRep, and each Rep_ method sets strCdx and the report fields,
' fills davCdx, hands it over as modDataView and shows the report form modally.
Imports System.Drawing.Printing
Imports System.Data.SqlClient

Imports CrystalDecisions
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs whatever SQL is in strVersion, so the caller must set it first. An exception is
    ''' swallowed and sets bolError.
    ''' </summary>
    Private Sub Actualiza_BDPdv()

        Try

            ' Every method here that uses cnnBDPdv closes and disposes it in Finally, so each one
            ' sets the connection string again before opening it.
            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()

            cmdVersion = New SqlCommand(strVersion, cnnBDPdv)
            dapVersion.InsertCommand = New SqlCommand(strVersion, cnnBDPdv)
            cmdVersion.ExecuteNonQuery()
            ' bolError becomes False only after the statement has executed without throwing;
            ' callers check it afterwards.
            bolError = False

        Catch ex As Exception
            bolError = True
        Finally
            dapVersion.Dispose()
            cmdVersion.Dispose()

            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try

    End Sub

    Private Sub Validar_Version()

        ' Counts the '1' characters in the first 250 positions of strVector. Mid past the end of a
        ' shorter string returns an empty string, so a short vector simply counts fewer. Example:
        ' a vector starting "1101" and then all zeros counts 3, and bolError ends False only if
        ' intVersionSft is also 3.
        intVerSvr = 0
        For intI = 1 To 250
            If Mid(strVector, intI, 1) = "1" Then
                intVerSvr = intVerSvr + 1
            End If
        Next

        ' Only exact equality passes; a count higher or lower than intVersionSft both set
        ' bolError.
        If intVerSvr <> intVersionSft Then
            bolError = True
        Else
            bolError = False
        End If

    End Sub
    Private Sub Leer_TablaVersion()

        ' The vector is reset to 250 '0' characters first, so an empty table or a failed read
        ' leaves a vector that Validar_Version counts as zero.
        strVector = StrDup(250, "0")

        Try
            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()
            strVersion = "SELECT * FROM PdvVersion"
            cmdVersion = New SqlCommand(strVersion, cnnBDPdv)
            darVersion = cmdVersion.ExecuteReader()
            If darVersion.HasRows Then
                ' Only the first column of the first row is read; any further rows are ignored.
                If darVersion.Read Then
                    bolError = False
                    ' Trim removes padding, so the stored vector may be shorter than 250
                    ' characters. A NULL or non-string first column throws here and lands in the
                    ' Catch with bolError True.
                    strVector = darVersion.GetString(0).Trim
                End If
            Else
                ' An empty PdvVersion table is treated as an error, not as version zero.
                bolError = True
            End If
        Catch ex As Exception
            Beep()
            bolError = True
        Finally
            cmdVersion.Dispose()
            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Same as Actualiza_BDPdv, except that a failure also beeps.
    ''' </summary>
    Private Sub Actualiza_BDOpe()

        Try

            ' Despite the method's name, it runs against the same cnnBDPdv connection and
            ' modstrcnnBDPdv string as Actualiza_BDPdv.
            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()

            cmdVersion = New SqlCommand(strVersion, cnnBDPdv)
            dapVersion.InsertCommand = New SqlCommand(strVersion, cnnBDPdv)

            cmdVersion.ExecuteNonQuery()
            bolError = False

        Catch ex As Exception
            Beep()
            bolError = True
        Finally
            dapVersion.Dispose()
            cmdVersion.Dispose()

            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try

    End Sub
    Private Sub Leer_StatusActivo()

        ' bolError starts True and becomes False only once a license row has been read. An empty
        ' result or any exception, which the outer Catch swallows, leaves it True.
        bolError = True
        strVecAutPdv = StrDup(50, "0")
        Try
            strVecAutPdv = StrDup(50, "0")
            ' The key looked up is strClaveLicencia followed directly by mLicPc, quoted by
            ' PreparaStr.
            strLic = "SELECT * FROM AutLicencias WHERE AutLicencias_Cve = " & PreparaStr(strClaveLicencia & mLicPc)
            cmdLic = New SqlCommand(strLic, cnnBDAut)
            dapLic.SelectCommand = New SqlCommand(strLic, cnnBDAut)
            darLic = cmdLic.ExecuteReader

            If darLic.HasRows Then
                If darLic.Read Then
                    Try
                        ' Column 1 is read as a 16-bit integer. A NULL or a value of another type
                        ' falls back to "0".
                        strStaAct = darLic.GetInt16(1).ToString
                    Catch ex1 As Exception
                        strStaAct = "0"
                    End Try
                    Try
                        ' Column 37 supplies the vector. The Mid statement then overwrites up to
                        ' two characters from position 45 with mPosAut. If the column is NULL or
                        ' shorter than 45 characters, an exception is thrown and the vector goes
                        ' back to 50 '0' characters.
                        strVecAutPdv = darLic.GetString(37)
                        Mid(strVecAutPdv, 45, 2) = mPosAut
                    Catch ex1 As Exception
                        strVecAutPdv = StrDup(50, "0")
                    End Try
                    bolError = False
                End If
            End If
        Catch ex As Exception
        Finally
            cmdLic.Dispose()
            dapLic.Dispose()
            darLic.Dispose()
            darLic.Close()
        End Try


    End Sub
    Private Sub Verificar_Uso()

        ' Records that this station uses system strSis. It looks for an AutUso row matching
        ' strLicSie, mLicPc and strSis, then inserts one if none was found or refreshes its
        ' timestamp if one was.
        bolExisteUso = False

        Try

            strLic = "SELECT * FROM AutUso WHERE AutUso_LicSie = " & PreparaStr(strLicSie) & " AND AutUso_LicPc = " & PreparaStr(mLicPc) & " AND AutUso_Sis = " + PreparaStr(strSis)
            cmdLic = New SqlCommand(strLic, cnnBDAut)
            dapLic.SelectCommand = New SqlCommand(strLic, cnnBDAut)
            darLic = cmdLic.ExecuteReader
            ' An exception during the lookup is swallowed and leaves bolExisteUso False, so the
            ' method goes on to try the insert.
            If darLic.HasRows Then
                If darLic.Read Then bolExisteUso = True
            End If

        Catch ex As Exception
        Finally
            cmdLic.Dispose()
            dapLic.Dispose()
            darLic.Dispose()
            darLic.Close()
        End Try

        Select Case bolExisteUso
            Case False
                Try

                    ' The values follow AutUso's column order: license, PC, system, then the
                    ' current time as yyyyMMdd HH:mm:ss on a 24-hour clock. Errors here are
                    ' swallowed and do not set bolError.
                    strLic = "INSERT INTO AutUso VALUES (" & PreparaStr(strLicSie) & "," & PreparaStr(mLicPc) & "," & PreparaStr(strSis) & "," & PreparaStr(Format(Now, "yyyyMMdd HH:mm:ss").ToString) & ")"
                    dapLic.InsertCommand = New SqlCommand(strLic, cnnBDAut)
                    cmdLic = New SqlCommand(strLic, cnnBDAut)
                    cmdLic.ExecuteNonQuery()

                Catch ex As Exception
                Finally
                    cmdLic.Dispose()
                    dapLic.Dispose()
                    darLic.Dispose()
                    darLic.Close()
                End Try
            Case True
                Try

                    ' Only the timestamp changes; the same three keys as the lookup select the
                    ' row.
                    strLic = "UPDATE AutUso SET AutUso_Fec = " & PreparaStr(Format(Now, "yyyyMMdd HH:mm:ss").ToString) & " WHERE AutUso_LicSie = " & PreparaStr(strLicSie) & " AND AutUso_LicPc = " & PreparaStr(mLicPc) & " AND AutUso_Sis = " + PreparaStr(strSis)
                    dapLic.UpdateCommand = New SqlCommand(strLic, cnnBDAut)
                    cmdLic = New SqlCommand(strLic, cnnBDAut)
                    cmdLic.ExecuteNonQuery()

                Catch ex As Exception
                Finally
                    cmdLic.Dispose()
                    dapLic.Dispose()
                    darLic.Dispose()
                    darLic.Close()
                End Try
        End Select

    End Sub
    Private Sub Leer_Pag()

        Try
            ' The dataset is cleared first so that refilling does not add to rows from an earlier
            ' call. strPag must hold the query before this method is called.
            dasPag.Clear()

            ' cnnBDPag is a separate connection object but uses the same modstrcnnBDPdv connection
            ' string.
            cnnBDPag.ConnectionString = modstrcnnBDPdv
            cnnBDPag.Open()

            dapPag.SelectCommand = New SqlCommand(strPag, cnnBDPag)
            dapPag.Fill(dasPag, "tabPag")
            davPag = dasPag.Tables("tabPag").DefaultView

        Catch ex As Exception
            ' Failures go to the error log through Grabar_ErrLog; bolError is not touched.
            strMsgLog = "ERROR Leer_Pag - " & ex.Message
            Grabar_ErrLog()
        Finally
            dapPag.Dispose()
            cnnBDPag.Close()
            cnnBDPag.Dispose()
        End Try


    End Sub

    Private Sub Generar_Reportes()

        ' Mid keeps the first two characters of the current directory, so the output folder is
        ' \SierraDocs\Pdv\Pdf\Reps\ on that drive. For example, a current directory on drive C
        ' gives C:\SierraDocs\Pdv\Pdf\Reps\.
        strRuta = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\Reps\"
        Try
            ' Deletes every file left from an earlier run. Kill throws when nothing matches or a
            ' file is locked, and that exception is ignored.
            Kill(strRuta & "*.*")
        Catch ex As Exception
        End Try

        ' Crear_FechaVenta runs once, before any report.
        Crear_FechaVenta()

        Cursor.Current = Cursors.WaitCursor
        ' mPdf is set to 1 only for the duration of the loop and is reset to 0 once all reports
        ' have run.
        mPdf = 1

        For intRep = 1 To intMaxRep
            ' The progress bar advances once for every number from 1 to intMaxRep, including
            ' numbers such as 8, 9 or 15 that have no Case and produce no report.
            pbar1.PerformStep()

            Select Case intRep
                Case 1
                    Rep_01()
                Case 2
                    Rep_02()
                Case 3
                    Rep_03()
                Case 4
                    Rep_04()
                Case 5
                    Rep_05()
                Case 6
                    Rep_06()
                Case 7
                    Rep_07()
                Case 10
                    Rep_10()
                Case 11
                    Rep_11()
                Case 12
                    Rep_12()
                Case 13
                    Rep_13()
                Case 14
                    Rep_14()
                Case 16
                    Rep_16()
                Case 17
                    Rep_17()
                Case 18
                    Rep_18()
                Case 19
                    Rep_19()
                Case 21
                    Rep_21()
                Case 23
                    Rep_23()
                Case 25
                    Rep_25()
                Case 26
                    Rep_26()
                Case 27
                    Rep_27()
                Case 29
                    Rep_29()
                Case 30
                    Rep_30()
                Case 31
                    Rep_31()
                Case 32
                    Rep_32()
                Case 33
                    Rep_33()
                Case 34
                    Rep_34()
                Case 35
                    Rep_35()
                Case 36
                    Rep_36()
                Case 37
                    Rep_37()
                Case 38
                    Rep_38()
                Case 42
                    Rep_42()
                Case 44
                    Rep_44()
                Case 46
                    Rep_46()
                Case 47
                    Rep_47()
                Case 48
                    Rep_48()
                Case 49
                    Rep_49()
                Case 50
                    Rep_50()
                Case 52
                    Rep_52()
                Case 53
                    Rep_53()
                Case 54
                    Rep_54()
                Case 55
                    Rep_55()
            End Select
        Next
        mPdf = 0
    End Sub

    Private Sub Rep_01()

        ' Rep_01 to Rep_03 differ only in how many leading characters of the PLU key form the
        ' group: 1, 2 or 3. For example, keys 12345 and 12999 both fall in group 1 and group 12,
        ' but split into 123 and 129 in Rep_03.
        modRep = 11
        mtipRep = 1
        ' The query leaves out rows whose PLU starts with 88 or higher, voided rows (Vod = 'V')
        ' and rows with Fwd = 'f'. HAVING keeps only PLUs whose Vec character 47 is '0', and aPor
        ' comes back as 0.00 from the query.
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1) AS aCve, '-' AS aDes, SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) AS aPluMod FROM   PdvCdx INNER JOIN PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve WHERE  (NOT (SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2) >= '88'))  AND (NOT (PdvCdx.PdvCdx_Vod = 'V')) AND (NOT (PdvCdx.PdvCdx_Fwd = 'f')) GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1), SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) HAVING (SUBSTRING(dbo.PdvPlu.PdvPlu_Vec, 47, 1) = '0')ORDER BY aCve"
        ' strCdx is set before Exhibe_Ctas and the grid loader are called; every Rep_ method keeps
        ' this order.
        Exhibe_Ctas()

        Cargar_Grid()
        ' Groups whose quantities sum to zero or less are hidden. For example, rows of 2 and -2
        ' give aCan 0 and are dropped.
        davCdx.RowFilter = "aCan > 0"
        modDataView = davCdx

        Dim frmOBJ As New frmSvr_ImpReportes
        ' The report form is shown minimized but modally, so the loop in Generar_Reportes waits
        ' for it to close before running the next report.
        frmOBJ.WindowState = FormWindowState.Minimized
        frmOBJ.ShowDialog()
        frmOBJ.Dispose()

    End Sub
    Private Sub Rep_02()

        modRep = 11
        mtipRep = 2
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2) AS aCve, '-' AS aDes, SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) AS aPluMod FROM   PdvCdx INNER JOIN PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve WHERE  (NOT (SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2) >= '88'))  AND (NOT (PdvCdx.PdvCdx_Vod = 'V')) AND (NOT (PdvCdx.PdvCdx_Fwd = 'f')) GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2), SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) HAVING (SUBSTRING(dbo.PdvPlu.PdvPlu_Vec, 47, 1) = '0')ORDER BY aCve"
        Exhibe_Ctas()

        Cargar_Grid()
        davCdx.RowFilter = "aCan > 0"
        modDataView = davCdx

        Dim frmOBJ As New frmSvr_ImpReportes
        frmOBJ.WindowState = FormWindowState.Minimized
        frmOBJ.ShowDialog()
        frmOBJ.Dispose()

    End Sub
    Private Sub Rep_03()

        modRep = 11
        mtipRep = 3
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 3) AS aCve, '-' AS aDes, SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) AS aPluMod FROM   PdvCdx INNER JOIN PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve WHERE  (NOT (SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2) >= '88'))  AND (NOT (PdvCdx.PdvCdx_Vod = 'V')) AND (NOT (PdvCdx.PdvCdx_Fwd = 'f')) GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 3), SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) HAVING (SUBSTRING(dbo.PdvPlu.PdvPlu_Vec, 47, 1) = '0')ORDER BY aCve"
        Exhibe_Ctas()

        Cargar_Grid()
        davCdx.RowFilter = "aCan > 0"
        modDataView = davCdx

        Dim frmOBJ As New frmSvr_ImpReportes
        frmOBJ.WindowState = FormWindowState.Minimized
        frmOBJ.ShowDialog()
        frmOBJ.Dispose()

    End Sub
    Private Sub Rep_04()

        modRep = 11
        mtipRep = 9
        ' Rep_04 and Rep_05 read a whole view each and load it through their own grid method, with
        ' no RowFilter applied.
        strCdx = "SELECT * FROM vwHor "
        Exhibe_Ctas()

        Cargar_GridHora()
        modDataView = davCdx

        Dim frmOBJ As New frmSvr_ImpReportes
        frmOBJ.WindowState = FormWindowState.Minimized
        frmOBJ.ShowDialog()
        frmOBJ.Dispose()

    End Sub
    Private Sub Rep_05()

        modRep = 11
        mtipRep = 7
        strCdx = "SELECT * FROM vwTip "
        Exhibe_Ctas()

        Cargar_GridTipo()
        modDataView = davCdx

        Dim frmOBJ As New frmSvr_ImpReportes
        frmOBJ.WindowState = FormWindowState.Minimized
        frmOBJ.ShowDialog()
        frmOBJ.Dispose()

    End Sub
    Private Sub Rep_06()

        modRep = 11
        mtipRep = 4
        ' Uses the same five-character grouping as Rep_10 and Rep_11, but the character-47 test
        ' sits in WHERE. Rows arrive ordered by key, and no DataView sort is set.
        strCdx = "SELECT TOP (100) PERCENT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 5) AS aCve, '-' AS aDes, SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, PdvPlu.PdvPlu_Vec AS aVec, PdvPlu.PdvPlu_NomL AS aNomL,PdvPlu.PdvPlu_NomC AS aNomC, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) FROM   PdvCdx INNER JOIN PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve WHERE (NOT (SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2) >= '88')) AND (NOT (PdvCdx.PdvCdx_Vod = 'V')) AND (NOT (PdvCdx.PdvCdx_Fwd = 'f')) AND (SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) = '0') GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 5), PdvPlu.PdvPlu_Vec, PdvPlu.PdvPlu_NomL, PdvPlu.PdvPlu_NomC ORDER BY aCve"
        Exhibe_Ctas()

        Cargar_Grid()
        davCdx.RowFilter = "aCan > 0"
        Reasignar_NombreLargo()
        modDataView = davCdx

        Dim frmOBJ As New frmSvr_ImpReportes
        frmOBJ.WindowState = FormWindowState.Minimized
        frmOBJ.ShowDialog()
        frmOBJ.Dispose()

    End Sub
    Private Sub Rep_07()

        ' The only report here shown at normal size. It groups sales by POS and by the PdvCdx_Abr
        ' employee key, then overwrites each row's total and share with separately queried sums.
        mCaj = ""
        mSta = 2
        modRep = 12
        mtipRep = 6
        ' This query excludes Fwd = '1' rather than 'f', and it does not exclude PLUs starting
        ' with 88.
        strCdx = "SELECT PdvCdx.PdvCdx_Pos AS aPos, PdvPos.PdvPos_Des AS aNomPos, PdvCdx.PdvCdx_Abr AS aAbr, PdvEmp.PdvEmp_NomL AS aNomAbr, SUM(PdvCdx.PdvCdx_Sub) AS aTot, PdvCdx.PdvCdx_Vod AS aVod, 0 AS aCan, 0.00 AS aPor FROM   PdvCdx INNER JOIN PdvEmp ON PdvCdx.PdvCdx_Abr = PdvEmp.PdvEmp_Cve INNER JOIN PdvPos ON PdvCdx.PdvCdx_Pos = PdvPos.PdvPos_Cve GROUP BY PdvCdx.PdvCdx_Pos, PdvCdx.PdvCdx_Abr, PdvEmp.PdvEmp_NomL, PdvCdx.PdvCdx_Vod, PdvPos.PdvPos_Des, PdvCdx.PdvCdx_Fwd HAVING (NOT (dbo.PdvCdx.PdvCdx_Vod = 'V')) AND (NOT (dbo.PdvCdx.PdvCdx_Fwd = '1'))"

        Exhibe_Ctas()

        cnnBDSum.ConnectionString = modstrcnnBDPdv
        cnnBDSum.Open()

        ' The grand total covers non-voided rows, excluding Fwd '1' and PLUs whose first two
        ' characters are exactly 88. With no matching rows, SUM returns NULL, the conversion to a
        ' number fails, and the Catch sets 0.
        strSum = "SELECT SUM(PdvCdx_Sub) FROM PdvCdx WHERE NOT PdvCdx_Vod = 'V' AND NOT PdvCdx_Fwd = '1' AND NOT SUBSTRING(PdvCdx_Plu,1,2) = " & PreparaStr("88")
        cmdSum = New SqlCommand(strSum, cnnBDSum)

        decTotVta = 0.0
        Try
            decTotVta = cmdSum.ExecuteScalar()
        Catch ex As Exception
            decTotVta = 0.0
        End Try

        For intI = 0 To davCdx.Count - 1
            Try
                strPos = davCdx.Item(intI)("aPos")
            Catch ex As Exception
                strPos = ""
            End Try
            Try
                strAbr = davCdx.Item(intI)("aAbr")
            Catch ex As Exception
                strAbr = ""
            End Try
            Try
                decTot = davCdx.Item(intI)("aTot")
            Catch ex As Exception
                decTot = 0.0
            End Try


            ' Each row's total is queried again for its POS and employee with the same exclusions
            ' as the grand total, so it leaves out 88 items that the grouping query counted.
            strSum = "SELECT SUM(PdvCdx_Sub) FROM PdvCdx WHERE PdvCdx_Pos = " & PreparaStr(strPos) & " AND PdvCdx_Abr = " & PreparaStr(strAbr) & " AND NOT PdvCdx_Vod = 'V' AND NOT PdvCdx_Fwd = '1' AND NOT SUBSTRING(PdvCdx_Plu,1,2) = " & PreparaStr("88")
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                decTotCan = cmdSum.ExecuteScalar()
            Catch ex As Exception
                decTotCan = 0.0
            End Try

            decTot = decTotCan
            Try
                davCdx.Item(intI)("aTot") = decTot
            Catch ex As Exception
            End Try
            ' aPor is the row's share of the grand total. For example, 250 against 1,000 gives 25.
            ' A zero grand total gives 0 and avoids a division by zero.
            If decTotVta <> 0.0 Then
                davCdx.Item(intI)("aPor") = (decTot / decTotVta) * 100
            Else
                davCdx.Item(intI)("aPor") = 0
            End If
        Next

        cnnBDSum.Close()
        cnnBDSum.Dispose()

        ' mdecTotVta keeps the grand total after this method returns.
        mdecTotVta = decTotVta

        ' A positive mNumPos narrows the report to that one POS. The sort then lists POS in order,
        ' with the largest totals first within each.
        If mNumPos > 0 Then
            davCdx.RowFilter = "aPos = " & mNumPos
        End If
        davCdx.Sort = "aPos, aTot DESC"
        modDataView = davCdx

        Dim frmOBJ As New frmSvr_ImpReportes
        frmOBJ.ShowDialog()
        frmOBJ.Dispose()

    End Sub
    Private Sub Rep_10()

        modRep = 11
        ' Rep_10 and Rep_11 run the same five-character grouping query and differ only in sort:
        ' Rep_10 orders by amount (aSub) descending, Rep_11 by quantity (aCan) descending.
        mtipRep = 5
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 5) AS aCve, '-' AS aDes, SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, PdvPlu.PdvPlu_Vec AS aVec, PdvPlu.PdvPlu_NomL AS aNomL,PdvPlu.PdvPlu_NomC AS aNomC, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) FROM   PdvCdx INNER JOIN PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve WHERE (NOT (SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2) >= '88')) AND (NOT (PdvCdx.PdvCdx_Vod = 'V')) AND (NOT (PdvCdx.PdvCdx_Fwd = 'f')) GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 5), PdvPlu.PdvPlu_Vec, PdvPlu.PdvPlu_NomL, PdvPlu.PdvPlu_NomC, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) HAVING (SUBSTRING(dbo.PdvPlu.PdvPlu_Vec, 47, 1) = '0')"

        Exhibe_Ctas()

        Cargar_Grid()
        davCdx.Sort = "aSub DESC"
        davCdx.RowFilter = "aCan > 0"
        Reasignar_NombreLargo()
        modDataView = davCdx

        Dim frmOBJ As New frmSvr_ImpReportes
        frmOBJ.WindowState = FormWindowState.Minimized
        frmOBJ.ShowDialog()
        frmOBJ.Dispose()

    End Sub
    Private Sub Rep_11()

        modRep = 11
        mtipRep = 6
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 5) AS aCve, '-' AS aDes, SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, PdvPlu.PdvPlu_Vec AS aVec, PdvPlu.PdvPlu_NomL AS aNomL,PdvPlu.PdvPlu_NomC AS aNomC, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) FROM   PdvCdx INNER JOIN PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve WHERE (NOT (SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2) >= '88')) AND (NOT (PdvCdx.PdvCdx_Vod = 'V')) AND (NOT (PdvCdx.PdvCdx_Fwd = 'f')) GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 5), PdvPlu.PdvPlu_Vec, PdvPlu.PdvPlu_NomL, PdvPlu.PdvPlu_NomC, SUBSTRING(PdvPlu.PdvPlu_Vec, 47, 1) HAVING (SUBSTRING(dbo.PdvPlu.PdvPlu_Vec, 47, 1) = '0')"

        Exhibe_Ctas()

        Cargar_Grid()
        davCdx.Sort = "aCan DESC"
        davCdx.RowFilter = "aCan > 0"
        Reasignar_NombreLargo()
        modDataView = davCdx

        Dim frmOBJ As New frmSvr_ImpReportes
        frmOBJ.WindowState = FormWindowState.Minimized
        frmOBJ.ShowDialog()
        frmOBJ.Dispose()

    End Sub

End Class
