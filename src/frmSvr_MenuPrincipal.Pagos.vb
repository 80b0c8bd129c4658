' Gathers the payment, cash-movement and average-ticket figures for the point of sale by running a
' long series of scalar SQL queries over one shared connection. Each result goes into a
' class-level field that the rest of the form reads. The field intTip sets the scope of the vwCta
' and vwPag queries: 0 limits them to the value in mCaj, and 1 covers every open row. The field
' intInd sets the scope of the later PdvCta and ticket queries, but with the opposite numbering.
' The caller must set modstrcnnBDPdv, mCaj, intTip and intInd before calling, and must reset
' bolPag, because this code only ever sets it to True.
Imports System.Data.SqlClient
Imports dllActualizaBDPdv.sbActBd
Imports dllActualizaBDPdv.clsActBd
Partial Public Class frmSvr_MenuPrincipal
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Runs each SUM and COUNT in a fixed order and stores the result in a field. Any query that
  ''' throws leaves its field at 0, so one failed query never stops the rest. At the end it combines
  ''' the payment sums into mdecPagos and derives the per-account and per-person averages.
  ''' </summary>
  Private Sub Calcular_Pagos()
    ' The one connection is opened here and used by every command in the method. It is disposed
    ' only after the last query, so it must be open before the first SELECT.
    cnnBDSum.ConnectionString = modstrcnnBDPdv
    cnnBDSum.Open()

    ' With intTip = 0, rows are also filtered by aAbr = mCaj. With intTip = 1, only open rows
    ' (aStaAbi = '1') are filtered, so the figures cover every value of aAbr.
    Select Case intTip
      Case 0
        strSum = "SELECT SUM(aEfeNet) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj)
      Case 1
        strSum = "SELECT SUM(aEfeNet) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
    End Select
    ' Each query gets a fresh SqlCommand on the same connection, so only one command runs at a
    ' time.
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      ' SUM returns NULL when no row matches, and CDec of DBNull throws. The catch therefore turns
      ' "no matching rows" into 0, just as it does for a real query error.
      mdec91 = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdec91 = 0
    End Try

    Select Case intTip
      Case 0
        ' The count covers only rows whose a91 is non-zero. For example, three open rows with a91
        ' values 100, 0 and 50 give a count of 2, while the sum above gives 150.
        strSum = "SELECT COUNT(a91) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT a91 = " & PreparaStr(0)
      Case 1
        strSum = "SELECT COUNT(a91) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND NOT a91 = " & PreparaStr(0)
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      int91 = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      int91 = 0
    End Try
    ' A positive total for this column marks that payments exist. The flag is set the same way
    ' after the a92, a93, a94, a95, a96, a98 and a99 sums, and it is never cleared here.
    If mdec91 > 0 Then bolPag = True

    Select Case intTip
      Case 0
        strSum = "SELECT SUM(a92) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj)
      Case 1
        strSum = "SELECT SUM(a92) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdec92 = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdec92 = 0
    End Try
    Select Case intTip
      Case 0
        strSum = "SELECT COUNT(a92) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT a92 = " & PreparaStr(0)
      Case 1
        strSum = "SELECT COUNT(a92) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND NOT a92 = " & PreparaStr(0)
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      int92 = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      int92 = 0
    End Try
    If mdec92 > 0 Then bolPag = True

    Select Case intTip
      Case 0
        strSum = "SELECT SUM(a93) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj)
      Case 1
        strSum = "SELECT SUM(a93) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdec93 = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdec93 = 0
    End Try
    Select Case intTip
      Case 0
        strSum = "SELECT COUNT(a93) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT a93 = " & PreparaStr(0)
      Case 1
        strSum = "SELECT COUNT(a93) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND NOT a93 = " & PreparaStr(0)
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      int93 = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      int93 = 0
    End Try
    If mdec93 > 0 Then bolPag = True

    Select Case intTip
      Case 0
        strSum = "SELECT SUM(a94) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj)
      Case 1
        strSum = "SELECT SUM(a94) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdec94 = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdec94 = 0
    End Try
    ' The a94 total is made positive before the bolPag test and before it enters mdecPagos. A
    ' stored sum of -150 therefore counts as 150.
    mdec94 = Math.Abs(mdec94)
    Select Case intTip
      Case 0
        strSum = "SELECT COUNT(a94) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT a94 = " & PreparaStr(0)
      Case 1
        strSum = "SELECT COUNT(a94) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND NOT a94 = " & PreparaStr(0)
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      int94 = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      int94 = 0
    End Try
    If mdec94 > 0 Then bolPag = True

    Select Case intTip
      Case 0
        strSum = "SELECT SUM(a95) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj)
      Case 1
        strSum = "SELECT SUM(a95) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdec95 = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdec95 = 0
    End Try
    Select Case intTip
      Case 0
        strSum = "SELECT COUNT(a95) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT a95 = " & PreparaStr(0)
      Case 1
        strSum = "SELECT COUNT(a95) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND NOT a95 = " & PreparaStr(0)
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      int95 = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      int95 = 0
    End Try
    If mdec95 > 0 Then bolPag = True

    Select Case intTip
      Case 0
        strSum = "SELECT SUM(a96) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj)
      Case 1
        strSum = "SELECT SUM(a96) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdec96 = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdec96 = 0
    End Try
    Select Case intTip
      Case 0
        strSum = "SELECT COUNT(a96) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT a96 = " & PreparaStr(0)
      Case 1
        strSum = "SELECT COUNT(a96) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND NOT a96 = " & PreparaStr(0)
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      int96 = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      int96 = 0
    End Try
    If mdec96 > 0 Then bolPag = True

    ' The a97 column is split by aFolTxt into four categories: EntEfe, Antici, Certif and SalEfe.
    ' Each category gets its own sum and count, and the count is copied into an m-prefixed field
    ' (mintEntEfe, mintAntici, mintVtaCer, mintSalEfe).
    Select Case intTip
      Case 0
        strSum = "SELECT SUM(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND aFolTxt = " & PreparaStr("EntEfe")
      Case 1
        strSum = "SELECT SUM(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aFolTxt = " & PreparaStr("EntEfe")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdecEntEfe = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdecEntEfe = 0
    End Try
    Select Case intTip
      Case 0
        strSum = "SELECT COUNT(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT a97 = " & PreparaStr(0) & " AND aFolTxt = " & PreparaStr("EntEfe")
      Case 1
        strSum = "SELECT COUNT(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND NOT a97 = " & PreparaStr(0) & " AND aFolTxt = " & PreparaStr("EntEfe")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      intNumEntEfe = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      intNumEntEfe = 0
    End Try
    mintEntEfe = intNumEntEfe
    Select Case intTip
      Case 0
        strSum = "SELECT SUM(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND aFolTxt = " & PreparaStr("Antici")
      Case 1
        strSum = "SELECT SUM(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aFolTxt = " & PreparaStr("Antici")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdecAnticip = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdecAnticip = 0
    End Try
    Select Case intTip
      Case 0
        strSum = "SELECT COUNT(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT a97 = " & PreparaStr(0) & " AND aFolTxt = " & PreparaStr("Antici")
      Case 1
        strSum = "SELECT COUNT(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND NOT a97 = " & PreparaStr(0) & " AND aFolTxt = " & PreparaStr("Antici")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      intNumAnticip = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      intNumAnticip = 0
    End Try
    mintAntici = intNumAnticip
    Select Case intTip
      Case 0
        strSum = "SELECT SUM(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND aFolTxt = " & PreparaStr("Certif")
      Case 1
        strSum = "SELECT SUM(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aFolTxt = " & PreparaStr("Certif")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdecVtaCer = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdecVtaCer = 0
    End Try
    Select Case intTip
      Case 0
        strSum = "SELECT COUNT(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT a97 = " & PreparaStr(0) & " AND aFolTxt = " & PreparaStr("Certif")
      Case 1
        strSum = "SELECT COUNT(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND NOT a97 = " & PreparaStr(0) & " AND aFolTxt = " & PreparaStr("Certif")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      intNumVtaCer = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      intNumVtaCer = 0
    End Try
    mintVtaCer = intNumVtaCer
    Select Case intTip
      Case 0
        strSum = "SELECT SUM(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND aFolTxt = " & PreparaStr("SalEfe")
      Case 1
        strSum = "SELECT SUM(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aFolTxt = " & PreparaStr("SalEfe")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdecSalEfe = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdecSalEfe = 0
    End Try
    Select Case intTip
      Case 0
        ' Unlike the other a97 counts, the SalEfe count uses COUNT(aCta) with no non-zero test, so
        ' SalEfe rows with a97 = 0 are counted too.
        strSum = "SELECT COUNT(aCta) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND aFolTxt = " & PreparaStr("SalEfe")
      Case 1
        strSum = "SELECT COUNT(aCta) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aFolTxt = " & PreparaStr("SalEfe")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      intNumSalEfe = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      intNumSalEfe = 0
    End Try
    mintSalEfe = intNumSalEfe
    Select Case intTip
      Case 0
        ' This total covers a97 across every aFolTxt category. It is the a97 figure used in
        ' mdecPagos, it has no count, and it takes no part in setting bolPag.
        strSum = "SELECT SUM(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj)
      Case 1
        strSum = "SELECT SUM(a97) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdec97 = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdec97 = 0
    End Try
    Select Case intTip
      Case 0
        strSum = "SELECT SUM(a98) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj)
      Case 1
        strSum = "SELECT SUM(a98) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdec98 = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdec98 = 0
    End Try
    Select Case intTip
      Case 0
        strSum = "SELECT COUNT(a98) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT a98 = " & PreparaStr(0)
      Case 1
        strSum = "SELECT COUNT(a98) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND NOT a98 = " & PreparaStr(0)
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      int98 = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      int98 = 0
    End Try
    If mdec98 > 0 Then bolPag = True

    Select Case intTip
      Case 0
        strSum = "SELECT SUM(a99) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj)
      Case 1
        strSum = "SELECT SUM(a99) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdec99 = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdec99 = 0
    End Try
    Select Case intTip
      Case 0
        strSum = "SELECT COUNT(a99) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT a99 = " & PreparaStr(0)
      Case 1
        strSum = "SELECT COUNT(a99) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND NOT a99 = " & PreparaStr(0)
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      int99 = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      int99 = 0
    End Try
    If mdec99 > 0 Then bolPag = True

    Select Case intTip
      Case 0
        strSum = "SELECT SUM(aPro) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj)
      Case 1
        strSum = "SELECT SUM(aPro) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdecPro = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdecPro = 0
    End Try
    ' The aPro total is negated, so it reduces mdecPagos. For example, SUM(aPro) = 40 becomes -40.
    ' The count below includes only rows with aPro greater than 0.
    mdecPro = -1 * mdecPro
    Select Case intTip
      Case 0
        strSum = "SELECT COUNT(aCta) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND aPro > " & PreparaStr(0)
      Case 1
        strSum = "SELECT COUNT(aCta) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aPro > " & PreparaStr(0)
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      intNumPro = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      intNumPro = 0
    End Try
    Select Case intTip
      Case 0
        ' This query reads vwPag rather than vwCta and filters on aOrd instead of aAbr. It keeps
        ' only rows whose aPlu begins with "929". The result is negated like mdecPro, but it is
        ' not part of the mdecPagos sum below.
        strSum = "SELECT SUM(aPro) FROM vwPag WHERE aOrd = " & PreparaStr(mCaj) & " AND SUBSTRING(aPlu, 1, 3) = " & PreparaStr("929")
      Case 1
        strSum = "SELECT SUM(aPro) FROM vwPag WHERE SUBSTRING(aPlu,1,3) = " & PreparaStr("929")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdecPro929 = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdecPro929 = 0
    End Try
    mdecPro929 = -1 * mdecPro929
    ' The nine payment-column totals and the negated aPro total are added together. For example,
    ' mdec91 = 500, mdec94 = 100 (after Abs), mdec97 = 50, mdecPro = -20 and all others 0 give
    ' 630.
    mdecPagos = mdec91 + mdec92 + mdec93 + mdec94 + mdec95 + mdec96 + mdec97 + mdec98 + mdec99 + mdecPro

    ' mdecCob starts from the same figure as mdecPagos.
    mdecCob = mdecPagos

    Select Case intTip
      Case 0
        ' This sums aImp in vwPag for rows whose aPlu begins with "91", filtered by aOrd when
        ' intTip = 0.
        strSum = "SELECT SUM(aImp) FROM vwPag WHERE SUBSTRING(aPlu,1,2) = " & PreparaStr("91") & " AND aOrd = " & PreparaStr(mCaj)
      Case 1
        strSum = "SELECT SUM(aImp) FROM vwPag WHERE SUBSTRING(aPlu,1,2) = " & PreparaStr("91")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdecEfeCob = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdecEfeCob = 0
    End Try
    Select Case intTip
      Case 0
        ' This gives the aCam total over open rows, and below it the number of open rows whose
        ' aCam is non-zero.
        strSum = "SELECT SUM(aCam) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj)
      Case 1
        strSum = "SELECT SUM(aCam) FROM vwCta WHERE aStaAbi = " & PreparaStr("1")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mdecCam = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      mdecCam = 0
    End Try
    Select Case intTip
      Case 0
        strSum = "SELECT COUNT(aCta) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT aCam = " & PreparaStr(0)
      Case 1
        strSum = "SELECT COUNT(aCta) FROM vwCta WHERE aStaAbi = " & PreparaStr("1") & " AND NOT aCam = " & PreparaStr(0)
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      intNumCam = CInt(cmdSum.ExecuteScalar)
    Catch ex As Exception
      intNumCam = 0
    End Try
    ' From here on, intInd sets the scope, and 0 and 1 are reversed compared with intTip: 0 means
    ' no till filter, and 1 filters by PdvCta_Abr = mCaj. These PdvCta queries also do not test
    ' aStaAbi.
    Select Case intInd
      Case 0
        ' The subtotal leaves out rows whose PdvCta_FolTxt is EntEfe, SalEfe, Antici or Cancel.
        strSum = "SELECT SUM(PdvCta_Sub) FROM PdvCta WHERE NOT (PdvCta_FolTxt = 'EntEfe' OR PdvCta_FolTxt = 'SalEfe' OR PdvCta_FolTxt = 'Antici'  OR PdvCta_FolTxt = 'Cancel')"
      Case 1
        strSum = "SELECT SUM(PdvCta_Sub) FROM PdvCta WHERE NOT (PdvCta_FolTxt = 'EntEfe' OR PdvCta_FolTxt = 'SalEfe' OR PdvCta_FolTxt = 'Antici'  OR PdvCta_FolTxt = 'Cancel') AND PdvCta_Abr = " & PreparaStr(mCaj)
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      decSubVtax = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      decSubVtax = 0
    End Try
    Select Case intInd
      Case 0
        ' The tax sum excludes only EntEfe, SalEfe and Antici, so rows marked Cancel still add
        ' their PdvCta_Iva.
        strSum = "SELECT SUM(PdvCta_Iva) FROM PdvCta WHERE NOT (PdvCta_FolTxt = 'EntEfe' OR PdvCta_FolTxt = 'SalEfe' OR PdvCta_FolTxt = 'Antici')"
      Case 1
        strSum = "SELECT SUM(PdvCta_Iva) FROM PdvCta WHERE NOT (PdvCta_FolTxt = 'EntEfe' OR PdvCta_FolTxt = 'SalEfe' OR PdvCta_FolTxt = 'Antici') AND PdvCta_Abr = " & PreparaStr(mCaj)
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      decTotIvax = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      decTotIvax = 0
    End Try
    Select Case intInd
      Case 0
        ' This counts accounts with aStaEsEfe = '0' whose aFwd is not 'f'. The result is the
        ' divisor for the per-account average.
        strSum = "SELECT COUNT(aCta) AS aCan FROM vwCta WHERE aStaEsEfe = " & PreparaStr("0") & " AND NOT aFwd = " & PreparaStr("f")
      Case 1
        strSum = "SELECT COUNT(aCta) AS aCan FROM vwCta WHERE aStaEsEfe = " & PreparaStr("0") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT aFwd = " & PreparaStr("f")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      ' The raw scalar is assigned straight into mCtas. If the query fails, the field is set to 0,
      ' which makes the average below fall back to 0.
      mCtas = cmdSum.ExecuteScalar
    Catch ex As Exception
      mCtas = 0
    End Try
    Select Case intInd
      Case 0
        ' This sums aPer over the same rows that were counted for mCtas. The result is the divisor
        ' for the per-person average.
        strSum = "SELECT SUM(aPer) AS aCan FROM vwCta WHERE aStaEsEfe = " & PreparaStr("0") & " AND NOT aFwd = " & PreparaStr("f")
      Case 1
        strSum = "SELECT SUM(aPer) AS aCan FROM vwCta WHERE aStaEsEfe = " & PreparaStr("0") & " AND aAbr = " & PreparaStr(mCaj) & " AND NOT aFwd = " & PreparaStr("f")
    End Select
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      mPers = cmdSum.ExecuteScalar
    Catch ex As Exception
      mPers = 0
    End Try
    ' In a single-line If, the colon-joined rounding belongs to the Else branch, so a zero divisor
    ' gives 0 and nothing is divided. For example, decSubVtax = 1000, decTotIvax = 160 and mCtas =
    ' 4 give 290.00.
    If mCtas = 0 Then mPromCta = 0 Else mPromCta = (decSubVtax + decTotIvax) / mCtas : mPromCta = Math.Round(mPromCta, 2)
    ' This uses the same sale total, divided by the person sum. For example, 1160 / 3 gives
    ' 386.666..., which is rounded to 386.67.
    If mPers = 0 Then mPromPer = 0 Else mPromPer = (decSubVtax + decTotIvax) / mPers : mPromPer = Math.Round(mPromPer, 2)
    ' The connection is released only here, after every query has run. An exception thrown outside
    ' the per-query Try blocks would skip this line.
    cnnBDSum.Dispose()
  End Sub
End Class
