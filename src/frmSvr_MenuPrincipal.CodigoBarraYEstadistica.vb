' Builds a Code 128 barcode image from mCodBar and saves it as a JPEG, quotes text for inline SQL,
' and loads the vwTpo and vwMsg views into form-level DataViews. It also copies short names over
' long names in davCdx rows whose flag characters are set. Actualizar_Estadistica needs
' Leer_PrmPdv to run first to fill the license, server and stored yearly totals. It then attaches
' the prior year's database, sums its sales once during the first week of the year, and writes the
' results back to PdvPrm. Carga_Vista relies on the caller having set strSum and opened cnnBDSum.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Text
Imports System.Math
Imports System.Convert
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Drawing.Imaging

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

#Region "Declara Variables"


#End Region

#Region "Procedimeintos_Codigos_Barra"
    Private Sub Crear_CodigoDeBarra()

        ' Bars are 40 units high, and the Code 128 check character is appended to the encoded
        ' value.
        Dim clsCodBar_Aux As Barcode128 = New Barcode128
        clsCodBar_Aux.BarHeight = 40
        clsCodBar_Aux.Code = mCodBar
        clsCodBar_Aux.GenerateChecksum = True
        clsCodBar_Aux.CodeType = Barcode.CODE128
        'Recuperamos la imagen creada en el intancia Barcode128.
        Try
            Dim imgCodBar As System.Drawing.Image = clsCodBar_Aux.CreateDrawingImage(System.Drawing.Color.Black, System.Drawing.Color.WhiteSmoke)
            Dim bmtImagenTemporal As Bitmap = New Bitmap(imgCodBar)
            'Creamos un objeto Bitmap con las dimensiones del mismo que el obtenido del intancia Barcode128.
            Dim bmtImagenCB As System.Drawing.Image = New Bitmap(bmtImagenTemporal.Width, bmtImagenTemporal.Height)
            'Creamos un objeto Graphics para poder manipular de forma gráfica la imagen.
            Dim objGraphics As Graphics = Graphics.FromImage(bmtImagenCB)
            ' Filling the new bitmap with white first gives the saved JPEG an opaque background
            ' behind the barcode's drawn pixels.
            objGraphics.FillRectangle(Brushes.White, 0, 0, bmtImagenTemporal.Width, bmtImagenTemporal.Height)
            objGraphics.DrawImage(bmtImagenTemporal, 0, 0)
            'Pintamos la imagen.
            Try
                ' The path is built from the first two characters of the current directory, its
                ' drive letter such as "C:". Any earlier file is deleted first, and a missing
                ' file's error is ignored.
                Kill(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\CodBar.jpg")
            Catch ex As Exception
            End Try
            'AQUI VOY A GUARDAR EL CODIGO DEL ARTICULO 
            ' Through a FileStream: Mono's GDI+ takes a file name literally, backslashes and all.
            Using fsCodBar As New FileStream(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\CodBar.jpg", FileMode.Create)
                bmtImagenCB.Save(fsCodBar, ImageFormat.Jpeg)
            End Using
            ' Any failure while drawing or saving is swallowed, so no image is written and the
            ' caller gets no error.
            objGraphics.Dispose()
            bmtImagenCB.Dispose()
            bmtImagenTemporal.Dispose()
            imgCodBar.Dispose()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Funciones_Generales"
    ''' <summary>
    ''' Whitespace-only input gives the unquoted word NULL. Otherwise single quotes are doubled, the
    ''' text is trimmed and then wrapped, so " L'eau " becomes 'L''eau'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        strValor = Replace(strValor, "'", "''")
        Return ("'" & strValor.Trim & "'")
    End Function

    Private Sub Convertir_ImporteAtexto()
        ' The total is passed in as the amount with currency code "P". The converted text comes
        ' back in Clase_StrImporte and gets " M.N.)" appended.
        claImpTxt.Clase_DblImporte = decTotTot
        claImpTxt.Clase_StrImporte = ""
        claImpTxt.Clase_StrMoneda = "P"
        claImpTxt.Clase_ConvierteImporteAtexto()
        modImpTxt = claImpTxt.Clase_StrImporte
        modImpTxt += " M.N.)"
    End Sub
#End Region

#Region "Procedimientos_Previos_Carga_Plus"
    Private Sub Exhibe_Tpo()
        Try
            ' Clearing the DataSet first keeps rows from an earlier call from piling up in tabTpo.
            dasTpo.Clear()
            cnnBDTpo.ConnectionString = modstrcnnBDPdv
            cnnBDTpo.Open()
            strTpo = "SELECT * from vwTpo"
            dapTpo.SelectCommand = New SqlCommand(strTpo, cnnBDTpo)
            dapTpo.Fill(dasTpo, "tabTpo")
            If Not dasTpo Is Nothing Then
                davTpo = dasTpo.Tables("tabTpo").DefaultView
            End If
        Catch ex As Exception
            ' Errors are logged with the method name as prefix and are not rethrown.
            strMsgLog = "Exhibe_Tpo - " & ex.Message
            Call Grabar_ErrLog()
        Finally
            dapTpo.Dispose()
            cnnBDTpo.Close()
            cnnBDTpo.Dispose()
        End Try
        ' This runs after Finally even when the query failed. mdavTpo then gets whatever davTpo
        ' already held.
        mdavTpo = davTpo
    End Sub

    Private Sub Leer_Mensajes()
        Try
            dasMsg.Clear()
            cnnBDMsg.ConnectionString = modstrcnnBDPdv
            cnnBDMsg.Open()
            ' Only messages whose aPos equals '00' are loaded.
            strMsg = "SELECT * FROM vwMsg WHERE aPos = " + PreparaStr("00")
            dapMsg.SelectCommand = New SqlCommand(strMsg, cnnBDMsg)
            dapMsg.Fill(dasMsg, "tabMsg")
            davMsg = New DataView
            davMsg = dasMsg.Tables("tabMsg").DefaultView
        Catch ex As Exception
            strMsgLog = "Leer_Mensajes - " & ex.Message
            Call Grabar_ErrLog()
        Finally
            dapMsg.Dispose()
            cnnBDMsg.Close()
            cnnBDMsg.Dispose()
        End Try
        mdavMsg = davMsg
    End Sub

    Private Sub Reasignar_NombreLargo()
        For intZ = 0 To davCdx.Count - 1
            Try
                ' A row qualifies when aVec has "1" at position 22, 30, 40, 41 or 102, or when
                ' aCve starts with "888". Mid returns an empty string past the end, so a shorter
                ' aVec never matches on the later positions.
                If Mid(davCdx.Item(intZ).Item("aVec"), 22, 1) = "1" Or Mid(davCdx.Item(intZ).Item("aVec"), 30, 1) = "1" Or Mid(davCdx.Item(intZ).Item("aVec"), 40, 1) = "1" Or Mid(davCdx.Item(intZ).Item("aVec"), 41, 1) = "1" Or Mid(davCdx.Item(intZ).Item("aCve"), 1, 3) = "888" Or Mid(davCdx.Item(intZ).Item("aVec"), 102, 1) = "1" Then
                    davCdx.Item(intZ).Item("aNomL") = davCdx.Item(intZ).Item("aNomC")
                Else
                    davCdx.Item(intZ).Item("aNomL") = davCdx.Item(intZ).Item("aNomL")
                End If
            Catch ex As Exception
            End Try
        Next


    End Sub

    Private Sub Reasignar_NombreLargo2()
        For intZ = 0 To davCdx.Count - 1
            Try
                ' strVecPlu falls back to 200 "0" characters when aVec can't be read.
                strVecPlu = davCdx.Item(intZ).Item("aVec")
            Catch ex As Exception
                strVecPlu = StrDup(200, "0")
            End Try
            Try
                ' Same rule as Reasignar_NombreLargo. Here aDes is filled as well: qualifying rows
                ' take aNomC for both aDes and aNomL, and the rest copy aNomL into aDes.
                If Mid(davCdx.Item(intZ).Item("aVec"), 22, 1) = "1" Or Mid(davCdx.Item(intZ).Item("aVec"), 30, 1) = "1" Or Mid(davCdx.Item(intZ).Item("aVec"), 40, 1) = "1" Or Mid(davCdx.Item(intZ).Item("aVec"), 41, 1) = "1" Or Mid(davCdx.Item(intZ).Item("aCve"), 1, 3) = "888" Or Mid(davCdx.Item(intZ).Item("aVec"), 102, 1) = "1" Then
                    davCdx.Item(intZ).Item("aDes") = davCdx.Item(intZ).Item("aNomC")
                    davCdx.Item(intZ).Item("aNomL") = davCdx.Item(intZ).Item("aNomC")
                Else
                    davCdx.Item(intZ).Item("aDes") = davCdx.Item(intZ).Item("aNomL")
                End If
            Catch ex As Exception
            End Try
        Next


    End Sub

#End Region
    Private Sub Actualizar_Estadistica()

        ' Must come first: it resets and fills strLicAnv, strSvrSql and the four stored yearly
        ' totals used below.
        Leer_PrmPdv()

        ' The statistics database is always the previous year's. Run in year N with license value
        ' X, it is named BDAnv_X_ followed by N-1.
        modAno = (Year(Today) - 1).ToString
        strAnoX = (Year(Today) - 1).ToString
        Verifica_CarpCs()
        ' Empty values from PdvPrm fall back to the module-wide license and server.
        If strLicAnv = "" Then strLicAnv = modClaveLicencia
        If strSvrSql = "" Then strSvrSql = modSvrSql

        modstrBDANV = "BDAnv_" + strLicAnv + "_" + modAno
        modstrcnnBDANV = "Data Source=" + strSvrSql + ";User ID=sa;Password=" + modPswSql + ";Initial Catalog=" + modstrBDANV + ";POOLING=FALSE"
        Call Adjuntar_BDAnv()
        ' Character 60 of strVecPdv acts as a once-a-year marker. On days 1–7 the statistics run
        ' only while it is "0" and then it is set to "1", so later runs that week skip them. On
        ' days 8–15 it is put back to "0" for next year. Other days do nothing.
        Select Case Today.DayOfYear
            Case 1, 2, 3, 4, 5, 6, 7

                If Mid(strVecPdv, 60, 1) = "0" Then
                    Mid(strVecPdv, 60, 1) = "1"
                    Try
                        cnnBDSum.ConnectionString = modstrcnnBDANV
                        cnnBDSum.Open()
                        strSum = "SELECT SUM(avtBru) FROM  vwAnvVtaTot"
                        cmdSum = New SqlCommand(strSum, cnnBDSum)
                        Try
                            ' A failed total becomes 0 rather than aborting the remaining queries.
                            mdecVtaTot = cmdSum.ExecuteScalar()
                        Catch ex As Exception
                            mdecVtaTot = 0
                        End Try
                        ' Sorted by month descending, row 0 is the highest-numbered month with
                        ' sales.
                        strSum = "SELECT TOP (100) PERCENT SUM(avtBru) AS aImp, MONTH(avtFecha) AS aMes FROM   vwAnvVtaTot GROUP BY MONTH(avtFecha) ORDER BY aMes DESC"
                        cmdSum = New SqlCommand(strSum, cnnBDSum)
                        Call Carga_Vista()
                        Try
                            ' If Carga_Vista failed it leaves an empty view, so Item(0) throws
                            ' here and the value becomes 0.
                            mdecVtaUltMes = davSum.Item(0).Item("aImp")
                        Catch ex As Exception
                            mdecVtaUltMes = 0
                        End Try
                        ' DATEFIRST 1 makes weeks start on Monday before the totals are grouped by
                        ' week number. Row 0 is the highest week.
                        strSum = "SET DATEFIRST 1; SELECT TOP (100) PERCENT SUM(avtBru) AS aImp, { fn WEEK(avtFecha) } AS aSem FROM   vwAnvVtaTot GROUP BY { fn WEEK(avtFecha) } ORDER BY { fn WEEK(avtFecha) } DESC"
                        cmdSum = New SqlCommand(strSum, cnnBDSum)
                        Call Carga_Vista()
                        Try
                            mdecVtaUltSem = davSum.Item(0).Item("aImp")
                        Catch ex As Exception
                            mdecVtaUltSem = 0
                        End Try
                        ' Unlike the month and week queries this one does not sum. Row 0 is the
                        ' avtBru of the single most recent row by avtFecha.
                        strSum = "SELECT        TOP (100) PERCENT avtBru AS aImp, avtFecha FROM vwAnvVtaTot ORDER BY avtFecha DESC"
                        cmdSum = New SqlCommand(strSum, cnnBDSum)
                        Call Carga_Vista()
                        Try
                            mdecVtaUltDia = davSum.Item(0).Item("aImp")
                        Catch ex As Exception
                            mdecVtaUltDia = 0
                        End Try
                    Catch ex As Exception
                    Finally
                        cnnBDSum.Close()
                        cnnBDSum.Dispose()
                    End Try
                    ' The yearly history shifts down one place before the new total goes in.
                    ' Stored 100, 90, 80, 70 with a new total of 110 becomes 110, 100, 90, 80, and
                    ' the oldest value is dropped.
                    mdecVtaUltAno4 = mdecVtaUltAno3
                    mdecVtaUltAno3 = mdecVtaUltAno2
                    mdecVtaUltAno2 = mdecVtaUltAno
                    mdecVtaUltAno = mdecVtaTot
                    Try
                        ' The decimals are turned into text by PreparaStr and stored as quoted
                        ' literals. The updated marker in strVecPdv is saved in the same
                        ' statement.
                        strPrm = "UPDATE PdvPrm SET " & _
                            "PdvPrm_VecPdv = " + PreparaStr(strVecPdv) + " ," & _
                            "PdvPrm_VtaUltDia = " + PreparaStr(mdecVtaUltDia) + " ," & _
                            "PdvPrm_VtaUltSem = " + PreparaStr(mdecVtaUltSem) + " ," & _
                            "PdvPrm_VtaUltMes = " + PreparaStr(mdecVtaUltMes) + " ," & _
                            "PdvPrm_VtaUltAno = " + PreparaStr(mdecVtaUltAno) + " ," & _
                            "PdvPrm_VtaUltAno2 = " + PreparaStr(mdecVtaUltAno2) + " ," & _
                            "PdvPrm_VtaUltAno3 = " + PreparaStr(mdecVtaUltAno3) + " ," & _
                            "PdvPrm_VtaUltAno4 = " + PreparaStr(mdecVtaUltAno4) + " " & _
                            "WHERE PdvPrm_Cve = " + PreparaStr("0001")
                        dapPrm.UpdateCommand = New SqlCommand(strPrm, cnnBDPdv)
                        strDatos = strPrm
                        Call Actualiza_datos()

                        Beep()
                    Catch ex As Exception
                    Finally
                        dapPdv.Dispose()
                    End Try
                End If

            Case 8, 9, 10, 11, 12, 13, 14, 15
                ' Resetting the marker here lets the first week of the following year run the
                ' statistics again.
                Mid(strVecPdv, 60, 1) = "0"
                Try
                    strPrm = "UPDATE PdvPrm SET " & _
                        "PdvPrm_VecPdv = " + PreparaStr(strVecPdv) + " " & _
                        "WHERE PdvPrm_Cve = " + PreparaStr("0001")
                    dapPrm.UpdateCommand = New SqlCommand(strPrm, cnnBDPdv)
                    strDatos = strPrm
                    Call Actualiza_datos()
                    Beep()
                Catch ex As Exception
                Finally
                    dapPdv.Dispose()
                End Try
        End Select

    End Sub
    Private Sub Carga_Vista()
        Try
            ' Runs whatever statement is in strSum over cnnBDSum. Each call replaces davSum, so
            ' callers must read row 0 before the next call.
            dapSum.SelectCommand = New SqlCommand(strSum, cnnBDSum)
            dasSum = New DataSet
            dapSum.Fill(dasSum, "tabSum")
            datSum = dasSum.Tables("tabSum")
            If Not dasSum Is Nothing Then
                davSum = New DataView
                davSum = dasSum.Tables("tabSum").DefaultView
            End If
        Catch ex As Exception
            ' On failure davSum becomes an empty view, not Nothing, so callers' Item(0) fails
            ' inside their own Try blocks.
            davSum = New DataView
        Finally
            dapSum.Dispose()
            dasSum.Dispose()
        End Try
    End Sub
    Private Sub Leer_PrmPdv()
        Try
            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()
            ' Clearing these first means a missing PdvPrm row leaves them empty, which triggers
            ' the fallbacks in Actualizar_Estadistica.
            strLicAnv = ""
            strSvrSql = ""
            strPdv = "SELECT * FROM PdvPrm WHERE PdvPrm_Cve = " + PreparaStr("0001")
            cmdPdv = New SqlCommand(strPdv, cnnBDPdv)
            dapPdv.SelectCommand = New SqlCommand(strPdv, cnnBDPdv)
            darPdv = cmdPdv.ExecuteReader
            If darPdv.HasRows Then
                If darPdv.Read() Then
                    Try
                        ' Columns are read by ordinal (67, 75, 80, 82–84), so this depends on the
                        ' column order that SELECT * returns from PdvPrm. Each read has its own
                        ' fallback.
                        strSvrSql = darPdv.GetString(67).Trim
                    Catch ex As Exception
                        strSvrSql = ""
                    End Try
                    Try
                        mVecLic = CStr(darPdv.GetString(75))
                    Catch ex As Exception
                        mVecLic = StrDup(90, " ")
                    End Try
                    Try
                        ' The license value is characters 37–42 of mVecLic. The 90-space fallback
                        ' trims to an empty string.
                        strLicAnv = Mid(mVecLic, 37, 6).Trim
                    Catch ex As Exception
                        strLicAnv = ""
                    End Try
                    Try
                        mdecVtaUltAno = darPdv.GetDecimal(80)
                    Catch ex As Exception
                        mdecVtaUltAno = 0
                    End Try
                    Try
                        mdecVtaUltAno2 = darPdv.GetDecimal(82)
                    Catch ex As Exception
                        mdecVtaUltAno2 = 0
                    End Try
                    Try
                        mdecVtaUltAno3 = darPdv.GetDecimal(83)
                    Catch ex As Exception
                        mdecVtaUltAno3 = 0
                    End Try
                    Try
                        mdecVtaUltAno4 = darPdv.GetDecimal(84)
                    Catch ex As Exception
                        mdecVtaUltAno4 = 0
                    End Try
                End If
            End If
        Catch ex As Exception
        Finally
            cmdPdv.Dispose()
            dapPdv.Dispose()
            If Not darPdv Is Nothing Then darPdv.Close()
            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try
    End Sub


    Private Sub Adjuntar_BDAnv()
        ' Attaching runs against master on modSvrSql, not on the server read from PdvPrm.
        strCnnBDm = "Data Source=" + modSvrSql + ";User ID=sa;Password=" + modPswSql + ";Initial Catalog=master"
        ' The database name and file paths go in as parameters. The files are expected in
        ' strPathBdAnv as <name>_Data.mdf and <name>_Log.ldf.
        strConecBD = "EXEC sp_attach_db @dbname, @filename1, @filename2"

        cnnBD2.ConnectionString = strCnnBDm
        Try
            cnnBD2.Open()
            cmdDatos.Connection = cnnBD2
            cmdDatos.CommandText = strConecBD
            cmdDatos.Parameters.Clear()
            cmdDatos.Parameters.AddWithValue("@dbname", modstrBDANV)
            cmdDatos.Parameters.AddWithValue("@filename1", strPathBdAnv & "\" & modstrBDANV & "_Data.mdf")
            cmdDatos.Parameters.AddWithValue("@filename2", strPathBdAnv & "\" & modstrBDANV & "_Log.ldf")
            cmdDatos.ExecuteNonQuery()
            ' Set only when the attach succeeds. An attach that fails, for example because the
            ' database is already attached, is silently ignored and leaves the flag untouched.
            bolCierreDia = True
        Catch ex As Exception
        Finally
            cmdDatos.Parameters.Clear()
            cmdDatos.Dispose()
        End Try
        cmdDatos.Dispose()
        cnnBD2.Close()
        cnnBD2.Dispose()
    End Sub

    ''' <summary>
    ''' Returns an empty string when the connection opens or was already open. Otherwise it returns
    ''' the exception message. The connection is closed again in Finally, so this only tests
    ''' reachability.
    ''' </summary>
    Public Function PruebaConexion_BDAnv(Optional ByVal UserName As String = "", Optional ByVal Password As String = "", Optional ByVal DataSource As String = "") As String
        Cursor.Current = Cursors.WaitCursor
        PruebaConexion_BDAnv = ""
        If cnnBDAnv.State <> ConnectionState.Open Then
            Try
                cnnBDAnv.ConnectionString = modstrcnnBDANV
                cnnBDAnv.Open()
            Catch ex As Exception
                Return ex.Message
            Finally
                cnnBDAnv.Close()
                cnnBDAnv.Dispose()
            End Try
        End If
    End Function


    Private Sub Cargar_DavCdx()
        decAnt = 0
        decAct = 0
        decDif = 0
        decPor = 0
        ' Adds one all-zero row for each period, in the order Dia, Sem, Mes, Año.
        For intI = 0 To 3
            Select Case intI
                Case 0
                    strPerX = "Dia"
                Case 1
                    strPerX = "Sem"
                Case 2
                    strPerX = "Mes"
                Case 3
                    strPerX = "Año"
            End Select
            Call Registrar_Cdx()
        Next
        Try
            ' Removes whatever row sits at position 0 of the view after the additions. On an empty
            ' view the error is ignored.
            davCdx.Delete(0)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Registrar_Cdx()
        Dim drwCdx As DataRowView
        Try
            ' AddNew followed by EndEdit commits the row to the view's underlying table. A
            ' failure, such as a missing column, drops the row silently.
            drwCdx = davCdx.AddNew
            drwCdx.BeginEdit()
            drwCdx.Item("aPer") = strPerX
            drwCdx.Item("aAnt") = decAnt
            drwCdx.Item("aAct") = decAct
            drwCdx.Item("aDif") = decDif
            drwCdx.Item("aPor") = decPor
            drwCdx.EndEdit()
        Catch ex As Exception
        End Try
    End Sub
End Class
