' Declares the program's shared state as public module fields: strings, integer counters, Decimal
' totals, dates, Boolean flags, DataViews and grid references, plus three structures made only of
' String fields. Module members are shared and visible across the whole project without
' qualification, so forms read and write these fields directly. frmSvr_MsgTemp, for example, reads
' mMsg1, mMsg1Aut, mintMsgAut, mRes, mWidht and mHeight. Fields with an initialiser get their
' value once, when the module is first touched. The rest keep their type defaults until some
' caller assigns them.
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports System.text.regularexpressions
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Object
Imports System.Drawing.Printing
Imports System.Math
Imports System.Net.Mail
Module Module1
    ''' <summary>
    ''' Fields without an initialiser start at their type defaults: Nothing for String, 0 for
    ''' Integer and Decimal, False for Boolean and Date.MinValue for Date, so any reader must cope
    ''' with those values until something assigns them.
    ''' </summary>
    Public mResolucion As String
    ''' <summary>
    ''' mWidht and mHeight are the target size that forms such as frmSvr_MsgTemp pass to
    ''' claseResizeForm.ResizeForm, and that resize only runs when mRes is 1.
    ''' </summary>
    Public mWidht As Integer = 1024
    Public mHeight As Integer = 768
    ''' <summary>
    ''' mRes starts at 0, so forms such as frmSvr_MsgTemp skip resizing until some code sets it to
    ''' 1.
    ''' </summary>
    Public mRes As Integer
    ''' <summary>
    ''' Mid(CurDir(), 1, 2) keeps the first two characters of the current directory, the drive
    ''' letter and colon: a current directory of C:\Apps\Pdv gives C:\SierraBD here, and the same
    ''' drive for the backup and licence folders below. The value is fixed when the module
    ''' initialises, so a later change of directory does not move it.
    ''' </summary>
    Public modPathBD As String = Mid(CurDir(), 1, 2) & "\SierraBD"
    Public modPathBDBak As String = Mid(CurDir(), 1, 2) & "\SierraBDBak"
    Public modPathLics As String = Mid(CurDir(), 1, 2) & "\SierraLics"
    Public modstrBDPdv As String
    Public modstrcnnBDPdv As String
    Public modstrcnnBDPdvAnt As String
    Public modstrBDPdv2 As String
    Public modstrcnnBDPdv2 As String
    Public modstrBDSeg As String
    Public modstrcnnBDSeg As String
    Public modstrBDCer As String
    Public modstrcnnBDCer As String
    Public modstrBDVip As String
    Public modstrcnnBDVip As String
    Public modstrBDRfc As String
    Public modstrcnnBDRfc As String
    Public modstrBDNom As String
    Public modstrcnnBDNom As String
    Public modstrBDANV As String
    Public modstrcnnBDANV As String
    Public modSistema As String = "45"
    Public mPan As Integer
    Public mEmp As String
    Public mNomL As String
    Public mNomC As String
    Public modSvrSql As String
    Public modPswSql As String = "<SQL_PASSWORD>"
    Public modClaveUsuarioAcceso As String
    Public modNombreUsuarioAcceso As String
    Public modPassword As String
    Public modClaveUsuario As String
    Public modNombreUsuario As String
    Public modAccesoAutorizado As String
    Public strTipo As String
    Public strActividad As String
    Public mLicAutPc As String
    Public mLicPc As String
    Public mAutorizaciones As String
    Public mAutorizacionesDemo As String
    Public modMaxSistemas As Integer = 50
    Public modOpciones As String
    Public mCnr As String
    Public mCod As String
    Public mCve As String
    Public mMensaje As String
    Public mExisteLicSS As Boolean
    Public mPosAut As String
    Public mRemAut As String
    Public mCelAut As String
    Public mFecVal As String
    Public mTabAut As String
    Public mBolValUtiKeyDoc As Boolean
    Public mdatFecVta As Date
    Public mCtaAut As Integer
    ''' <summary>
    ''' mMsg1 is the message text and mMsg1Aut the window title that frmSvr_MsgTemp shows when it
    ''' loads, so both must be set before that form is opened.
    ''' </summary>
    Public mMsg1 As String
    Public mMsg1Aut As String
    Public mMsgLic As String
    Public modNomSvrSql As String
    ''' <summary>
    ''' mintMsgAut picks the colour scheme of frmSvr_MsgTemp: 0 gives a red label, 1 a green one,
    ''' and any other value leaves the form's designer colours and image untouched.
    ''' </summary>
    Public mintMsgAut As Integer
    Public mPdf As Integer
    Public modAccBD As String
    Public modAccBD2 As String
    Public modCnx As String
    Public mSvrCer As String
    Public mSvrRec As String
    Public mSvrRfc As String
    Public mPswSql As String
    Public mVecLic As String
    Public mintCtaCanc As Integer
    Public mintCtaCort As Integer
    Public mintNot As Integer
    Public mintFol As Integer
    Public mintNotSep As Integer
    Public mintPluSepNot As Integer
    Public mintCancCta As Integer
    Public mintCancPlu As Integer
    Public mintTransfCta As Integer
    Public mintTransfPlu As Integer
    Public mintFolMod As Integer
    Public mintCtaAbi As Integer
    Public mstrFolIni As String
    Public mstrFolFin As String
    Public mVtaTot As Decimal
    Public mdecCortDesc As Decimal
    Public mdecCanc As Decimal
    Public mdecTransf As Decimal
    Public mdecPorProp As Decimal
    Public mdecProEje As Decimal
    Public mdecAnticip As Decimal
    Public mdecTotVta As Decimal
    Public mDsc1 As Decimal
    Public mDsc2 As Decimal
    Public mDsc3 As Decimal
    Public mDsc4 As Decimal
    Public mDsc5 As Decimal
    Public mdecEntEfe As Decimal
    Public mdecSalEfe As Decimal
    Public mdecIvaT As Decimal
    Public mdecSub As Decimal
    Public mintEntEfe As Integer
    Public mintSalEfe As Integer
    Public mintAntici As Integer
    Public mintVtaCer As Integer
    Public mTc As String
    Public mTiePrm As String
    Public mdecVtaCer As Decimal
    Public mdecCob As Decimal
    Public mdecTotCta As Decimal
    Public mCta As String
    Public mCta2 As String
    Public mPer As String
    Public mNot As String
    Public mPos As String
    Public mLoc As String
    Public mAut As String
    Public mAut2 As String
    Public mstrEnv As String
    Public mImp As String
    Public mAbr As String
    Public mAbr2 As String
    Public mOrd As String
    Public mPlu As String
    Public mCvePos As String
    Public mCveTab As String
    Public mNomTab As String
    Public mCvePlu As String
    Public mNomPlu As String
    Public mCveImp As String
    Public mNomImp As String
    Public mCveEmp As String
    Public mNomEmp As String
    Public mFiltro As String
    Public mCveLoc As String
    Public mNomLoc As String
    Public mCveMot As String
    Public mNomMot As String
    Public mCveCli As String
    Public mNomSuc As String
    Public modFiltros As String
    Public mSvrSmtp As String
    Public mCveSmt As String
    Public mSegSmtp As String
    Public mPtoSmtp As String
    Public mCveSmtp As String
    Public mDeEmi As String
    Public mPswEmi As String
    Public mAsuEmi As String
    Public mCopia As String
    Public mSvrBak As String
    Public mStaPos As String
    Public mStaEmp As String
    Public mVecPlu As String
    Public mTur As String
    Public mVecSku As String
    Public mCveSku As String
    Public mNomSku As String
    Public mVecCli As String
    Public mNomCli As String
    Public mFechas As String
    Public mHor1 As String
    Public mHor2 As String
    Public mAutPdv As String
    Public mFecSal As Date
    Public mMsgEmi As String
    Public mVecPdv As String
    Public mPac As String
    Public mUsuario As String
    Public mPswUsuario As String
    Public modAno As String
    Public mMsgFolCan As String
    Public mSvrNom As String
    Public mNvaVer As String
    Public mdecCmsGrl As Decimal
    Public mdecCms1 As Decimal
    Public mdecCms2 As Decimal
    Public mdecCms3 As Decimal
    Public mdecCmsDsc As Decimal
    Public mDecIva As Decimal
    Public mdecCort As Decimal
    Public mImpFolCan As Decimal
    Public mImpW As Decimal
    Public mdecTot As Decimal
    Public mPorIva As Decimal
    Public mdecDlls As Decimal
    Public mdecCamDl As Decimal
    'Variables para controlar la licencia.
    Public modNombreEmpresa As String
    Public modClaveLicencia As String
    Public modCodigo As String
    Public modLicPc As String
    Public modAutorizaciones As String
    Public modCnr As String
    Public modAutorizacionesDemo As String
    Public intTmr As Integer = 100
    'Variable para obtener la ruta donde se encuentran los archivos.
    Public mPathLic As Object = (Mid(CurDir(), 1, 2) & "\SierraLics")
    Public mErrorLeerSvr As Boolean
    Public bolAutorizaLicencia As Boolean
    Public modAutorizaLicencia As Boolean
    Public mtipRep As Integer
    Public mSta As Integer
    Public mPtr As Integer
    Public mTotFolCan As Integer
    Public modImpTxt As String
    Public mCaj As String
    Public mNumPos As String
    Public mNumLoc As String
    Public mNomCaj As String
    Public mMsgCam As String
    Public modRep As String
    Public mNomRep As String
    ''' <summary>
    ''' mGrd and mGrdView hold references to grid controls and stay Nothing until a caller assigns
    ''' one; reading a member through them before then throws a NullReferenceException.
    ''' </summary>
    Public mGrd As DataGrid
    Public mGrdView As DataGridView
    Public mDiaBak As Integer
    Public mTip As Integer
    Public mCodBar As String
    Public mStaFecVta As String
    Public mPs1 As String
    Public mPs2 As String
    Public mPs3 As String
    Public mPs4 As String
    Public mPs5 As String
    Public mRep As String
    Public mdecTotCob As Decimal
    Public mdecTotAbi As Decimal
    Public mdecCam As Decimal
    Public decTotVta As Decimal
    Public mdecEfeCob As Decimal
    Public mdec91 As Decimal
    Public mdec92 As Decimal
    Public mdec93 As Decimal
    Public mdec94 As Decimal
    Public mdec95 As Decimal
    Public mdec96 As Decimal
    Public mdec97 As Decimal
    Public mdec98 As Decimal
    Public mdec99 As Decimal
    Public mdecTotNota As Decimal
    Public mdecTotPag As Decimal
    Public mdecPlus As Decimal
    Public mdecPluExt As Decimal
    Public mdecPluAbiCan As Decimal
    Public mdecPluAbiUni As Decimal
    Public mdecImp As Decimal
    Public mdecCobExc As Decimal
    Public mCerApl As Integer
    Public mSalirCta As Integer
    Public mSalirOrd As Integer
    Public mExhPre As Integer
    Public mCtas As Integer
    Public mPers As Integer
    Public mintMin1 As Integer
    Public mintMin2 As Integer
    Public mintDias As Integer
    Public mPorCor As Decimal
    Public mPtr2 As Integer
    Public mCdx As Integer
    Public mintFolio As Integer
    Public mintMaxImp As Integer
    Public mCre As Integer
    Public mTel As Integer
    Public mFir As Integer
    Public mHom As Integer
    Public mMuj As Integer
    Public mRei As Integer
    Public mCtaW As Integer
    Public mdecPagos As Decimal
    Public mPromCta As Decimal
    Public mPromPer As Decimal
    Public mPorHom As Decimal
    Public mPorMuj As Decimal
    Public mNomTip As String
    Public mMsg As String
    Public mServerPos As String
    Public mNota As String
    Public mNumNota As String
    Public mPathRpt As String
    Public mFol As String
    Public mCli As String
    Public mVecSup As String
    Public mNomPos As String
    Public mSuc As String
    Public modDecIva As Decimal
    Public mdecTc As Decimal
    Public mdecPro As Decimal
    Public mdecVtaTot As Decimal
    Public decVtaNet As Decimal
    Public mPathPdf As String
    Public mImpSvr As String
    Public mDomEmp As String
    Public mColEmp As String
    Public mCiuEmp As String
    Public mRfcEmp As String
    Public mNomEmpCom As String
    Public mstrFolio As String
    Public mNomImpNot As String
    Public mForNot As String
    Public decTotPag As Decimal
    Public mHorImp As String
    Public mNomEmpL As String
    Public mNomEmpC As String
    Public mEmpleado As String
    Public mCorteEmp As String
    Public mPropDes As String
    Public mBolStaNR As Boolean
    Public mPropPorc As Decimal
    Public mdavTpo As DataView
    Public mdavMsg As DataView
    Public mdecVtaUltDia As Decimal
    Public mdecVtaUltSem As Decimal
    Public mdecVtaUltMes As Decimal
    Public mdecVtaUltAno As Decimal
    Public mdecVtaUltAno2 As Decimal
    Public mdecVtaUltAno3 As Decimal
    Public mdecVtaUltAno4 As Decimal
    Public mdecPro929 As Decimal
    Public mdecCms As Decimal
    Public mintMaxPer As Integer
    Public mStaDlls As Integer
    ''' <summary>
    ''' Unlike the other reference fields, these DataViews are created at module initialisation, so
    ''' they are never Nothing until replaced. Because they are shared, a form that changes a view's
    ''' Table, RowFilter or Sort changes it for every other user of that view.
    ''' </summary>
    Public modDataView As New DataView
    Public modDataViewCan As New DataView
    Public modDataViewAnv As New DataView
    Public modDataViewCla As New DataView
    Public modDataViewTip As New DataView
    Public modDataViewTipPag As New DataView
    Public modDataViewPag As New DataView
    Public modDataViewEys As New DataView
    ''' <summary>
    ''' A single shared instance, created when the module is first accessed, so every caller that
    ''' uses claRegSeg works on the same object.
    ''' </summary>
    Public claRegSeg As New SvrPdv.claseRegistraSeguridad()
    'Crear estructura para las licencias.
    Public Structure RegistroLicencia
        Dim Licencia As String
        Dim NombreFiscal As String
        Dim Codigo As String
        Dim Clave As String
        Dim Autorizaciones As String
        Dim StatusPrueba As String
        Dim FechaPrueba As String
        Dim NumeroAut As String
        Dim NumeroSta As String
        Dim NumRemAut As String
        Dim LicPc As String
        Dim Cnx As String
        Dim ValidBin As String
    End Structure
    ''' <summary>
    ''' A structure with a single String field, which gives that value its own named record type;
    ''' like RegistroLicencia, it is copied on assignment.
    ''' </summary>
    Public Structure RegistroServidor
        Dim RegistroSql As String
    End Structure
    ''' <summary>
    ''' Same shape as RegistroServidor but a distinct type, so a value of one cannot be assigned to
    ''' the other without moving the field across by hand.
    ''' </summary>
    Public Structure RegistroLicPc
        Dim RegLicPc As String
    End Structure
End Module
