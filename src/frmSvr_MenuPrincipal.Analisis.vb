' Loads lookup tables and computes the analysis figures for the main server menu form from the
' point-of-sale SQL Server database, and handles the menu item that opens the server backup form.
' Exhibe_Tipos, Exhibe_Cla, Leer_Pag2 and Leer_Anv each run a query held in a form-level string,
' fill a DataSet, and expose the result as a DataView. Asignar_Anv appends an in-memory row to the
' view that Leer_Anv built. Calcular_Analisis runs a long series of scalar queries over one shared
' connection and stores the counts and sums in form fields, calling Exhibe_Cla to build the class
' table it then fills. Query strings, adapters and connections are fields shared across the
' partial class, so each query string must be set before its loader runs.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

#Region "conexion y funciones de exhibicion"
    ' Tipos
    ''' <summary>
    ''' strTip must hold the query before this runs; the connection is opened and disposed on every
    ''' call.
    ''' </summary>
    Private Sub Exhibe_Tipos()
        ' Any failure while opening or filling is shown in a message box and swallowed, so datTip
        ' and davTip may still hold the results of an earlier call.
        Try
            cnnBDTip.ConnectionString = modstrcnnBDPdv
            cnnBDTip.Open()
            dapTip.SelectCommand = New SqlCommand(strTip, cnnBDTip)
            dasTip = New DataSet()
            dapTip.Fill(dasTip, "tabTip")

            ' datTip and davTip keep references to the filled table after the finally block
            ' disposes the adapter, the DataSet and the connection.
            datTip = dasTip.Tables("tabTip")
            If Not dasTip Is Nothing Then
                davTip = New DataView()
                davTip = dasTip.Tables("tabTip").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Finally
            dapTip.Dispose()
            dasTip.Dispose()
            cnnBDTip.Close()
            cnnBDTip.Dispose()
        End Try
    End Sub
    'cancelados
    'por cobrar
    Private Sub Leer_Pag2()
        ' The DataSet is reused rather than recreated, so clearing it first makes each call
        ' replace the rows instead of appending to the previous result.
        Try
            dasPag2.Clear()
            cnnBDPag2.ConnectionString = modstrcnnBDPdv
            cnnBDPag2.Open()
            dapPag2.SelectCommand = New SqlCommand(strPag2, cnnBDPag2)
            dapPag2.Fill(dasPag2, "tabPag2")
            ' dasPag2 is not disposed in the finally block, so davPag2 stays bound to a live table
            ' for later use.
            davPag2 = dasPag2.Tables("tabPag2").DefaultView
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            dapPag2.Dispose()
            cnnBDPag2.Close()
            cnnBDPag2.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same pattern as Leer_Pag2 and must run before Asignar_Anv, which adds rows to
    ''' davAnv.
    ''' </summary>
    Private Sub Leer_Anv()
        Try
            dasAnv.Clear()
            cnnBDAnv2.ConnectionString = modstrcnnBDPdv
            cnnBDAnv2.Open()
            dapAnv.SelectCommand = New SqlCommand(strAnv, cnnBDAnv2)
            dapAnv.Fill(dasAnv, "tabAnv")
            davAnv = dasAnv.Tables("tabAnv").DefaultView
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            dapAnv.Dispose()
            cnnBDAnv2.Close()
            cnnBDAnv2.Dispose()
        End Try
    End Sub
    Private Sub Asignar_Anv()
        ' Zero written as "0", "0.00" or "0%" counts as empty, so it adds no row. For example,
        ' "0.00" becomes "" and is skipped, while "15%" adds a row whose aPlu is "15%".
        If strNetx = "0" Or strNetx = "0.00" Or strNetx = "0%" Then strNetx = ""
        If Not strNetx = "" Then
            Try
                Dim drvNvo As DataRowView
                ' AddNew followed by EndEdit commits the row only to the in-memory table behind
                ' davAnv; nothing here writes to the database. If davAnv has no such columns or is
                ' Nothing, the error is shown and no row is added.
                drvNvo = davAnv.AddNew()
                drvNvo.BeginEdit()
                drvNvo.Item("aCve") = ""
                drvNvo.Item("aPlu") = strNetx
                drvNvo.Item("aDes") = strNomLx
                drvNvo.Item("aCan") = 0
                drvNvo.Item("aSub") = 0
                drvNvo.Item("aVod") = 0
                drvNvo.Item("aTot") = 0
                drvNvo.Item("aPor") = 0
                drvNvo.EndEdit()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Calcular_Analisis sets strCla just before calling this, then writes per-class subtotals into
    ''' the aSub column of the resulting davCla rows.
    ''' </summary>
    Private Sub Exhibe_Cla()
        Try
            cnnBDCla.ConnectionString = modstrcnnBDPdv
            cnnBDCla.Open()
            dapCla.SelectCommand = New SqlCommand(strCla, cnnBDCla)
            dasCla = New DataSet()
            dapCla.Fill(dasCla, "tabCla")
            datCla = dasCla.Tables("tabCla")
            If Not dasCla Is Nothing Then
                davCla = New DataView()
                davCla = dasCla.Tables("tabCla").DefaultView
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Finally
            dapCla.Dispose()
            dasCla.Dispose()
            cnnBDCla.Close()
            cnnBDCla.Dispose()
        End Try
    End Sub
