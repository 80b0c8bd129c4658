' Generates missing receipt PDFs for open tickets. Verificar_Tickets sets strTkt to the
' open-ticket query and calls Exhibe_Tkts, which fills davTkt. It then opens four connections that
' the helpers share. For each folio with no PDF in strPathNotas, it calls Leer_strCvePos,
' Leer_mForNot and Leer_Ticket in that order, because each reads the form fields the previous one
' set (strFol to strCvePos to strVecPos). Every reader runs on the shared cnnBDTkt2, so each must
' be closed before the next query. Exhibe_PosRem reloads the same davTkt and dasTkt fields from
' vwPos, replacing whatever Exhibe_Tkts left there.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.IO
Imports System.IO.File
#End Region

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

#Region "Declaraciones"
#End Region

    ''' <summary>
    ''' strTkt must be assigned before Exhibe_Tkts, which runs whatever SQL that field holds. The
    ''' Finally block closes and disposes all four connections whether or not the loop finishes.
    ''' </summary>
    Private Sub Verificar_Tickets()
        strTkt = "SELECT * FROM vwCta  WHERE aStaAbi = " & (PreparaStr("1"))
        Exhibe_Tkts()
        Try
            cnnBDTkt2.ConnectionString = modstrcnnBDPdv
            cnnBDTkt2.Open()
            cnnBDCdx.ConnectionString = modstrcnnBDPdv
            cnnBDCdx.Open()
            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()
            cnnBDCodBar.ConnectionString = modstrcnnBDPdv
            cnnBDCodBar.Open()
            ' If Exhibe_Tkts failed, davTkt is an empty DataView, Count - 1 is -1, and the loop
            ' body never runs.
            For intI As Integer = 0 To (davTkt.Count - 1)
                Try
                    ' A null or unreadable aFolTxt throws here and is treated as an empty folio,
                    ' which the Select below skips.
                    strFol = davTkt.Item(intI).Item("aFolTxt").Trim
                Catch exc As Exception
                    strFol = ""
                End Try
                ' The four movement-type folios and the empty folio get no PDF. Any other folio,
                ' such as "A123", is looked up as "A123.pdf".
                Select Case strFol
                    Case "EntEfe", "SalEfe", "Certif", "Antici"
                    Case ""
                    Case Else
                        strNota = strFol & ".pdf"
                        ' strPathNotas is concatenated directly, so it must end with a path
                        ' separator. A folio whose PDF already exists is not read again, so
                        ' repeated passes only fill gaps.
                        If System.IO.File.Exists(strPathNotas & strNota) = False Then
                            Leer_strCvePos()
                            Leer_mForNot()
                            ' Mid is 1-based, so this tests the 71st character. With the all-zero
                            ' fallback from Leer_mForNot it is "0", and the ticket is skipped.
                            If Mid(strVecPos, 71, 1) = "1" Then
                                Leer_Ticket()
                                ' Leer_Ticket clears bolExisteTkt first, so a true value from the
                                ' previous folio cannot carry over.
                                If bolExisteTkt = True Then
                                    Crear_Ticket()
                                End If
                            End If
                        End If
                End Select
            Next
        Finally
            cnnBDTkt2.Close()
            cnnBDTkt2.Dispose()
            cnnBDCdx.Close()
            cnnBDCdx.Dispose()
            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
            cnnBDCodBar.Close()
            cnnBDCodBar.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads only the first vwPag row for strFol and takes the value at column ordinal 4 as
    ''' strCvePos. Any error is logged and strCvePos stays empty.
    ''' </summary>
    Private Sub Leer_strCvePos()
        Try
            strCvePos = ""
            strTkt2 = "SELECT * FROM vwPag WHERE aFolTxt = @aFolTxt"
            cmdTkt2 = New SqlCommand(strTkt2, cnnBDTkt2)
            cmdTkt2.Parameters.AddWithValue("@aFolTxt", If(strFol, ""))
            dapTkt2.SelectCommand = New SqlCommand(strTkt2, cnnBDTkt2)
            darTkt2 = cmdTkt2.ExecuteReader
            ' If vwPag has no row, strCvePos stays empty, so no till is found for this folio.
            If darTkt2.HasRows AndAlso darTkt2.Read Then
                Try
                    strCvePos = darTkt2.GetString(4)
                Catch exc As Exception
                    strCvePos = ""
                End Try
            End If
        Catch exc As Exception
            strMsgLog = "Leer_Tkt - " & exc.Message
            Grabar_ErrLog()
        Finally
            ' The reader must be closed here because the next query reuses cnnBDTkt2. A
            ' SqlConnection refuses a second command while a reader is open on it, unless MARS is
            ' enabled.
            cmdTkt2.Dispose()
            dapTkt2.Dispose()
            If Not darTkt2 Is Nothing Then darTkt2.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Resets strVecPos to 200 "0" characters and mForNot to "000" before the query, so values from
    ''' the previous folio never leak into this one. The lookup uses strCvePos from Leer_strCvePos,
    ''' and the two values come from column ordinals 5 and 11.
    ''' </summary>
    Private Sub Leer_mForNot()
        Try
            strVecPos = StrDup(200, "0")
            mForNot = "000"
            strTkt2 = "SELECT * FROM vwPos WHERE aCve = @aCve"
            cmdTkt2 = New SqlCommand(strTkt2, cnnBDTkt2)
            cmdTkt2.Parameters.AddWithValue("@aCve", If(strCvePos, ""))
            dapTkt2.SelectCommand = New SqlCommand(strTkt2, cnnBDTkt2)
            darTkt2 = cmdTkt2.ExecuteReader
            ' If vwPos has no row, strVecPos and mForNot keep the all-zero and "000" fallbacks.
            If darTkt2.HasRows AndAlso darTkt2.Read Then
                Try
                    strVecPos = darTkt2.GetString(5)
                Catch exc As Exception
                    strVecPos = StrDup(200, "0")
                End Try
                Try
                    mForNot = darTkt2.GetString(11)
                Catch exc As Exception
                    mForNot = "000"
                End Try
            End If
        Catch exc As Exception
            strMsgLog = "Leer_Tkt - " & exc.Message
            Grabar_ErrLog()
        Finally
            cmdTkt2.Dispose()
            dapTkt2.Dispose()
            If Not darTkt2 Is Nothing Then darTkt2.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Opens its own connection, cnnBDTkt, separate from the four in Verificar_Tickets, and closes
    ''' it in Finally. On success it fills table "tabTkt" and exposes that table's DefaultView in
    ''' davTkt.
    ''' </summary>
    Private Sub Exhibe_Tkts()
        Try
            cnnBDTkt.ConnectionString = modstrcnnBDPdv
            cnnBDTkt.Open()
            dapTkt.SelectCommand = New SqlCommand(strTkt, cnnBDTkt)
            dasTkt = New DataSet
            dapTkt.Fill(dasTkt, "tabTkt")
            datTkt = dasTkt.Tables("tabTkt")
            If dasTkt Is Nothing = False Then
                davTkt = New DataView
                davTkt = dasTkt.Tables("tabTkt").DefaultView
            End If
        Catch exc As Exception
            strMsgLog = "Exhibe_Tkts - " & exc.Message
            Grabar_ErrLog()
            ' An empty view on failure makes callers loop zero times instead of reusing stale
            ' rows.
            davTkt = New DataView
        Finally
            dapTkt.Dispose()
            dasTkt.Dispose()
            cnnBDTkt.Close()
            cnnBDTkt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Works like Exhibe_Tkts but with a fixed vwPos query that overwrites strTkt. On failure
    ''' davTkt is left as it was rather than emptied, and the log entry uses the Exhibe_Tkts prefix.
    ''' </summary>
    Private Sub Exhibe_PosRem()
        Try
            cnnBDTkt.ConnectionString = modstrcnnBDPdv
            cnnBDTkt.Open()
            strTkt = ("SELECT * FROM vwPos")
            dapTkt.SelectCommand = New SqlCommand(strTkt, cnnBDTkt)
            dasTkt = New DataSet
            dapTkt.Fill(dasTkt, "tabTkt")
            datTkt = dasTkt.Tables("tabTkt")
            If dasTkt Is Nothing = False Then
                davTkt = New DataView
                davTkt = dasTkt.Tables("tabTkt").DefaultView
            End If
        Catch exc As Exception
            strMsgLog = "Exhibe_Tkts - " & exc.Message
            Grabar_ErrLog()
        Finally
            dapTkt.Dispose()
            dasTkt.Dispose()
            cnnBDTkt.Close()
            cnnBDTkt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the folio's vwCta row by column ordinal into form fields. Each column has its own
    ''' fallback, so one null or mistyped column does not abort the read.
    ''' </summary>
    Private Sub Leer_Ticket()
        Try
            bolExisteTkt = False
            strTkt2 = "SELECT * FROM vwCta WHERE aFolTxt = @aFolTxt"
            cmdTkt2 = New SqlCommand(strTkt2, cnnBDTkt2)
            cmdTkt2.Parameters.AddWithValue("@aFolTxt", If(strFol, ""))
            dapTkt2.SelectCommand = New SqlCommand(strTkt2, cnnBDTkt2)
            Try
                darTkt2 = cmdTkt2.ExecuteReader
            Catch exc As Exception
                strMsgLog = "Leer_Tkt - " & exc.Message
                Grabar_ErrLog()
                ' Exit Sub inside Try still runs the outer Finally, so the command is disposed.
                Exit Sub
            End Try
            If darTkt2.HasRows AndAlso darTkt2.Read Then
                Try
                    decTotTot = darTkt2.GetDecimal(40)
                Catch exc As Exception
                    decTotTot = 0
                End Try
                decSubTot = decTotTot
                Try
                    decTotDeb = darTkt2.GetDecimal(41)
                Catch exc As Exception
                    decTotDeb = 0
                End Try
                Try
                    mTip = darTkt2.GetInt32(43)
                Catch exc As Exception
                    mTip = "1"
                End Try
                Try
                    decPro = darTkt2.GetDecimal(30)
                Catch exc As Exception
                    decPro = 0
                End Try
                ' The column-40 total was kept in decSubTot, and decTotTot is now replaced by
                ' columns 41 plus 30. For example, 100.00 plus 15.00 gives 115.00, and
                ' Convertir_ImporteAtexto is called after this sum is stored.
                decTotTot = decTotDeb + decPro
                Convertir_ImporteAtexto()
                Try
                    ' A zero mdecTc throws DivideByZeroException for Decimal and yields 0.
                    ' Otherwise 115.00 / 17.25 gives 6.666..., which rounds to 6.67. Math.Round
                    ' uses banker's rounding at midpoints.
                    decDlls = decTotTot / mdecTc
                    decDlls = Math.Round(decDlls, 2)
                Catch exc As Exception
                    decDlls = 0
                End Try
                Try
                    strPosX = darTkt2.GetString(3)
                Catch exc As Exception
                    strPosX = ""
                End Try
                ' strPos is copied from column 3 before Leer_PosT runs.
                strPos = strPosX
                Leer_PosT()
                Try
                    strCtaX = darTkt2.GetString(4).Trim
                Catch exc As Exception
                    strCtaX = ""
                End Try
                Try
                    strHrc = darTkt2.GetString(17)
                Catch exc As Exception
                    strHrc = ""
                End Try
                mHorImp = strHrc
                Try
                    datFec = darTkt2.GetDateTime(2)
                Catch exc As Exception
                    ' A null or invalid date falls back to today's date.
                    datFec = Today.Date
                End Try
                Try
                    strEmpX = darTkt2.GetString(14)
                Catch exc As Exception
                    strEmpX = ""
                End Try
                Leer_EmpT()
                Try
                    strNomEmpC = darTkt2.GetString(20).Trim
                Catch exc As Exception
                    strNomEmpC = ""
                End Try
                Try
                    ' Integer columns 5 and 6 are converted to text, and a null in either gives an
                    ' empty string.
                    strPer = CType(darTkt2.GetInt32(5), String)
                Catch exc As Exception
                    strPer = ""
                End Try
                Try
                    strNot = CType(darTkt2.GetInt32(6), String)
                Catch exc As Exception
                    strNot = ""
                End Try
                Try
                    decCamMn = darTkt2.GetDecimal(13)
                Catch exc As Exception
                    decCamMn = 0
                End Try
                Try
                    ' Uses the same conversion and zero-rate fallback as the total above, here
                    ' applied to column 13.
                    decCamDl = decCamMn / mdecTc
                    decCamDl = Math.Round(decCamDl, 2)
                Catch exc As Exception
                    decCamDl = 0
                End Try
                Try
                    decSub = darTkt2.GetDecimal(10)
                Catch exc As Exception
                    decSub = 0
                End Try
                Try
                    decIva = darTkt2.GetDecimal(11)
                Catch exc As Exception
                    decIva = 0
                End Try
                ' Set last, so if Leer_PosT, Leer_EmpT or Convertir_ImporteAtexto throws, the
                ' outer Catch logs the error, bolExisteTkt stays False, and Crear_Ticket is
                ' skipped.
                bolExisteTkt = True
            End If
        Catch exc As Exception
            strMsgLog = "Leer_Tkt - " & exc.Message
            Grabar_ErrLog()
        Finally
            cmdTkt2.Dispose()
            dapTkt2.Dispose()
            If Not darTkt2 Is Nothing Then darTkt2.Close()
        End Try
    End Sub

End Class
