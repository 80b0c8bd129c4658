' Prepares the server point-of-sale main form for work. It creates the local folder tree, reads
' the command-line arguments into form fields, probes and resets the sales database, moves the
' stored closing date forward, and fills the terminal, employee and account grids. The methods
' pass data through form-level fields such as strPath, strSvrPos, modstrcnnBDPdv and the
' connection, adapter and data set objects, not through parameters. Leer_Instancia has to run
' before Leer_strCnx, because it is what sets strSvrPos. Most failures are written to the error
' log through strMsgLog and Grabar_ErrLog and are not rethrown.
Imports System.IO

Imports System.Data.SqlClient

Imports System.Text

Imports System.Data.SqlTypes


Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

    ' ---------------------------- SqlServer

    'PdvPrm-----------------------------------------

    'PdvPrm2----------------------------------------

    'POS--------------------------------------------

    'EMPLEADOS-------------------------------------

    'CUENTAS-------------------------------------

    'General----------------------------------------


    Private Sub Verifica_CarpetasPdv()

        ' Mid(CurDir(), 1, 2) keeps the first two characters of the working directory, so
        ' "D:\Apps\Pos" gives "D:". Every local folder is therefore rooted at the drive of the
        ' working directory, not at the program's own folder.
        strPath = Mid(CurDir(), 1, 2) & "\SierraDocs"
        If Directory.Exists(strPath) = False Then
            Try
                ' Each block checks for the folder first and swallows any error from creating it,
                ' so one folder that cannot be created does not stop the blocks after it.
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If

        'SierraDocs\Pdv
        strPath = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv"
        If Directory.Exists(strPath) = False Then
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If

        'SierraDocs\Pdv\Pdf
        strPath = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf"
        If Directory.Exists(strPath) = False Then
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If

        'SierraDocs\Pdv\Pdf\Notas
        strPath = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\Notas"
        If Directory.Exists(strPath) = False Then
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If
        'SierraDocs\Pdv\Pdf\Notas\2012
        strPath = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\Notas\" & Now.Year.ToString
        ' The year folder comes from the clock on every run, so the first start in a new year
        ' creates the next Notas\<year> folder by itself.
        If Directory.Exists(strPath) = False Then
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If


        'SierraDocs\Pdv\Pdf\Reps
        strPath = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\Reps"
        If Directory.Exists(strPath) = False Then
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If

        'SierraDocs\Pdv\Pdf\BdPdv
        strPath = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Pdf\BdPdv"
        If Directory.Exists(strPath) = False Then
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If

        '*******************************************************
        '*******************************************************
        ' SierraBD\Pdv\Bak -- para almacenar BD en este equipo 
        strPath = Mid(CurDir(), 1, 2) & "\SierraBD\Pdv\Bak"
        If Directory.Exists(strPath) = False Then
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If

        '*******************************************************
        '*******************************************************
        ' Cs\2024 -- para almacenar correos de cada año
        strPath = Mid(CurDir(), 1, 2) & "\Cs"
        If Directory.Exists(strPath) = False Then
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If
        ' Cs is created first and then its year subfolder, following the same pattern as Notas.
        ' Today.Year and Now.Year give the same number.
        strPath = Mid(CurDir(), 1, 2) & "\Cs\" & Today.Year.ToString
        If Directory.Exists(strPath) = False Then
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If

        ' BakPdv\2024 -- para almacenar Bak de cada año
        If mSvrBak <> "" Then
            ' This folder is rooted at mSvrBak instead of the local drive and is skipped when
            ' mSvrBak is empty. CreateDirectory also creates a missing BakPdv parent, so that
            ' parent needs no block of its own.
            strPath = mSvrBak & "\BakPdv\" & Today.Year.ToString
            If Directory.Exists(strPath) = False Then
                Try
                    Directory.CreateDirectory(strPath)
                Catch ex As Exception
                End Try
            End If
        End If


        ' BakNotas
        strPath = Mid(CurDir(), 1, 2) & "\BakNotas"
        If Directory.Exists(strPath) = False Then
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If

        ' SierraDocs\Pdv\Instalador
        strPath = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Instalador"
        If Directory.Exists(strPath) = False Then
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If


        ' **********************
        ' SierraDocs\Ventas\Anyo
        strPath = Mid(CurDir(), 1, 2) & "\SierraDocs\Ventas\" & Today.Year.ToString
        ' SierraDocs\Ventas has no block of its own, because CreateDirectory creates any missing
        ' intermediate folders along with the year folder.
        If Directory.Exists(strPath) = False Then
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception
            End Try
        End If


        ' Runs only after every folder above has been attempted, whether or not each creation
        ' succeeded.
        Verificar_CarpBakAno()

    End Sub
    ''' <summary>
    ''' Opens the security database, reads the SegAnos row with key "0001" and keeps its second
    ''' column (ordinal 1) as a string in strVecAnos. When no row exists, strVecAnos keeps whatever
    ''' value it held before.
    ''' </summary>
    Private Sub Leer_VectorAnos()
        Try

            cnnBDSEG.ConnectionString = modstrcnnBDSeg
            cnnBDSEG.Open()

            strAnos = "SELECT * FROM SegAnos " & _
            "WHERE SegAnos_Clave = " & PreparaStr("0001")
            cmdDatos = New SqlCommand(strAnos, cnnBDSEG)
            ' Only the first row returned is used. GetString requires that column to hold text,
            ' otherwise the read fails and the failure goes to the log as ERROR 26.
            darTemp = cmdDatos.ExecuteReader

            If darTemp.HasRows = True Then
                If darTemp.Read Then
                    strVecAnos = darTemp.GetString(1)
                End If
            End If

        Catch ex As Exception
            strMsgLog = "ERROR 26 Leer_VectorAnos - " & ex.Message
            Grabar_ErrLog()
        Finally
            Me.cmdDatos.Dispose()
            Me.darTemp.Close()
            Me.cnnBDSEG.Close()
            Me.cnnBDSEG.Dispose()

        End Try

    End Sub
    ''' <summary>
    ''' Argument 0 of GetCommandLineArgs is the program path, so a count of 1 means nothing was
    ''' passed. Positions 1 to 3 are the licence key, the SQL Server instance and a numeric value
    ''' kept in intBak. A fourth or later argument logs an error and closes the form.
    ''' </summary>
    Private Sub Leer_Instancia()
        '**********************************************************************
        'SE VERIFICA QUE TENGA LA TABLA SEG PARA PODER GRABAR EN ERRORES
        '***********************************************************************


        Dim intVar As Integer

        If Environment.GetCommandLineArgs.Count = 1 Then
            Beep()
            strMsgLog = "ERROR en argumentos - Leer_Instancia"
            Grabar_ErrLog()
            ' Closing the form and leaving right away keeps the loop below from running without
            ' arguments.
            Me.Close()
            Exit Sub
        End If

        ' Resetting intBak first means that leaving out the third argument yields 0.
        intBak = 0

        For intVar = 1 To Environment.GetCommandLineArgs.Count - 1
            Select Case intVar
                Case 1
                    strClaveLicencia = Environment.GetCommandLineArgs(intVar)

                Case 2
                    modSvrSql = Environment.GetCommandLineArgs(intVar)
                    ' Only the text before the first backslash is kept, so "PC01\SQLEXPRESS" gives
                    ' "PC01". A name with no backslash is kept whole.
                    strSvrPos = modSvrSql.Split("\")(0)
                    '-------------------------------------------------------------------
                    modNomSvrSql = strSvrPos
                    '-------------------------------------------------------------------


                Case 3
                    ' A third argument that is not numeric makes CInt throw, and nothing in this
                    ' method catches it.
                    intBak = CInt(Environment.GetCommandLineArgs(intVar))

                Case Else
                    Beep()
                    strMsgLog = "ERROR en Argumentos - Leer_Instancia "
                    Grabar_ErrLog()
                    Me.Close()
                    Exit Sub

            End Select
        Next

    End Sub
    ''' <summary>
    ''' Returns an empty string when the test connection opens or when cnnBDPdv is already open, and
    ''' the exception text when opening fails. The test runs on the separate cnnBDPdvCnx, which the
    ''' Finally block closes even on the success path, after the return value is set.
    ''' </summary>
    Public Function PruebaConexion_BDPdv(Optional UserName As String = "", Optional Password As String = "", Optional DataSource As String = "") As String
        If cnnBDPdv.State <> ConnectionState.Open Then

            Try
                cnnBDPdvCnx.ConnectionString = modstrcnnBDPdv
                cnnBDPdvCnx.Open()
                Return ""
            Catch ex As Exception
                strMsgLog = "ERROR 02 PruebaConexion_BdPdv - " & ex.Message
                Grabar_ErrLog()
                Return ex.Message
            Finally
                Me.cnnBDPdvCnx.Close()
                Me.cnnBDPdvCnx.Dispose()
            End Try
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Resets the status column to "0" in every row of PdvEmp, PdvCta and PdvPos, because the
    ''' UPDATE statements have no WHERE clause. The PdvPos update also blanks the IP column. Each
    ''' statement is placed on dapPdv2 with cnnBDPdv2, copied to strDatos, and run by
    ''' Actualiza_datos2.
    ''' </summary>
    Private Sub Liberar_Concurrencia()

        Try

            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()

            'Limpiar concurrencia en tabla PdvEmp
            strPdv2 = "UPDATE PdvEmp SET " & _
                      "PdvEmp_Sta = " & PreparaStr("0")
            Me.dapPdv2.UpdateCommand = New SqlCommand(strPdv2, cnnBDPdv2)
            strDatos = strPdv2
            Actualiza_datos2()

            'Limpiar concurrencia en tabla PdvCta
            strPdv2 = "UPDATE PdvCta SET " & _
                      "PdvCta_Sta = " & PreparaStr("0")
            Me.dapPdv2.UpdateCommand = New SqlCommand(strPdv2, cnnBDPdv2)
            strDatos = strPdv2
            Actualiza_datos2()

            'Limpiar concurrencia en tabla PdvPos
            strPdv2 = "UPDATE PdvPos SET " & _
                      "PdvPos_Sta = " & PreparaStr("0") & " ," & _
                      "PdvPos_Ip = " & PreparaStr("")
            Me.dapPdv2.UpdateCommand = New SqlCommand(strPdv2, cnnBDPdv2)
            strDatos = strPdv2
            Actualiza_datos2()

        Catch ex As Exception
            'Ignora Error - Por si no existe la tabla 1 ó 2
        Finally

            Me.cnnBDPdv.Close()
            Me.cnnBDPdv.Dispose()

        End Try

    End Sub
    ''' <summary>
    ''' Compares the host part of the server argument with this machine's name, ignoring case.
    ''' "pc01" against "PC01\SQLEXPRESS" gives strCnx "0", and any other name gives "1".
    ''' </summary>
    Private Sub Leer_strCnx()
        strSvrUC = UCase(strSvrPos)
        strNomPcUC = UCase(strNomPC)
        If strNomPcUC = strSvrUC Then
            strCnx = "0"
        Else
            strCnx = "1"
        End If

    End Sub

    ''' <summary>
    ''' When intCie is 0 and the sales date mdatFecVta is today, the closing date is two days ahead
    ''' at midnight, because Today carries a 00:00 time. Otherwise it is one day ahead at the
    ''' current time, so a 14:30 call gives tomorrow at 14:30. When intCie is 1, the closing date is
    ''' always Now plus one day. Any other value leaves datFecCie as it was.
    ''' </summary>
    Private Sub Actualizar_FechaCierre()

        Select Case intCie
            Case 0

                If mdatFecVta = Today.Date Then
                    'Si es dia de cierre
                    datFecCie = Today.AddDays(2)
                Else
                    ' no es dia de cierre
                    datFecCie = Now.AddDays(1)
                End If

            Case 1
                'No tiene cierre de maquina
                datFecCie = Now.AddDays(1)
        End Select


        ' The eight-digit date with no separators, followed by a 24-hour time, is read the same
        ' way by SQL Server whatever its language setting.
        strFechaGc = Format(datFecCie, "yyyyMMdd HH:mm:ss")

        Try
            '---------------------------------------------------------------------------
            '---------- Actualiza FecCie en BD Pdv -----------------------------------------
            '---------------------------------------------------------------------------
            strPdv = "UPDATE PdvPrm SET " & _
                "PdvPrm_FecCie = " & PreparaStr(strFechaGc) & " " & _
                "WHERE PdvPrm_Cve = " & PreparaStr("0001")
            ' Only the PdvPrm row with key "0001" is changed. This method does not open cnnBDPdv
            ' itself before handing the command to Actualiza_datos.
            Me.dapPdv.UpdateCommand = New SqlCommand(strPdv, cnnBDPdv)
            strDatos = strPdv
            Actualiza_datos()

            Try
                ' The label shows datFecVta, not the closing date just written, with the month
                ' abbreviation from the current culture in upper case. Its own Try keeps a label
                ' failure from being logged as an ERROR 03.
                lblFecBd.Text = Format(datFecVta, "dd-MMM-yyyy").ToUpper
            Catch ex As Exception
            End Try

        Catch ex As Exception
            strMsgLog = "ERROR 03 Actualizar_FechaCierre - " & ex.Message
            Grabar_ErrLog()
        Finally
            ' The adapter is disposed on every call, whether the update succeeded or failed.
            Me.dapPdv.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Each grid is filled before its display settings are applied, then the totals are calculated
    ''' and the printer check runs. An exception that escapes any step skips all later steps and is
    ''' logged without a number.
    ''' </summary>
    Private Sub Actualiza_Pantalla()
        Try
            Exhibe_Pos()
            Asignar_PrmGrdPos()
            Exhibe_Emp()
            Asignar_PrmGrdEmp()
            Exhibe_Cta()
            Asignar_PrmGrdCta()
            Calcular_Trans()
            Verifica_ImpPdv()
        Catch ex As Exception
            strMsgLog = "Actualiza_Pantalla - " & ex.Message
            Grabar_ErrLog()
        End Try
    End Sub
    Private Sub Verificar_Ctas()

        Try
            cnnBDCta.ConnectionString = modstrcnnBDPdv
            cnnBDCta.Open()
            ' Reuses whatever query strCta last held, so this only lists accounts after Exhibe_Cta
            ' has built that query; an error is logged and leaves the list as it was, and nothing
            ' is bound to a grid.
            Me.dapCta.SelectCommand = New SqlCommand(strCta, cnnBDCta)
            ' Replaces datCta and davCta with fresh results. The account grid's data source is
            ' left untouched.
            Me.dasCta = New DataSet
            Me.dapCta.Fill(dasCta, "tabCta")


            datCta = Me.dasCta.Tables("tabCta")

            If (Not Me.dasCta Is Nothing) Then

                davCta = New DataView
                davCta = Me.dasCta.Tables("tabCta").DefaultView

            End If
        Catch ex As Exception
            strMsgLog = "ERROR Verificar_Ctas - " & ex.Message
            Grabar_ErrLog()
        Finally
            Me.dapCta.Dispose()
            dasCta.Dispose()
            Me.cnnBDCta.Close()
            Me.cnnBDCta.Dispose()

        End Try


    End Sub

    'Pos -----------------------------------------
    Private Sub Exhibe_Pos()
        ' Lists only terminals whose status is "1", under the aliases aCve, aDes and aSta, and
        ' binds the table's default view to grdPos.
        Try
            cnnBDPos.ConnectionString = modstrcnnBDPdv
            cnnBDPos.Open()
            strPos = "SELECT PdvPos_Cve AS aCve, PdvPos_Des AS aDes, PdvPos_Sta AS aSta FROM PdvPos WHERE PdvPos_Sta = " & PreparaStr("1")
            Me.dapPos.SelectCommand = New SqlCommand(strPos, cnnBDPos)
            Me.dasPos = New DataSet
            Me.dapPos.Fill(dasPos, "tabPos")

            datPos = Me.dasPos.Tables("tabPos")


            If (Not Me.dasPos Is Nothing) Then

                davPos = New DataView
                davPos = Me.dasPos.Tables("tabPos").DefaultView
                grdPos.DataSource = davPos
            End If

        Catch ex As Exception
            strMsgLog = "ERROR 04 Exhibe_Pos - " & ex.Message
            Grabar_ErrLog()
        Finally
            Me.dapPos.Dispose()
            dasPos.Dispose()

            Me.cnnBDPos.Close()
            Me.cnnBDPos.Dispose()

        End Try
        ' This line is outside the Try. After a failed query, davPos still refers to the previous
        ' view, so the label repeats the previous count.
        lblTotPos.Text = davPos.Count.ToString

    End Sub

    'Empleados -----------------------------------
    Private Sub Exhibe_Emp()

        Try

            cnnBDEmp.ConnectionString = modstrcnnBDPdv
            cnnBDEmp.Open()
            ' Lists only employees whose PdvEmp_Turno is "1", under the aliases aCve, aNomC, aAut
            ' and aTur, and binds them to grdEmp.
            strEmp = "SELECT PdvEmp_Cve AS aCve, PdvEmp_NomC AS aNomC, PdvEmp_Aut AS aAut, PdvEmp_Turno AS aTur FROM PdvEmp WHERE PdvEmp_Turno = " & PreparaStr("1")
            Me.dapEmp.SelectCommand = New SqlCommand(strEmp, cnnBDEmp)

            Me.dasEmp = New DataSet
            Me.dapEmp.Fill(dasEmp, "tabEmp")


            datEmp = Me.dasEmp.Tables("tabEmp")


            If (Not Me.dasEmp Is Nothing) Then

                davEmp = New DataView
                davEmp = Me.dasEmp.Tables("tabEmp").DefaultView
                grdEmp.DataSource = davEmp
            End If

        Catch ex As Exception
            strMsgLog = "ERROR 05 ExhibeEmp - " & ex.Message
            Grabar_ErrLog()
        Finally
            Me.dapEmp.Dispose()
            dasEmp.Dispose()

            Me.cnnBDEmp.Close()
            Me.cnnBDEmp.Dispose()

        End Try
        ' Like the terminal count, this keeps the previous view's count when the query above
        ' fails.
        lblTotEmp.Text = davEmp.Count.ToString

    End Sub

    'Cuentas -------------------------------------
    Private Sub Exhibe_Cta()

        Try
            cnnBDCta.ConnectionString = modstrcnnBDPdv
            cnnBDCta.Open()
            ' Selects accounts whose PdvCta_StaAbi is "0", six columns aliased aCta through
            ' aStaAbi. The text stays in the strCta field after this method returns.
            strCta = "SELECT PdvCta_Cta AS aCta, PdvCta_Hor AS aHor, PdvCta_Pos AS aPos, " & _
                                            "PdvCta_Per AS aPer, PdvCta_Abr AS aAbr, PdvCta_StaAbi AS aStaAbi " & _
                     "FROM PdvCta WHERE " & _
                     "PdvCta_StaAbi = " & PreparaStr("0")

            Me.dapCta.SelectCommand = New SqlCommand(strCta, cnnBDCta)

            Me.dasCta = New DataSet
            Me.dapCta.Fill(dasCta, "tabCta")


            datCta = Me.dasCta.Tables("tabCta")


            If (Not Me.dasCta Is Nothing) Then

                davCta = New DataView
                davCta = Me.dasCta.Tables("tabCta").DefaultView
                grdCta.DataSource = davCta
            End If

        Catch ex As Exception
            strMsgLog = "ERROR 06 ExhibeCta - " & ex.Message
            Grabar_ErrLog()
        Finally
            Me.dapCta.Dispose()
            dasCta.Dispose()
            Me.cnnBDCta.Close()
            Me.cnnBDCta.Dispose()

        End Try
        ' Counts the rows of whichever view davCta holds when the method ends, so a failed query
        ' shows the previous total.
        lblTotCta.Text = davCta.Count.ToString

    End Sub


End Class