#End Region
#Region "funcion Calcular_Analisis"
    Private Sub Calcular_Analisis()
        ' Open is outside the Try, so a connection failure propagates to the caller without
        ' reaching the Finally block.
        cnnBDSum.ConnectionString = modstrcnnBDPdv
        cnnBDSum.Open()
        Try
            ' Folio counts exclude the marker values EntEfe, SalEfe, Cancel, Antici and Certif.
            ' Each scalar query has its own Try, so a failed query or an unconvertible result sets
            ' only its own field to zero and the rest still run.
            strSum = "SELECT COUNT(PdvCta_Cta) FROM PdvCta WHERE NOT (PdvCta_FolTxt = 'EntEfe' OR PdvCta_FolTxt = 'SalEfe' OR PdvCta_FolTxt = 'Cancel' OR PdvCta_FolTxt = 'Antici' OR PdvCta_FolTxt = 'Certif')"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mintFol = cmdSum.ExecuteScalar
            Catch ex As Exception
                mintFol = 0
            End Try
            ' MIN and MAX compare PdvCta_FolTxt as text, so folios "9" and "10" give a minimum of
            ' "10". A null result on an empty table makes the late-bound Trim fail, and the catch
            ' falls back to "".
            strSum = "SELECT MIN(PdvCta_FolTxt) FROM PdvCta WHERE NOT (PdvCta_FolTxt = 'EntEfe' OR PdvCta_FolTxt = 'SalEfe' OR PdvCta_FolTxt = 'Cancel' OR PdvCta_FolTxt = 'Antici' OR PdvCta_FolTxt = 'Certif')"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mstrFolIni = cmdSum.ExecuteScalar.Trim
            Catch ex As Exception
                mstrFolIni = ""
            End Try
            strSum = "SELECT MAX(PdvCta_FolTxt) FROM PdvCta WHERE NOT (PdvCta_FolTxt = 'EntEfe' OR PdvCta_FolTxt = 'SalEfe' OR PdvCta_FolTxt = 'Cancel' OR PdvCta_FolTxt = 'Antici' OR PdvCta_FolTxt = 'Certif')"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mstrFolFin = cmdSum.ExecuteScalar.Trim
            Catch ex As Exception
                mstrFolFin = ""
            End Try
            ' mCtas is the divisor for the average per account below.
            mCtas = mintFol
            'Cuentas Abiertas
            strSum = "SELECT COUNT(PdvCta_Cta) FROM PdvCta WHERE PdvCta_StaAbi = '0'"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mintCtaAbi = cmdSum.ExecuteScalar
            Catch ex As Exception
                mintCtaAbi = 0
            End Try
            strSum = "SELECT COUNT(PdvCta_FolTxt) FROM PdvCta WHERE PdvCta_FolTxt = 'Cancel'"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mintCtaCanc = cmdSum.ExecuteScalar
            Catch ex As Exception
                mintCtaCanc = 0
            End Try
            'Cortesias
            strSum = "SELECT COUNT(PdvCta_Cta) FROM PdvCta WHERE NOT PdvCta_94 = '0'"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mintCtaCort = cmdSum.ExecuteScalar
            Catch ex As Exception
                mintCtaCort = 0
            End Try
            'Ventas
            strSum = "SELECT SUM(PdvCta_Sub) FROM PdvCta WHERE NOT (PdvCta_FolTxt = 'EntEfe' OR PdvCta_FolTxt = 'SalEfe' OR PdvCta_FolTxt = 'Cancel' OR PdvCta_FolTxt = 'Antici')"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mVtaTot = cmdSum.ExecuteScalar
            Catch ex As Exception
                mVtaTot = 0
            End Try
            ' Guarding against zero avoids division by zero. For example, mVtaTot 1500 over mCtas
            ' 4 gives 375.
            If mCtas = 0 Then
                mPromCta = 0
            Else
                mPromCta = mVtaTot / mCtas
            End If
            'Personas 
            'Hombres
            'Mujeres
            strSum = "SELECT SUM(aPer) AS aCan FROM vwCta WHERE aStaEsEfe = " & PreparaStr("0") & " AND NOT aFwd = " & PreparaStr("f") & " AND NOT aFolTxt = " & PreparaStr("Cancel")
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mPers = cmdSum.ExecuteScalar
            Catch ex As Exception
                mPers = 0
            End Try
            strSum = "SELECT SUM(aHom) AS aCan FROM vwCta WHERE aStaEsEfe = " & PreparaStr("0") & " AND NOT aFwd = " & PreparaStr("f") & " AND NOT aFolTxt = " & PreparaStr("Cancel")
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mHom = cmdSum.ExecuteScalar
            Catch ex As Exception
                mHom = 0
            End Try
            strSum = "SELECT SUM(aMuj) AS aCan FROM vwCta WHERE aStaEsEfe = " & PreparaStr("0") & " AND NOT aFwd = " & PreparaStr("f") & " AND NOT aFolTxt = " & PreparaStr("Cancel")
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mMuj = cmdSum.ExecuteScalar
            Catch ex As Exception
                mMuj = 0
            End Try
            ' The average per person uses the same sales total. For example, 1500 over 10 persons
            ' gives 150.
            If mPers = 0 Then
                mPromPer = 0
            Else
                mPromPer = mVtaTot / mPers
            End If

            strSum = "SELECT SUM(PdvCta_Not) FROM PdvCta WHERE NOT (PdvCta_FolTxt = 'EntEfe' OR PdvCta_FolTxt = 'SalEfe' OR PdvCta_FolTxt = 'Cancel' OR PdvCta_FolTxt = 'Antici')"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mintNot = cmdSum.ExecuteScalar
            Catch ex As Exception
                mintNot = 0
            End Try

            ' mintNotSep counts rows of vwNotSep, and mintPluSepNot sums aCan from vwPsn.
            strSum = "SELECT COUNT(aCta) FROM vwNotSep"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mintNotSep = cmdSum.ExecuteScalar
            Catch ex As Exception
                mintNotSep = 0
            End Try

            strSum = "SELECT SUM(aCan) FROM vwPsn "
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mintPluSepNot = cmdSum.ExecuteScalar
            Catch ex As Exception
                mintPluSepNot = 0
            End Try

            'Desc
            mdecCortDesc = Math.Abs(mdec94)

            'Clas
            strCla = "SELECT PdvTip_Cve AS aCve, PdvTip_Des AS aDes, 0.00 AS aSub FROM PdvTip"
            Exhibe_Cla()
            ' Slots 0 to 5 are reset so that a repeated run does not add to the previous totals.
            For intI = 0 To 5
                decSubCla(intI) = 0
            Next
            'Cargar 
            For intSup = 1 To 8
                strSum = "SELECT SUM(aDscCalc) FROM VwCdx WHERE SUBSTRING(aPlu,1,1) = " & PreparaStr(intSup)
                cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
                Try
                    decSum = cmdSum.ExecuteScalar
                Catch ex As Exception
                    decSum = 0
                End Try
                Try
                    ' If mVecSup is shorter than intSup, Mid returns "" and the integer conversion
                    ' fails, so the amount is booked to class 4.
                    intCla = Mid(mVecSup, intSup, 1)
                Catch ex As Exception
                    intCla = 4 'desc
                End Try
                decSubCla(intCla) += decSum
            Next
            ' Subtotals are matched to davCla rows by position, so row order from PdvTip decides
            ' which class gets which slot. Only the first five rows are copied into mDsc1 to
            ' mDsc5.
            For intI = 0 To davCla.Count - 1
                Try
                    Try
                        ' A description that cannot be upper-cased, such as a null, is left as it
                        ' is without a message.
                        davCla(intI).Item("aDes") = davCla(intI).Item("aDes").ToUpper
                    Catch ex As Exception
                    End Try
                    davCla(intI).Item("aSub") = decSubCla(intI)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
                Select Case intI
                    Case 0
                        mDsc1 = davCla(intI).Item("aSub")
                    Case 1
                        mDsc2 = davCla(intI).Item("aSub")
                    Case 2
                        mDsc3 = davCla(intI).Item("aSub")
                    Case 3
                        mDsc4 = davCla(intI).Item("aSub")
                    Case 4
                        mDsc5 = davCla(intI).Item("aSub")
                End Select
            Next

            'Canceladas
            strSum = "SELECT SUM(aSub) FROM vwCdx WHERE aVod = 'V' AND aMod = '0' AND NOT SUBSTRING(aPlu, 1, 3) = '889'"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mdecCanc = cmdSum.ExecuteScalar
            Catch ex As Exception
                mdecCanc = 0
            End Try
            strSum = "SELECT COUNT(DISTINCT(aCta)) FROM vwCdx WHERE aVod = 'V' AND aMod = '0' AND NOT SUBSTRING(aPlu, 1, 3) = '889'"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mintCancCta = cmdSum.ExecuteScalar
            Catch ex As Exception
                mintCancCta = 0
            End Try
            strSum = "SELECT SUM(aCan) FROM vwCdx WHERE aVod = 'V' AND aMod = '0' AND NOT SUBSTRING(aPlu, 1, 3) = '889'"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mintCancPlu = cmdSum.ExecuteScalar
            Catch ex As Exception
                mintCancPlu = 0
            End Try
            'Transferencias
            strSum = "SELECT SUM(aExt) FROM vwTfp"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mdecTransf = cmdSum.ExecuteScalar
            Catch ex As Exception
                mdecTransf = 0
            End Try
            strSum = "SELECT COUNT(aCt1) FROM vwTfc"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mintTransfCta = cmdSum.ExecuteScalar
            Catch ex As Exception
                mintTransfCta = 0
            End Try
            strSum = "SELECT SUM(aCan) FROM vwTfp"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mintTransfPlu = cmdSum.ExecuteScalar
            Catch ex As Exception
                mintTransfPlu = 0
            End Try
            'prop
            mdecProEje = Math.Abs(mdecPro)

            ' The percentage relates mdecProEje to mdec92. For example, 50 over 1000 gives 5, and
            ' a zero mdec92 yields 0 instead of a division error.
            If mdec92 = 0 Then
                mdecPorProp = 0
            Else
                mdecPorProp = (mdecProEje / mdec92) * 100
            End If
            'imp cancfolios
            strSum = "SELECT SUM(aVtaTot) FROM  vwCtaCer"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mImpFolCan = cmdSum.ExecuteScalar
            Catch ex As Exception
                mImpFolCan = 0
            End Try
            strSum = "SELECT COUNT(aVtaTot) FROM  vwCtaCer"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mTotFolCan = cmdSum.ExecuteScalar
            Catch ex As Exception
                mTotFolCan = 0
            End Try
            ' mintFolMod counts every row in PdvApm, with no filter.
            strSum = "SELECT COUNT(PdvApm_Cta) FROM PdvApm"
            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                mintFolMod = cmdSum.ExecuteScalar
            Catch ex As Exception
                mintFolMod = 0
            End Try

        Finally
            ' Every query above shares this one connection, which is closed here even when a step fails.
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try
    End Sub
