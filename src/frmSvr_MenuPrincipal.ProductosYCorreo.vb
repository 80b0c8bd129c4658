' Fills computed columns of the report grid rows in the tabCdx table of dasCdx from SQL Server
' views, and emails each employee the report PDFs scheduled for them. Each grid loader opens the
' shared connections and stores a grand total in a shared field. It then walks the rows and writes
' aPor as that row's share of the total in percent. Leer_Plu and Leer_Sku expect cnnBDPlu to be
' open and strCve to be set, and hand results back through strDes, bolExiste and related fields.
' Enviar_ReportesPos calls Enviar_Email once per employee, which uses Asignar_Reporte to turn each
' flagged position into a PDF file name.
Imports System.Data.SqlClient 'IMPORTS DE CONEXIÓN A DATOS EN SQL SERVER
Imports System.Net.Mail

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

    '10mar09


    Private Sub Cargar_GridPro()
        '03/09/2009 Para obtener el total de la sumatoria de todos los renglones del grid
        If davCdx.Count > 0 Then
            ' Recomputes only aPor for each row. The grand total is SUM(aPro) over vwPag, and each
            ' row's share uses the aSub already stored in the row. Example: aSub 250 against a
            ' total of 1000 gives aPor 25. Nothing runs when davCdx is empty.
            Try
                Try
                    ' Both connections take the same connection string, and the Finally block
                    ' closes and disposes them whether opening or any query fails.
                    cnnBDSum.ConnectionString = modstrcnnBDPdv
                    cnnBDSum.Open()
                    cnnBDPlu.ConnectionString = modstrcnnBDPdv
                    cnnBDPlu.Open()

                    strSum = "SELECT SUM(aPro) FROM vwPag "
                    cmdSum = New SqlCommand(strSum, cnnBDSum)
                    Try
                        ' When the view has no rows SUM returns NULL, CDec throws on DBNull and
                        ' the total falls back to 0, which then forces every aPor to 0 below.
                        decTotVta = CDec(cmdSum.ExecuteScalar) 'Directamente el total
                    Catch ex As Exception
                        decTotVta = 0
                    End Try

                    ' The count comes from davCdx while each row is taken by index from the tabCdx
                    ' table of dasCdx.
                    For intI = 0 To davCdx.Count - 1
                        Try
                            dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                            Try
                                Try
                                    ' A blank or unreadable key becomes an empty string, and any
                                    ' failure on one row is swallowed so the loop goes on with the
                                    ' next.
                                    strCve = dr1.Item("aCve").Trim()
                                Catch ex As Exception
                                    strCve = ""
                                End Try
                                Try
                                    decTot = CDec(dr1.Item("aSub"))
                                Catch ex As Exception
                                    decTot = 0
                                End Try

                                ' Guards the division, since dividing a Decimal by zero would
                                ' raise an exception.
                                If Not decTotVta = 0 Then
                                    dr1.Item("aPor") = (decTot / decTotVta) * 100
                                Else
                                    dr1.Item("aPor") = 0
                                End If
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                    Next

                Catch ex As Exception
                    ' Errors from opening a connection or from the total query are logged through
                    ' Grabar_ErrLog with the method name as prefix, and the remaining rows are
                    ' left untouched.
                    strMsgLog = "Cargar_GridPro - " & ex.Message
                    Grabar_ErrLog()
                End Try
            Finally
                cnnBDSum.Close()
                cnnBDSum.Dispose()
                cnnBDPlu.Close()
                cnnBDPlu.Dispose()
            End Try
        End If
    End Sub

    Private Sub Cargar_GridTpo()
        'Para calcular los renglones del grid
        If davCdx.Count > 0 Then
            ' Rebuilds aCan, aSub and aPor for each row from vwCdx, one row per type. Row index i
            ' is matched to aTip = i + 1, so the first grid row holds type 1, the second type 2,
            ' and so on.
            Try
                Try
                    cnnBDSum.ConnectionString = modstrcnnBDPdv
                    cnnBDSum.Open()
                    cnnBDPlu.ConnectionString = modstrcnnBDPdv
                    cnnBDPlu.Open()
                    ' Runs before the loop, so the aPor values use decTotVta as Calcular_Totales
                    ' leaves it.
                    Calcular_Totales()

                    For intI = 0 To davCdx.Count - 1
                        Try
                            dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                        Catch ex As Exception
                        End Try

                        ' Both queries exclude rows with aVod 'V', plu codes beginning with the
                        ' four listed prefixes, and aFwdCdx equal to 'f'. This one also groups on
                        ' character 47 of aVecPlu and keeps only the '0' group, so aCan counts
                        ' only items whose 47th character is '0'. ExecuteScalar returns the first
                        ' column of that single group.
                        strSum = "SELECT SUM(aCan), SUBSTRING(aVecPlu, 47, 1) FROM vwCdx WHERE aTip = " & PreparaStr((intI + 1)) & _
                                        " AND (NOT (aVod = 'V'))" & _
                                        " AND (NOT (SUBSTRING(aPlu, 1, 4) = '8893'))" & _
                                        " AND (NOT (SUBSTRING(aPlu, 1, 4) = '8894'))" & _
                                        " AND (NOT (SUBSTRING(aPlu, 1, 4) = '8897'))" & _
                                        " AND (NOT (SUBSTRING(aPlu, 1, 4) = '8898')) AND (NOT aFwdCdx = " & PreparaStr("f") & ")" & _
                                        " GROUP BY SUBSTRING(aVecPlu, 47, 1)" & _
                                        " HAVING (SUBSTRING(aVecPlu, 47, 1) = '0')"
                        cmdSum = New SqlCommand(strSum, cnnBDSum)
                        Try
                            ' No matching group yields no row, and CDec of Nothing gives 0. A NULL
                            ' sum makes CDec throw, and the catch sets 0.
                            decTot = CDec(cmdSum.ExecuteScalar) 'Directamente el total
                        Catch ex As Exception
                            decTot = 0
                        End Try
                        dr1.Item("aCan") = decTot

                        ' The subtotal has no character-47 filter, so aSub covers every item of
                        ' the type while aCan may count fewer.
                        strSum = "SELECT SUM(aSub) FROM vwCdx WHERE aTip = " & PreparaStr((intI + 1)) & _
                                        " AND (NOT (aVod = 'V'))" & _
                                        " AND (NOT (SUBSTRING(aPlu, 1, 4) = '8893'))" & _
                                        " AND (NOT (SUBSTRING(aPlu, 1, 4) = '8894'))" & _
                                        " AND (NOT (SUBSTRING(aPlu, 1, 4) = '8897'))" & _
                                        " AND (NOT (SUBSTRING(aPlu, 1, 4) = '8898')) AND (NOT aFwdCdx = " & PreparaStr("f") & ")"
                        cmdSum = New SqlCommand(strSum, cnnBDSum)
                        Try
                            decTot = CDec(cmdSum.ExecuteScalar) 'Directamente el total
                        Catch ex As Exception
                            decTot = 0
                        End Try
                        dr1.Item("aSub") = decTot

                        ' Example: a type subtotal of 300 against a decTotVta of 1200 gives aPor
                        ' 25.
                        If Not decTotVta = 0 Then
                            dr1.Item("aPor") = (decTot / decTotVta) * 100
                        Else
                            dr1.Item("aPor") = 0
                        End If

                    Next
                Catch ex As Exception
                    strMsgLog = "Cargar_GridTpo - " & ex.Message
                    Grabar_ErrLog()
                End Try
            Finally
                cnnBDSum.Close()
                cnnBDSum.Dispose()
                cnnBDPlu.Close()
                cnnBDPlu.Dispose()
            End Try
        End If
    End Sub

    Private Sub Leer_Plu()
        'Para leer info en la bd
        Try
            ' Results are reset first, so a failed or empty lookup leaves strDes empty and
            ' bolExiste False.
            strDes = "" : bolExiste = False
            ' Looks up the product named by strCve, which is concatenated into the SQL through
            ' PreparaStr.
            strPlu = "SELECT * FROM PdvPlu WHERE PdvPlu_Cve = " & PreparaStr(strCve)
            cmdPlu = New SqlCommand(strPlu, cnnBDPlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDPlu)
            darPlu = cmdPlu.ExecuteReader
            ' Reads only the first matching row. Columns are taken by ordinal (1, 2 and 14), so
            ' these reads depend on the column order of PdvPlu.
            If darPlu.HasRows AndAlso darPlu.Read Then
                Try
                    strDes = darPlu.GetString(1).Trim()
                Catch ex As Exception
                    strDes = ""
                End Try
                Try
                    strDesC = darPlu.GetString(2).Trim
                Catch ex As Exception
                    strDesC = ""
                End Try
                Try
                    ' A NULL vector makes GetString throw, and a 200-character string of zeros is
                    ' used instead, so later Mid calls on it still find characters.
                    strVecPlu = darPlu.GetString(14).Trim()
                Catch ex As Exception
                    strVecPlu = StrDup(200, "0")
                End Try
                bolExiste = True
            End If
        Catch ex As Exception
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            ' The reader is closed in Finally because the connection stays open for the next
            ' lookup, and another reader cannot run on it while this one is open.
            If Not darPlu Is Nothing Then darPlu.Close()
        End Try
    End Sub

    Private Sub Leer_Sku()
        'Para leer info en la bd
        Try
            strDes = "" : bolExiste = False
            ' Follows the same pattern as Leer_Plu against PdvSku, returning only the description
            ' from column 1.
            strPlu = "SELECT * FROM PdvSku WHERE PdvSku_Cve = " & PreparaStr(strCve)
            cmdPlu = New SqlCommand(strPlu, cnnBDPlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDPlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows AndAlso darPlu.Read Then
                Try
                    strDes = darPlu.GetString(1).Trim()
                Catch ex As Exception
                    strDes = ""
                End Try
                bolExiste = True
            End If
        Catch ex As Exception
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            If Not darPlu Is Nothing Then darPlu.Close()
        End Try
    End Sub


    Private Sub Cargar_GridSku()
        'En este reporte siempre aTip = 0, dado que no existe, NULL
        If davCdx.Count > 0 Then
            ' Fills aDes from PdvSku and aPor for each row, using the SKU totals from
            ' Calcular_TotalesSku. Rows whose key is not found get an empty description, because
            ' Leer_Sku resets strDes first.
            Try
                Try
                    cnnBDSum.ConnectionString = modstrcnnBDPdv
                    cnnBDSum.Open()
                    cnnBDPlu.ConnectionString = modstrcnnBDPdv
                    cnnBDPlu.Open()

                    ' Must run after cnnBDSum is opened, since its queries use that connection.
                    ' cnnBDPlu must also be open for Leer_Sku inside the loop.
                    Calcular_TotalesSku()


                    For intI = 0 To davCdx.Count - 1
                        Try
                            dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                            Try
                                Try
                                    strCve = dr1.Item("aCve").Trim()
                                Catch ex As Exception
                                    strCve = ""
                                End Try
                                Leer_Sku()
                                dr1.Item("aDes") = strDes
                                Try
                                    decTot = CDec(dr1.Item("aSub"))
                                Catch ex As Exception
                                    decTot = 0
                                End Try

                                If Not decTotVta = 0 Then
                                    dr1.Item("aPor") = (decTot / decTotVta) * 100
                                Else
                                    dr1.Item("aPor") = 0
                                End If
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                    Next

                Catch ex As Exception
                    strMsgLog = "Cargar_GridSku - " & ex.Message
                    Grabar_ErrLog()
                End Try
            Finally
                cnnBDSum.Close()
                cnnBDSum.Dispose()
                cnnBDPlu.Close()
                cnnBDPlu.Dispose()
            End Try
        End If
    End Sub

    Private Sub Cargar_Porc()
        'Para calcular los renglones del grid
        If davCdx.Count > 0 Then
            ' Sets aPor for each row as its aSub divided by the collected total from vwCta instead
            ' of a sales total, so only cnnBDSum is opened. Example: aSub 80 against a decTotPag
            ' of 400 gives 20.
            Try
                Try
                    cnnBDSum.ConnectionString = modstrcnnBDPdv
                    cnnBDSum.Open()
                    Calcular_TotalCobros()

                    For intI = 0 To davCdx.Count - 1
                        Try
                            dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                            Try
                                Try
                                    decVtaNet = CDec(dr1.Item("aSub"))
                                Catch ex As Exception
                                    decVtaNet = 0
                                End Try
                                If Not decTotPag = 0 Then
                                    dr1.Item("aPor") = (decVtaNet / decTotPag) * 100
                                Else
                                    dr1.Item("aPor") = 0
                                End If
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                    strMsgLog = "Cargar_Porc - " & ex.Message
                    Grabar_ErrLog()
                End Try
            Finally
                cnnBDSum.Close()
                cnnBDSum.Dispose()
            End Try
        End If
    End Sub


    Private Sub Calcular_TotalesSku()
        ' Totals cover rows that are not voided and that carry a SKU. decTotCan gets the quantity
        ' and decTotVta the amount, and each falls back to 0 on NULL or error.
        strSum = "SELECT SUM(aCan) FROM vwCdx WHERE NOT aVod = " & PreparaStr("V") & " AND NOT aSku IS  NULL"
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            decTotCan = CDec(cmdSum.ExecuteScalar)
        Catch ex As Exception
            decTotCan = 0
        End Try

        strSum = "SELECT SUM(aSub) FROM vwCdx WHERE NOT aVod = " & PreparaStr("V") & " AND NOT aSku IS  NULL"
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            decTotVta = CDec(cmdSum.ExecuteScalar)
        Catch ex As Exception
            decTotVta = 0
        End Try
    End Sub

    Private Sub Calcular_TotalCobros()
        ' decTotPag becomes the sum of aVtaNet over vwCta, or 0 when the view is empty or the
        ' query fails. Callers must already have cnnBDSum open.
        strSum = "SELECT SUM(aVtaNet) FROM vwCta "
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            decTotPag = CDec(cmdSum.ExecuteScalar)
        Catch ex As Exception
            decTotPag = 0
        End Try
    End Sub


    Private Sub Enviar_ReportesPos()

        pbar1.PerformStep()
        ' Enviar_Email resets the cursor to default when it finishes, so the wait cursor shown
        ' here lasts only until the first mail.
        Cursor.Current = Cursors.WaitCursor

        modRep = 21

        ' Loads employees with aAut '7' ordered by key through Exhibir_Emp, and the loop then
        ' reads the rows of tabEmp in dasEmp.
        strEmp = "SELECT * FROM vwEmp  WHERE aAut = " & PreparaStr("7") & " ORDER BY aCve"
        Exhibir_Emp()

        strVector = ""
        For intI = 0 To davEmp.Count - 1
            Try
                dr1 = dasEmp.Tables("tabEmp").Rows(intI)

                'Vector de Número de empleado
                Try
                    strNumEmp = dr1.Item("aCve")
                Catch ex As Exception
                    strNumEmp = ""
                End Try
                'Vector de Reportes programados por empleado
                Try
                    ' The 55-character report vector joins four slices of the employee vector:
                    ' characters 11 to 49 (39), 100 to 111 (12), 123 to 125 (3) and 130 (1).
                    ' Position n of strVecRep is therefore the flag that Enviar_Email tests for
                    ' report n. A NULL vector throws, and both strings default to zeros, so no
                    ' mail is sent.
                    strVecEmp = dr1.Item("aVec") : strVecRep = Mid(strVecEmp, 11, 39) & Mid(strVecEmp, 100, 12) & Mid(strVecEmp, 123, 3) & Mid(strVecEmp, 130, 1)
                Catch ex As Exception
                    strVecEmp = StrDup(200, "0") : strVecRep = StrDup(55, "0")
                End Try
                'Correo de empleado
                Try
                    strEmail1 = CStr(dr1.Item("aEmail").trim())
                Catch ex As Exception
                    strEmail1 = ""
                End Try

            Catch ex As Exception
            End Try
            ' Employees without an email address are skipped entirely. strVector collects employee
            ' keys for the audit entry: the first employee with an email is listed regardless, and
            ' later ones only when their report vector is not all zeros.
            If Not strEmail1 = "" Then
                If strVector = "" Then
                    strVector = strNumEmp
                Else
                    If Not strVecRep = StrDup(55, "0") Then
                        strVector = strVector & "," & strNumEmp
                    End If
                End If
                bolInter = False
                modNombreEmpresa = modNombreEmpresa.Trim
                'Enviar email
                If Not strVecRep = StrDup(55, "0") Then
                    Enviar_Email()
                    mMsgEmi = mMsgEmi.Trim
                    If Not bolInter Then
                        Beep()
                        strMensaje = "No se envió correo.  Error en internet - SvrPdv."
                    Else
                        strMensaje = ""
                    End If
                End If

            End If
        Next

        'Grabar seg
        strTipo = "P" : strActividad = "Envío de reportes pos a " & strVector
        ' One security record sums up the whole run with type "P" and the list of employee keys.
        Registra_seguridad()

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Enviar_Email()

        Cursor.Current = Cursors.WaitCursor

        Try
            bolInter = False
            modNombreEmpresa = modNombreEmpresa.Trim()

            ' mSegSmtp selects SSL: 1 turns it off, while 0 and any other number turn it on. A
            ' value that CInt cannot convert jumps to the outer catch, which logs it with prefix
            ' 3, and no mail is sent.
            intSsl = CInt(mSegSmtp)
            Select Case intSsl
                Case 0
                    bolSsl = True
                Case 1
                    bolSsl = False
                Case Else
                    bolSsl = True
            End Select
            Try
                Dim cliEmailSMTP As New Net.Mail.SmtpClient
                Dim mailMsg As New Net.Mail.MailMessage

                ' The sender address is used both as the SMTP user name and as the From address.
                cliEmailSMTP.Credentials = New System.Net.NetworkCredential(mDeEmi, mPswEmi)
                cliEmailSMTP.Port = mPtoSmtp 'Eventualmente esto va a venir del menu de valores por default.
                cliEmailSMTP.Host = mSvrSmtp 'Eventualmente esto va a venir del menu de valores por default.
                cliEmailSMTP.EnableSsl = bolSsl

                mailMsg = New MailMessage()
                With mailMsg
                    .From = New MailAddress(mDeEmi)
                    .To.Add(strEmail1)
                    .Subject = "Ventas del  " & mdatFecVta.ToShortDateString() & "  " & mAsuEmi & "  "
                    .Body = "Ventas del  " & mdatFecVta.ToShortDateString() & "  " & vbCrLf & mMsgEmi

                    bolEmail = False
                    ' Walks report positions 1 to intMaxRep against strVecRep and skips position
                    ' 47. Each '1' adds the PDF named by Asignar_Reporte from the Reps folder
                    ' under mPathPdf. Example: a '1' at position 6 attaches
                    ' Reps\06_VentasPorPlu.pdf.
                    For intRep = 1 To intMaxRep
                        Select Case intRep
                            Case 47
                            Case Else
                                If Mid(strVecRep, intRep, 1) = "1" Then
                                    Asignar_Reporte()
                                    strPath1 = mPathPdf & "Reps\" & strRepPos & ".pdf"
                                    Try
                                        ' A file that cannot be opened makes the Attachment
                                        ' constructor throw. That report is left out without
                                        ' notice, and the rest still attach.
                                        Dim strAdj = New System.Net.Mail.Attachment(strPath1)
                                        .Attachments.Add(strAdj)
                                        bolEmail = True
                                    Catch ex As Exception
                                    End Try
                                End If
                        End Select
                    Next
                End With

                ' The message is sent only when at least one attachment succeeded, so an employee
                ' whose files are all missing gets no mail and bolInter stays False.
                If bolEmail Then
                    Try
                        cliEmailSMTP.Send(mailMsg)
                        mailMsg.Attachments.Dispose()
                        bolInter = True
                    Catch ex As Exception
                        ' strPath1 here holds the last attachment path that was tried.
                        strMsgLog = "1.ERROR AL ENVIAR CORREO SmtpServer.Send(mail) - " & strPath1 & " - " & ex.ToString
                        Grabar_SvrLog()
                    End Try
                End If
                ' Disposing the message also releases its attachments when the send failed.
                mailMsg.Dispose()
                cliEmailSMTP.Dispose()

            Catch ex As Exception
                strMsgLog = "2.ERROR AL ENVIAR CORREO Attachments.Add(strAdj) - " & ex.ToString
                Grabar_SvrLog()
            End Try
        Catch ex As Exception
            strMsgLog = "3.ERROR AL ENVIAR CORREO mSegSmtp - " & ex.ToString
            Grabar_SvrLog()
        End Try

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Maps intRep to the base PDF file name, and unlisted positions leave strRepPos empty. From
    ''' position 48 on, the file prefix is one lower than the position (48 gives "47_Correcciones"),
    ''' and positions 52 to 55 reuse the prefixes 14, 34 and 30.
    ''' </summary>
    Private Sub Asignar_Reporte()
        '\VB06\Pre_Servicio\_Reportes\
        Select Case intRep
            Case 1 : strRepPos = "01_VentasPorSupercategoria"
            Case 2 : strRepPos = "02_VentasPorCategoria"
            Case 3 : strRepPos = "03_VentasPorSubCategoria"
            Case 4 : strRepPos = "04_VentasPorHora"
            Case 5 : strRepPos = "05_VentasPorClasificacion"
            Case 6 : strRepPos = "06_VentasPorPlu"
            Case 7 : strRepPos = "07_VentasMroPos"
            Case 10 : strRepPos = "10_AltoMovPluPorImporte"
            Case 11 : strRepPos = "11_AltoMovPluPorCantidad"
            Case 12 : strRepPos = "12_VentasEmpleadoAbre"
            Case 13 : strRepPos = "13_VentasEmpleadoOrdena"
            Case 14 : strRepPos = "14_AuditoriaDeCuentas"
            Case 16 : strRepPos = "16_CortesiasDescuentos"
            Case 17 : strRepPos = "17_Cancelaciones"
            Case 18 : strRepPos = "18_Transferencias"
            Case 19 : strRepPos = "19_Propinas"
            Case 21 : strRepPos = "21_Comisiones"
            Case 23 : strRepPos = "23_Bonos"
            Case 25 : strRepPos = "25_CuentasAbiertas"
            Case 26 : strRepPos = "26_VentasPorTipo"
            Case 27 : strRepPos = "27_VentasDelDia"
            Case 29 : strRepPos = "29_ImpresionDeCuentas"
            Case 30 : strRepPos = "30_EstadisticaDeVentas"
            Case 31 : strRepPos = "31_PlusTransferidos"
            Case 32 : strRepPos = "32_VentasUpcSku"
            Case 33 : strRepPos = "33_CobradoPorCajeros"
            Case 34 : strRepPos = "34_CatalogoEmpleados"
            Case 35 : strRepPos = "35_MotivosDeCancelacion"
            Case 36 : strRepPos = "36_RotacionDeMesas"
            Case 37 : strRepPos = "37_NotasModificadas"
            Case 38 : strRepPos = "38_PlusSeparadosEnNotas"

            Case 42 : strRepPos = "42_BasculaManual"
            Case 44 : strRepPos = "44_PromotoresDeVenta"
            Case 46 : strRepPos = "46_Repartidores"
            ' Position 47 has no file name, and Enviar_Email also skips it before calling here.
            Case 47
            Case 48 : strRepPos = "47_Correcciones"
            Case 49 : strRepPos = "48_ImpresorasRe-direccionadas"
            Case 50 : strRepPos = "49_FoliosCancelados"
            Case 51 : strRepPos = "50_FoliosModificados"
            Case 52 : strRepPos = "14_AuditoriaDeTiempos"
            Case 53 : strRepPos = "34_EmpleadosTiempoTrabaj"
            Case 54 : strRepPos = "30_ComparativoVentas"

            Case 55 : strRepPos = "30_ReporteEjecutivo"

            Case Else
                strRepPos = ""
        End Select
    End Sub

End Class
