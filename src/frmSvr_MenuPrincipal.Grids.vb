' Fills the rows already loaded in the "tabCdx" table of dasCdx with sales quantities, amounts and
' percentages taken from the vwCdx view, in four layouts: per listed key, per hour, per
' classification, and a per-row variant without description changes. Each loader opens cnnBDSum
' and cnnBDPlu on modstrcnnBDPdv, calls Calcular_Totales to set the day totals, then walks the
' rows, and closes and disposes both connections in Finally. The queries share form-level fields
' (strSum, cmdSum, decTot, dr1, intI), so the loaders run one at a time. Failures go to
' Grabar_ErrLog with the method name in strMsgLog. Leer_Pos separately looks up the name for
' mNumPos.
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Net.Sockets
Imports System.Text
Imports System.Security.Cryptography
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports Microsoft.Win32

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

    'Variables para 5 clasificaciones

    Private Sub Cargar_Grid()
        ' Nothing is opened or changed when the view is empty.
        If (davCdx.Count > 0) Then
            Try
                cnnBDSum.ConnectionString = modstrcnnBDPdv
                cnnBDSum.Open()

                cnnBDPlu.ConnectionString = modstrcnnBDPdv
                cnnBDPlu.Open()
                ' Must follow cnnBDSum.Open, because its commands run on that connection; it sets
                ' decTotVta, the denominator for every aPor below.
                Calcular_Totales()
                'Llena el DataGrid 
                For intI = 0 To davCdx.Count - 1
                    Try
                        ' Rows are taken from the table by position, up to the view's count.
                        dr1 = dasCdx.Tables("tabCdx").Rows(intI)

                        Try
                            ' A missing or unreadable key becomes "", which fails the "888" prefix
                            ' test below.
                            strCve = dr1("aCve").Trim
                        Catch exc As Exception
                            strCve = ""
                        End Try

                        Try
                            decTot = dr1("aSub")
                        Catch exc As Exception
                            decTot = 0
                        End Try
                        ' Example: aSub 250 with decTotVta 1000 gives aPor 25; a zero day total
                        ' gives 0 instead of a division error.
                        If decTotVta <> 0 Then
                            dr1("aPor") = (decTot / decTotVta) * 100
                        Else
                            dr1("aPor") = 0
                        End If
                        ' The test below reads strVecPlu, strDesC and strDes as they stand after
                        ' this call.
                        Leer_Plu()
                        Try
                            ' Any "1" at position 22, 30, 40 or 41 of strVecPlu, or a key starting
                            ' "888", selects strDesC. Mid past the end returns "", so a short
                            ' vector counts as no flag. A failed assignment is ignored and leaves
                            ' aDes as it was.
                            If Mid(strVecPlu, 22, 1) = "1" Or Mid(strVecPlu, 30, 1) = "1" Or Mid(strVecPlu, 40, 1) = "1" Or Mid(strVecPlu, 41, 1) = "1" Or Mid(strCve, 1, 3) = "888" Then
                                dr1("aDes") = strDesC
                            Else
                                dr1("aDes") = strDes
                            End If
                        Catch exc As Exception

                        End Try
                    Catch exc As Exception
                    End Try
                Next
            Catch exc As Exception
                strMsgLog = "Cargar_Grid - " & exc.Message
                Grabar_ErrLog()
            Finally
                cnnBDSum.Close()
                cnnBDSum.Dispose()
                cnnBDPlu.Close()
                cnnBDPlu.Dispose()
            End Try
        End If

    End Sub

    Private Sub Cargar_GridHora()
        If (davCdx.Count > 0) Then
            Try
                cnnBDSum.ConnectionString = modstrcnnBDPdv
                cnnBDSum.Open()

                cnnBDPlu.ConnectionString = modstrcnnBDPdv
                cnnBDPlu.Open()
                Calcular_Totales()
                'Llena el DataGrid 
                For intI = 0 To davCdx.Count - 1
                    ' The row position is used as the hour and padded to two digits: 7 gives "07",
                    ' 12 gives "12".
                    strHor = StrDup(2 - Len(intI.ToString), "0") & intI.ToString

                    Try
                        dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                    Catch exc As Exception

                    End Try

                    ' Excludes aVod 'V', aPlu prefixes 8893, 8894, 8897 and 8898, and aFwdCdx 'f'.
                    ' Grouping on character 47 of aVecPlu and keeping only group '0' makes
                    ' ExecuteScalar return the quantity sum for flag-0 items. If no rows match,
                    ' there is no group, and the Nothing result converts to 0.
                    strSum = "SELECT SUM(aCan), SUBSTRING(aVecPlu, 47, 1) FROM vwCdx WHERE SUBSTRING(aHor, 1, 2) = " & PreparaStr(strHor) & " AND (NOT (aVod = 'V')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8893')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8894')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8897')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8898')) AND (NOT aFwdCdx = " & PreparaStr("f") & ") GROUP BY SUBSTRING(aVecPlu, 47, 1) HAVING (SUBSTRING(aVecPlu, 47, 1) = '0')"
                    cmdSum = New SqlCommand(strSum, cnnBDSum)

                    Try
                        ' A DBNull sum fails conversion, and the Catch turns it into 0.
                        decTot = cmdSum.ExecuteScalar
                    Catch exc As Exception
                        decTot = 0
                    End Try
                    dr1("aCan") = decTot

                    ' Uses the same filters without the character-47 restriction, so aSub covers
                    ' every item, while aCan counts only flag-0 items.
                    strSum = "SELECT SUM(aSub) FROM vwCdx WHERE SUBSTRING(aHor, 1, 2) = " & PreparaStr(strHor) & " AND (NOT (aVod = 'V')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8893')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8894')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8897')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8898')) AND (NOT aFwdCdx = " & PreparaStr("f") & ")"
                    cmdSum = New SqlCommand(strSum, cnnBDSum)
                    Try
                        decTot = cmdSum.ExecuteScalar
                    Catch exc As Exception
                        decTot = 0
                    End Try
                    dr1("aSub") = decTot
                    ' The hour's amount as a share of the whole day, for example 150 of 600 gives
                    ' 25.
                    If decTotVta <> 0 Then
                        dr1("aPor") = (decTot / decTotVta) * 100
                    Else
                        dr1("aPor") = 0
                    End If

                Next

            Catch exc As Exception
                strMsgLog = "Cargar_GridHora - " & exc.Message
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
    ''' Runs the per-hour queries with no hour filter, giving day totals: decTotCan for flag-0
    ''' quantities and decTotVta for amounts. Both fall back to 0 on any failure. The caller must
    ''' have cnnBDSum open.
    ''' </summary>
    Private Sub Calcular_Totales()
        strSum = "SELECT SUM(aCan), SUBSTRING(aVecPlu, 47, 1) FROM vwCdx WHERE (NOT (aVod = 'V')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8893')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8894')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8897')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8898')) AND (NOT aFwdCdx = " & PreparaStr("f") & ") GROUP BY SUBSTRING(aVecPlu, 47, 1) HAVING (SUBSTRING(aVecPlu, 47, 1) = '0')"
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            decTotCan = cmdSum.ExecuteScalar
        Catch exc As Exception
            decTotCan = 0
        End Try
        strSum = "SELECT SUM(aSub) FROM vwCdx WHERE (NOT (aVod = 'V')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8893')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8894')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8897')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8898')) AND (NOT aFwdCdx = " & PreparaStr("f") & ")"
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            decTotVta = cmdSum.ExecuteScalar
        Catch exc As Exception
            decTotVta = 0
        End Try
    End Sub

    Private Sub Cargar_GridTipo()
        If (davCdx.Count > 0) Then
            Try
                cnnBDSum.ConnectionString = modstrcnnBDPdv
                cnnBDSum.Open()

                cnnBDPlu.ConnectionString = modstrcnnBDPdv
                cnnBDPlu.Open()
                Calcular_Totales()
                'Inicializo las variables que van a guardar los datos
                For intI = 1 To 8
                    decCanSup(intI) = 0
                    decSubSup(intI) = 0
                Next
                ' The first character of aPlu is compared with intSup, so items starting "0" or
                ' "9" are in no slot.
                For intSup = 1 To 8
                    strSum = "SELECT SUM(aCan), SUBSTRING(aVecPlu, 47, 1) FROM vwCdx WHERE SUBSTRING(aPlu,1,1) = " & PreparaStr(intSup) & " AND (NOT (aVod = 'V')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8893')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8894')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8897')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8898')) AND (NOT aFwdCdx = " & PreparaStr("f") & ") GROUP BY SUBSTRING(aVecPlu, 47, 1) HAVING (SUBSTRING(aVecPlu, 47, 1) = '0')"
                    cmdSum = New SqlCommand(strSum, cnnBDSum)
                    Try
                        decTot = cmdSum.ExecuteScalar
                    Catch exc As Exception
                        decTot = 0
                    End Try
                    decCanSup(intSup) = decTot

                    strSum = "SELECT SUM(aSub) FROM vwCdx WHERE SUBSTRING(aPlu,1,1) = " & PreparaStr(intSup) & " AND (NOT (aVod = 'V')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8893')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8894')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8897')) AND (NOT (SUBSTRING(aPlu, 1, 4) = '8898')) AND (NOT aFwdCdx = " & PreparaStr("f") & ")"
                    cmdSum = New SqlCommand(strSum, cnnBDSum)
                    Try
                        decTot = cmdSum.ExecuteScalar
                    Catch exc As Exception
                        decTot = 0
                    End Try
                    decSubSup(intSup) = decTot
                Next
                'Acumula totales en las clasificaciones
                For intI = 1 To 5
                    decCanCla(intI) = 0
                    decSubCla(intI) = 0
                Next
                ' Character intSup of mVecSup gives the classification digit for that first digit,
                ' and +1 maps it to slot 1–5. Example: with mVecSup "01234000", digits 6, 7 and 8
                ' add to class 1, and digit 3 adds to class 3. An empty or non-numeric character
                ' falls back to 4, that is, class 5.
                For intSup = 1 To 8
                    Try
                        intCla = Mid(mVecSup, intSup, 1)
                    Catch exc As Exception
                        intCla = 4
                    End Try
                    intCla = intCla + 1
                    decCanCla(intCla) = decCanCla(intCla) + decCanSup(intSup)
                    decSubCla(intCla) = decSubCla(intCla) + decSubSup(intSup)

                Next

                'Llena el DataGrid 
                For intI = 0 To davCdx.Count - 1
                    Try
                        dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                        Try
                            dr1("aCan") = decCanCla(intI + 1)
                            dr1("aSub") = decSubCla(intI + 1)
                            If decSubCla(intI + 1) <> 0 Then
                                ' The classification's amount as a percentage of decTotVta; errors
                                ' here leave the row's aPor unchanged.
                                dr1("aPor") = (decSubCla(intI + 1) / decTotVta) * 100
                            Else
                                dr1("aPor") = 0
                            End If
                        Catch exc As Exception
                        End Try
                    Catch exc As Exception
                    End Try
                Next
            Catch exc As Exception
                strMsgLog = "Cargar_GridTipo - " & exc.Message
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
    ''' Finds the PdvPos row whose PdvPos_Cve equals mNumPos and takes its second column, trimmed,
    ''' as mNomPos.
    ''' </summary>
    Private Sub Leer_Pos()
        Try
            ' Reset first, so a failed or empty lookup leaves mNomPos "" and bolExiste False.
            mNomPos = ""
            bolExiste = False

            cnnBDPos.ConnectionString = modstrcnnBDPdv
            cnnBDPos.Open()

            strPos = "SELECT * FROM PdvPos WHERE PdvPos_Cve = @Cve"
            cmdPos = New SqlCommand(strPos, cnnBDPos)
            cmdPos.Parameters.AddWithValue("@Cve", mNumPos)
            ' dapPos gets its own parameterized command, but only cmdPos is run here.
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDPos)
            dapPos.SelectCommand.Parameters.AddWithValue("@Cve", mNumPos)
            darPos = cmdPos.ExecuteReader
            If darPos.HasRows = True Then
                If darPos.Read Then
                    Try
                        ' A null second column is caught and becomes "", but bolExiste is still
                        ' set True because the row exists.
                        mNomPos = darPos.GetString(1).Trim
                    Catch exc As Exception
                        mNomPos = ""
                    End Try
                    bolExiste = True
                End If
            End If


        Catch exc As Exception

        Finally
            cmdPos.Dispose()
            dapPos.Dispose()
            ' The reader is closed only when ExecuteReader got far enough to assign it.
            If Not darPos Is Nothing Then darPos.Close()
            cnnBDPos.Close()
            cnnBDPos.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Same row loop as Cargar_Grid, setting aPor from aSub and calling Leer_Plu for each key, but
    ''' it leaves aDes unchanged.
    ''' </summary>
    Private Sub Cargar_GridEmp()
        If (davCdx.Count > 0) Then
            Try
                cnnBDSum.ConnectionString = modstrcnnBDPdv
                cnnBDSum.Open()

                cnnBDPlu.ConnectionString = modstrcnnBDPdv
                cnnBDPlu.Open()
                Calcular_Totales()
                'Llena el DataGrid 
                For intI = 0 To davCdx.Count - 1
                    Try
                        dr1 = dasCdx.Tables("tabCdx").Rows(intI)

                        Try
                            strCve = dr1("aCve").Trim
                        Catch exc As Exception
                            strCve = ""
                        End Try

                        Try
                            decTot = dr1("aSub")
                        Catch exc As Exception
                            decTot = 0
                        End Try
                        If decTotVta <> 0 Then
                            ' Example: aSub 80 with decTotVta 400 gives aPor 20; a zero day total
                            ' gives 0.
                            dr1("aPor") = (decTot / decTotVta) * 100
                        Else
                            dr1("aPor") = 0
                        End If
                        Leer_Plu()
                    Catch exc As Exception
                    End Try
                Next
            Catch exc As Exception
                strMsgLog = "Cargar_GridEmp - " & exc.Message
                Grabar_ErrLog()
            Finally
                cnnBDSum.Close()
                cnnBDSum.Dispose()
                cnnBDPlu.Close()
                cnnBDPlu.Dispose()
            End Try
        End If

    End Sub
End Class
