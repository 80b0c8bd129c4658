Imports System.IO
Imports System.Drawing.Imaging
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region


    ''' <summary>
    ''' Calling Stop on this listener makes a thread blocked in AcceptTcpClient or AcceptSocket wake
    ''' with a SocketException, so the listening loop must expect that exception at shutdown.
    ''' </summary>
    Private ServerSocket As System.Net.Sockets.TcpListener
    ''' <summary>
    ''' Numbers kept as text compare character by character, so "10" &lt; "9" is True. Convert with
    ''' CInt before ordering or range checks; CInt of non-numeric text throws InvalidCastException.
    ''' </summary>
    Private strNumPos As String
    Private strRespuesta As String
    Private strNumPosCnx As String
    Private strIpPosCnx As String
    Private strIpPosN As String
    Private strPosStaCnx As String
    ''' <summary>
    ''' The = operator on strings follows Option Compare, which is Binary unless set otherwise, so
    ''' "ABC" = "abc" is False. A trailing space also makes two values differ.
    ''' </summary>
    Private strStatus As String
    Private strServerPosSta As String
    ''' <summary>
    ''' A field keeps its value between calls. As a For counter it ends one step past the bound, so
    ''' For intI = 1 To 5 leaves it at 6 for whichever method reads it next.
    ''' </summary>
    Private intI As Integer
    Private intPos As Integer
    Private bolExistePos As Boolean
    Private bolCie As Boolean
    ''' <summary>
    ''' A StreamWriter buffers its output, so text reaches the file only on Flush, Close or Dispose.
    ''' Both reader and writer hold the file open until closed.
    ''' </summary>
    Dim objStreamReader As StreamReader
    ''' <summary>
    ''' Object fields are late-bound, so member calls on them resolve at run time. A member that
    ''' does not exist throws MissingMemberException only when the call is reached.
    ''' </summary>
    Dim objDesencriptado As Object
    ''' <summary>
    ''' Dim at class level declares a Private field, so these Dim lines have the same access as the
    ''' Private lines around them.
    ''' </summary>
    Dim objStreamWriter As StreamWriter
    Dim objEncriptado As Object
    Dim strCnnBDAut As String

    'Agregue 04-01-2011--------------------------------------------
    Dim strNumIpPos As String
    '--------------------------------------------------------------

    'Agregado 05/04/2010-------------------------------------------
    Dim darVersion As SqlClient.SqlDataReader
    ''' <summary>
    ''' Version numbers held as text order by character, so "1.10" sorts before "1.9".
    ''' System.Version compares part by part and puts 1.10 after 1.9.
    ''' </summary>
    Private strVersion As String
    '--------------------------------------------------------------

    ''' <summary>
    ''' While a SqlDataReader is open its connection cannot run another command. Close the reader
    ''' before the same connection is used again.
    ''' </summary>
    Dim darCdx As SqlClient.SqlDataReader

    ''' <summary>
    ''' Each reader field keeps its reader open until Close. Assigning a new reader to the field
    ''' without closing the old one leaves that one open and its connection busy.
    ''' </summary>
    Dim darCdx2 As SqlClient.SqlDataReader

    Dim darCms As SqlClient.SqlDataReader

    'Agregado 06/02/12
    Dim darImp As SqlClient.SqlDataReader

    ''' <summary>
    ''' Read must return True before any column is read. On an empty result the first Read returns
    ''' False, and reading a column after that throws InvalidOperationException.
    ''' </summary>
    Dim darSum As SqlClient.SqlDataReader

    'Agregado 05/04/2010-------------------------------------------
    Dim darPag As SqlClient.SqlDataReader
    '--------------------------------------------------------------

    Dim darEys As SqlClient.SqlDataReader
    '--------------------------------------------------------------
    Dim darPlu As SqlClient.SqlDataReader
    '--------------------------------------------------------------

    Private strCdx As String
    Private strCdx2 As String
    Private strCms As String
    Private strImp As String
    Private strPag As String
    Private strEys As String
    Private strPlu As String
    Private strSum As String
    Private strSum2 As String
    ''' <summary>
    ''' Declared Private where its neighbours use Dim; the access is the same.
    ''' </summary>
    Private darTemp As SqlClient.SqlDataReader
    '--------------------------------------------------------------
    Dim darLic As SqlClient.SqlDataReader
    Private strLic As String
    '--------------------------------------------------------------
    Dim darPrm As SqlClient.SqlDataReader
    Private strPrm As String

    ''' <summary>
    ''' A NULL column comes back from a reader's indexer as DBNull.Value. CStr or CDec of that
    ''' throws InvalidCastException, so test IsDBNull first.
    ''' </summary>
    Dim darPdv As SqlClient.SqlDataReader

    Dim darPdv2 As SqlClient.SqlDataReader
    Private strPdv2 As String

    Dim darPos As SqlClient.SqlDataReader
    Private strPos As String
    Private strPdv As String

    Dim darPosN As SqlClient.SqlDataReader
    Private strPosN As String

    Dim darPos2 As SqlClient.SqlDataReader
    Private strPos2 As String

    Dim darEmp As SqlClient.SqlDataReader
    Private strEmp As String
    Dim darCta As SqlClient.SqlDataReader
    Private strCta As String

    '----------------------------------------------------------------
    Dim darPdvEys As SqlClient.SqlDataReader
    Private strPdvEys As String
    Dim darNomEys As SqlClient.SqlDataReader
    Private strNomEys As String
    '----------------------------------------------------------------
    Dim darNom As SqlClient.SqlDataReader
    Private strNom As String

    '----------------------------------------------------------------
    Dim darTkt As SqlClient.SqlDataReader
    Private strTkt As String


    Dim darTkt2 As SqlClient.SqlDataReader
    Private strTkt2 As String

    '----------------------------------------------------------------
    Dim darCodBar As SqlClient.SqlDataReader
    Private strCodBar As String
    '----------------------------------------------------------------
    Private strTpo As String

    '----------------------------------------------------------------
    Dim darMsg As SqlClient.SqlDataReader
    Private strMsg As String

    '----------------------------------------------------------------
    Dim darTip As SqlClient.SqlDataReader
    Private strTip As String

    '----------------------------------------------------------------
    Dim darAnv As SqlClient.SqlDataReader
    Private strAnv As String

    '----------------------------------------------------------------
    Dim darPag2 As SqlClient.SqlDataReader
    Private strPag2 As String

    '----------------------------------------------------------------
    Dim darCla As SqlClient.SqlDataReader
    Private strCla As String
    Private strDatos As String
    Dim intK As Integer
    ''' <summary>
    ''' String fields start as Nothing, not "". VB's = operator treats Nothing as equal to "", but
    ''' calling Length, Trim or Substring on Nothing throws NullReferenceException.
    ''' </summary>
    Private strLinea As String
    ''' <summary>
    ''' Strings are immutable, so each &amp; builds a new string and the field then points to it.
    ''' Other references to the old string see no change.
    ''' </summary>
    Dim strTxt As String
    Private strVecPdv As String
    Dim strHora As String
    Dim bolExiste As Boolean

    Private strLicencia As String
    Private strClaveLicencia As String
    Private strLicenciaSS As String
    Private strNombreFiscalSS As String
    Private strCodigoSS As String
    Private strClaveSS As String
    Private strAutorizacionesSS As String
    Private strStatusPruebaSS As String
    Private strFechaPruebaSS As String
    Private strNumeroAutSS As String
    Private strNumeroStaSS As String
    Private strSvrPos As String
    Private strPath As String
    Private strSft As String
    Private strPF As String
    Private strVerNum As String
    Private strVerFec As String
    Private strLicSiePc As String
    Private strSsFs As String
    Private strSSKey As String
    Private strLicSie As String
    Private strFecCie As String
    Private strFechaG As String
    Private strNomPC As String
    Private bolError As Boolean
    Private bolAutorizaFecha As Boolean
    ''' <summary>
    ''' Date fields start at DateTime.MinValue, not at the current date, until assigned.
    ''' </summary>
    Private datFecVal As Date
    ''' <summary>
    ''' Date values keep the time of day, so a value set from Now is greater than Date.Today on the
    ''' same day. Compare the .Date parts when only the day matters.
    ''' </summary>
    Private datFecVta As Date
    Private datFecCie As Date
    Private strSvrUC As String
    Private strNomPcUC As String
    Private strCnx As String
    Private strSsFsX As String
    Private strMsgLog As String
    Private strFechaGv As String
    Private strFechaGc As String

    'Auxiliariares para backups del día 
    Private strSistema As String
    Private strBDPdv As String
    Private stFechaBk As String
    Private strBKaaaammdd As String
    Private strFechaBk As String
    Private strUsuarioSistema As String
    Private strBDNva As String
    Private strPathBk As String

    ''' <summary>
    ''' Boolean fields start False and Integer fields start 0 until assigned, so a check made before
    ''' the first assignment sees those values.
    ''' </summary>
    Private bolCierreDia As Boolean
    Private bolExisteRegistro As Boolean
    ''' <summary>
    ''' If one thread writes this flag while another polls it, a plain field read may not see the
    ''' write promptly. Volatile.Read and Volatile.Write, or a lock, give that guarantee.
    ''' </summary>
    Private bolCierreThread As Boolean

    Private strConecBDant As String
    Private strDesconecBDant As String
    Private strConecBD As String
    Private strDesconecBD As String
    Private strCnnBDant As String
    Private strCnnBD As String
    Private strCnnBD2 As String
    Private strTipo As String
    Private strActividad As String
    Private strCnnBDm As String
    Private strServer As String
    Private strBDData As String
    Private strBDLdf As String
    Private strOpciones As String
    Private strNum As String
    Private strNombre As String
    Private strVectorOpciones As String
    Private intCta As Integer
    Private intCtaAut As Integer
    Private intOpc As Integer
    ''' <summary>
    ''' Declared without As, so this field is Object and late-bound. That only compiles with Option
    ''' Strict Off, which this file depends on.
    ''' </summary>
    Private Respuesta
    ''' <summary>
    ''' Integer is 32-bit, from -2,147,483,648 to 2,147,483,647. VB checks integer overflow by
    ''' default, so going past either end throws OverflowException rather than wrapping.
    ''' </summary>
    Private intVerSvr As Integer
    Private intVersionSft As Integer
    Private intRep As Integer
    Private intTip As Integer
    Private intImp As Integer
    Private strVector As String
    Private strStaAct As String
    Private strCve As String
    ''' <summary>
    ''' CDec and Decimal.Parse read text with the current culture. "1,250.50" is 1250.5 under en-US,
    ''' but where comma is the decimal separator the same text fails or reads differently.
    ''' </summary>
    Private strNeto As String
    Private strFol As String
    Private strDes As String
    ''' <summary>
    ''' Decimal keeps base-ten amounts exact: 0.1D + 0.2D is exactly 0.3, where Double gives
    ''' 0.30000000000000004. Arithmetic past about 7.9 × 10^28 throws OverflowException instead of
    ''' wrapping.
    ''' </summary>
    Private decTot As Decimal
    Private decNeto As Decimal
    Private decTotCan As Decimal
    ''' <summary>
    ''' A DataRow belongs to the one DataTable that created it. Adding it to another table's Rows
    ''' throws ArgumentException; ImportRow copies it instead.
    ''' </summary>
    Private dr1 As DataRow
    Private dr2 As DataRow
    Private dr3 As DataRow

    Private strHor As String
    Private strMiPc As String
    Private intCla As Integer
    Private intSup As Integer
    Private strArch As String
    Private strRuta As String
    Private strNumEmp As String

    Private strVecEmp As String
    Private strVecRep As String
    Private strEmail1 As String
    Private strMensaje As String
    Private strRepPos As String
    Private strPath1 As String
    Private strAno As String
    Private strAnos As String
    Private strVecAnos As String
    Private bolInter As Boolean
    Private bolSsl As Boolean
    ''' <summary>
    ''' CInt(True) gives -1, not 1, and CBool maps 0 to False and any other value to True. A round
    ''' trip of 1 through Boolean and back to Integer therefore gives -1.
    ''' </summary>
    Private intSsl As Integer
    Private intMax As Integer
    Private strPluX As String
    ''' <summary>
    ''' Math.Round on a Decimal rounds halves to even by default, so 2.5D gives 2 and 3.5D gives 4.
    ''' Pass MidpointRounding.AwayFromZero to get 3 for 2.5D.
    ''' </summary>
    Private decImp As Decimal
    Private decCam As Decimal
    Private decTca As Decimal
    Private decDls As Decimal
    Private decNet As Decimal
    Private decCtaCanc As Decimal

    Private strSisAut As String
    Private strSisDem As String

    Private strfechaGOpe As String
    Private strStaCie As String
    Private strLin As String
    Private strVecAutPdv As String
    Private strVerSvr As String
    Private datFecOpe As Date
    Private datFecAnt As Date

    Private intFol As Integer
    Private intCie As Integer
    Private intStep As Integer
    Private intSta As Integer
    Private intPer As Integer
    Private intJ As Integer
    Private intCtaCanc As Integer
    Private intPerCanc As Integer
    Private intHomCanc As Integer
    Private intMujCanc As Integer
    Private strAbr As String
    Private bolStaHor As Boolean
    Private bolExisteVta As Boolean
    Private bolEmail As Boolean
    Private bolErrCnx As Boolean


    Private strVecPlu As String
    Private strDesC As String
    Private strCaj As String
    Private strFolTxt As String
    Private strError As String
    Private strFecBak As String
    Private strPathBak As String
    Private strPue As String
    Private strFecG As String
    Private strFenG As String
    Private strHen As String
    Private strFsaG As String
    Private strHsa As String
    Private strHtr As String
    Private strReg As String
    ''' <summary>
    ''' If filled from a TimeSpan's Days, only whole days count, so a span of 36 hours gives 1.
    ''' </summary>
    Private intDias As Integer
    Private intDia As Integer
    Private datFec As Date
    Private datFen As Date
    Private datFsa As Date
    Private strUltVer As String
    Private datUltVer As Date
    Private strNota As String
    Private strPathNotas As String
    Private strHrc As String
    Private strPer As String
    Private strNot As String
    Private strNomCta As String
    Private strTel As String
    Private strDesTel As String
    Private strPuntos As String
    Private strFecn As String
    Private strMsg01 As String

    Private strVecPos As String
    Private strPropInc As String
    Private strMsgDlls As String
    Private strCertificado As String
    Private strTitPro As String
    Private strTipCam As String
    Private strRep As String
    Private strNomEmpC As String
    Private strTot As String
    Private strFoln As String
    Private strCven As String
    Private strSuma As String
    Private strMsgDup As String
    Private strMsgCopCli As String

    ''' <summary>
    ''' Decimal sums stay exact for base-ten amounts, but multiplying by a rate can give more than
    ''' two places. For example, 19.99D * 0.16D gives 3.1984 until it is rounded.
    ''' </summary>
    Private decTotTot As Decimal
    Private decSubTot As Decimal
    Private decTotDeb As Decimal
    Private decPro As Decimal
    Private decDlls As Decimal
    Private decCamMn As Decimal
    Private decCamDl As Decimal
    Private decSub As Decimal
    Private decIva As Decimal
    Private decPlus As Decimal
    Private decIvaX As Decimal

    Private decTem As Decimal
    Private decProSug As Decimal
    Private decIva62 As Decimal
    Private decSub62 As Decimal
    Private decPunUtil As Decimal
    Private intPs1 As Integer
    Private intPs2 As Integer
    Private intPs3 As Integer
    Private intPs4 As Integer
    Private intPs5 As Integer
    Private intDig As Integer
    Private intSta97 As Integer
    Private intSum As Integer
    Private intZ As Integer

    Private bolNoImpCodBar As Boolean
    Private bolImpCB As Boolean
    Private bolStaCert As Boolean
    Private bolExisteTkt As Boolean
    Private bolExisteCryRep As Boolean

    ''' <summary>
    ''' An Image built from a stream needs that stream open for the Image's whole life. If imgCodBar
    ''' is loaded from fs, fs must stay open while the image is in use. Disposing br also closes the
    ''' stream beneath it.
    ''' </summary>
    Dim fs As System.IO.FileStream
    ''' <summary>
    ''' BinaryReader reads multi-byte values little-endian. ReadBytes returns a shorter array at end
    ''' of stream instead of throwing.
    ''' </summary>
    Dim br As System.IO.BinaryReader
    ''' <summary>
    ''' Image holds unmanaged GDI+ memory. Replacing this field without calling Dispose on the old
    ''' image leaves that memory held until finalization.
    ''' </summary>
    Dim imgCodBar As Image

    Private strCvePos As String
    Private strCtaX As String
    Private strEmpX As String
    Private strCodBarX As String
    Private strPosX As String
    Private strVecPosX As String

    Dim decHorTra As Decimal
    Dim decHorExt As Decimal

    Dim strHorX As String
    Dim strMinX As String
    Dim strHor1 As String
    Dim strHor2 As String
    Dim strMtr As String
    Dim strHrsTra As String
    Dim decHor1 As Decimal
    Dim decHor2 As Decimal
    ''' <summary>
    ''' Decimal keeps at most 28 to 29 significant digits. So 1D / 3D is
    ''' 0.3333333333333333333333333333, and three such parts add up to
    ''' 0.9999999999999999999999999999, not 1.
    ''' </summary>
    Dim decHrsTra As Decimal
    Dim decHtr As Decimal
    Dim decMtr As Decimal

    Dim strLicAnv As String
    Dim strSvrSql As String
    Dim strPerX As String
    Dim decAnt As Decimal
    Dim decAct As Decimal
    Dim decDif As Decimal
    ''' <summary>
    ''' Decimal division by zero throws DivideByZeroException, whereas Double gives Infinity for 1 /
    ''' 0. A percentage over a zero base therefore needs a zero test first.
    ''' </summary>
    Dim decPor As Decimal
    Dim decDia As Decimal
    Dim decSem As Decimal
    Dim decMes As Decimal
    Dim decAnu As Decimal
    Dim decDiaA As Decimal
    Dim decSemA As Decimal
    Dim decMesA As Decimal
    Dim decAnuA As Decimal
    Dim decCorte As Decimal
    Dim decPago As Decimal
    Dim intDiaX As Integer
    Dim intSem As Integer

    Dim intMes As Integer
    Dim intBak As Integer

    Dim intCnx As Integer

    Dim strArchBitacora1 As String
    Dim strArchBitacora2 As String
    Dim strPath2 As String

    Dim strFuente As String
    Dim strDestino As String
    Dim strArch1 As String
    Dim strArch2 As String
    Dim strAnoX As String
    Dim strSvr As String
    ''' <summary>
    ''' If set from FileInfo.Length, a Long, the value widens to Decimal without loss. Dividing by
    ''' 1024D then gives kilobytes with a fraction, so 1536 bytes becomes 1.5.
    ''' </summary>
    Dim decTamArch As Decimal
    Dim bolExisteUso As Boolean
    Dim bolPag As Boolean
    Dim intNumPro As Integer
    Dim intNumCam As Integer
    Dim intNumEntEfe As Integer
    Dim intNumSalEfe As Integer
    Dim intNumAnticip As Integer
    Dim intNumVtaCer As Integer

    Dim strNomLx As String
    Dim strNetx As String
    Dim intCanx As Integer
    ''' <summary>
    ''' In VB.NET one As clause types every name in the list, so all nine of these fields are
    ''' Integer.
    ''' </summary>
    Dim int91, int92, int93, int94, int95, int96, int97, int98, int99 As Integer
    Dim intInd As Integer
    Dim decNetx As Decimal
    Dim decEfeTot As Decimal
    Dim decSubVtax As Decimal
    Dim decTotIvax As Decimal
    Dim decDsc As Decimal
    Dim decSubNet As Decimal
    Dim decSum As Decimal
    Dim decTc As Decimal

    ''' <summary>
    ''' In .NET date format strings MM is the month and mm is minutes. A pattern written "yyyymmdd"
    ''' puts minutes where the month should be; "yyyyMMdd" gives the month.
    ''' </summary>
    Dim datFecBak As Date
    'Basándome en panel PDV (resoluciones 
    '                        1024x768 
    '                        800x600)
    Private intBasTab As Integer
    ''' <summary>
    ''' Assigning a fractional value to an Integer rounds halves to even under Option Strict Off, so
    ''' 1.5 gives 2 and 2.5 also gives 2.
    ''' </summary>
    Private intBasBtn As Integer
    Private intBasExhTxt As Integer
    Private intBasLet As Integer
    Private intBasTamLet As Integer
    Private intBasNorNeg As Integer

    ''' <summary>
    ''' Path text joined with &amp; needs its own separators. Path.Combine inserts one when it is
    ''' missing, so "C:\img" and "a.png" become "C:\img\a.png".
    ''' </summary>
    Private strBasTxt As String
    Private strBasImg As String
    Private strF2 As String

    Private strFue As String

    Private decTotHrs As Decimal
    ''' <summary>
    ''' CInt of a Decimal rounds halves to even, so CInt(0.5D) is 0 and CInt(1.5D) is 2. Use
    ''' Math.Floor or Math.Truncate when a whole part is wanted.
    ''' </summary>
    Private decTiePrm As Decimal


End Class
