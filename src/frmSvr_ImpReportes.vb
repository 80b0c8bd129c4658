' Shows or exports as PDF one of many prebuilt Crystal Reports, chosen by modRep and, within some
' cases, by mtipRep. On load the form resolves strPF, presets mNomRep and runs ExhibeReporte. That
' method snapshots modDataView, and for a few reports other DataViews, into tables, binds them to
' the report and its subreports, and fills header and total parameters. For most cases it then
' acts on mPdf: 0 shows the report in CrystalReportViewer1 and writes the PDF, 1 writes the PDF
' and closes the form. The Closed handler releases the report matching modRep, so modRep must keep
' its value while the form is open. ConfiguraReporte reshapes the viewer's child controls.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
''' <summary>
''' The form keeps only its report objects and scratch variables. modRep, mtipRep, mPdf, mPathPdf,
''' mImpSvr, the DataViews and the m-prefixed totals are read as they stand when Load runs, so the
''' caller has to fill them before showing the form; nothing here reloads or validates them.
''' </summary>
Public Class frmSvr_ImpReportes
    ''' <summary>
    ''' Each report field is created with New when the form is constructed, so all of them exist for
    ''' the form's lifetime whichever case is requested. Only the one that modRep selects is bound,
    ''' shown or exported, and only that one is closed and disposed in the Closed handler.
    ''' </summary>
    Dim cyrReporte6 As New cyrAudCta 'AUDITORIA DE CUENTAS
    Dim cyrReporte7 As New cyrCtaAbi 'CUENTAS ABIERTAS
    Dim cyrReporte9 As New cyrAudDsc 'AUDITORIA DE DESCUENTOS
    Dim cyrReporte10 As New cyrAudCan 'AUDITORIA DE CANCELACIONES
    ''' <summary>
    ''' A single object serves every mtipRep variant of case 11. Each variant rebinds datTabla and
    ''' overwrites Titulo and the other parameters, so what appears is the data and title of the
    ''' variant chosen in this run.
    ''' </summary>
    Dim cyrReporte11 As New cyrVtaPlu 'VENTAS POR SUPER-CATEGORIA
    Dim cyrReporte13 As New cyrAudPro 'AUDITORIA DE PROPINAS
    Dim cyrReporte15 As New cyrVtaDia 'VENTAS DEL DIA
    Dim cyrReporte17 As New cyrAudImp 'IMPRESION DE CUENTAS
    Dim cyrReporte18 As New cyrEstVta 'ESTADISTICA DE VENTAS
    Dim cyrReporte19 As New cyrTrfCta 'TRANSFERENCIAS
    Dim cyrReporte20 As New cyrTrfPlu 'PLUS TRANSFERIDOS
    Dim cyrReporte21 As New cyrCatEmp 'CATALOGO DE EMPLEADOS
    Dim cyrReporte22 As New cyrMotCan 'MOTIVOS DE CANCELACION
    Dim cyrReporte23 As New cyrRotMes 'ROTACION DE MESAS
    Dim cyrReporte24 As New cyrNotSep 'NOTAS MODIFICADAS
    Dim cyrReporte25 As New cyrPluSep 'PLUS SEPARADOS EN NOTAS
    Dim cyrReporte27 As New cyrCms 'COMISIONES
    Dim cyrReporte29 As New cyrBon 'BONOS
    ''' <summary>
    ''' Case 40 writes to the same file name as case 15, 27_VentasDelDia, although it uses this
    ''' separate report object and passes a shorter parameter set than case 15 does.
    ''' </summary>
    Dim cyrReporte40 As New cyrVtaDia2 'VENTAS DEL DIA 2
    Dim cyrReporte42 As New cyrAudBas 'BASCULA MANUAL
    Dim cyrReporte44 As New cyrCor 'Correcciones
    Dim cyrReporte45 As New cyrRed 'Impresoras Re Dir
    Dim cyrReporte48 As New cyrCobCaj 'Cobrado por cajeros
    Dim cyrReporte49 As New cyrAudCtaCer 'FOLIOS CANCELADOS
    Dim cyrReporte50 As New cyrAudFolMod 'AUDITORIA FOLIOS MODIFICADOS
    Dim cyrReporte53 As New cyrVtaPluT 'VENTAS POR PLU TIPO
    Dim cyrReporte62 As New cyrAudTie 'AUDITORIA DE TIEMPOS
    Dim cyrReporte63 As New cyrCatEmp2 'TIEMPO TRABAJADO
    Dim cyrReporte64 As New cyrCompVta 'COMPARATIVO DE VENTAS
    Dim cyrReporte67 As New cyrRepEje 'REPORTE EJECUTIVO
    'Objetos DataView
    Dim davCdx As New DataView
    Dim davCdx2 As New DataView
    Dim davCdx3 As New DataView
    'Objetos DataTable
    Dim datTabla As New DataTable
    Dim datTabla2 As New DataTable
    Dim datTabla3 As New DataTable
    ' Variables globales del procedimiento
    Dim intI As Integer
    Dim strMon As String
    ''' <summary>
    ''' strReporte is rebuilt by each exporting branch as mPathPdf + "Reps\" + strRepPos + ".pdf".
    ''' Nothing is inserted between mPathPdf and Reps, so mPathPdf has to end with a backslash: with
    ''' mPathPdf = "D:\Pdf\" case 6 targets D:\Pdf\Reps\14_AuditoriaDeCuentas.pdf, while "D:\Pdf"
    ''' would give D:\PdfReps\14_AuditoriaDeCuentas.pdf.
    ''' </summary>
    Dim strReporte, strPF, strPdf, strFecha As String
    ''' <summary>
    ''' strRepPos names the report's PDF. Load sets it to "00" and each handling branch overwrites
    ''' it before strReporte is built. Its leading number matches the number at the start of the
    ''' branch's Titulo text, for example "19_Propinas" with "19  PROPINAS".
    ''' </summary>
    Dim strRepPos As String
    Dim strDirSie As String = "\Sistemas SIERRA"
    Dim strVecPlu, strDesC As String

    ''' <summary>
    ''' Does all of the form's work at load time: the report is built and shown or exported before
    ''' the form is first displayed, and any resizing happens only after the report is in place.
    ''' </summary>
    Private Sub frmSvr_ImpReportes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' PROCESSOR_ARCHITECTURE reports the architecture of the running process, so a 64-bit x64
        ' process sees "AMD64" while a 32-bit process on 64-bit Windows sees "x86" and takes the
        ' Else branch. Environment variable names are case-insensitive on Windows, so the
        ' lower-case names used here still resolve.
        strPF = Environment.GetEnvironmentVariable("processor_architecture")
        If strPF = "AMD64" Then
            strPF = Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            ' When the requested variable is not defined, GetEnvironmentVariable returns Nothing
            ' and strPF holds Nothing rather than an empty string.
            strPF = Environment.GetEnvironmentVariable("programfiles")
        End If
        ' ExhibeReporte sets and restores the cursor on its own as well, so the reset after the
        ' call only repeats that once the method has returned.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Presetting strRepPos means it holds "00" rather than Nothing when modRep selects a
        ' branch that builds nothing and so never overwrites it.
        strRepPos = "00"
        ' mNomRep has to be set before ExhibeReporte runs because case 8 passes it as the Titulo
        ' parameter; its leading 15 matches the prefix case 8 gives strRepPos
        ' ("15_CorteDeCajero").
        mNomRep = "15  CORTE DE CAJERO"
        ' In mode 1 ExhibeReporte calls Me.Close before returning. Close does not end this
        ' handler, so every statement below still runs, including the resize and the mPdf
        ' assignment.
        ExhibeReporte()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Dim myResizer As claseResizeForm
        ' Only mRes = 1 triggers scaling through claseResizeForm to mWidht by mHeight; any other
        ' value keeps the form at its designed size and position.
        If mRes = 1 Then
            myResizer = New claseResizeForm()
            myResizer.ResizeForm(Me, mWidht, mHeight)
            ' Centering comes after the resize so the new width and height are used; centering
            ' first would place the form by its old size and leave it off center once resized.
            Me.CenterToScreen()
        End If
        ' Assigned only after ExhibeReporte has finished, so it has no effect on the report this
        ' form just handled. It leaves mPdf at 1 for the next reader: the next time this form
        ' loads, it exports and closes instead of displaying, unless mPdf is set back to 0 before
        ' then.
        mPdf = 1
    End Sub
    ''' <summary>
    ''' Releases the report object used by this run once the form has closed. It picks the object by
    ''' reading modRep again, so modRep must still hold the value ExhibeReporte used; if it changed
    ''' in between, a different field is closed and the one actually bound is not released here.
    ''' </summary>
    Private Sub frmSvr_ImpReportes_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' The empty Catch keeps any failure from Close, Dispose or the viewer cast below from
        ' leaving the handler; such failures are dropped without a message or log.
        Try
            ' Cases with no statements have no form-level report object to release. Cases 8 and 12
            ' build their reports as locals inside ExhibeReporte and release the one the viewer
            ' holds.
            Select Case modRep
                ' Listed cases with no statements, and modRep values not listed at all, release
                ' nothing here; their ExhibeReporte branches also build nothing, so there is no
                ' object to close.
                Case 1 'Auditoria de Cuentas
                Case 2 ' Cancelaciones
                Case 3 'Descuentos
                Case 4 'Mov de Cuentas
                Case 5 'Precuentas Cerradas
                Case 6 'Auditoria de Cuentas
                    ' Close releases the loaded report document before Dispose frees the component
                    ' itself; the field is not touched again afterwards, since the form is
                    ' closing.
                    cyrReporte6.Close()
                    cyrReporte6.Dispose()
                Case 7 'Cuentas Abiertas
                    cyrReporte7.Close()
                    cyrReporte7.Dispose()
                Case 8, 12 ' Corte de Cajero, Ventas meseros por posicion
                    ' If the viewer holds no report, CType yields Nothing and Close raises
                    ' NullReferenceException, which the Catch absorbs. That happens for case 8
                    ' with mtipRep outside 1 to 4, case 12 with mtipRep other than 6, a branch
                    ' whose binding threw, and case 12 in mode 1, which never assigns the viewer.
                    CType(CrystalReportViewer1.ReportSource, ReportDocument).Close()
                    CType(CrystalReportViewer1.ReportSource, ReportDocument).Dispose()
                Case 9 'Auditoria de Descuentos
                    cyrReporte9.Close()
                    cyrReporte9.Dispose()
                Case 10 'Auditoria de Cancelaciones
                    cyrReporte10.Close()
                    cyrReporte10.Dispose()
                Case 11 'Auditoria de Ventas por supercategoria
                    ' The one cyrReporte11 object served whichever mtipRep variant ran, so a
                    ' single Close and Dispose releases it for all of them.
                    cyrReporte11.Close()
                    cyrReporte11.Dispose()
                Case 13 'Auditoria de Propinas 
                    cyrReporte13.Close()
                    cyrReporte13.Dispose()
                Case 14 ' Auditoria de Tiempos

                Case 15 'Ventas Del Dia
                    cyrReporte15.Close()
                    cyrReporte15.Dispose()
                Case 16  'Correccion de Movimientos

                Case 17 '  IMPRESION DE CUENTAS
                    cyrReporte17.Close()
                    cyrReporte17.Dispose()
                Case 18 ' ESTADISTICA DE VENTAS
                    cyrReporte18.Close()
                    cyrReporte18.Dispose()
                Case 19 'TRANSFERENCIA DE CUENTAS
                    cyrReporte19.Close()
                    cyrReporte19.Dispose()
                Case 20 'TRANSFERENCIA DE PLUS
                    cyrReporte20.Close()
                    cyrReporte20.Dispose()
                Case 21 'CATALOGO DE  EMPLEADOS 
                    cyrReporte21.Close()
                    cyrReporte21.Dispose()
                Case 22 'MOTIVOS DE CANCELACION
                    cyrReporte22.Close()
                    cyrReporte22.Dispose()
                Case 23 'ROTACION DE MESAS
                    cyrReporte23.Close()
                    cyrReporte23.Dispose()
                Case 24 'NOTAS MODIFICADAS
                    cyrReporte24.Close()
                    cyrReporte24.Dispose()
                Case 25 'PLUS SEPARADOS EN NOTAS
                    cyrReporte25.Close()
                    cyrReporte25.Dispose()
                Case 26 'Total de Empleado
                Case 27 'COMISIONES
                    cyrReporte27.Close()
                    cyrReporte27.Dispose()
                Case 28 'Cheques Recibidos y Emitidos
                Case 29 'BONOS
                    cyrReporte29.Close()
                    cyrReporte29.Dispose()
                Case 30 ' TIEMPOS EN LA  MESA
                Case 31 'LISTA DE PRECIO
                Case 32 'FLUJO DE CAJA
                Case 33 'Tipo de Cambio
                Case 34 'LISTA DE PLU'S
                Case 35 'DISPONIBILIDAD DE GAS
                Case 36 'AUTORIZACION DE DEPOSITOS
                Case 37
                Case 38
                Case 39
                Case 40 ' Ventas Del Dia 2
                    ' Case 40 owns a separate object even though it exports to the same file name
                    ' as case 15, so each of the two is released by its own branch here.
                    cyrReporte40.Close()
                    cyrReporte40.Dispose()
                Case 41 'CENTRO DE COSTOS
                Case 42 'BASCULA MANUAL
                    cyrReporte42.Close()
                    cyrReporte42.Dispose()
                Case 43 'COMISIONES 2
                Case 44 'Correcciones
                    cyrReporte44.Close()
                    cyrReporte44.Dispose()
                Case 45 ' Impresoras RE-direccionadas
                    cyrReporte45.Close()
                    cyrReporte45.Dispose()
                Case 46 'CATÁLOGO DE PROMOCIÓNES
                Case 47 'CATÁLOGO DE EMPLEADOS PROMOTORES
                Case 48 ' Cobrado Por Cajeros
                    cyrReporte48.Close()
                    cyrReporte48.Dispose()
                Case 49 ' Folios Cancelados
                    cyrReporte49.Close()
                    cyrReporte49.Dispose()
                Case 50 ' Folios Modificados
                    cyrReporte50.Close()
                    cyrReporte50.Dispose()
                Case 53 'Ventas por PLu y Tipo 
                    cyrReporte53.Close()
                    cyrReporte53.Dispose()
                Case 62 ' Auditoria de Tiempos
                    cyrReporte62.Close()
                    cyrReporte62.Dispose()
                Case 63 ' Tiempo de Empleado
                    cyrReporte63.Close()
                    cyrReporte63.Dispose()
                Case 64 ' Comparativo de Ventas
                    cyrReporte64.Close()
                    cyrReporte64.Dispose()
                Case 67 ' Reporte Ejecutivo 
                    cyrReporte67.Close()
                    cyrReporte67.Dispose()
                Case 90 'Cierre de Mesas
                Case 91 'COBRADO POR MESEROS
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds the report for modRep and, for most cases, finishes by showing and exporting it (mPdf
    ''' 0) or exporting it and closing the form (mPdf 1). Each branch follows the same order: set
    ''' strRepPos, snapshot the DataViews into datTabla and bind them, set parameters, compute
    ''' strReporte, then act on mPdf. Errors in a branch are caught there; only case 67 tells the
    ''' user, the others drop them silently.
    ''' </summary>
    Private Sub ExhibeReporte()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' modRep values with no Case, and the Cases with empty bodies, fall through without
        ' building anything, leaving the viewer empty and the form open, with strRepPos still
        ' "00".
        Select Case modRep
            Case 1 'Auditoria de Cuentas
            Case 2 ' Cancelaciones
            Case 3 'Descuentos
            Case 4 'Mov de Cuentas
            Case 5 'Precuentas Cerradas
            Case 6 'Auditoria de Cuentas
                Try
                    ' strRepPos is set first because strReporte is built from it further down; set
                    ' later, the export would target 00.pdf, the value Load left.
                    strRepPos = "14_AuditoriaDeCuentas"
                    ' ToTable copies the rows the view currently exposes, with its filter and sort
                    ' applied, into a new DataTable, so the report works on a snapshot and later
                    ' changes to modDataView do not reach it. If modDataView is Nothing, this call
                    ' throws and the outer Catch skips the whole report.
                    datTabla = modDataView.ToTable
                    cyrReporte6.SetDataSource(datTabla)
                    ' Each name passed to SetParameterValue must be a parameter the report
                    ' defines; an unknown name throws, the outer Catch ends the branch, and the
                    ' report is neither shown nor exported.
                    cyrReporte6.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte6.SetParameterValue("Titulo", "14  AUDITORIA  DE  CUENTAS")
                    ' Tarjeta joins mEmp and mNomEmpL with one space: mEmp "104" and mNomEmpL
                    ' "ADMIN" give "104 ADMIN". Each report branch builds this parameter the same
                    ' way.
                    cyrReporte6.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    ' With mPos "3" and mLoc "1" the Terminal text is "t3  L1", with two spaces
                    ' before the L, the same form used in each report branch.
                    cyrReporte6.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    ' Cobrado, Abierto and c97 receive the totals as they stand when the form
                    ' loads; nothing in this form recomputes them from datTabla, so they can
                    ' disagree with the rows if the caller filled them separately.
                    cyrReporte6.SetParameterValue("Cobrado", mdecTotCob)
                    cyrReporte6.SetParameterValue("Abierto", mdecTotAbi)
                    cyrReporte6.SetParameterValue("c97", mdec97)
                    ' FolCanc passes mMsgFolCan unchanged; cases 48 and 62 pass the same value
                    ' under the same parameter name.
                    cyrReporte6.SetParameterValue("FolCanc", mMsgFolCan)
                    cyrReporte6.SetParameterValue("Sucursal", mNomSuc)
                    ' ToShortDateString follows the current culture's short date pattern, so the
                    ' text after "Ventas del día " varies with the machine's regional settings.
                    ' Each report branch builds FechaVenta this same way.
                    cyrReporte6.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    ' mPdf selects the outcome: 0 keeps the form open with the report in the
                    ' viewer and also writes the PDF, 1 writes the PDF and closes the form, and
                    ' any other value does neither, leaving a bound but unseen report in an open
                    ' form.
                    Select Case mPdf
                        Case 0
                            ' Setting PrinterName starts no printing; no print call is made
                            ' anywhere in this method, and the name simply stays on the report
                            ' object.
                            cyrReporte6.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte6
                            ' PortableDocFormat matches the .pdf name. In mode 0 the viewer already
                            ' holds the report when the export runs. If the export throws, the outer
                            ' Catch takes it and the report stays on screen with no file written.
                            cyrReporte6.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            ' The inner Try lets Me.Close run even when the printer name or the
                            ' export fails, so in mode 1 the form closes whether or not the PDF
                            ' was written, and no error is reported.
                            Try
                                cyrReporte6.PrintOptions.PrinterName = mImpSvr
                                cyrReporte6.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            ' Me.Close runs while the Load handler is still executing; control
                            ' returns here, leaves the branch, and then goes back to Load, which
                            ' continues with its remaining statements.
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' Same flow as case 6, without the Cobrado, Abierto, c97 and FolCanc parameters; the
            ' file is 25_CuentasAbiertas.pdf.
            Case 7 'Cuentas Abiertas 
                Try
                    strRepPos = "25_CuentasAbiertas"
                    datTabla = modDataView.ToTable
                    cyrReporte7.SetDataSource(datTabla)
                    cyrReporte7.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte7.SetParameterValue("Titulo", "25  CUENTAS  ABIERTAS")
                    cyrReporte7.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte7.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte7.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte7.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte7.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte7
                            cyrReporte7.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte7.PrintOptions.PrinterName = mImpSvr
                                cyrReporte7.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' Case 8 ignores mPdf: it builds no strReporte, exports nothing and never closes the
            ' form, so even in mode 1 this report is only placed in the viewer, and strRepPos is
            ' set without being used for a path.
            Case 8 ' Corte de Cajero
                strRepPos = "15_CorteDeCajero"
                ' mtipRep 1 through 4 produce the identical report; 5 and any value outside 1 to 5
                ' leave the viewer empty.
                Select Case mtipRep
                    Case 1, 2, 3, 4
                        ' Being local, this report object is rebuilt on every call; the Closed
                        ' handler releases it through the viewer.
                        Dim cyrReporte8 As New cyrAudCaj
                        Try
                            ' datTabla is reused for the main report and both subreports. Each
                            ' ToTable call makes a new table, so pointing the variable at the next
                            ' one does not disturb the tables already handed to the report.
                            datTabla = modDataView.ToTable
                            cyrReporte8.SetDataSource(datTabla)
                            datTabla = modDataViewPag.ToTable
                            ' Subreports is looked up by name, so "Pagos" and "EntYsal" must exist
                            ' in the report; a missing name throws before the viewer is assigned,
                            ' and the Catch leaves the viewer empty.
                            cyrReporte8.Subreports("Pagos").SetDataSource(datTabla)
                            datTabla = modDataViewEys.ToTable
                            cyrReporte8.Subreports("EntYsal").SetDataSource(datTabla)
                            ' Titulo comes from mNomRep, which Load set just before calling this
                            ' method, rather than from a literal as in the other branches.
                            cyrReporte8.SetParameterValue("Titulo", mNomRep)
                            cyrReporte8.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte8.SetParameterValue("Cajero", mCaj)
                            cyrReporte8.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte8.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte8.SetParameterValue("FecSal", mFecSal)
                            cyrReporte8.SetParameterValue("Ctas", mCtas)
                            cyrReporte8.SetParameterValue("VtaTot", mdecVtaTot)
                            cyrReporte8.SetParameterValue("c91", mdec91)
                            cyrReporte8.SetParameterValue("c92", mdec92)
                            cyrReporte8.SetParameterValue("c93", mdec93)
                            cyrReporte8.SetParameterValue("c94", mdec94)
                            cyrReporte8.SetParameterValue("c95", mdec95)
                            cyrReporte8.SetParameterValue("c96", mdec96)
                            cyrReporte8.SetParameterValue("c97", mdec97)
                            cyrReporte8.SetParameterValue("c98", mdec98)
                            cyrReporte8.SetParameterValue("c99", mdec99)
                            cyrReporte8.SetParameterValue("cProp", mdecPro)
                            cyrReporte8.SetParameterValue("Pagos", mdecPagos)
                            cyrReporte8.SetParameterValue("Efectivo", mdecEfeCob)
                            cyrReporte8.SetParameterValue("Cambio", mdecCam)
                            ' c94n is mdec94 with its sign flipped: mdec94 = 150.50 gives c94n =
                            ' -150.50. Cases 15, 40 and 67 pass the same pair of values.
                            cyrReporte8.SetParameterValue("c94n", -1 * mdec94)
                            cyrReporte8.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            cyrReporte8.SetParameterValue("TotCta", mdecTotCta)
                            cyrReporte8.SetParameterValue("TotCob", mdecTotCob)
                            ' The viewer is assigned only after every data source and parameter
                            ' call has succeeded; if any step throws, the Catch skips this
                            ' assignment and the viewer stays empty, which the Closed handler then
                            ' meets as a ReportSource of Nothing.
                            CrystalReportViewer1.ReportSource = cyrReporte8
                        Catch ex As Exception
                        End Try
                    Case 5
                End Select
            ' Same flow as case 7: only the header parameters and the sale date, with the file
            ' 16_CortesiasDescuentos.pdf.
            Case 9 'Auditoria de Descuentos
                Try
                    strRepPos = "16_CortesiasDescuentos"
                    datTabla = modDataView.ToTable
                    cyrReporte9.SetDataSource(datTabla)
                    cyrReporte9.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte9.SetParameterValue("Titulo", "16  CORTESIAS Y DESCUENTOS")
                    cyrReporte9.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte9.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte9.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte9.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte9.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte9
                            cyrReporte9.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte9.PrintOptions.PrinterName = mImpSvr
                                cyrReporte9.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 10 'Auditoria de Cancelaciones
                Try
                    ' If modDataViewCan is Nothing, ToTable throws here, before strRepPos is even
                    ' set, and the Catch skips the whole report. The MotCan subreport must exist
                    ' by that name in cyrReporte10.
                    datTabla = modDataViewCan.ToTable
                    cyrReporte10.Subreports("MotCan").SetDataSource(datTabla)
                    strRepPos = "17_Cancelaciones"
                    datTabla = modDataView.ToTable
                    cyrReporte10.SetDataSource(datTabla)
                    cyrReporte10.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte10.SetParameterValue("Titulo", "17  CANCELACIONES")
                    cyrReporte10.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte10.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte10.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte10.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte10.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte10
                            cyrReporte10.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte10.PrintOptions.PrinterName = mImpSvr
                                cyrReporte10.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' Case 11 chooses, by mtipRep, only a file name and a title for the one cyrReporte11
            ' object; the rows differ only through what modDataView holds when the form loads.
            Case 11 'Ventas por Plu
                Select Case mtipRep
                    ' The mtipRep value and the number in the file name follow different
                    ' sequences: mtipRep 1 gives 01_VentasPorSupercategoria.pdf, while mtipRep 4
                    ' gives 06_VentasPorPlu.pdf with the title "06  VENTAS  POR  PLU".
                    Case 1 'VENTAS POR SUPERCATEGORIA
                        Try
                            strRepPos = "01_VentasPorSupercategoria"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "01 VENTAS  SUPERCATEGORIA")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    ' Each mtipRep variant repeats the full flow, so a change to one variant's
                    ' parameters or export handling has to be made in every variant to keep them
                    ' alike.
                    Case 2
                        Try
                            strRepPos = "02_VentasPorCategoria"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "02  VENTAS  POR  CATEGORIA")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    Case 3
                        Try
                            strRepPos = "03_VentasPorSubCategoria"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "03  VENTAS  SUBCATEGORIA")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    Case 4
                        Try
                            strRepPos = "06_VentasPorPlu"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "06  VENTAS  POR  PLU")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    Case 5
                        Try
                            strRepPos = "10_AltoMovPluPorImporte"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "10  ALTO  MOV  PLU/IMPORTE")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    Case 6
                        Try
                            strRepPos = "11_AltoMovPluPorCantidad"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "11  ALTO  MOV  PLU/CANTIDAD")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    Case 7
                        Try
                            strRepPos = "05_VentasPorClasificacion"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "05  VENTAS  CLASIFICACION")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    ' mtipRep 9 maps to 04_VentasPorHora; mtipRep 8 has an empty Case further
                    ' down, so the variants jump from 7 to 9.
                    Case 9
                        Try
                            strRepPos = "04_VentasPorHora"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "04  VENTAS  POR  HORA")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    Case 10
                        Try
                            strRepPos = "12_VentasEmpleadoAbre"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "12  VENTAS  EMPLEADO  ABRE")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    Case 11
                        Try
                            strRepPos = "13_VentasEmpleadoOrdena"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "13  VENTAS EMPLEADO ORDENA")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    Case 12
                        Try
                            strRepPos = "32_VentasUpcSku"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "32  VENTAS  UPC / SKUs")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    ' mtipRep 13 and 8 select no variant, and values outside the listed ones match
                    ' nothing, leaving strRepPos at "00" and the viewer empty.
                    Case 13
                    Case 14
                        Try
                            strRepPos = "44_PromotoresDeVenta"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "44  PROMOTORES  DE  VENTA")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    Case 15
                        Try
                            strRepPos = "46_Repartidores"
                            datTabla = modDataView.ToTable
                            cyrReporte11.SetDataSource(datTabla)
                            cyrReporte11.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte11.SetParameterValue("Titulo", "46  REPARTIDORES")
                            cyrReporte11.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte11.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte11.SetParameterValue("Sucursal", mNomSuc)
                            cyrReporte11.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte11
                                    cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte11.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte11.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    Case 8
                End Select
            ' Case 12 does work only for mtipRep 6; 1 to 5 are empty Cases and other values match
            ' nothing.
            Case 12 'Ventas meseros por posicion
                Select Case mtipRep
                    Case 1
                    Case 2
                    Case 3
                    Case 6
                        Try
                            strRepPos = "07_VentasMroPos"
                            ' Because this report is a local, the Closed handler reaches it only
                            ' through the viewer, so mode 1 releases it here.
                            Dim cyrReporte12 As New cyrVtaNumPos
                            datTabla = modDataView.ToTable
                            cyrReporte12.SetDataSource(datTabla)
                            cyrReporte12.SetParameterValue("NombreEmpresa", mNomEmp)
                            cyrReporte12.SetParameterValue("Titulo", "07  VENTAS  MESEROS  X  POS")
                            cyrReporte12.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                            cyrReporte12.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                            cyrReporte12.SetParameterValue("Sucursal", mNomSuc)
                            ' TotVta is passed only by this branch, taking mdecTotVta as it stands
                            ' when the form loads.
                            cyrReporte12.SetParameterValue("TotVta", mdecTotVta)
                            cyrReporte12.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                            strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                            Select Case mPdf
                                Case 0
                                    cyrReporte12.PrintOptions.PrinterName = mImpSvr
                                    CrystalReportViewer1.ReportSource = cyrReporte12
                                    cyrReporte12.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                Case 1
                                    Try
                                        cyrReporte12.PrintOptions.PrinterName = mImpSvr
                                        cyrReporte12.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                                    Catch ex As Exception
                                    End Try
                                    ' Close and Dispose run even when the export failed, since the
                                    ' inner Catch has already absorbed that failure before these
                                    ' lines.
                                    cyrReporte12.Close()
                                    cyrReporte12.Dispose()
                                    Me.Close()
                            End Select
                        Catch ex As Exception
                        End Try
                    Case 4
                    Case 5
                End Select
            ' Same flow as case 7, with only header parameters and the date; the file is
            ' 19_Propinas.pdf.
            Case 13 'Auditoria de Propinas
                Try
                    strRepPos = "19_Propinas"
                    datTabla = modDataView.ToTable
                    cyrReporte13.SetDataSource(datTabla)
                    cyrReporte13.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte13.SetParameterValue("Titulo", "19  PROPINAS")
                    cyrReporte13.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte13.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte13.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte13.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte13.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte13
                            cyrReporte13.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte13.PrintOptions.PrinterName = mImpSvr
                                cyrReporte13.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' Cases 14 and 16 build nothing; case 62 further down is the branch that uses
            ' cyrReporte62.
            Case 14 ' Auditoria de Tiempos
            Case 15 'Ventas del dia 
                Try
                    ' Case 15 binds the main table and the Pagos subreport, then passes the full
                    ' set of totals, counts and averages; it shares its file name with case 40, so
                    ' both export to 27_VentasDelDia.pdf under mPathPdf plus Reps.
                    strRepPos = "27_VentasDelDia"
                    datTabla = modDataView.ToTable
                    cyrReporte15.SetDataSource(datTabla)
                    ' The Pagos subreport gets its own snapshot of modDataViewPag; cases 8, 40 and
                    ' 67 bind a subreport of the same name from the same view.
                    datTabla = modDataViewPag.ToTable
                    cyrReporte15.Subreports("Pagos").SetDataSource(datTabla)
                    cyrReporte15.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte15.SetParameterValue("Titulo", "27  VENTAS  DEL  DIA")
                    cyrReporte15.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte15.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte15.SetParameterValue("Ctas", mCtas)
                    cyrReporte15.SetParameterValue("Iva", mDecIva)
                    cyrReporte15.SetParameterValue("VtaTot", mdecVtaTot)
                    cyrReporte15.SetParameterValue("c91", mdec91)
                    cyrReporte15.SetParameterValue("c92", mdec92)
                    cyrReporte15.SetParameterValue("c93", mdec93)
                    cyrReporte15.SetParameterValue("c94", mdec94)
                    cyrReporte15.SetParameterValue("c95", mdec95)
                    cyrReporte15.SetParameterValue("c96", mdec96)
                    cyrReporte15.SetParameterValue("EntEfe", mdecEntEfe)
                    cyrReporte15.SetParameterValue("VtaCer", mdecVtaCer)
                    cyrReporte15.SetParameterValue("Antici", mdecAnticip)
                    cyrReporte15.SetParameterValue("SalEfe", mdecSalEfe)
                    ' The n-prefixed parameters take the mint values, while their unprefixed
                    ' partners, such as EntEfe and VtaCer, take the matching mdec values.
                    cyrReporte15.SetParameterValue("nEntEfe", mintEntEfe)
                    cyrReporte15.SetParameterValue("nVtaCer", mintVtaCer)
                    cyrReporte15.SetParameterValue("nAntici", mintAntici)
                    cyrReporte15.SetParameterValue("nSalEfe", mintSalEfe)
                    cyrReporte15.SetParameterValue("c97", mdec97)
                    cyrReporte15.SetParameterValue("c98", mdec98)
                    cyrReporte15.SetParameterValue("c99", mdec99)
                    cyrReporte15.SetParameterValue("cProp", mdecPro)
                    cyrReporte15.SetParameterValue("Pagos", mdecPagos)
                    cyrReporte15.SetParameterValue("Efectivo", mdecEfeCob)
                    cyrReporte15.SetParameterValue("Cambio", mdecCam)
                    cyrReporte15.SetParameterValue("c94n", -1 * mdec94)
                    cyrReporte15.SetParameterValue("Empleado", mEmpleado)
                    cyrReporte15.SetParameterValue("CorteEmp", mCorteEmp)
                    cyrReporte15.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte15.SetParameterValue("Comision", mdecCms)
                    cyrReporte15.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    cyrReporte15.SetParameterValue("mTc", mTc)
                    cyrReporte15.SetParameterValue("mPers", mPers)
                    ' Ctas and mCtas both receive mCtas, so this report gets the same value under
                    ' two parameter names.
                    cyrReporte15.SetParameterValue("mCtas", mCtas)
                    cyrReporte15.SetParameterValue("mPromPer", mPromPer)
                    cyrReporte15.SetParameterValue("mPromCta", mPromCta)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte15.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte15
                            cyrReporte15.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte15.PrintOptions.PrinterName = mImpSvr
                                cyrReporte15.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 16  'Correccion de Movimientos 

            Case 17 'Impresion De Cuentas
                Try
                    strRepPos = "29_ImpresionDeCuentas"
                    datTabla = modDataView.ToTable
                    cyrReporte17.SetDataSource(datTabla)
                    cyrReporte17.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte17.SetParameterValue("Titulo", "29  IMPRESION  DE  CUENTAS")
                    cyrReporte17.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte17.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte17.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte17.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte17.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte17
                            cyrReporte17.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte17.PrintOptions.PrinterName = mImpSvr
                                cyrReporte17.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' Same flow with extra statistics parameters; the file is 30_EstadisticaDeVentas.pdf,
            ' distinct from the other 30-prefixed files of cases 64 and 67.
            Case 18 ' Estadistica de Ventas
                Try
                    strRepPos = "30_EstadisticaDeVentas"
                    datTabla = modDataView.ToTable
                    cyrReporte18.SetDataSource(datTabla)
                    cyrReporte18.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte18.SetParameterValue("Titulo", "30  ESTADISTICA  DE  VENTAS")
                    cyrReporte18.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte18.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    ' Cortesias here is mdec94, while case 48 passes mdecCort under the same
                    ' parameter name.
                    cyrReporte18.SetParameterValue("Cortesias", mdec94)
                    cyrReporte18.SetParameterValue("Cuentas", mCtas)
                    cyrReporte18.SetParameterValue("Personas", mPers)
                    cyrReporte18.SetParameterValue("Hombres", mHom)
                    cyrReporte18.SetParameterValue("Mujeres", mMuj)
                    cyrReporte18.SetParameterValue("PromCta", mPromCta)
                    cyrReporte18.SetParameterValue("PromPer", mPromPer)
                    ' Porc, PorHom and PorMuj are passed as given; nothing in this branch derives
                    ' them from Cuentas, Personas, Hombres or Mujeres.
                    cyrReporte18.SetParameterValue("Porc", mPorCor)
                    cyrReporte18.SetParameterValue("PorHom", mPorHom)
                    cyrReporte18.SetParameterValue("PorMuj", mPorMuj)
                    cyrReporte18.SetParameterValue("Abierto", mdecTotAbi)
                    cyrReporte18.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte18.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte18.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte18
                            cyrReporte18.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte18.PrintOptions.PrinterName = mImpSvr
                                cyrReporte18.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' Same flow as case 7; the file is 18_Transferencias.pdf.
            Case 19 'Transferencias
                Try
                    strRepPos = "18_Transferencias"
                    datTabla = modDataView.ToTable
                    cyrReporte19.SetDataSource(datTabla)
                    cyrReporte19.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte19.SetParameterValue("Titulo", "18  TRANSFERENCIAS")
                    cyrReporte19.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte19.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte19.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte19.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte19.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte19
                            cyrReporte19.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte19.PrintOptions.PrinterName = mImpSvr
                                cyrReporte19.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 20 'Plus Transferidos
                Try
                    strRepPos = "31_PlusTransferidos"
                    datTabla = modDataView.ToTable
                    cyrReporte20.SetDataSource(datTabla)
                    cyrReporte20.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte20.SetParameterValue("Titulo", "31  PLUS TRANSFERIDOS")
                    cyrReporte20.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte20.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte20.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte20.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte20.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte20
                            cyrReporte20.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte20.PrintOptions.PrinterName = mImpSvr
                                cyrReporte20.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' Same flow as case 7; 34_CatalogoEmpleados.pdf is a different file from the
            ' 34-prefixed one of case 63.
            Case 21 ' Catalogo de Empleados
                Try
                    strRepPos = "34_CatalogoEmpleados"
                    datTabla = modDataView.ToTable
                    cyrReporte21.SetDataSource(datTabla)
                    cyrReporte21.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte21.SetParameterValue("Titulo", "34  CATALOGO DE EMPLEADOS")
                    cyrReporte21.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte21.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte21.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte21.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte21.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte21
                            cyrReporte21.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte21.PrintOptions.PrinterName = mImpSvr
                                cyrReporte21.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 22 ' Motivos de Cancelacion
                Try
                    strRepPos = "35_MotivosDeCancelacion"
                    datTabla = modDataView.ToTable
                    cyrReporte22.SetDataSource(datTabla)
                    cyrReporte22.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte22.SetParameterValue("Titulo", "35  MOTIVOS DE CANCELACION")
                    cyrReporte22.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte22.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte22.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte22.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte22.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte22
                            cyrReporte22.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte22.PrintOptions.PrinterName = mImpSvr
                                cyrReporte22.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 23 'Rotacion de Mesas
                Try
                    strRepPos = "36_RotacionDeMesas"
                    datTabla = modDataView.ToTable
                    cyrReporte23.SetDataSource(datTabla)
                    cyrReporte23.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte23.SetParameterValue("Titulo", "36 ROTACION  DE  MESAS")
                    cyrReporte23.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte23.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte23.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte23.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte23.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte23
                            cyrReporte23.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte23.PrintOptions.PrinterName = mImpSvr
                                cyrReporte23.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 24 ' Listado de Notas Modificadas
                Try
                    strRepPos = "37_NotasModificadas"
                    datTabla = modDataView.ToTable
                    cyrReporte24.SetDataSource(datTabla)
                    cyrReporte24.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte24.SetParameterValue("Titulo", "37 NOTAS  MODIFICADAS")
                    cyrReporte24.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte24.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte24.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte24.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte24.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte24
                            cyrReporte24.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte24.PrintOptions.PrinterName = mImpSvr
                                cyrReporte24.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 25 'Plus Separados en Notas
                Try
                    strRepPos = "38_PlusSeparadosEnNotas"
                    datTabla = modDataView.ToTable
                    cyrReporte25.SetDataSource(datTabla)
                    cyrReporte25.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte25.SetParameterValue("Titulo", "38 PLUS SEPARADOS EN NOTAS")
                    cyrReporte25.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte25.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte25.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte25.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte25.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte25
                            cyrReporte25.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte25.PrintOptions.PrinterName = mImpSvr
                                cyrReporte25.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' Cases 26 and 28 build nothing, and modRep 30, 37 to 39, 41, 43, 46 and 47 have no
            ' Case here at all, so the Select skips them too.
            Case 26
            Case 27 'Comisiones
                Try
                    strRepPos = "21_Comisiones"
                    datTabla = modDataView.ToTable
                    cyrReporte27.SetDataSource(datTabla)
                    cyrReporte27.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte27.SetParameterValue("Titulo", "21  COMISIONES")
                    cyrReporte27.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte27.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte27.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte27.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte27.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte27
                            cyrReporte27.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte27.PrintOptions.PrinterName = mImpSvr
                                cyrReporte27.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 28
            Case 29 'Bonos
                Try
                    strRepPos = "23_Bonos"
                    datTabla = modDataView.ToTable
                    cyrReporte29.SetDataSource(datTabla)
                    cyrReporte29.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte29.SetParameterValue("Titulo", "23  BONOS")
                    cyrReporte29.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte29.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte29.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte29.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte29.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte29
                            cyrReporte29.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte29.PrintOptions.PrinterName = mImpSvr
                                cyrReporte29.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' Cases 31 to 36 build nothing; like any value not listed, they leave an empty viewer
            ' in an open form.
            Case 31
            Case 32
            Case 33
            Case 34
            Case 35
            Case 36
            ' Case 40 repeats case 15 on its own report object with fewer parameters (no Iva-less
            ' difference: it drops the cash movements, employee, branch, commission and averages)
            ' and exports to the same 27_VentasDelDia.pdf.
            Case 40 'Ventas del dia 2 
                Try
                    strRepPos = "27_VentasDelDia"
                    datTabla = modDataView.ToTable
                    cyrReporte40.SetDataSource(datTabla)
                    datTabla = modDataViewPag.ToTable
                    cyrReporte40.Subreports("Pagos").SetDataSource(datTabla)
                    cyrReporte40.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte40.SetParameterValue("Titulo", "27  VENTAS  DEL  DIA")
                    cyrReporte40.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte40.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte40.SetParameterValue("Ctas", mCtas)
                    cyrReporte40.SetParameterValue("Iva", mDecIva)
                    cyrReporte40.SetParameterValue("VtaTot", mdecVtaTot)
                    cyrReporte40.SetParameterValue("c91", mdec91)
                    cyrReporte40.SetParameterValue("c92", mdec92)
                    cyrReporte40.SetParameterValue("c93", mdec93)
                    cyrReporte40.SetParameterValue("c94", mdec94)
                    cyrReporte40.SetParameterValue("c95", mdec95)
                    cyrReporte40.SetParameterValue("c96", mdec96)
                    cyrReporte40.SetParameterValue("c97", mdec97)
                    cyrReporte40.SetParameterValue("c98", mdec98)
                    cyrReporte40.SetParameterValue("c99", mdec99)
                    cyrReporte40.SetParameterValue("cProp", mdecPro)
                    cyrReporte40.SetParameterValue("Pagos", mdecPagos)
                    cyrReporte40.SetParameterValue("Efectivo", mdecEfeCob)
                    cyrReporte40.SetParameterValue("Cambio", mdecCam)
                    cyrReporte40.SetParameterValue("c94n", -1 * mdec94)
                    cyrReporte40.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte40.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte40
                            cyrReporte40.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte40.PrintOptions.PrinterName = mImpSvr
                                cyrReporte40.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' Same flow as case 7; the file is 42_BasculaManual.pdf.
            Case 42 'Bascula Manual
                Try
                    strRepPos = "42_BasculaManual"
                    datTabla = modDataView.ToTable
                    cyrReporte42.SetDataSource(datTabla)
                    cyrReporte42.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte42.SetParameterValue("Titulo", "42  BASCULA MANUAL")
                    cyrReporte42.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte42.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte42.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte42.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte42.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte42
                            cyrReporte42.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte42.PrintOptions.PrinterName = mImpSvr
                                cyrReporte42.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 44 'Correcciones
                Try
                    strRepPos = "47_Correcciones"
                    datTabla = modDataView.ToTable
                    cyrReporte44.SetDataSource(datTabla)
                    cyrReporte44.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte44.SetParameterValue("Titulo", "47 CORRECCIONES")
                    cyrReporte44.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte44.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte44.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte44.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte44.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte44
                            cyrReporte44.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte44.PrintOptions.PrinterName = mImpSvr
                                cyrReporte44.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' The file name keeps its hyphen, giving 48_ImpresorasRe-direccionadas.pdf under
            ' mPathPdf plus Reps.
            Case 45 ' Impresoras re-direccionadas
                Try
                    strRepPos = "48_ImpresorasRe-direccionadas"
                    datTabla = modDataView.ToTable
                    cyrReporte45.SetDataSource(datTabla)
                    cyrReporte45.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte45.SetParameterValue("Titulo", "48 IMPRESORAS RE-DIRECCION")
                    cyrReporte45.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte45.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte45.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte45.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte45.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte45
                            cyrReporte45.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte45.PrintOptions.PrinterName = mImpSvr
                                cyrReporte45.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 48 'Cobrado por cajero
                Try
                    strRepPos = "33_CobradoPorCajeros"
                    datTabla = modDataView.ToTable
                    cyrReporte48.SetDataSource(datTabla)
                    cyrReporte48.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte48.SetParameterValue("Titulo", "33  COBRADO  POR  CAJEROS")
                    cyrReporte48.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte48.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    ' Cortesias here comes from mdecCort, unlike case 18, and FolCanc reuses
                    ' mMsgFolCan as cases 6 and 62 do.
                    cyrReporte48.SetParameterValue("Cortesias", mdecCort)
                    cyrReporte48.SetParameterValue("FolCanc", mMsgFolCan)
                    cyrReporte48.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte48.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte48.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte48
                            cyrReporte48.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte48.PrintOptions.PrinterName = mImpSvr
                                cyrReporte48.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 49 'Folios Cancelados
                Try
                    strRepPos = "49_FoliosCancelados"
                    datTabla = modDataView.ToTable
                    cyrReporte49.SetDataSource(datTabla)
                    cyrReporte49.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte49.SetParameterValue("Titulo", "49  FOLIOS  CANCELADOS")
                    cyrReporte49.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte49.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte49.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte49.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte49.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte49
                            ' Only cases 49, 50, 64 and 67 call Zoom(1) on the viewer, after
                            ' assigning the report and before exporting; the other branches keep
                            ' the viewer's default zoom.
                            CrystalReportViewer1.Zoom(1)
                            cyrReporte49.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte49.PrintOptions.PrinterName = mImpSvr
                                cyrReporte49.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 50 'Folios Modificados
                Try
                    strRepPos = "50_FoliosModificados"
                    datTabla = modDataView.ToTable
                    cyrReporte50.SetDataSource(datTabla)
                    cyrReporte50.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte50.SetParameterValue("Titulo", "50  FOLIOS  MODIFICADOS")
                    cyrReporte50.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte50.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte50.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte50.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte50.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte50
                            CrystalReportViewer1.Zoom(1)
                            cyrReporte50.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte50.PrintOptions.PrinterName = mImpSvr
                                cyrReporte50.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try


            Case 53 'Ventas por PLu y Tipo 
                Try
                    strRepPos = "26_VentasPorTipo"
                    datTabla = modDataView.ToTable
                    cyrReporte53.SetDataSource(datTabla)
                    cyrReporte53.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte53.SetParameterValue("Titulo", "26  VENTAS  POR  TIPO")
                    cyrReporte53.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte53.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte53.SetParameterValue("Sucursal", mNomSuc)
                    ' NumCtaW and ImpVtaW take mCtaW and mImpW, values that no other branch
                    ' passes.
                    cyrReporte53.SetParameterValue("NumCtaW", mCtaW)
                    cyrReporte53.SetParameterValue("ImpVtaW", mImpW)
                    cyrReporte53.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte53.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte53
                            cyrReporte53.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte53.PrintOptions.PrinterName = mImpSvr
                                cyrReporte53.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' Same parameter set as case 6, including Cobrado, Abierto, c97 and FolCanc, on a
            ' different report object and file, 14_AuditoriaDeTiempos.pdf.
            Case 62 'Auditoria de Tiempos'
                Try
                    strRepPos = "14_AuditoriaDeTiempos"
                    datTabla = modDataView.ToTable
                    cyrReporte62.SetDataSource(datTabla)
                    cyrReporte62.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte62.SetParameterValue("Titulo", "14  AUDITORIA  DE  TIEMPOS")
                    cyrReporte62.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte62.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte62.SetParameterValue("Cobrado", mdecTotCob)
                    cyrReporte62.SetParameterValue("Abierto", mdecTotAbi)
                    cyrReporte62.SetParameterValue("c97", mdec97)
                    cyrReporte62.SetParameterValue("FolCanc", mMsgFolCan)
                    cyrReporte62.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte62.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte62.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte62
                            cyrReporte62.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte62.PrintOptions.PrinterName = mImpSvr
                                cyrReporte62.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 63 'Tiempo trabajado'
                Try
                    strRepPos = "34_EmpleadosTiempoTrabaj"
                    ' strReporte is assigned here and again below from the same strRepPos, so both
                    ' give one path; changing strRepPos between them would move the export target.
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    datTabla = modDataView.ToTable
                    cyrReporte63.SetDataSource(datTabla)
                    cyrReporte63.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte63.SetParameterValue("Titulo", "34  TIEMPO  TRABAJADO")
                    cyrReporte63.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte63.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte63.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte63.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte63.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte63
                            cyrReporte63.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte63.PrintOptions.PrinterName = mImpSvr
                                cyrReporte63.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            Case 64 'Comparativo de ventas
                Try
                    strRepPos = "30_ComparativoVentas"
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    datTabla = modDataView.ToTable
                    cyrReporte64.SetDataSource(datTabla)
                    cyrReporte64.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte64.SetParameterValue("Titulo", "30 COMPARATIVO  DE  VENTAS")
                    cyrReporte64.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte64.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte64.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte64.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte64.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte64
                            CrystalReportViewer1.Zoom(1)
                            cyrReporte64.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte64.PrintOptions.PrinterName = mImpSvr
                                cyrReporte64.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                End Try
            ' Case 67 is the most involved branch: the main table plus five subreports, the full
            ' totals set, exchange-rate parameters and the only outer Catch that shows an error
            ' box.
            Case 67 '30_ReporteEjecutivo
                Try
                    strRepPos = "30_ReporteEjecutivo"
                    datTabla = modDataView.ToTable
                    cyrReporte67.SetDataSource(datTabla)
                    ' Each subreport gets a snapshot of its own DataView: Clasif from
                    ' modDataViewCla, Tipo from modDataViewTip, Pagos from modDataViewPag, TipPag
                    ' from modDataViewTipPag and AnaVta from modDataViewAnv. After these, datTabla
                    ' holds the AnaVta table.
                    datTabla = modDataViewCla.ToTable
                    cyrReporte67.Subreports("Clasif").SetDataSource(datTabla)
                    datTabla = modDataViewTip.ToTable
                    cyrReporte67.Subreports("Tipo").SetDataSource(datTabla)
                    datTabla = modDataViewPag.ToTable
                    cyrReporte67.Subreports("Pagos").SetDataSource(datTabla)
                    datTabla = modDataViewTipPag.ToTable
                    cyrReporte67.Subreports("TipPag").SetDataSource(datTabla)
                    datTabla = modDataViewAnv.ToTable
                    cyrReporte67.Subreports("AnaVta").SetDataSource(datTabla)
                    cyrReporte67.SetParameterValue("NombreEmpresa", mNomEmp)
                    cyrReporte67.SetParameterValue("Titulo", "30  REPORTE  EJECUTIVO")
                    cyrReporte67.SetParameterValue("Tarjeta", mEmp + " " + mNomEmpL)
                    cyrReporte67.SetParameterValue("Terminal", "t" + mPos + "  L" + mLoc)
                    cyrReporte67.SetParameterValue("Ctas", mCtas)
                    cyrReporte67.SetParameterValue("Iva", mDecIva)
                    cyrReporte67.SetParameterValue("VtaTot", mdecVtaTot)
                    cyrReporte67.SetParameterValue("c91", mdec91)
                    cyrReporte67.SetParameterValue("c92", mdec92)
                    cyrReporte67.SetParameterValue("c93", mdec93)
                    cyrReporte67.SetParameterValue("c94", mdec94)
                    cyrReporte67.SetParameterValue("c95", mdec95)
                    cyrReporte67.SetParameterValue("c96", mdec96)
                    cyrReporte67.SetParameterValue("c97", mdec97)
                    cyrReporte67.SetParameterValue("c98", mdec98)
                    cyrReporte67.SetParameterValue("c99", mdec99)
                    cyrReporte67.SetParameterValue("cProp", mdecPro)
                    cyrReporte67.SetParameterValue("Pagos", mdecPagos)
                    cyrReporte67.SetParameterValue("Efectivo", mdecEfeCob)
                    cyrReporte67.SetParameterValue("Cambio", mdecCam)
                    cyrReporte67.SetParameterValue("c94n", -1 * mdec94)
                    cyrReporte67.SetParameterValue("Empleado", mEmpleado)
                    cyrReporte67.SetParameterValue("CorteEmp", mCorteEmp)
                    cyrReporte67.SetParameterValue("Sucursal", mNomSuc)
                    cyrReporte67.SetParameterValue("Comision", mdecCms)
                    cyrReporte67.SetParameterValue("FechaVenta", "Ventas del día " + mdatFecVta.ToShortDateString)
                    ' SubTotal and IvaT take mdecSub and mdecIvaT, values only this branch passes.
                    cyrReporte67.SetParameterValue("SubTotal", mdecSub)
                    cyrReporte67.SetParameterValue("IvaT", mdecIvaT)
                    cyrReporte67.SetParameterValue("TotCob", mdecCob)
                    cyrReporte67.SetParameterValue("mTc", mTc)
                    mStaDlls = 1
                    Select Case mStaDlls
                        Case 0
                            'Archivo de parámetros no existe, no hay configuración para el cambio de Moneda'
                            cyrReporte67.SetParameterValue("TipCam", 0)
                        Case 1
                            cyrReporte67.SetParameterValue("TipCam", mdecTc)
                    End Select
                    ' Total takes mdecTot. TotCob in this branch comes from mdecCob, whereas case
                    ' 8 passes mdecTotCob under the same name.
                    cyrReporte67.SetParameterValue("Total", mdecTot)
                    ' strRepPos gets the same value as at the start of the branch, so strReporte
                    ' points to 30_ReporteEjecutivo.pdf either way.
                    strRepPos = "30_ReporteEjecutivo"
                    strReporte = mPathPdf + "Reps\" + strRepPos + ".pdf"
                    Select Case mPdf
                        Case 0
                            cyrReporte67.PrintOptions.PrinterName = mImpSvr
                            CrystalReportViewer1.ReportSource = cyrReporte67
                            CrystalReportViewer1.Zoom(1)
                            cyrReporte67.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                        Case 1
                            Try
                                cyrReporte67.PrintOptions.PrinterName = mImpSvr
                                cyrReporte67.ExportToDisk(ExportFormatType.PortableDocFormat, strReporte)
                            Catch ex As Exception
                            End Try
                            Me.Close()
                    End Select
                Catch ex As Exception
                    ' VB fills Err when an exception is caught, so the box shows its number and
                    ' description. In mode 1 an export failure is absorbed by the inner Try first,
                    ' so the box then reports only failures in binding or parameters, or a failed
                    ' export in mode 0.
                    MessageBox.Show("Error al exhibir reporte:" & Err.Number & " " & Err.Description, "Error",
                                         MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            ' Cases 90 and 91 build nothing and leave the viewer empty.
            Case 90 ' Cierre de Mesas
            Case 91 'Cobrado por meseros
        End Select
        ' Restores the default cursor after every path through the Select, including the empty
        ' ones, because each branch catches its own errors; in mode 1 this runs after Me.Close has
        ' already been called.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    Private Sub Crear_Pdf()
    End Sub
    ''' <summary>
    ''' Performs the same snapshot step the branches do inline: datTabla is pointed at a new table
    ''' holding modDataView's current rows, replacing the previous reference.
    ''' </summary>
    Private Sub Convierte_DataView_en_Tabla()
        datTabla = modDataView.ToTable
    End Sub
    ''' <summary>
    ''' Walks the viewer's direct child controls, hides its status bar and collapses the tab strip
    ''' inside its page view, so only the report page shows without tab headers or status text.
    ''' </summary>
    Private Sub ConfiguraReporte()
        'Instrucciones para modificar el viewer del reporte para activar los controles necesarios
        Dim tstrp As CrystalDecisions.Windows.Forms.PageView   'objeto tiposbrowser
        Dim childctrl As Object   'objeto indefinido, usado para las propiedades de los tiposbrowser
        ' pagePanel starts as a new, detached TabControl, so the With block below always has an
        ' object to work on, even when no page view is found.
        Dim pagePanel As New TabControl   ' objeto que apuntará a la barra de páginas

        ' el siguiente ciclo recorre todos los tiposbrowser del reporte
        For Each childctrl In CrystalReportViewer1.Controls
            ' Controls are walked as Object and matched by upper-cased type name, so "PageView"
            ' and "StatusBar" match regardless of letter case; the assignments from Object that
            ' follow rely on implicit conversions, which need Option Strict Off.
            Select Case UCase(childctrl.GetType.Name)  'evalúa el nombre de los tiposbrowser
                Case "PAGEVIEW"
                    ' el reporte se compone de dos elementos o tiposbrowser
                    ' uno es el PAGEVIEW y el otro es el STATUSBAR
                    tstrp = childctrl
                    'en caso de ser un objeto PAGEVIEW, apunta la variable pagePanel
                    ' a los tiposbrowser que contiene y en cuanto lo determina, la usa para
                    'activar o desactivar opciones
                    pagePanel = tstrp.Controls.Item(0)


                Case "STATUSBAR"
                    ' The status bar is only hidden, not removed, so it stays among the viewer's
                    ' controls and could be made visible again.
                    CType(childctrl, StatusBar).Visible = False ' para el STATUSBAR'
                    ' desactiva la exhibición de la barra, dado que esta no la usaremos
            End Select
        Next
        ' If no PageView child was found, pagePanel is still the TabControl created at its
        ' declaration, not part of the viewer, so these settings change nothing on screen; with
        ' several PageView children, the last one found is used.
        With pagePanel
            ' A fixed item size of 0 by 1 pixels shrinks each page tab header to a sliver, so the
            ' tab strip takes almost no room above the report page.
            .ItemSize = New System.Drawing.Size(0, 1)
            .SizeMode = TabSizeMode.Fixed      ' desactiva la cabecera principal de los grupos de páginas
            .Appearance = TabAppearance.Buttons   '  la cabecera de páginas por defecto es Tabs, la activa


        End With

    End Sub


End Class
