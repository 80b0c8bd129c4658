' Builds a four-row sales comparison (day, week, month, year) and keeps the log folders, per-year
' document folders and the card-terminal tables in place. Cargar_CompVta opens two SQL Server
' connections, sums current sales from the PdvCdx table and history from AnvVtaTot, and writes the
' previous, current, difference and percentage values into davCdx. For the week row it fills the
' shared view davSum through Exhibe_Vtas, which reads the query text that Cargar_CompVta leaves in
' strSum. Verifica_Bitacora sets strPath1, strPath2 and the two file-name fields before each call
' to Proceso_Bitacora, which moves an oversized log into a dated backup copy. RevisarBDPdv creates
' the PdvEvoCfg and PdvEvoCdx tables and adds later columns, each only when the schema lacks it.
Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows 0 to 3 of davCdx are filled in that order, and the order matters: the day case sets
    ''' decDia, and the week, month and year cases add that same decDia to their current totals.
    ''' Each case stores aAnt (previous period), aAct (current), aDif (current minus previous) and
    ''' aPor (difference as a percentage of the previous).
    ''' </summary>
    Private Sub Cargar_CompVta()

        '**************************
        '*** RUTINA  Cargar_CompVta
        '***       LLENA TABLA DE COMPARATIVO DE VENTAS
        '**************************

        cnnBDSum.ConnectionString = modstrcnnBDPdv
        ' cnnBDSum reads the point-of-sale tables and cnnBDSumA reads the sales history; both stay
        ' open through the loop and are closed and disposed after it.
        cnnBDSum.Open()
        cnnBDSumA.ConnectionString = modstrcnnBDANV
        cnnBDSumA.Open()

        For intI = 0 To 3

            Try
                strPerX = davCdx(intI).Item("aPer")
            Catch ex As Exception
                strPerX = ""
            End Try

            ' Any failed query or division sets that value to 0 rather than ending the routine. A
            ' SUM over no rows returns DBNull, which cannot be assigned to a decimal, so the Catch
            ' also turns an empty period into 0.
            Select Case intI
                Case 0 'DIA

                    intDiaX = mdatFecVta.Day
                    ' On day 15 the history query asks for day 14 in yyyyMMdd form. On day 1 there
                    ' is no earlier day in the month to query, so the stored mdecVtaUltDia is used
                    ' instead.
                    If intDiaX > 1 Then

                        ' DIA ANTERIOR
                        strFechaG = Format(mdatFecVta.AddDays(-1), "yyyyMMdd")
                        strSum = "SELECT SUM(avtImp) FROM vwAnvVtaTot WHERE avtFecha = " & PreparaStr(strFechaG)
                        cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSumA)

                        Try
                            decDiaA = cmdSum.ExecuteScalar
                        Catch ex As Exception
                            decDiaA = 0
                        End Try

                    Else
                        decDiaA = mdecVtaUltDia
                    End If

                    ' DIA ACTUAL
                    strSum = "SELECT SUM(PdvCdx_Sub) AS aSub, PdvCdx_Fwd, PdvCdx_Vod FROM   PdvCdx " & _
                             " GROUP BY PdvCdx_Fwd, PdvCdx_Vod HAVING (NOT (PdvCdx_Vod = 'V')) AND (NOT (PdvCdx_Fwd = 'f'))"
                    ' The query groups by the two flags and drops rows marked 'V' or 'f'.
                    ' ExecuteScalar keeps only the first column of the first row, so decDia is
                    ' that group's aSub.
                    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)

                    Try
                        decDia = cmdSum.ExecuteScalar
                    Catch ex As Exception
                        decDia = 0
                    End Try

                    ' Example: previous 200 and current 250 give a difference of 50 and a
                    ' percentage of 50 / 200 * 100 = 25. A previous value of 0 makes the decimal
                    ' division throw, and the Catch stores 0.
                    decDif = decDia - decDiaA

                    Try
                        decPor = (decDif / decDiaA) * 100
                    Catch ex As Exception
                        decPor = 0
                    End Try

                    davCdx(intI).Item("aAnt") = decDiaA
                    davCdx(intI).Item("aAct") = decDia
                    davCdx(intI).Item("aDif") = decDif
                    davCdx(intI).Item("aPor") = decPor

                Case 1 'SEMANA

                    ' SET DATEFIRST 1 makes the server's WEEK start on Monday, so avtDia holds a
                    ' week number that matches DatePart with FirstDayOfWeek.Monday below.
                    strSum = "SET DATEFIRST 1; SELECT  AnvVtaTot_Fecha AS avtFecha," & _
                             " AnvVtaTot_Importe AS avtImp," & _
                             " { fn WEEK(AnvVtaTot_Fecha) } AS avtDia" & _
                             " FROM AnvVtaTot"
                    ' Exhibe_Vtas runs the text just placed in strSum and replaces davSum with its
                    ' rows; both loops below scan that view.
                    Exhibe_Vtas()

                    intSem = DatePart(DateInterval.WeekOfYear, mdatFecVta, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)

                    ' Week 1 has no earlier week in the year to add up, so the stored
                    ' mdecVtaUltSem is used instead. Otherwise every history row whose week number
                    ' is one less is added up.
                    If intSem > 1 Then
                        ' SEMANA ANTERIOR
                        intSem = intSem - 1
                        decSemA = 0
                        For intJ = 0 To davSum.Count - 1
                            If davSum(intJ).Item("avtDia") = intSem Then      'SEMANA ANTERIOR DEL AÑO ANTERIOR
                                decSemA = decSemA + davSum(intJ).Item("avtImp")
                            End If
                        Next

                    Else
                        decSemA = mdecVtaUltSem
                    End If

                    ' SEMANA ACTUAL

                    intSem = DatePart(DateInterval.WeekOfYear, mdatFecVta, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
                    ' The week number is worked out again because the branch above may have
                    ' lowered intSem by one.
                    decSem = 0
                    For intJ = 0 To davSum.Count - 1
                        If davSum(intJ).Item("avtDia") = intSem Then      'SEMANA ACTUAL DEL AÑO ACTUAL
                            decSem = decSem + davSum(intJ).Item("avtImp")
                        End If
                    Next

                    ' SUMA SEMANA ACTUAL LO VENDIDO HOY
                    decSem = decSem + decDia

                    ' decSem already includes today's decDia from row 0, since the history table
                    ' is summed without it.
                    decDif = decSem - decSemA
                    Try
                        decPor = (decDif / decSemA) * 100

                    Catch ex As Exception
                        decPor = 0
                    End Try

                    davCdx(intI).Item("aAnt") = decSemA
                    davCdx(intI).Item("aAct") = decSem
                    davCdx(intI).Item("aDif") = decDif
                    davCdx(intI).Item("aPor") = decPor

                Case 2 'MES


                    intMes = mdatFecVta.Month
                    ' In January (month 1) the stored mdecVtaUltMes is used. Otherwise the history
                    ' is summed for the month before.
                    If intMes > 1 Then
                        ' MES ANTERIOR
                        intMes = intMes - 1

                        strSum = "SELECT SUM(AnvVtaTot_Importe) AS avtImp FROM AnvVtaTot" & _
                                                 " WHERE MONTH(AnvVtaTot_Fecha) = " & PreparaStr(intMes)
                        cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSumA)

                        Try
                            decMesA = cmdSum.ExecuteScalar
                        Catch ex As Exception
                            decMesA = 0
                        End Try

                    Else
                        decMesA = mdecVtaUltMes
                    End If

                    ' MES ACTUAL
                    intMes = mdatFecVta.Month
                    ' The month filter compares MONTH() only, and the id goes into the SQL text
                    ' through PreparaStr.
                    strSum = "SELECT SUM(AnvVtaTot_Importe) AS avtImp FROM AnvVtaTot" & _
                                                " WHERE MONTH(AnvVtaTot_Fecha) = " & PreparaStr(intMes)
                    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSumA)

                    Try
                        decMes = cmdSum.ExecuteScalar
                    Catch ex As Exception
                        decMes = 0
                    End Try

                    ' SUMA HOY
                    decMes = decMes + decDia

                    ' Same difference and percentage steps as the day row, with decMes already
                    ' holding today's sales.
                    decDif = decMes - decMesA
                    Try
                        decPor = (decDif / decMesA) * 100
                    Catch ex As Exception
                        decPor = 0
                    End Try

                    davCdx(intI).Item("aAnt") = decMesA
                    davCdx(intI).Item("aAct") = decMes
                    davCdx(intI).Item("aDif") = decDif
                    davCdx(intI).Item("aPor") = decPor

                Case 3 ' ANUAL

                    ' AÑO ANTERIOR
                    decAnuA = mdecVtaUltAno

                    ' AÑO ACTUAL
                    strSum = "SELECT SUM(AnvVtaTot_Importe) AS avtImp FROM AnvVtaTot"
                    ' The previous year always comes from mdecVtaUltAno. The current year is the
                    ' sum of every AnvVtaTot row plus today's decDia.
                    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSumA)

                    Try
                        decAnu = cmdSum.ExecuteScalar
                    Catch ex As Exception
                        decAnu = 0
                    End Try

                    ' SUMA HOY
                    decAnu = decAnu + decDia

                    decDif = decAnu - decAnuA
                    Try
                        decPor = (decDif / decAnuA) * 100
                    Catch ex As Exception
                        decPor = 0
                    End Try

                    davCdx(intI).Item("aAnt") = decAnuA
                    davCdx(intI).Item("aAct") = decAnu
                    davCdx(intI).Item("aDif") = decDif
                    davCdx(intI).Item("aPor") = decPor

            End Select

        Next

        ' Both connections are opened and closed inside this routine, so each call needs the two
        ' connection strings again.
        cnnBDSum.Close()
        cnnBDSum.Dispose()
        cnnBDSumA.Close()
        cnnBDSumA.Dispose()

    End Sub

    ''' <summary>
    ''' Runs the query left in strSum on cnnBDSumA, which must already be open, and sets davSum to
    ''' the default view of the resulting table. A failure is written to the error log with the
    ''' routine name in front.
    ''' </summary>
    Private Sub Exhibe_Vtas()

        '**************************
        '*** RUTINA Exhibe_Vtas
        '***       EXHIBE VENTAS A ANTERIOR
        '**************************

        Try

            ' The adapter reuses cnnBDSumA as it is. Fill leaves a connection open when it was
            ' open before, so Cargar_CompVta can keep running queries on it afterwards.
            dapSum.SelectCommand = New SqlClient.SqlCommand(strSum, cnnBDSumA)
            dasSum = New DataSet
            dapSum.Fill(dasSum, "tabSum")
            datSum = dasSum.Tables("tabSum")

            ' davSum is the table's own DefaultView, so it still reads the rows after dasSum is
            ' disposed in Finally.
            If Not dasSum Is Nothing Then
                davSum = New DataView
                davSum = dasSum.Tables("tabSum").DefaultView
            End If

        Catch ex As Exception
            strMsgLog = "Exhibe_Vtas - " & ex.Message
            Grabar_ErrLog()
            ' A failed Fill leaves an empty view, not the rows of an earlier query.
            davSum = New DataView
        Finally
            ' Finally runs on success and on failure, so the adapter and data set are released
            ' either way.
            dapSum.Dispose()
            dasSum.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Both paths start with the first two characters of the current directory, the drive such as
    ''' "C:", so the folders sit at the root of the drive the program runs from. The backup folder
    ''' is created if missing, and a creation failure is ignored.
    ''' </summary>
    Private Sub Verifica_Bitacora()

        '**************************
        '*** RUTINA Verifica_Bitacora
        '***       CREA CARPETA Y ARCHIVO DE BITACORAS
        '**************************

        strPath1 = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv"
        ' Creating the BitacoraBak subfolder also creates the parent Pdv folder when it is
        ' missing.
        strPath2 = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\BitacoraBak"

        If Not IO.Directory.Exists(strPath2) Then
            Try
                IO.Directory.CreateDirectory(strPath2)
            Catch ex As Exception
            End Try
        End If

        'INICIO BITACORA SVRPDV
        strArchBitacora1 = "Bitacora_SvrPdv.log"
        ' Month and day are zero-padded, so March 5 appends "0305" after the year.
        strArchBitacora2 = "Bitacora_SvrPdv" & Format(Today, "yyyyMMdd") & ".log"
        ' Proceso_Bitacora reads strArchBitacora1 and strArchBitacora2, so each pair must be set
        ' right before its call. Seven logs are processed in this way.
        Proceso_Bitacora()
        'FIN BITACORA SVRPDV

        'INICIO BITACORA SVRCMD
        strArchBitacora1 = "Bitacora_SvrCmd.log"
        strArchBitacora2 = "Bitacora_SvrCmd" & Format(Today, "yyyyMMdd") & ".log"
        Proceso_Bitacora()
        'FIN BITACORA SVRCMD

        'INICIO BITACORA CIERRE
        strArchBitacora1 = "Bitacora_Cierre.log"
        strArchBitacora2 = "Bitacora_Cierre" & Format(Today, "yyyyMMdd") & ".log"
        Proceso_Bitacora()
        'FIN BITACORA CIERRE


        'INICIO BITACORA COMUNICACION ELECTRONICOS
        strArchBitacora1 = "Bitacora_CmdEle.log"
        strArchBitacora2 = "Bitacora_CmdEle" & Format(Today, "yyyyMMdd") & ".log"
        Proceso_Bitacora()
        'FIN BITACORA COMUNICACION ELECTRONICOS

        'INICIO BITACORA ANVONLINE
        strArchBitacora1 = "Bitacora_Anv.log"
        strArchBitacora2 = "Bitacora_Anv" & Format(Today, "yyyyMMdd") & ".log"
        Proceso_Bitacora()
        'FIN BITACORA ANVONLINE

        'INICIO BITACORA AVANTE
        strArchBitacora1 = "Bitacora_Avt.log"
        strArchBitacora2 = "Bitacora_Avt" & Format(Today, "yyyyMMdd") & ".log"
        Proceso_Bitacora()
        'FIN BITACORA AVANTE

        'INICIO BITACORA IAR
        strArchBitacora1 = "Bitacora_Iar.log"
        strArchBitacora2 = "Bitacora_Iar" & Format(Today, "yyyyMMdd") & ".log"
        Proceso_Bitacora()
        'FIN BITACORA IAR
    End Sub

    ''' <summary>
    ''' A log is only moved when its size in MB is above intMaxTam. It is copied to the dated name
    ''' in the backup folder, and the original is deleted only once the copy exists, so the next
    ''' writes start a new file. Every error is ignored.
    ''' </summary>
    Private Sub Proceso_Bitacora()

        '**************************
        '*** RUTINA Proceso_Bitacora
        '***       VERIFICA TAMAÑO DE BITACORAS
        '**************************

        Try

            ' strArch1 is the live log in strPath1 and strArch2 its dated copy in strPath2, both
            ' taken from fields set by the caller.
            strArch1 = strPath1 & "\" & strArchBitacora1
            strArch2 = strPath2 & "\" & strArchBitacora2

            If IO.File.Exists(strArch1) Then

                Dim fiArch1 As New IO.FileInfo(strArch1)

                ' Sizes of 1 MB or less count as 0. Example: 5,242,880 bytes is 5120 KB, which is
                ' above 1024, so decTamArch = 5.00.
                If fiArch1.Length / 1024 > 1024 Then
                    decTamArch = Math.Round(fiArch1.Length / 1024 / 1024, 2)
                Else
                    decTamArch = 0
                End If

                If decTamArch > intMaxTam Then

                    Try
                        ' Deleting only after the copy is found on disk means a failed copy never
                        ' loses the log.
                        FileCopy(strArch1, strArch2)

                        If IO.File.Exists(strArch2) Then
                            Try
                                Kill(strArch1)
                            Catch ex As Exception
                            End Try
                        End If

                    Catch ex As Exception
                    End Try

                End If

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns True after every check and change has run, and False on any exception. Each
    ''' statement runs on its own without a transaction, so changes made before an error stay in the
    ''' database.
    ''' </summary>
    Public Function RevisarBDPdv() As Boolean
        Dim sqlCn As New SqlClient.SqlConnection
        Try

            Dim sqlCmd As New SqlClient.SqlCommand
            Dim strSQL As String

            sqlCn = New SqlClient.SqlConnection
            sqlCn.ConnectionString = modstrcnnBDPdv
            sqlCn.Open()
            sqlCmd.Connection = sqlCn

            ' The Columns schema holds one row per column of every table, so a table name missing
            ' from it means the table does not exist.
            Dim dtDocs As DataTable = sqlCn.GetSchema("Columns")


            ' The table and one default configuration row are created in a single batch, so a new
            ' table always starts with one row.
            If dtDocs.Select("TABLE_NAME = 'PdvEvoCfg'").Length = 0 Then
                strSQL = " CREATE TABLE [PdvEvoCfg] ( " & _
                   "   [PdvEvoCfg_POS] VARCHAR( 10 ), " & _
                   "   [PdvEvoCfg_IP] VARCHAR ( 20 ), " & _
                   "   [PdvEvoCfg_Puerto] VARCHAR ( 10 ), " & _
                   "   [PdvEvoCfg_Timeout] VARCHAR ( 10 ), " & _
                   "   [PdvEvoCfg_Llave] VARCHAR ( 50 ), " & _
                   "   [PdvEvoCfg_NegocioPesos] VARCHAR ( 20 ), " & _
                   "   [PdvEvoCfg_NegocioDolares] VARCHAR ( 20 ), " & _
                   "   [PdvEvoCfg_TerminalPesos] VARCHAR ( 20 ), " & _
                   "   [PdvEvoCfg_TerminalDolares] VARCHAR ( 20 ), " & _
                   "   [PdvEvoCfg_SocketIP] VARCHAR ( 20 ), " & _
                   "   [PdvEvoCfg_SocketPort] VARCHAR ( 10 ), " & _
                   "   [PdvEvoCfg_HTTP_Address] VARCHAR ( 20 ), " & _
                   "   [PdvEvoCfg_HTTP_Port] VARCHAR ( 10 ), " & _
                   "   [PdvEvoCfg_TerminalCOM] VARCHAR ( 10 ), " & _
                   "   [PdvEvoCfg_Cashback] VARCHAR ( 10 ), " & _
                   "   [PdvEvoCfg_Puerto_Update] VARCHAR ( 10 ), " & _
                   "   [PdvEvoCfg_IP_2] VARCHAR ( 20 ), " & _
                   "   [PdvEvoCfg_Puerto_2] VARCHAR ( 10 ), " & _
                   "   [PdvEvoCfg_Usuario] VARCHAR ( 20 ), " & _
                   "   [PdvEvoCfg_Contraseña] VARCHAR ( 20 )" & _
                   ") ;" & vbCrLf & _
                   "INSERT INTO PdvEvoCfg (" & _
                   "    PdvEvoCfg_POS," & _
                   "    PdvEvoCfg_IP," & _
                   "    PdvEvoCfg_Puerto," & _
                   "    PdvEvoCfg_Timeout," & _
                   "    PdvEvoCfg_Llave," & _
                   "    PdvEvoCfg_NegocioPesos," & _
                   "    PdvEvoCfg_NegocioDolares," & _
                   "    PdvEvoCfg_TerminalPesos," & _
                   "    PdvEvoCfg_TerminalDolares," & _
                   "    PdvEvoCfg_SocketIP," & _
                   "    PdvEvoCfg_SocketPort," & _
                   "    PdvEvoCfg_HTTP_Address," & _
                   "    PdvEvoCfg_HTTP_Port," & _
                   "    PdvEvoCfg_TerminalCOM," & _
                   "    PdvEvoCfg_Cashback," & _
                   "    PdvEvoCfg_Puerto_Update," & _
                   "    PdvEvoCfg_IP_2," & _
                   "    PdvEvoCfg_Puerto_2," & _
                   "    PdvEvoCfg_Usuario," & _
                   "    PdvEvoCfg_Contraseña" & _
                   ")" & _
                   "VALUES" & _
                   "    (" & _
                   "    '00'," & _
                   "    '127.0.0.1'," & _
                   "    '30001'," & _
                   "    '40000'," & _
                   "    '12345678901234567890123456789012'," & _
                   "    'QA000003'," & _
                   "    'QA000003'," & _
                   "    'QA000003-12'," & _
                   "    'QA000003-12'," & _
                   "    '127.0.0.1'," & _
                   "    '11000'," & _
                   "    '127.0.0.1'," & _
                   "    '8081'," & _
                   "    '5'," & _
                   "    '0'," & _
                   "    '30002'," & _
                   "    '127.0.0.1'," & _
                   "    '11000'," & _
                   "    'qa000003-12'," & _
                   "    'PASSWORD'" & _
                   "    );"

                sqlCmd.CommandText = strSQL
                sqlCmd.ExecuteNonQuery()
            End If

            ' The schema is read again after each change so that the checks below see the tables
            ' that were just created.
            dtDocs = sqlCn.GetSchema("Columns")
            If dtDocs.Select("TABLE_NAME = 'PdvEvoCdx'").Length = 0 Then
                strSQL = "CREATE TABLE [PdvEvoCdx] ( " & _
                "   [PdvEvoCdx_id] INT IDENTITY(1,1) NOT NULL, " & _
                "   [PdvEvoCdx_CtaPtr] INT, " & _
                "   [PdvEvoCdx_POS] VARCHAR ( 30 ), " & _
                "   [PdvEvoCdx_Cajero] VARCHAR ( 30 ), " & _
                "   [PdvEvoCdx_Cuenta] VARCHAR ( 30 ), " & _
                "   [PdvEvoCdx_Folio] INT, " & _
                "   [PdvEvoCdx_NoSeguimiento] BIGINT, " & _
                "   [PdvEvoCdx_Fec] DATETIME DEFAULT getdate() NOT NULL, " & _
                "   [PdvEvoCdx_Doc] VARCHAR ( 30 ), " & _
                "   [PdvEvoCdx_DocDes] VARCHAR ( 80 ), " & _
                "   [PdvEvoCdx_trn_internal_respcode] SMALLINT, " & _
                "   [PdvEvoCdx_trn_msg_host] TEXT, " & _
                "   [PdvEvoCdx_trn_reauths] VARCHAR ( 30 ), " & _
                "   [PdvEvoCdx_trn_id] BIGINT, " & _
                "   [PdvEvoCdx_trn_internal_mer_id] VARCHAR ( 16 ), " & _
                "   [PdvEvoCdx_trn_internal_ter_id] VARCHAR ( 16 ), " & _
                "   [PdvEvoCdx_trn_key] VARCHAR ( 12 ), " & _
                "   [PdvEvoCdx_trn_external_mer_id] VARCHAR ( 16 ), " & _
                "   [PdvEvoCdx_trn_external_ter_id] VARCHAR ( 16 ), " & _
                "   [PdvEvoCdx_trn_pro_id] VARCHAR ( 30 ), " & _
                "   [PdvEvoCdx_trn_amount] DECIMAL(10,4), " & _
                "   [PdvEvoCdx_trn_tip_amount] DECIMAL(10,4), " & _
                "   [PdvEvoCdx_trn_cashback_amount] DECIMAL(10,4), " & _
                "   [PdvEvoCdx_trn_auth_code] VARCHAR ( 6 ), " & _
                "   [PdvEvoCdx_trn_aco_id] VARCHAR ( 20 ), " & _
                "   [PdvEvoCdx_trn_pro_name] VARCHAR ( 80 ), " & _
                "   [PdvEvoCdx_trn_qty_pay] INT, " & _
                "   [PdvEvoCdx_trn_bat_number_external] VARCHAR ( 30 ), " & _
                "   [PdvEvoCdx_trn_cardholder_name] VARCHAR ( 100 ), " & _
                "   [PdvEvoCdx_trn_host_date] VARCHAR ( 10 ), " & _
                "   [PdvEvoCdx_trn_host_hour] VARCHAR ( 8 ), " & _
                "   [PdvEvoCdx_trn_type_id] BIGINT, " & _
                "   [PdvEvoCdx_trn_subtype_id] BIGINT, " & _
                "   [PdvEvoCdx_trn_fechaTrans] VARCHAR ( 30 ), " & _
                "   [PdvEvoCdx_trn_input_mode] INT, " & _
                "   [PdvEvoCdx_mer_legend1] VARCHAR ( 80 ), " & _
                "   [PdvEvoCdx_mer_legend2] VARCHAR ( 80 ), " & _
                "   [PdvEvoCdx_mer_legend3] VARCHAR ( 80 ), " & _
                "   [PdvEvoCdx_trn_pre_type] INT, " & _
                "   [PdvEvoCdx_trn_cur_id1] INT, " & _
                "   [PdvEvoCdx_trn_referencia_1] VARCHAR ( 50 ), " & _
                "   [PdvEvoCdx_trn_referencia_2] VARCHAR ( 50 ), " & _
                "   [PdvEvoCdx_trn_referencia_3] VARCHAR ( 50 ), " & _
                "   [PdvEvoCdx_trn_cur_id] VARCHAR ( 30 ), " & _
                "   [PdvEvoCdx_trn_fe] INT, " & _
                "   [PdvEvoCdx_trn_AID] VARCHAR ( 30 ), " & _
                "   [PdvEvoCdx_trn_assembly] VARCHAR ( 30 ), " & _
                "   [PdvEvoCdx_trn_trama] TEXT " & _
                ");"
                sqlCmd.CommandText = strSQL
                sqlCmd.ExecuteNonQuery()
            End If

            dtDocs = sqlCn.GetSchema("Columns")
            ' Each added column is checked by name and table, so running this again never adds a
            ' column twice.
            If dtDocs.Select("COLUMN_NAME = 'PdvEvoCdx_trn_string_respuesta' AND TABLE_NAME = 'PdvEvoCdx'").Length = 0 Then
                strSQL = "ALTER TABLE [PdvEvoCdx] ADD [PdvEvoCdx_trn_string_respuesta] TEXT;"
                sqlCmd.CommandText = strSQL
                sqlCmd.ExecuteNonQuery()
            End If
            ' Uses the schema read above, which is still valid because the statement before it
            ' added a different column.
            If dtDocs.Select("COLUMN_NAME = 'PdvEvoCdx_trn_fii' AND TABLE_NAME = 'PdvEvoCdx'").Length = 0 Then
                strSQL = "ALTER TABLE [PdvEvoCdx] ADD [PdvEvoCdx_trn_fii] VARCHAR ( 10 );"
                sqlCmd.CommandText = strSQL
                sqlCmd.ExecuteNonQuery()
            End If

            dtDocs = sqlCn.GetSchema("Columns")
            If dtDocs.Select("COLUMN_NAME = 'PdvEvoCfg_TunnelTimeout' AND TABLE_NAME = 'PdvEvoCfg'").Length = 0 Then
                ' NOT NULL with DEFAULT(65000) fills the new column with 65000 in rows that
                ' already exist, including the seeded configuration row.
                strSQL = "ALTER TABLE [PdvEvoCfg] ADD [PdvEvoCfg_TunnelTimeout] INT NOT NULL DEFAULT(65000);"
                sqlCmd.CommandText = strSQL
                sqlCmd.ExecuteNonQuery()
            End If

            sqlCn.Close()
            sqlCn.Dispose()

            Return True

        Catch ex As Exception
            ' The connection created at the top is closed here too, whatever step failed.
            sqlCn.Close()
            sqlCn.Dispose()
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Makes sure the year folder strAnoX exists under SierraDocs\Pdv\Pdf\Notas on the current
    ''' drive. strAnoX must be set before the call, and a failed creation is ignored.
    ''' </summary>
    Private Sub Verifica_CarpNotas()

        strPath = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\Notas\" & strAnoX

        If Not IO.Directory.Exists(strPath) Then

            Try
                IO.Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try

        End If


    End Sub

    ''' <summary>
    ''' Same as Verifica_CarpNotas but for the Cs folder at the drive root, one subfolder per
    ''' strAnoX.
    ''' </summary>
    Private Sub Verifica_CarpCs()

        strPath = Mid(CurDir(), 1, 2) & "\Cs\" & strAnoX

        If Not IO.Directory.Exists(strPath) Then

            Try
                IO.Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Appends one row to davPag2 using the shared fields strPluX, strNomLx, intCanx and decNetx,
    ''' which the caller must set first. Any error is shown in a message box and no row is added.
    ''' </summary>
    Private Sub Asignar_vista2()

        Try

            Dim drwNewRow As DataRowView
            ' AddNew creates a pending row in the view, and EndEdit commits it to the underlying
            ' table.
            drwNewRow = davPag2.AddNew

            With drwNewRow
                .BeginEdit()
                .Item("aPlu") = strPluX
                .Item("aNoml") = strNomLx
                .Item("aCan") = intCanx
                .Item("aNet") = decNetx
                ' The dollar, amount, exchange and rate columns always start at zero for rows
                ' added here.
                .Item("aDls") = 0
                .Item("aImp") = 0
                .Item("aCam") = 0
                .Item("aTca") = 0
                .EndEdit()
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

End Class
