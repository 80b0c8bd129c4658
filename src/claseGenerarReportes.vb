' Builds a fixed series of numbered sales reports from SQL Server views and tables, shows each one
' in a modal print dialog, and emails existing PDF copies to selected employees. Generar_Reportes
' walks report numbers 1 to 35. Each Rep_ method writes its SQL into strCdx, and Exhibe_Ctas fills
' the shared tabCdx table and davCdx view. A Cargar_ loader then fills computed columns such as
' aPor and aDes row by row, and the view goes to frmImp through modDataView. Scalar totals run
' through strSum and cmdSum on cnnBDSum, which each user opens and closes in turn.
' Enviar_ReportesPos reads per-employee flag strings, and Enviar_Email attaches the flagged PDFs
' under the file names chosen by Asignar_Reporte.
Imports System.Data.SqlClient

Public Class claseGenerarReportes

    ''' <summary>
    ''' Each connection serves one path: cnnBDCdx for Exhibe_Ctas, cnnBDEmp for Exhibir_Emp,
    ''' cnnBDPos and cnnBDPdv for Leer_Pos and Leer_Caj, cnnBDPlu for Leer_Plu, and cnnBDSum for
    ''' every scalar sum. Every user sets ConnectionString to modstrcnnBDPdv right before Open, then
    ''' closes and disposes the field afterwards. The same object is therefore reopened many times
    ''' in one run, and it must be closed before the next method opens it again.
    ''' </summary>
    Private cnnBDCdx As New SqlConnection
    Private cnnBDSum As New SqlConnection
    Private cnnBDPlu As New SqlConnection
    Private cnnBDPos As New SqlConnection
    Private cnnBDPdv As New SqlConnection
    Private cnnBDEmp As New SqlConnection

    ''' <summary>
    ''' A single dialog instance is reused for every report. ShowDialog is modal, so the report loop
    ''' moves to the next number only after the user closes it.
    ''' </summary>
    Private frmImp As New frmSvr_ImpReportes

    ''' <summary>
    ''' The Pdv set of adapter, command, reader, data set, view, table and SQL text belongs to
    ''' Leer_Caj.
    ''' </summary>
    Private dapPdv As New SqlDataAdapter
    Private cmdPdv As New SqlCommand
    Private darPdv As SqlDataReader
    Private dasPdv As New DataSet
    Private davPdv As New DataView
    Private datPdv As New DataTable
    Private strPdv As String

    ''' <summary>
    ''' The Plu set belongs to Leer_Plu, which runs once per grid row on the connection the loader
    ''' keeps open.
    ''' </summary>
    Private dapPlu As New SqlDataAdapter
    Private cmdPlu As New SqlCommand
    Private darPlu As SqlDataReader
    Private dasPlu As New DataSet
    Private davPlu As New DataView
    Private datPlu As New DataTable
    Private strPlu As String

    ''' <summary>
    ''' The Emp set holds the recipient list that Exhibir_Emp fills and Enviar_ReportesPos walks.
    ''' </summary>
    Private dapEmp As New SqlDataAdapter
    Private cmdEmp As New SqlCommand
    Private darEmp As SqlDataReader
    Private dasEmp As New DataSet
    Private davEmp As New DataView
    Private datEmp As New DataTable
    Private strEmp As String

    ''' <summary>
    ''' The Cdx set carries every report. Each Rep_ method writes strCdx, and Exhibe_Ctas replaces
    ''' dasCdx, datCdx and davCdx with the result. Loaders edit rows of dasCdx.Tables("tabCdx"), and
    ''' davCdx is what the dialog receives.
    ''' </summary>
    Private dapCdx As New SqlDataAdapter
    Private cmdCdx As New SqlCommand
    Private darCdx As SqlDataReader
    Private dasCdx As New DataSet
    Private davCdx As New DataView
    Private datCdx As New DataTable
    Private strCdx As String

    ''' <summary>
    ''' The Pos set belongs to Leer_Pos.
    ''' </summary>
    Private dapPos As New SqlDataAdapter
    Private cmdPos As New SqlCommand
    Private darPos As SqlDataReader
    Private dasPos As New DataSet
    Private davPos As New DataView
    Private datPos As New DataTable
    Private strPos As String

    ''' <summary>
    ''' strSum and cmdSum are rebuilt for every scalar query, and each ExecuteScalar result is
    ''' stored before the next query overwrites them.
    ''' </summary>
    Private strSum As String
    Private cmdSum As New SqlCommand

    ''' <summary>
    ''' intRep is shared. Generar_Reportes uses it to pick the report, Enviar_Email reuses it as its
    ''' attachment counter, and Asignar_Reporte reads it to choose the file name.
    ''' </summary>
    Private intVerSvr As Integer
    Private intVersionSft As Integer
    Private intRep As Integer
    ''' <summary>
    ''' intTip selects the scope of Calcular_Pagos: 0 adds the condition aCaj = mCaj, and 1 sums
    ''' every vwCta row with aStaAbi '1'.
    ''' </summary>
    Private intTip As Integer

    ''' <summary>
    ''' This is the upper bound of both numbered loops. It also equals the length of the flag slice
    ''' taken from each employee's aVec.
    ''' </summary>
    Private intMaxRep As Integer = 35

    ''' <summary>
    ''' intI is the loop index for every row loop in the class. No loop here calls another method
    ''' that also loops on intI, which keeps the shared field from being overwritten mid-loop.
    ''' </summary>
    Private intI As Integer
    Private intPos As Integer

    ''' <summary>
    ''' dr1 is the tabCdx or tabEmp row that the current loop reads or updates.
    ''' </summary>
    Private dr1 As DataRow
    Private dr2 As DataRow
    Private dr3 As DataRow

    Private strVector As String
    Private strStaAct As String

    ''' <summary>
    ''' strCve hands the row key from the loaders to Leer_Plu, and strDes carries the description
    ''' back.
    ''' </summary>
    Private strCve As String
    Private strNeto As String
    Private strFol As String
    Private strDes As String

    ''' <summary>
    ''' decTot is scratch space for each row value or scalar result. decTotCan holds the last
    ''' quantity total from Calcular_Totales or Calcular_TotalesSku.
    ''' </summary>
    Private decTot As Decimal
    Private decNeto As Decimal
    Private decTotCan As Decimal
    ''' <summary>
    ''' strHor holds the two-character hour that Cargar_GridHora matches against the start of aHor.
    ''' </summary>
    Private strHor As String
    Private strMiPc As String
    '-- Vectores del número de supercategorías y clasificaciones
    Private decCanSup(8) As Decimal
    Private decSubSup(8) As Decimal
    Private decCanCla(5) As Decimal
    Private decSubCla(5) As Decimal
    '-- Número de clasificaciones y supercategorías que pobulan los numéricos anteriormente, necesitamos obtener estos números
    Private intCla As Integer
    Private intSup As Integer
    ''' <summary>
    ''' bolExiste is set to True by Leer_Pos, Leer_Caj and Leer_Plu only when their lookup reads a
    ''' row.
    ''' </summary>
    Private bolExiste As Boolean

    ''' <summary>
    ''' These fields hold the current recipient's key and the full aVec string, whose report flags
    ''' are copied into strVecRep.
    ''' </summary>
    Private strNumEmp As String
    Private strVecEmp As String

    Private strVecRep As String

    ''' <summary>
    ''' strEmail1 is the single address Enviar_Email sends to. strMensaje holds the status text set
    ''' after each send attempt.
    ''' </summary>
    Private strEmail1 As String
    Private strMensaje As String

    ''' <summary>
    ''' strRepPos is the PDF base name from Asignar_Reporte, and strPath1 is the full path built
    ''' from it.
    ''' </summary>
    Private strRepPos As String
    Private strPath1 As String

    ''' <summary>
    ''' bolInter becomes True only after a successful send. bolSsl is derived from intSsl, which
    ''' copies mSegSmtp.
    ''' </summary>
    Private bolInter As Boolean
    Private bolSsl As Boolean
    Private intSsl As Integer

    ''' <summary>
    ''' Runs report numbers 1 to intMaxRep in order, stopping at each one for the modal dialog.
    ''' Numbers 7, 8, 9, 15, 20 to 24 and 28 have empty cases, so Rep_21 to Rep_24 are never reached
    ''' from this loop. An exception that a report does not catch ends the run before the later
    ''' reports.
    ''' </summary>
    Public Sub Generar_Reportes()
        Cursor.Current = Cursors.WaitCursor

        ' mPdf stays 1 for the whole run and is set back to 0 only after the loop finishes.
        mPdf = 1

        For intRep = 1 To intMaxRep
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
                Case 8
                Case 9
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
                Case 15
                Case 16
                    Rep_16()
                Case 17
                    Rep_17()
                Case 18
                    Rep_18()
                Case 19
                    Rep_19()
                Case 20
                Case 21
                Case 22
                Case 23
                Case 24
                Case 25
                    Rep_25()
                Case 26
                    Rep_26()
                Case 27
                    Rep_27()
                Case 28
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
            End Select
        Next

        mPdf = 0
    End Sub

    ''' <summary>
    ''' Groups PdvCdx lines by the first character of the PLU code, so PLU 12345 lands in group 1.
    ''' The inner join keeps only lines whose PLU exists in PdvPlu. Grouping also by PdvCdx_Vod
    ''' gives one row per prefix and Vod value, and the HAVING drops the groups whose value is 'V'.
    ''' </summary>
    Private Sub Rep_01()
        modRep = 11
        mtipRep = 1
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1) AS aCve, '-' AS aDes, " & _
            "SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, " & _
            "PdvCdx.PdvCdx_Vod AS aVod " & _
            "FROM   PdvCdx INNER JOIN " & _
            "PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve " & _
            "GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1), PdvCdx.PdvCdx_Vod " & _
            "HAVING NOT (PdvCdx.PdvCdx_Vod = " & PreparaStr("V") & ")"
        ' Cargar_Grid runs before the filter is set, so its index over davCdx.Count matches the
        ' tabCdx row positions. Filtering first would shorten the count and leave trailing rows
        ' without aPor and aDes.
        Exhibe_Ctas()
        Cargar_Grid()
        ' The filter hides groups whose summed quantity is not above zero. Those rows still
        ' received aPor from the loader.
        davCdx.RowFilter = "aCan > 0"
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same shape as Rep_01 with a two-character prefix. PLU 12345 becomes 12, and Cargar_Grid then
    ''' looks up the key 12 itself in PdvPlu to fill aDes.
    ''' </summary>
    Private Sub Rep_02()
        modRep = 11
        mtipRep = 2
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2) AS aCve, '-' AS aDes, " & _
            "SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, " & _
            "PdvCdx.PdvCdx_Vod AS aVod " & _
            "FROM   PdvCdx INNER JOIN " & _
            "PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve " & _
            "GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 2), PdvCdx.PdvCdx_Vod " & _
            "HAVING NOT (PdvCdx.PdvCdx_Vod = " & PreparaStr("V") & ")"
        Exhibe_Ctas()
        Cargar_Grid()
        davCdx.RowFilter = "aCan > 0"
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Three-character prefix: PLU 12345 becomes 123. The description shown is that of a PdvPlu row
    ''' whose key is exactly 123, if one exists.
    ''' </summary>
    Private Sub Rep_03()
        modRep = 11
        mtipRep = 3
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 3) AS aCve, '-' AS aDes, " & _
            "SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, " & _
            "PdvCdx.PdvCdx_Vod AS aVod " & _
            "FROM   PdvCdx INNER JOIN " & _
            "PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve " & _
            "GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 3), PdvCdx.PdvCdx_Vod " & _
            "HAVING NOT (PdvCdx.PdvCdx_Vod = " & PreparaStr("V") & ")"
        Exhibe_Ctas()
        Cargar_Grid()
        davCdx.RowFilter = "aCan > 0"
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' vwHor is read as it stands. Cargar_GridHora treats row 0 as hour 00, row 1 as hour 01 and so
    ''' on, so the view's row order must follow the hours.
    ''' </summary>
    Private Sub Rep_04()
        modRep = 11
        mtipRep = 9
        strCdx = "SELECT * FROM vwHor "
        Exhibe_Ctas()
        Cargar_GridHora()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' vwTip rows are matched to classes by position. Cargar_GridTipo writes class 1 totals into
    ''' row 0 and class 2 into row 1, and fills at most five rows.
    ''' </summary>
    Private Sub Rep_05()
        modRep = 11
        mtipRep = 7
        strCdx = "SELECT * FROM vwTip "
        Exhibe_Ctas()
        Cargar_GridTipo()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Five-character prefix with no sort. Rep_10 and Rep_11 run this same query and differ only in
    ''' how the view is ordered.
    ''' </summary>
    Private Sub Rep_06()
        modRep = 11
        mtipRep = 4
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 5) AS aCve, '-' AS aDes, " & _
            "SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, " & _
            "PdvCdx.PdvCdx_Vod AS aVod " & _
            "FROM   PdvCdx INNER JOIN " & _
            "PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve " & _
            "GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 5), PdvCdx.PdvCdx_Vod " & _
            "HAVING NOT (PdvCdx.PdvCdx_Vod = " & PreparaStr("V") & ")"
        Exhibe_Ctas()
        Cargar_Grid()
        davCdx.RowFilter = "aCan > 0"
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    Private Sub Rep_07()

    End Sub

    Private Sub Rep_08()

    End Sub
    Private Sub Rep_09()

    End Sub

    Private Sub Rep_10()
        modRep = 11
        mtipRep = 5
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 5) AS aCve, '-' AS aDes, " & _
            "SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, " & _
            "PdvCdx.PdvCdx_Vod AS aVod " & _
            "FROM   PdvCdx INNER JOIN " & _
            "PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve " & _
            "GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 5), PdvCdx.PdvCdx_Vod " & _
            "HAVING NOT (PdvCdx.PdvCdx_Vod = " & PreparaStr("V") & ")"
        Exhibe_Ctas()
        Cargar_Grid()
        ' Sort and filter act on the view only and are set after the loader, so the loader's index
        ' still matched the table. The dialog then lists the highest amount first.
        davCdx.Sort = "aSub DESC"
        davCdx.RowFilter = "aCan > 0"
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    Private Sub Rep_11()
        modRep = 11
        mtipRep = 6
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 5) AS aCve, '-' AS aDes, " & _
            "SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, " & _
            "PdvCdx.PdvCdx_Vod AS aVod " & _
            "FROM   PdvCdx INNER JOIN " & _
            "PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve " & _
            "GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 5), PdvCdx.PdvCdx_Vod " & _
            "HAVING NOT (PdvCdx.PdvCdx_Vod = " & PreparaStr("V") & ")"
        Exhibe_Ctas()
        Cargar_Grid()
        ' Same data as Rep_10, ordered by summed quantity instead of amount.
        davCdx.Sort = "aCan DESC"
        davCdx.RowFilter = "aCan > 0"
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Groups sales by the employee key in PdvCdx_Abr joined to PdvEmp, so aDes already holds the
    ''' employee name. Lines whose key has no PdvEmp match are dropped by the inner join, and the
    ''' server returns groups by amount, highest first.
    ''' </summary>
    Private Sub Rep_12()
        modRep = 11
        mtipRep = 10
        strCdx = "SELECT PdvCdx.PdvCdx_Abr AS aCve, PdvEmp.PdvEmp_NomL AS aDes, " & _
            "SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, " & _
            "PdvCdx.PdvCdx_Vod AS aVod " & _
            "FROM   PdvCdx INNER JOIN " & _
            "PdvEmp ON PdvCdx.PdvCdx_Abr = PdvEmp.PdvEmp_Cve " & _
            "GROUP BY PdvCdx.PdvCdx_Vod, PdvEmp.PdvEmp_NomL, PdvCdx.PdvCdx_Abr " & _
            "HAVING NOT PdvCdx.PdvCdx_Vod = " & PreparaStr("V") & " " & _
            "ORDER BY aSub DESC"
        Exhibe_Ctas()
        Cargar_GridEmp()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same as Rep_12 but keyed on PdvCdx_Ord. With no ORDER BY, the server decides the row order.
    ''' </summary>
    Private Sub Rep_13()
        modRep = 11
        mtipRep = 11
        strCdx = "SELECT PdvCdx.PdvCdx_Ord AS aCve, PdvEmp.PdvEmp_NomL AS aDes, " & _
            "SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, " & _
            "PdvCdx.PdvCdx_Vod AS aVod " & _
            "FROM   PdvCdx INNER JOIN " & _
            "PdvEmp ON PdvCdx.PdvCdx_Ord = PdvEmp.PdvEmp_Cve " & _
            "GROUP BY PdvCdx.PdvCdx_Vod, PdvEmp.PdvEmp_NomL, PdvCdx.PdvCdx_Ord " & _
            "HAVING NOT PdvCdx.PdvCdx_Vod = " & PreparaStr("V")
        Exhibe_Ctas()
        Cargar_GridEmp()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Lists every vwCta row ordered by aFolTxt and then aCta, and fills aVtaTot for rows without
    ''' folio text. It then leaves two totals in mdecTotCob and mdecTotAbi.
    ''' </summary>
    Private Sub Rep_14()
        modRep = 6
        strCdx = "SELECT * FROM vwCta ORDER BY aFolTxt, aCta"
        Exhibe_Ctas()
        ' Exhibe_Ctas has already closed its own connection. This separate connection carries the
        ' per-row sums and the two totals, and it is closed after the last of them.
        cnnBDSum.ConnectionString = modstrcnnBDPdv
        cnnBDSum.Open()
        ' Rows are read from tabCdx by position. The view has no sort or filter here, so position
        ' n in the view and in the table is the same row.
        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
            Catch ex As Exception
            End Try
            Try
                ' aCon links the account to its detail lines through aPtr. An unreadable value
                ' becomes -1, and the sum then compares aPtr with '-1'.
                mPtr = dr1.Item("aCon")
            Catch ex As Exception
                mPtr = -1
            End Try
            Try
                strFol = dr1.Item("aFolTxt")
            Catch ex As Exception
                strFol = ""
            End Try
            ' Only rows with empty or unreadable aFolTxt get aVtaTot recomputed, and rows with
            ' folio text keep the vwCta value. This per-row sum has no aVod condition, unlike the
            ' one in Rep_25.
            If strFol = "" Then
                strSum = "SELECT SUM(aSub) " & _
                         "FROM vwCdx " & _
                         "WHERE aPtr = " & PreparaStr(mPtr)
                cmdSum = New SqlCommand(strSum, cnnBDSum)
                Try
                    ' SUM over no rows returns DBNull, which fails the Decimal conversion and
                    ' lands in the Catch. An account with no detail lines therefore shows 0.
                    decTot = cmdSum.ExecuteScalar
                Catch ex As Exception
                    decTot = 0
                End Try
                dr1.Item("aVtaTot") = decTot
            End If
        Next
        '---
        strSum = "SELECT SUM(aSub) " & _
                 "FROM vwCdx " & _
                 "WHERE aStaAbi = " & PreparaStr("1") & " " & _
                 "AND NOT aVod = " & PreparaStr("V")
        ' Both totals cover every vwCdx line whose aVod is not 'V', split by aStaAbi '1' and '0'.
        ' They do not depend on which accounts are listed above.
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdecTotCob = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdecTotCob = 0
        End Try
        '---
        strSum = "SELECT SUM(aSub) " & _
                 "FROM vwCdx " & _
                 "WHERE aStaAbi = " & PreparaStr("0") & " " & _
                 "AND NOT aVod = " & PreparaStr("V")
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdecTotAbi = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdecTotAbi = 0
        End Try

        '---
        cnnBDSum.Close()
        cnnBDSum.Dispose()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    Private Sub Rep_15()

    End Sub
    ''' <summary>
    ''' Selects vwPag rows whose aPlu starts with the two characters 94, ordered by aHor. No loader
    ''' runs, so the dialog gets the view rows unchanged.
    ''' </summary>
    Private Sub Rep_16()
        modRep = 9
        strCdx = "SELECT * FROM vwPag WHERE SUBSTRING(aPlu,1,2) = " & PreparaStr("94") & _
            "ORDER BY aHor"
        Exhibe_Ctas()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Only vwCdx lines whose aVod is 'V', ordered by aHorCanc, shown as read.
    ''' </summary>
    Private Sub Rep_17()
        modRep = 10
        strCdx = "SELECT * FROM vwCdx WHERE aVod = " & PreparaStr("V") & _
            "ORDER BY aHorCanc"
        Exhibe_Ctas()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Plain view listing with no computed columns.
    ''' </summary>
    Private Sub Rep_18()
        modRep = 19
        strCdx = "SELECT * FROM vwTfc"
        Exhibe_Ctas()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Sums PdvPag_Pro per employee key in PdvPag_Abr. Cargar_GridPro turns each sum into a share
    ''' of SUM(aPro) over vwPag: an employee sum of 30 out of 120 gives aPor 25.
    ''' </summary>
    Private Sub Rep_19()
        modRep = 13
        strCdx = "SELECT PdvPag.PdvPag_Abr AS aCve, PdvEmp.PdvEmp_NomL AS aDes, " & _
            "SUM(PdvPag.PdvPag_Pro) AS aSub, 0.00 AS aPor " & _
            "FROM   PdvPag INNER JOIN " & _
            "PdvEmp ON PdvPag.PdvPag_Abr = PdvEmp.PdvEmp_Cve " & _
            "GROUP BY PdvEmp.PdvEmp_NomL, PdvPag.PdvPag_Abr "
        Exhibe_Ctas()
        Cargar_GridPro()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    Private Sub Rep_20()
    End Sub
    ''' <summary>
    ''' Shows only a notice. Generar_Reportes has empty cases for 21 to 24, so none of these notice
    ''' methods is called from that loop.
    ''' </summary>
    Private Sub Rep_21()
        Beep()
        MessageBox.Show("En desarrollo...", "No Autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Private Sub Rep_22()
        Beep()
        MessageBox.Show("En desarrollo...", "No Autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Private Sub Rep_23()
        Beep()
        MessageBox.Show("En desarrollo...", "No Autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Private Sub Rep_24()
        Beep()
        MessageBox.Show("En desarrollo...", "No Autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Only vwCta rows with aStaAbi '0'. Each row gets aVtaTot as the sum of its detail lines whose
    ''' aVod is not 'V', whatever its folio text.
    ''' </summary>
    Private Sub Rep_25()
        modRep = 7
        strCdx = "SELECT * FROM vwCta WHERE aStaAbi = " & PreparaStr("0") & _
            " ORDER BY aCta"
        Exhibe_Ctas()
        cnnBDSum.ConnectionString = modstrcnnBDPdv
        cnnBDSum.Open()
        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
            Catch ex As Exception
            End Try
            Try
                mPtr = dr1.Item("aCon")
            Catch ex As Exception
                mPtr = -1
            End Try
            '---
            strSum = "SELECT SUM(aSub) " & _
                     "FROM vwCdx " & _
                     "WHERE aPtr = " & PreparaStr(mPtr) & " " & _
                     "AND NOT aVod = " & PreparaStr("V")
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                decTot = cmdSum.ExecuteScalar
            Catch ex As Exception
                decTot = 0
            End Try
            dr1.Item("aVtaTot") = decTot
        Next
        cnnBDSum.Close()
        cnnBDSum.Dispose()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub
    ''' <summary>
    ''' vwTpo rows are matched by position: Cargar_GridTpo fills row n with the lines whose aTip is
    ''' n + 1.
    ''' </summary>
    Private Sub Rep_26()
        modRep = 11
        mtipRep = 8
        strCdx = "SELECT * FROM vwTpo "
        Exhibe_Ctas()
        Cargar_GridTpo()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub
    ''' <summary>
    ''' Same grouping and filter as Rep_01. Calcular_Pagos then totals the payment columns over all
    ''' aStaAbi '1' accounts into mdec91 to mdec99, mdecPro and mdecPagos.
    ''' </summary>
    Private Sub Rep_27()
        modRep = 15
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1) AS aCve, '-' AS aDes, " & _
            "SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, " & _
            "PdvCdx.PdvCdx_Vod AS aVod " & _
            "FROM   PdvCdx INNER JOIN " & _
            "PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve " & _
            "GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1), PdvCdx.PdvCdx_Vod " & _
            "HAVING NOT (PdvCdx.PdvCdx_Vod = " & PreparaStr("V") & ")"
        Exhibe_Ctas()
        Cargar_Grid()
        davCdx.RowFilter = "aCan > 0"
        ' intTip must be set before Calcular_Pagos, because that method builds a query only for 0
        ' and 1.
        intTip = 1
        Calcular_Pagos()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub
    Private Sub Rep_28()
    End Sub

    ''' <summary>
    ''' Same steps as Rep_14, limited to vwCta rows whose aNumImp is greater than '1'. The closing
    ''' totals in mdecTotCob and mdecTotAbi still cover every line.
    ''' </summary>
    Private Sub Rep_29()
        modRep = 17
        strCdx = "SELECT * FROM vwCta WHERE aNumImp > " & PreparaStr("1") & _
            "ORDER BY aFolTxt, aCta"
        Exhibe_Ctas()
        cnnBDSum.ConnectionString = modstrcnnBDPdv
        cnnBDSum.Open()
        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
            Catch ex As Exception
            End Try
            Try
                mPtr = dr1.Item("aCon")
            Catch ex As Exception
                mPtr = -1
            End Try
            Try
                strFol = dr1.Item("aFolTxt")
            Catch ex As Exception
                strFol = ""
            End Try
            If strFol = "" Then
                strSum = "SELECT SUM(aSub) " & _
                         "FROM vwCdx " & _
                         "WHERE aPtr = " & PreparaStr(mPtr)
                cmdSum = New SqlCommand(strSum, cnnBDSum)
                Try
                    decTot = cmdSum.ExecuteScalar
                Catch ex As Exception
                    decTot = 0
                End Try
                dr1.Item("aVtaTot") = decTot
            End If
        Next
        '---
        strSum = "SELECT SUM(aSub) " & _
                 "FROM vwCdx " & _
                 "WHERE aStaAbi = " & PreparaStr("1") & " " & _
                 "AND NOT aVod = " & PreparaStr("V")
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdecTotCob = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdecTotCob = 0
        End Try
        '---
        strSum = "SELECT SUM(aSub) " & _
                 "FROM vwCdx " & _
                 "WHERE aStaAbi = " & PreparaStr("0") & " " & _
                 "AND NOT aVod = " & PreparaStr("V")
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdecTotAbi = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdecTotAbi = 0
        End Try
        '---
        cnnBDSum.Close()
        cnnBDSum.Dispose()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Uses the Rep_01 grouping to get a sales total, then derives shares and averages into module
    ''' values: mPorCor, mCtas, mPers, mHom, mMuj, mPorHom, mPorMuj, mPromCta, mPromPer and
    ''' mdecTotAbi.
    ''' </summary>
    Private Sub Rep_30()
        modRep = 18
        strCdx = "SELECT SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1) AS aCve, '-' AS aDes, " & _
            "SUM(PdvCdx.PdvCdx_Can) AS aCan, SUM(PdvCdx.PdvCdx_Sub) AS aSub, 0.00 AS aPor, " & _
            "PdvCdx.PdvCdx_Vod AS aVod " & _
            "FROM   PdvCdx INNER JOIN " & _
            "PdvPlu ON PdvCdx.PdvCdx_Plu = PdvPlu.PdvPlu_Cve " & _
            "GROUP BY SUBSTRING(PdvCdx.PdvCdx_Plu, 1, 1), PdvCdx.PdvCdx_Vod " & _
            "HAVING NOT (PdvCdx.PdvCdx_Vod = " & PreparaStr("V") & ")"
        Exhibe_Ctas()
        Cargar_Grid()
        ' Cargar_Grid has already closed and disposed cnnBDSum, so it is set up and opened again
        ' for the statistics that follow.
        cnnBDSum.ConnectionString = modstrcnnBDPdv
        cnnBDSum.Open()
        ' decTot becomes the sum of aSub over every grouped row. No RowFilter is applied here, so
        ' zero-quantity groups are included: groups of 1200 and 800 give 2000.
        decTot = 0
        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                Try
                    decTotVta = dr1.Item("aSub")
                Catch ex As Exception
                    decTotVta = 0
                End Try
                decTot = decTot + decTotVta
            Catch ex As Exception

            End Try
        Next
        strSum = "SELECT SUM(a94) " & _
                 "FROM vwCta "
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdec94 = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdec94 = 0
        End Try
        ' mPorCor is mdec94 as a percentage of decTot, taken before mdec94 is negated. For 100 out
        ' of 2000 it gives 5, and mdec94 then becomes -100.
        If decTot = 0 Then
            mPorCor = 0
        Else
            mPorCor = (mdec94 / decTot) * 100
        End If
        mdec94 = -mdec94

        '---
        strSum = "SELECT COUNT(aCta) " & _
                 "FROM vwCta "
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mCtas = cmdSum.ExecuteScalar
        Catch ex As Exception
            mCtas = 0
        End Try
        '---
        strSum = "SELECT SUM(aPer) " & _
                 "FROM vwCta "
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mPers = cmdSum.ExecuteScalar
        Catch ex As Exception
            mPers = 0
        End Try
        '---
        strSum = "SELECT SUM(aHom) " & _
                 "FROM vwCta "
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mHom = cmdSum.ExecuteScalar
        Catch ex As Exception
            mHom = 0
        End Try
        '---
        strSum = "SELECT SUM(aMuj) " & _
                 "FROM vwCta "
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mMuj = cmdSum.ExecuteScalar
        Catch ex As Exception
            mMuj = 0
        End Try

        ' With mPers 40, mHom 25 and mMuj 15, the shares are 62.5 and 37.5. A zero count sets both
        ' to 0 instead of dividing.
        If mPers = 0 Then
            mPorHom = 0
            mPorMuj = 0
        Else
            mPorHom = (mHom / mPers) * 100
            mPorMuj = (mMuj / mPers) * 100
        End If

        ' The averages use the grid sales total. 2000 over 20 accounts gives mPromCta 100, and
        ' 2000 over 40 people gives mPromPer 50.
        If mCtas = 0 Then
            mPromCta = 0
        Else
            mPromCta = decTot / mCtas
        End If

        If mPers = 0 Then
            mPromPer = 0
        Else
            mPromPer = decTot / mPers
        End If

        ' mdecTotAbi is the aStaAbi '0' amount from lines whose aVod is not 'V', the same figure
        ' Rep_14 computes.
        strSum = "SELECT SUM(aSub) " & _
                "FROM vwCdx " & _
                "WHERE aStaAbi = " & PreparaStr("0") & " " & _
                "AND NOT aVod = " & PreparaStr("V")
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdecTotAbi = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdecTotAbi = 0
        End Try
        cnnBDSum.Close()
        cnnBDSum.Dispose()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub
    Private Sub Rep_31()
        modRep = 20
        strCdx = "SELECT * FROM vwTfp"
        Exhibe_Ctas()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Groups PdvCdx directly by SKU and name, without PdvPlu. Lines with no SKU and lines whose
    ''' aVod is 'V' are skipped.
    ''' </summary>
    Private Sub Rep_32()
        modRep = 11
        mtipRep = 12
        strCdx = "SELECT PdvCdx_Sku AS aCve, PdvCdx_NomL AS aDes, SUM(PdvCdx_Can) AS aCan, " & _
                 "SUM(PdvCdx_Sub) AS aSub, 0.00 AS aPor, PdvCdx_Vod AS aVod " & _
                 "FROM   PdvCdx " & _
                 "GROUP BY PdvCdx_NomL, PdvCdx_Sku, PdvCdx_Vod " & _
                 "HAVING (NOT (PdvCdx_Sku IS NULL)) " & _
                 "AND (NOT (PdvCdx_Vod = " & PreparaStr("V") & ")) " & _
                 "ORDER BY aSub DESC"
        Exhibe_Ctas()
        Cargar_GridSku()
        davCdx.RowFilter = "aCan > 0"
        ' The SQL order by amount fixes the tabCdx row order that the loader walked. This view
        ' sort by description then replaces it for display.
        davCdx.Sort = "aDes"
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub
    ''' <summary>
    ''' Counts vwCta accounts and sums aVtaTot per aCaj, with the employee name where PdvEmp has a
    ''' match. The left join keeps keys without a match, whose aDes is then DBNull. Cargar_Porc
    ''' divides each sum by SUM(aVtaNet) over vwCta.
    ''' </summary>
    Private Sub Rep_33()
        modRep = 11
        mtipRep = 13
        strCdx = "SELECT TOP (100) PERCENT vwCta.aCaj AS aCaj, PdvEmp.PdvEmp_NomL AS aDes, COUNT(vwCta.aCta) AS aCan, " & _
                 "SUM(vwCta.aVtaTot) AS aSub, 0.00 as aPor " & _
                 "FROM vwCta LEFT OUTER JOIN " & _
                 "PdvEmp ON dbo.vwCta.aCaj = PdvEmp.PdvEmp_Cve " & _
                 "GROUP BY vwCta.aCaj, PdvEmp.PdvEmp_NomL " & _
                 "ORDER BY vwCta.aCaj DESC"
        Exhibe_Ctas()
        Cargar_Porc()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub
    ''' <summary>
    ''' Employees whose aAut is not '7'. Enviar_ReportesPos uses the opposite condition to choose
    ''' email recipients.
    ''' </summary>
    Private Sub Rep_34()
        modRep = 21
        strCdx = "SELECT * FROM vwEmp  WHERE (NOT (aAut = " & PreparaStr("7") & ")) " & _
                 "ORDER BY aCve"
        Exhibe_Ctas()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub
    Private Sub Rep_35()
        modRep = 22
        strCdx = "SELECT * FROM vwMca  ORDER BY aCve"
        Exhibe_Ctas()
        modDataView = davCdx
        frmImp.ShowDialog()
    End Sub
    ''' <summary>
    ''' Runs strCdx on cnnBDCdx and makes the result the shared tabCdx table and davCdx view. Every
    ''' Rep_ method calls it before its loader or dialog.
    ''' </summary>
    Private Sub Exhibe_Ctas()
        Try
            cnnBDCdx.ConnectionString = modstrcnnBDPdv
            cnnBDCdx.Open()
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDCdx)
            dasCdx = New DataSet
            ' The result table is always named tabCdx, and the loaders and Rep_ methods fetch rows
            ' by that name.
            dapCdx.Fill(dasCdx, "tabCdx")
            datCdx = dasCdx.Tables("tabCdx")
            If dasCdx Is Nothing = False Then
                davCdx = New DataView
                davCdx = dasCdx.Tables("tabCdx").DefaultView
            End If
        Catch ex As Exception
            ' On failure, a view that already had a table is swapped for an empty copy with the
            ' same columns. The loaders then see Count 0 and skip, and the dialog shows no rows
            ' instead of the previous report's data.
            If Not davCdx.Table Is Nothing Then davCdx = davCdx.Table.Clone.DefaultView
        Finally
            ' Disposing the data set does not remove its table. The table stays reachable through
            ' davCdx, datCdx and dasCdx for the loader and dialog that follow.
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDCdx.Close()
            cnnBDCdx.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Percentage and description pass for the PLU-prefix reports. It skips all work when the view
    ''' is empty, so Calcular_Totales and the connections are then untouched.
    ''' </summary>
    Private Sub Cargar_Grid()
        If davCdx.Count > 0 Then
            '--- Conectar a la BD del Pdv
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            cnnBDPlu.ConnectionString = modstrcnnBDPdv
            cnnBDPlu.Open()
            '--- Calcular totales
            Calcular_Totales()
            '---
            For intI = 0 To davCdx.Count - 1
                ' The outer Try covers fetching the row and the inner Try covers its columns. A
                ' failure ends that row's work without stopping the loop.
                Try
                    dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                    Try
                        Try
                            strCve = dr1.Item("aCve").Trim
                        Catch ex As Exception
                            strCve = ""
                        End Try
                        Try
                            decTot = dr1.Item("aSub")
                        Catch ex As Exception
                            decTot = 0
                        End Try
                        ' Share of the sales total: aSub 250 with decTotVta 1000 gives aPor 25. A
                        ' zero total writes 0 instead of dividing.
                        If decTotVta <> 0 Then
                            dr1.Item("aPor") = (decTot / decTotVta) * 100
                        Else
                            dr1.Item("aPor") = 0
                        End If
                        ' Leer_Plu reads strCve and fills strDes. For prefix reports the prefix
                        ' itself must exist as a PdvPlu key; otherwise aDes is set to an empty
                        ' string.
                        Leer_Plu()
                        dr1.Item("aDes") = strDes
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
            Next
            cnnBDSum.Close()
            cnnBDSum.Dispose()
            cnnBDPlu.Close()
            cnnBDPlu.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Fills aCan, aSub and aPor of each vwHor row from vwCdx lines of the matching hour. It relies
    ''' on the rows being in hour order starting at 00.
    ''' </summary>
    Private Sub Cargar_GridHora()
        If davCdx.Count > 0 Then
            '--- Conectar a la BD del Pdv
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            cnnBDPlu.ConnectionString = modstrcnnBDPdv
            cnnBDPlu.Open()
            '--- Calcular totales
            Calcular_Totales()
            '---
            intI = 0
            Do While intI <= davCdx.Count - 1
                ' Pads the row index to two characters: 7 becomes 07, and 13 stays 13.
                strHor = StrDup(2 - Len(intI.ToString), "0") & intI.ToString
                Try
                    dr1 = dasCdx.Tables("tabCdx").Rows(intI)

                Catch ex As Exception

                End Try
                '--- Cantidades
                strSum = "SELECT SUM(aCan) " & _
                "FROM vwCdx " & _
                "WHERE SUBSTRING(aHor, 1, 2) = " & PreparaStr(strHor) & " " & _
                "AND NOT aVod = " & PreparaStr("V")
                cmdSum = New SqlCommand(strSum, cnnBDSum)
                Try
                    decTot = cmdSum.ExecuteScalar
                Catch ex As Exception
                    decTot = 0
                End Try
                dr1.Item("aCan") = decTot
                '--- Subtotales
                strSum = "SELECT SUM(aSub) " & _
                "FROM vwCdx " & _
                "WHERE SUBSTRING(aHor, 1, 2) = " & PreparaStr(strHor) & " " & _
                "AND NOT aVod = " & PreparaStr("V")
                cmdSum = New SqlCommand(strSum, cnnBDSum)
                Try
                    decTot = cmdSum.ExecuteScalar
                Catch ex As Exception
                    decTot = 0
                End Try
                dr1.Item("aSub") = decTot
                '--- Porcentaje
                If decTot <> 0 Then
                    dr1.Item("aPor") = (decTot / decTotVta) * 100
                Else
                    dr1.Item("aPor") = 0
                End If
                intI = intI + 1
            Loop
            cnnBDSum.Close()
            cnnBDSum.Dispose()
            cnnBDPlu.Close()
            cnnBDPlu.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Expects cnnBDSum to be open already. It sets decTotCan and decTotVta from every vwCdx line
    ''' whose aVod is not 'V', and a DBNull or failing result becomes 0.
    ''' </summary>
    Private Sub Calcular_Totales()
        '--- Total de cantidad
        strSum = "SELECT SUM(aCan) " & _
            "FROM vwCdx " & _
            "WHERE NOT aVod = " & PreparaStr("V")
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            decTotCan = cmdSum.ExecuteScalar
        Catch ex As Exception
            decTotCan = 0
        End Try
        '--- Total de ventas
        strSum = "SELECT SUM(aSub) " & _
            "FROM vwCdx " & _
            "WHERE NOT aVod = " & PreparaStr("V")
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            decTotVta = cmdSum.ExecuteScalar
        Catch ex As Exception
            decTotVta = 0
        End Try
    End Sub
    ''' <summary>
    ''' Fills at most five vwTip rows with class totals. Amounts are first summed per leading PLU
    ''' digit 1 to 8, then folded into classes using the digit in mVecSup for each position.
    ''' </summary>
    Private Sub Cargar_GridTipo()
        If davCdx.Count > 0 Then
            '--- Conectar a la BD del Pdv
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            cnnBDPlu.ConnectionString = modstrcnnBDPdv
            cnnBDPlu.Open()

            '--- Calcular totales
            Calcular_Totales()
            '--- Inicializar el número de supercategoría
            For intI = 1 To 8
                decCanSup(intI) = 0
                decSubSup(intI) = 0
            Next
            '--- Calcular cantidades y importes por supercategoría
            For intSup = 1 To 8
                '--- Cantidad
                strSum = "SELECT SUM(aCan) " & _
                         "FROM vwCdx " & _
                         "WHERE SUBSTRING(aPlu,1,1) = " & PreparaStr(intSup) & " " & _
                         "AND NOT aVod = " & PreparaStr("V")
                cmdSum = New SqlCommand(strSum, cnnBDSum)
                Try
                    decTot = cmdSum.ExecuteScalar
                Catch ex As Exception
                    decTot = 0
                End Try
                decCanSup(intSup) = decTot
                '--- Importe
                strSum = "SELECT SUM(aSub) " & _
                         "FROM vwCdx " & _
                         "WHERE SUBSTRING(aPlu,1,1) = " & PreparaStr(intSup) & " " & _
                         "AND NOT aVod = " & PreparaStr("V")
                cmdSum = New SqlCommand(strSum, cnnBDSum)
                Try
                    decTot = cmdSum.ExecuteScalar
                Catch ex As Exception
                    decTot = 0
                End Try
                decSubSup(intSup) = decTot
            Next
            '--- Inicializar el número de clasificaciones
            For intI = 1 To 5
                decCanCla(intI) = 0
                decSubCla(intI) = 0
            Next
            '--- Calcular cantidades y importes por clasificación
            For intSup = 1 To 8
                '--- Identificar la clasificación
                Try
                    ' Character n of mVecSup names the class of position n. For example, if the
                    ' third character is 2, position 3 totals go into slot 3.
                    intCla = Mid(mVecSup, intSup, 1)
                Catch ex As Exception
                    intCla = 4
                End Try
                ' The class digit is 0-based and the arrays are 1-based, so digit 0 goes to slot 1
                ' and digit 4 to slot 5. A non-digit character, or a position past the end of the
                ' string, becomes 4 and so lands in slot 5. A digit above 4 points past the
                ' arrays' upper bound of 5.
                intCla = intCla + 1
                decCanCla(intCla) = decCanCla(intCla) + decCanSup(intSup)
                decSubCla(intCla) = decSubCla(intCla) + decSubSup(intSup)
            Next
            '---
            For intI = 0 To davCdx.Count - 1
                Try
                    dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                    Try
                        dr1.Item("aCan") = decCanCla(intI + 1)
                        dr1.Item("aSub") = decSubCla(intI + 1)
                        If decSubCla(intI + 1) <> 0 Then
                            ' The class amount is compared with decTotVta: 400 out of 2000 gives
                            ' aPor 20.
                            dr1.Item("aPor") = (decSubCla(intI + 1) / decTotVta) * 100
                        Else
                            dr1.Item("aPor") = 0
                        End If
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
            Next
            cnnBDSum.Close()
            cnnBDSum.Dispose()
            cnnBDPlu.Close()
            cnnBDPlu.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Looks up mNumPos in PdvPos on its own connection. When a row is read, it sets mNomPos from
    ''' the second column, trimmed, and sets bolExiste; otherwise mNomPos stays empty.
    ''' </summary>
    Private Sub Leer_Pos()
        Try
            mNomPos = ""
            bolExiste = False
            cnnBDPos.ConnectionString = modstrcnnBDPdv
            cnnBDPos.Open()
            strPos = "SELECT * FROM PdvPos WHERE PdvPos_Cve = " & PreparaStr(mNumPos)
            cmdPos = New SqlCommand(strPos, cnnBDPos)
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDPos)
            darPos = cmdPos.ExecuteReader
            If darPos.HasRows Then
                If darPos.Read Then
                    Try
                        mNomPos = darPos.GetString(1).Trim
                    Catch ex As Exception
                        mNomPos = ""
                    End Try
                    bolExiste = True
                End If
            End If
        Catch ex As Exception
        Finally
            cmdPos.Dispose()
            dapPos.Dispose()
            darPos.Close()
            cnnBDPos.Close()
            cnnBDPos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same percentage pass as Cargar_Grid for the employee groups of Rep_12 and Rep_13. The
    ''' employee name in aDes comes from the query.
    ''' </summary>
    Private Sub Cargar_GridEmp()
        If davCdx.Count > 0 Then
            '--- Conectar a la BD del Pdv
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            cnnBDPlu.ConnectionString = modstrcnnBDPdv
            cnnBDPlu.Open()
            '--- Calcular totales
            Calcular_Totales()
            '---
            For intI = 0 To davCdx.Count - 1
                Try
                    dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                    Try
                        Try
                            strCve = dr1.Item("aCve").Trim
                        Catch ex As Exception
                            strCve = ""
                        End Try
                        Try
                            decTot = dr1.Item("aSub")
                        Catch ex As Exception
                            decTot = 0
                        End Try
                        If decTotVta <> 0 Then
                            dr1.Item("aPor") = (decTot / decTotVta) * 100
                        Else
                            dr1.Item("aPor") = 0
                        End If
                        ' Leer_Plu looks up the employee key in PdvPlu and updates strDes and
                        ' bolExiste. Neither is written back to the row here, so aDes keeps the
                        ' name from the query.
                        Leer_Plu()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
            Next
            cnnBDSum.Close()
            cnnBDSum.Dispose()
            cnnBDPlu.Close()
            cnnBDPlu.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Looks up mCaj in PdvEmp on cnnBDPdv and sets mNomCaj from the second column, trimmed.
    ''' bolExiste is set only when a row is read.
    ''' </summary>
    Private Sub Leer_Caj()
        Try
            mNomCaj = ""
            bolExiste = False
            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()
            strPdv = "SELECT * FROM PdvEmp WHERE PdvEmp_Cve = " & PreparaStr(mCaj)
            cmdPdv = New SqlCommand(strPdv, cnnBDPdv)
            dapPdv.SelectCommand = New SqlCommand(strPdv, cnnBDPdv)
            darPdv = cmdPdv.ExecuteReader
            If darPdv.HasRows Then
                If darPdv.Read Then
                    Try
                        mNomCaj = darPdv.GetString(1).Trim
                    Catch ex As Exception
                        mNomCaj = ""
                    End Try
                    bolExiste = True
                End If
            End If
        Catch ex As Exception
        Finally
            cmdPdv.Dispose()
            dapPdv.Dispose()
            darPdv.Close()
            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Sums aEfeNet, a92 to a99 and aPro over vwCta rows with aStaAbi '1', limited to cashier mCaj
    ''' when intTip is 0. It opens and closes cnnBDSum itself, so no other holder of that connection
    ''' may be open when it is called.
    ''' </summary>
    Private Sub Calcular_Pagos()
        cnnBDSum.ConnectionString = modstrcnnBDPdv
        cnnBDSum.Open()

        '---
        Select Case intTip
            Case 0
                strSum = "SELECT SUM(aEfeNet) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1") & " " & _
                     "AND aCaj = " & PreparaStr(mCaj)
            Case 1
                strSum = "SELECT SUM(aEfeNet) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1")
        End Select

        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            ' Each column sum that returns DBNull fails the Decimal conversion and becomes 0, so
            ' an empty result gives 0 for every payment value.
            mdec91 = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdec91 = 0
        End Try
        '---
        Select Case intTip
            Case 0
                strSum = "SELECT SUM(a92) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1") & " " & _
                     "AND aCaj = " & PreparaStr(mCaj)
            Case 1
                strSum = "SELECT SUM(a92) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1")
        End Select
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdec92 = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdec92 = 0
        End Try
        '---
        Select Case intTip
            Case 0
                strSum = "SELECT SUM(a93) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1") & " " & _
                     "AND aCaj = " & PreparaStr(mCaj)
            Case 1
                strSum = "SELECT SUM(a93) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1")
        End Select
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdec93 = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdec93 = 0
        End Try
        '---
        Select Case intTip
            Case 0
                strSum = "SELECT SUM(a94) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1") & " " & _
                     "AND aCaj = " & PreparaStr(mCaj)
            Case 1
                strSum = "SELECT SUM(a94) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1")
        End Select
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdec94 = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdec94 = 0
        End Try
        '---
        Select Case intTip
            Case 0
                strSum = "SELECT SUM(a95) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1") & " " & _
                     "AND aCaj = " & PreparaStr(mCaj)
            Case 1
                strSum = "SELECT SUM(a95) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1")
        End Select
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdec95 = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdec95 = 0
        End Try
        '---
        Select Case intTip
            Case 0
                strSum = "SELECT SUM(a96) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1") & " " & _
                     "AND aCaj = " & PreparaStr(mCaj)
            Case 1
                strSum = "SELECT SUM(a96) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1")
        End Select
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdec96 = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdec96 = 0
        End Try
        '---
        Select Case intTip
            Case 0
                strSum = "SELECT SUM(a97) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1") & " " & _
                     "AND aCaj = " & PreparaStr(mCaj)
            Case 1
                strSum = "SELECT SUM(a97) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1")
        End Select
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdec97 = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdec97 = 0
        End Try
        '---
        Select Case intTip
            Case 0
                strSum = "SELECT SUM(a98) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1") & " " & _
                     "AND aCaj = " & PreparaStr(mCaj)
            Case 1
                strSum = "SELECT SUM(a98) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1")
        End Select
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdec98 = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdec98 = 0
        End Try
        '---
        Select Case intTip
            Case 0
                strSum = "SELECT SUM(a99) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1") & " " & _
                     "AND aCaj = " & PreparaStr(mCaj)
            Case 1
                strSum = "SELECT SUM(a99) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1")
        End Select
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdec99 = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdec99 = 0
        End Try
        '---
        Select Case intTip
            Case 0
                strSum = "SELECT SUM(aPro) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1") & " " & _
                     "AND aCaj = " & PreparaStr(mCaj)
            Case 1
                strSum = "SELECT SUM(aPro) " & _
                     "FROM vwCta " & _
                     "WHERE aStaAbi = " & PreparaStr("1")
        End Select
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            mdecPro = cmdSum.ExecuteScalar
        Catch ex As Exception
            mdecPro = 0
        End Try
        ' aPro enters the total with its sign reversed. If the other nine sums total 1000 and aPro
        ' sums to 50, mdecPagos is 950.
        mdecPro = -mdecPro

        mdecPagos = mdec91 + mdec92 + mdec93 + mdec94 + mdec95 + mdec96 + mdec97 + mdec98 + mdec99 + mdecPro
        cnnBDSum.Close()
        cnnBDSum.Dispose()
    End Sub
    ''' <summary>
    ''' Percentage pass for Rep_19. It uses its own denominator, the total aPro over vwPag, instead
    ''' of Calcular_Totales.
    ''' </summary>
    Private Sub Cargar_GridPro()
        If davCdx.Count > 0 Then
            '--- Conectar a la BD del Pdv
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            cnnBDPlu.ConnectionString = modstrcnnBDPdv
            cnnBDPlu.Open()
            '--- Calcular totales
            '--- Total de ventas
            strSum = "SELECT SUM(aPro) " & _
                "FROM vwPag "
            cmdSum = New SqlCommand(strSum, cnnBDSum)
            Try
                decTotVta = cmdSum.ExecuteScalar
            Catch ex As Exception
                decTotVta = 0
            End Try
            '---
            For intI = 0 To davCdx.Count - 1
                Try
                    dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                    Try
                        Try
                            strCve = dr1.Item("aCve").Trim
                        Catch ex As Exception
                            strCve = ""
                        End Try
                        Try
                            decTot = dr1.Item("aSub")
                        Catch ex As Exception
                            decTot = 0
                        End Try
                        If decTotVta <> 0 Then
                            dr1.Item("aPor") = (decTot / decTotVta) * 100
                        Else
                            dr1.Item("aPor") = 0
                        End If
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
            Next
            cnnBDSum.Close()
            cnnBDSum.Dispose()
            cnnBDPlu.Close()
            cnnBDPlu.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Fills each vwTpo row with quantity, amount and share for the vwCdx lines whose aTip equals
    ''' the row position plus one, excluding lines whose aVod is 'V'.
    ''' </summary>
    Private Sub Cargar_GridTpo()
        If davCdx.Count > 0 Then
            '--- Conectar a la BD del Pdv
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            cnnBDPlu.ConnectionString = modstrcnnBDPdv
            cnnBDPlu.Open()

            '--- Calcular totales
            Calcular_Totales()
            '---
            For intI = 0 To davCdx.Count - 1
                Try
                    dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                Catch ex As Exception
                End Try
                '--- Cantidades
                strSum = "SELECT SUM(aCan) " & _
                "FROM vwCdx " & _
                "WHERE aTip = " & PreparaStr(intI + 1) & " " & _
                "AND NOT aVod = " & PreparaStr("V")
                cmdSum = New SqlCommand(strSum, cnnBDSum)
                Try
                    decTot = cmdSum.ExecuteScalar
                Catch ex As Exception
                    decTot = 0
                End Try
                dr1.Item("aCan") = decTot
                '--- Subtotales
                strSum = "SELECT SUM(aSub) " & _
                "FROM vwCdx " & _
                "WHERE aTip = " & PreparaStr(intI + 1) & " " & _
                "AND NOT aVod = " & PreparaStr("V")
                cmdSum = New SqlCommand(strSum, cnnBDSum)
                Try
                    decTot = cmdSum.ExecuteScalar
                Catch ex As Exception
                    decTot = 0
                End Try
                dr1.Item("aSub") = decTot
                '--- Porcentaje
                If decTot <> 0 Then
                    dr1.Item("aPor") = (decTot / decTotVta) * 100
                Else
                    dr1.Item("aPor") = 0
                End If
            Next
            cnnBDSum.Close()
            cnnBDSum.Dispose()
            cnnBDPlu.Close()
            cnnBDPlu.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Uses cnnBDPlu, which the caller opens before its loop and closes afterwards. The reader is
    ''' closed in Finally because by default a connection carries one open reader at a time, and the
    ''' next row's lookup opens another one on the same connection.
    ''' </summary>
    Private Sub Leer_Plu()
        Try
            strDes = ""
            bolExiste = False
            ' An empty strCve becomes the bare literal NULL, and an equality test against NULL
            ' returns no row, so strDes stays empty.
            strPlu = "SELECT * FROM PdvPlu WHERE PdvPlu_Cve = " & PreparaStr(strCve)
            cmdPlu = New SqlCommand(strPlu, cnnBDPlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDPlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        ' The description is the second column of PdvPlu, read as a string and
                        ' trimmed. A DBNull or non-string value leaves strDes empty, while
                        ' bolExiste still becomes True.
                        strDes = darPlu.GetString(1).Trim
                    Catch ex As Exception
                        strDes = ""
                    End Try
                    bolExiste = True
                End If
            End If
        Catch ex As Exception
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Percentages for Rep_32 use Calcular_TotalesSku, whose total also leaves out lines without a
    ''' SKU, so the shares are taken against the same set of lines the rows come from.
    ''' </summary>
    Private Sub Cargar_GridSku()
        If davCdx.Count > 0 Then
            '--- Conectar a la BD del Pdv
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            cnnBDPlu.ConnectionString = modstrcnnBDPdv
            cnnBDPlu.Open()
            '--- Calcular totales
            Calcular_TotalesSku()
            '---
            For intI = 0 To davCdx.Count - 1
                Try
                    dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                    Try
                        Try
                            strCve = dr1.Item("aCve").Trim
                        Catch ex As Exception
                            strCve = ""
                        End Try
                        Try
                            decTot = dr1.Item("aSub")
                        Catch ex As Exception
                            decTot = 0
                        End Try
                        If decTotVta <> 0 Then
                            dr1.Item("aPor") = (decTot / decTotVta) * 100
                        Else
                            dr1.Item("aPor") = 0
                        End If
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
            Next
            cnnBDSum.Close()
            cnnBDSum.Dispose()
            cnnBDPlu.Close()
            cnnBDPlu.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Each cashier's summed aVtaTot becomes a share of SUM(aVtaNet) over vwCta: 500 out of 2500
    ''' gives aPor 20. A zero total writes 0.
    ''' </summary>
    Private Sub Cargar_Porc()
        If davCdx.Count > 0 Then
            '--- Conectar a la BD del Pdv
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            '--- Calcular Total de Cobros
            Calcular_TotalCobros()
            '--- Calcular porcentajes
            For intI = 0 To davCdx.Count - 1
                Try
                    dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                    Try
                        Try
                            decVtaNet = CDec(dr1.Item("aSub"))
                        Catch ex As Exception
                            decVtaNet = 0
                        End Try
                        If decTotPag <> 0 Then
                            dr1.Item("aPor") = (decVtaNet / decTotPag) * 100
                        Else
                            dr1.Item("aPor") = 0
                        End If
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
            Next
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End If
    End Sub


    ''' <summary>
    ''' Same as Calcular_Totales but restricted to lines with a SKU. It expects cnnBDSum to be open.
    ''' </summary>
    Private Sub Calcular_TotalesSku()
        '--- Total de cantidad
        strSum = "SELECT SUM(aCan) " & _
            "FROM vwCdx " & _
            "WHERE NOT aVod = " & PreparaStr("V") & " " & _
            "AND NOT aSku IS  NULL"
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            decTotCan = cmdSum.ExecuteScalar
        Catch ex As Exception
            decTotCan = 0
        End Try
        '--- Total de ventas
        strSum = "SELECT SUM(aSub) " & _
            "FROM vwCdx " & _
            "WHERE NOT aVod = " & PreparaStr("V") & " " & _
            "AND NOT aSku IS  NULL"
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            decTotVta = cmdSum.ExecuteScalar
        Catch ex As Exception
            decTotVta = 0
        End Try
    End Sub

    ''' <summary>
    ''' Expects cnnBDSum to be open. It leaves SUM(aVtaNet) in decTotPag, or 0 when the sum is
    ''' DBNull or the query fails.
    ''' </summary>
    Private Sub Calcular_TotalCobros()
        '--- Total de ventas
        strSum = "SELECT SUM(aVtaNet) " & _
            "FROM vwCta "
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            decTotPag = cmdSum.ExecuteScalar
        Catch ex As Exception
            decTotPag = 0
        End Try
    End Sub

    ''' <summary>
    ''' Emails each flagged employee the PDFs their aVec selects, then writes one activity log entry
    ''' listing who was processed.
    ''' </summary>
    Public Sub Enviar_ReportesPos()
        Cursor.Current = Cursors.WaitCursor

        '--- Traer informacion de los reportes por email
        modRep = 21
        ' Recipients are employees whose aAut is '7', the complement of the list in Rep_34.
        strEmp = "SELECT * FROM vwEmp  WHERE aAut = " & PreparaStr("7") & _
            " ORDER BY aCve"
        Exhibir_Emp()
        ' strVector collects the keys of every employee with an address, comma separated, for the
        ' log entry: keys 3 and 8 give 3,8.
        strVector = ""
        For intI = 0 To davEmp.Count - 1
            Try
                dr1 = dasEmp.Tables("tabEmp").Rows(intI)
                Try
                    strNumEmp = dr1.Item("aCve")
                Catch ex As Exception
                    strNumEmp = ""
                End Try
                Try
                    strVecEmp = dr1.Item("aVec")
                    ' Characters 11 to 45 of aVec hold one flag per report number, so aVec
                    ' position 20 is the flag for report 10. The 35 characters cover report
                    ' numbers 1 to 35, the reports Enviar_Email attaches.
                    strVecRep = Mid(strVecEmp, 11, 35)
                Catch ex As Exception
                    ' A missing or unreadable aVec is treated as 200 zeros. The message is then
                    ' still sent, but with no attachments.
                    strVecEmp = StrDup(200, "0")
                    strVecRep = Mid(strVecEmp, 11, 35)
                End Try
                Try
                    strEmail1 = dr1.Item("aEmail").trim
                Catch ex As Exception
                    strEmail1 = ""
                End Try
            Catch ex As Exception

            End Try
            ' Only employees with a non-empty address get a send attempt and a place in strVector.
            If strEmail1 <> "" Then
                '---
                If strVector = "" Then
                    strVector = strNumEmp
                Else
                    strVector = strVector & "," & strNumEmp
                End If
                bolInter = False
                modNombreEmpresa = modNombreEmpresa.Trim
                Enviar_Email()
                mMsgEmi = mMsgEmi.Trim
                ' bolInter is True only after Send succeeds. Any earlier failure, in building the
                ' message or in sending it, shows this notice once for that recipient.
                If bolInter = False Then
                    Beep()
                    MessageBox.Show("Hay problemas con el internet." & Chr(13) & _
                        "No se envió el correo electrónico.", _
                        "Correo electrónico no enviado...", _
                         MessageBoxButtons.OK, _
                          MessageBoxIcon.Information)
                    strMensaje = "No se envió correo.  Error en internet - Pol."
                Else
                    strMensaje = ""
                End If
            End If
        Next
        '--- Guardar actividad en la bitácora del sistema
        strTipo = "P"
        ' One log entry covers the whole run. Registra_seguridad reads strTipo and strActividad
        ' from the fields set here.
        strActividad = "Envío de reportes pos a " & strVector
        Registra_seguridad()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds one SMTP message for strEmail1 from the mSvrSmtp, mPtoSmtp, mDeEmi and mPswEmi
    ''' settings. It attaches the PDFs flagged in strVecRep and sets bolInter to True only when the
    ''' message is sent.
    ''' </summary>
    Private Sub Enviar_Email()
        Cursor.Current = Cursors.WaitCursor
        Try
            bolInter = False
            modNombreEmpresa = modNombreEmpresa.Trim
            ' mSegSmtp 1 turns SSL off, while 0 and every other value turn it on.
            intSsl = mSegSmtp
            Select Case intSsl
                Case 0
                    bolSsl = True
                Case 1
                    bolSsl = False
                Case Else
                    bolSsl = True
            End Select
            Try
                Dim servidSMTP As New System.Net.Mail.SmtpClient
                Dim correoSMTP As New System.Net.Mail.MailMessage
                Dim Adjuntar As System.Net.Mail.Attachment
                servidSMTP.Credentials = New System.Net.NetworkCredential(mDeEmi, mPswEmi)
                servidSMTP.Port = mPtoSmtp
                servidSMTP.Host = mSvrSmtp
                servidSMTP.EnableSsl = bolSsl
                '---
                correoSMTP = New System.Net.Mail.MailMessage
                With correoSMTP
                    .From = New System.Net.Mail.MailAddress(mDeEmi)
                    .To.Add(strEmail1)
                    .Subject = "Reportes Pos "
                    .Body = "Reportes Pos "
                    '--- Adjuntar documentos
                    For intRep = 1 To intMaxRep
                        If Mid(strVecRep, intRep, 1) = "1" Then
                            Asignar_Reporte()
                            ' Flag 10 gives mPathPdf followed by Reps\10_AltoMovPluPorImporte.pdf.
                            ' mPathPdf is concatenated directly, so it needs its trailing
                            ' separator.
                            strPath1 = mPathPdf & "Reps\" & strRepPos & ".pdf"
                            ' The file must already exist under mPathPdf\Reps\. A missing file,
                            ' or a report with no name, throws here and only that report is skipped.
                            Try
                                Adjuntar = New System.Net.Mail.Attachment(strPath1)
                                .Attachments.Add(Adjuntar)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                End With
                Try
                    servidSMTP.Send(correoSMTP)
                    bolInter = True
                    ' Disposing the attachments after a successful send releases the PDF files.
                    ' The message and client are disposed in Finally either way.
                    correoSMTP.Attachments.Dispose()
                Catch ex As Exception

                Finally
                    correoSMTP.Dispose()
                    servidSMTP.Dispose()
                End Try
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Maps the current intRep to the PDF base name for that report number, matching the Rep_
    ''' method of the same number. Numbers without a report get an empty name, and a value outside 1
    ''' to 35 leaves strRepPos unchanged.
    ''' </summary>
    Private Sub Asignar_Reporte()
        Select Case intRep
            Case 1
                strRepPos = "01_VentasPorSupercategoria"
            Case 2
                strRepPos = "02_VentasPorCategoria"
            Case 3
                strRepPos = "03_VentasPorSubCategoria"
            Case 4
                strRepPos = "04_VentasPorHora"
            Case 5
                strRepPos = "05_VentasPorClasificacion"
            Case 6
                strRepPos = "06_VentasPorPlu"
            Case 7
                strRepPos = ""
            Case 8
                strRepPos = ""
            Case 9
                strRepPos = ""
            Case 10
                strRepPos = "10_AltoMovPluPorImporte"
            Case 11
                strRepPos = "11_AltoMovPluPorCantidad"
            Case 12
                strRepPos = "12_VentasEmpleadoAbre"
            Case 13
                strRepPos = "13_VentasEmpeadoOrdena"
            Case 14
                strRepPos = "14_AuditoriaDeCuentas"
            Case 15
                strRepPos = ""
            Case 16
                strRepPos = "16_CortesiasDescuentos"
            Case 17
                strRepPos = "17_Cancelaciones"
            Case 18
                strRepPos = "18_Transferencias"
            Case 19
                strRepPos = "19_PropinasPorMesero"
            Case 20
                strRepPos = ""
            Case 21
                strRepPos = ""
            Case 22
                strRepPos = ""
            Case 23
                strRepPos = ""
            Case 24
                strRepPos = ""
            Case 25
                strRepPos = "25_CuentasAbiertas"
            Case 26
                strRepPos = "26_VentasPorTipo"
            Case 27
                strRepPos = "27_VentasTotales"
            Case 28
                strRepPos = ""
            Case 29
                strRepPos = "29_ImpresionDeCuentas"
            Case 30
                strRepPos = "30_EstadisticaDeVentas"
            Case 31
                strRepPos = "31_PlusTransferidos"
            Case 32
                strRepPos = "32_VentasUpcSku"
            Case 33
                strRepPos = "33_CobradoPorCajeros"
            Case 34
                strRepPos = "34_CatalogoEmpleados"
            Case 35
                strRepPos = "35_MotivosDeCancelacion"
        End Select
    End Sub

    ''' <summary>
    ''' Runs strEmp on cnnBDEmp into table tabEmp and exposes its default view through davEmp. On
    ''' failure, davEmp keeps the view it held before.
    ''' </summary>
    Private Sub Exhibir_Emp()
        Try
            cnnBDEmp.ConnectionString = modstrcnnBDPdv
            cnnBDEmp.Open()
            dapEmp.SelectCommand = New SqlCommand(strEmp, cnnBDEmp)
            dasEmp = New DataSet
            dapEmp.Fill(dasEmp, "tabEmp")
            datEmp = dasEmp.Tables("tabEmp")
            If dasEmp Is Nothing = False Then
                davEmp = New DataView
                davEmp = dasEmp.Tables("tabEmp").DefaultView
            End If
        Catch ex As Exception
        Finally
            dapEmp.Dispose()
            dasEmp.Dispose()
            cnnBDEmp.Close()
            cnnBDEmp.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Turns a value into SQL literal text. Empty or blank input gives the bare word NULL.
    ''' Otherwise single quotes are doubled, the value is trimmed and it is wrapped in quotes:
    ''' O'Hara becomes 'O''Hara', and " 12 " becomes '12'. Integer arguments such as mPtr or intSup
    ''' arrive converted to text, so -1 becomes '-1'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            PreparaStr = "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            PreparaStr = "'" & strValor.Trim & "'"
        End If
    End Function

    ''' <summary>
    ''' Copies the user key, the trimmed user name, strTipo and the trimmed strActividad onto
    ''' claRegSeg, then asks it to write the entry. The properties must be set before that call,
    ''' because it reads them.
    ''' </summary>
    Public Sub Registra_seguridad()
        '---
        claRegSeg.NumeroUsuario = modClaveUsuarioAcceso
        claRegSeg.NombreUsuario = modNombreUsuarioAcceso.Trim
        '---
        claRegSeg.Tipo = strTipo
        claRegSeg.Actividad = strActividad.Trim
        '---
        claRegSeg.Registra_Seguridad()
    End Sub
End Class