#End Region

#Region "funcion DefinirSvrBakToolStripMenuItem"
    ''' <summary>
    ''' Access is granted in two stages. First, the password dialog must leave modPassword true.
    ''' Second, option 64 in the user's options vector must be "1". A failed password is logged and
    ''' clears modAccesoAutorizado.
    ''' </summary>
    Private Sub DefinirSvrBakToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DefinirSvrBakToolStripMenuItem.Click
        Beep()
        Dim frmAcceso As New frmSvr_Acceso
        frmAcceso.ShowDialog()
        frmAcceso.Dispose()
        If Not CBool(modPassword) Then
            ' The log line records the user's key and name; Grabar_SvrLog writes it from
            ' strMsgLog.
            strMsgLog = "MODIFICAR SvrEsp NO AUTORIZADO  -  " & modClaveUsuario & " " & modNombreUsuario
            Grabar_SvrLog()
            modAccesoAutorizado = False
            frmAcceso.Dispose()
            Return
        Else 'SI TIENE PASSSWRD PARA ACTUALIZAR
            frmAcceso.Dispose()
            ' Leer_Opciones uses strUsuarioSistema, the user key joined with the system code, to
            ' load strVectorOpciones before the flag check.
            strUsuarioSistema = modClaveUsuario + modSistema
            Leer_Opciones()
            ' If strVectorOpciones is shorter than 64 characters, Mid returns "", so the check
            ' fails and the option is refused.
            If Mid(strVectorOpciones, 64, 1) = "1" Then
                Cursor.Current = Cursors.WaitCursor
                Dim frmBak As New frmSvr_BakSvr
                frmBak.ShowDialog()
                frmBak.Dispose()
                Cursor.Current = Cursors.Default
            Else
                Beep()
                MessageBox.Show("Opción no autorizada en Seguridad", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub
#End Region

End Class
