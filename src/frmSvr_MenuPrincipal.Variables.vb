' Declares the main menu form's instance state and its construction and disposal. Most fields are
' ADO.NET objects grouped by data area: a SqlConnection plus an adapter, command, DataSet,
' DataView and usually a DataTable, all created empty when the form is built. Two Thread objects
' are bound to Listen_Service and Actualizar_CnxPos, and several folder paths are fixed from the
' drive of the current directory at that same moment. The constructor builds the designer
' controls, and Dispose releases the designer's component container before the base form cleans
' up.
Imports System.Drawing.Imaging
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports System.Net.Sockets

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

#Region "Variables Globales"

    ''' <summary>
    ''' Each connection is created with no connection string, so ConnectionString must be assigned
    ''' before Open is called. Until then it stays closed, and opening it raises an
    ''' InvalidOperationException.
    ''' </summary>
    Private cnnBDPos As New SqlConnection
    Private cnnBDCdx As New SqlConnection
    Private cnnBDCdx2 As New SqlConnection
    Private cnnBDImp As New SqlConnection
    Private cnnBDPos2 As New SqlConnection
    Private cnnBDPosN As New SqlConnection
    Private cnnBDEmp As New SqlConnection
    Private cnnBDCta As New SqlConnection
    Private cnnBDPdv As New SqlConnection
    Private cnnBDPdvBak As New SqlConnection
    Private cnnBDPdvCnx As New SqlConnection
    Private cnnBDPdv2 As New SqlConnection
    Private cnnBDSum As New SqlConnection
    Private cnnBDSum2 As New SqlConnection
    Private cnnBDAut As New SqlConnection
    Private cnnBD As New SqlConnection
    Private cnnBDPrm As New SqlConnection
    Private cnnBDSEG As New SqlConnection
    Private cnnBDPlu As New SqlConnection
    Private cnnBDVip As New SqlConnection
    Private cnnBDPag As New SqlConnection
    Private cnnBDEys As New SqlConnection
    Private cnnBDCer As New SqlConnection
    Private cnnBDRfc As New SqlConnection
    Private cnnBDNom As New SqlConnection
    Private cnnBDNomEmp As New SqlConnection
    Private cnnBDPdvEys As New SqlConnection
    Private cnnBDPdvCnxPos As New SqlConnection
    Private cnnBDPdvInfoBd As New SqlConnection
    Private cnnBDTkt2 As New SqlConnection
    Private cnnBDCodBar As New SqlConnection
    Private cnnBDTkt As New SqlConnection
    Private cnnBDTpo As New SqlConnection
    Private cnnBDMsg As New SqlConnection
    Private cnnBD2 As New SqlConnection
    Private cnnBDAnv As New SqlConnection
    Private cnnBDSumA As New SqlConnection
    Private cnnBDCms As New SqlConnection
    Private cnnBDPag2 As New SqlConnection
    Private cnnBDCla As New SqlConnection
    Private cnnBDAnv2 As New SqlConnection
    Private cnnBDTip As New SqlConnection

    '................................................................
    Private claLeerLicmacAdr As New claseLeerLicMacAdr
    ''' <summary>
    ''' Like the other helper-class fields, this instance is created by the field initializer,
    ''' before the constructor body runs, and it lives as long as the form.
    ''' </summary>
    Private claLic As New claseLicenciamiento
    ''' <summary>
    ''' A Thread object can be started only once. Constructing it here does not start it, and
    ''' running it again after it ends needs a new Thread. The target Sub must take no parameter, or
    ''' a single Object parameter.
    ''' </summary>
    Private thrListen As New System.Threading.Thread(AddressOf Listen_Service)
    Private trhActualizarCnxPos As New System.Threading.Thread(AddressOf Actualizar_CnxPos)
    Private intPuerto As Integer = 9000
    ''' <summary>
    ''' Starts as True when the form is constructed.
    ''' </summary>
    Private bolRunning As Boolean = True
    ''' <summary>
    ''' Holds a parameterless delegate to Actualiza_Pantalla. MethodInvoker is a delegate type that
    ''' Control.Invoke and BeginInvoke accept for running code on the form's UI thread.
    ''' </summary>
    Private invActualiza_Pantalla As New System.Windows.Forms.MethodInvoker(AddressOf Actualiza_Pantalla)
    '................................................................
    Private FuncCls As New EncDecMD5
    '..............................................................
    'Para invocar dll que actualiza la BD 
    Private InstServSierra As New dllInstServSierra.claInstServSierra
    '..............................................................
    'Para invocar dll que crea keys
    Private claValUtiKeyDoc As New claseValidaUtiKeyDoc
    Private claValFormatoFecha As New claseValidarFormatoFecha
    '..............................................................
    'Para actualizar los datos generales
    Private dapVersion As New SqlDataAdapter
    Private dasVersion As New DataSet
    Private cmdVersion As New SqlCommand
    '..............................................................
    'Para traer configuracion
    Private dapCdx As New SqlDataAdapter
    ''' <summary>
    ''' From here on, each area repeats the same set of adapter, command, DataSet, DataView and
    ''' DataTable. The objects are only declared together; none is linked to another, or to a
    ''' connection, until code assigns the command's Connection, the adapter's SelectCommand, or the
    ''' view's Table.
    ''' </summary>
    Private cmdCdx As New SqlCommand
    Private dasCdx As New DataSet
    ''' <summary>
    ''' A new DataView has no Table, so it exposes no rows until its Table property is set.
    ''' </summary>
    Private davCdx As New DataView
    Private datCdx As New DataTable
    '..............................................................
    'Para traer configuracion
    Private dapCdx2 As New SqlDataAdapter
    ''' <summary>
    ''' A second, independent set for the same area. Filling one set leaves the other unchanged.
    ''' </summary>
    Private cmdCdx2 As New SqlCommand
    Private dasCdx2 As New DataSet
    Private davCdx2 As New DataView
    Private datCdx2 As New DataTable
    '..............................................................
    Private dapCms As New SqlDataAdapter
    Private cmdCms As New SqlCommand
    Private dasCms As New DataSet
    Private davCms As New DataView
    Private datCms As New DataTable
    '..............................................................
    Private dapImp As New SqlDataAdapter
    Private cmdImp As New SqlCommand
    Private dasImp As New DataSet
    Private davImp As New DataView
    Private datImp As New DataTable
    '..............................................................
    Private dapSum As New SqlDataAdapter
    ''' <summary>
    ''' This group declares no command of its own; cmdSum and cmdSum2 are declared separately
    ''' further down.
    ''' </summary>
    Private dasSum As New DataSet
    Private davSum As New DataView
    Private datSum As New DataTable
    '..............................................................
    Private dapPag As New SqlDataAdapter
    Private cmdPag As New SqlCommand
    Private dasPag As New DataSet
    Private davPag As New DataView
    Private datPag As New DataTable
    '..............................................................
    Private dapEys As New SqlDataAdapter
    Private cmdEys As New SqlCommand
    Private dasEys As New DataSet
    Private davEys As New DataView
    Private datEys As New DataTable
    '..............................................................
    Private dapPlu As New SqlDataAdapter
    Private cmdPlu As New SqlCommand
    Private dasPlu As New DataSet
    Private davPlu As New DataView
    Private datPlu As New DataTable
    '..............................................................
    Private cmdSum As New SqlCommand
    Private cmdSum2 As New SqlCommand
    '..............................................................
    Private dapLic As New SqlDataAdapter
    ''' <summary>
    ''' This area has only an adapter and a command, with no DataSet, view or table to fill.
    ''' </summary>
    Private cmdLic As New SqlCommand
    '..............................................................
    Private dapPrm As New SqlDataAdapter
    Private cmdPrm As New SqlCommand
    Private dasPrm As New DataSet
    Private davPrm As New DataView
    Private datPrm As New DataTable
    '..............................................................
    Private dapPdv As New SqlDataAdapter
    Private cmdPdv As New SqlCommand
    Private dasPdv As New DataSet
    Private davPdv As New DataView
    Private datPdv As New DataTable
    '..............................................................
    Private dapPdv2 As New SqlDataAdapter
    Private cmdPdv2 As New SqlCommand
    Private dasPdv2 As New DataSet
    Private davPdv2 As New DataView
    Private datPdv2 As New DataTable
    '..............................................................
    Private dapPos As New SqlDataAdapter
    Private cmdPos As New SqlCommand
    Private dasPos As New DataSet
    Private davPos As New DataView
    Private datPos As New DataTable
    '..............................................................
    Private dapPosN As New SqlDataAdapter
    Private cmdPosN As New SqlCommand
    Private dasPosN As New DataSet
    Private davPosN As New DataView
    Private datPosN As New DataTable
    '..............................................................
    Private dapPos2 As New SqlDataAdapter
    Private cmdPos2 As New SqlCommand
    Private dasPos2 As New DataSet
    Private davPos2 As New DataView
    Private datPos2 As New DataTable
    '..............................................................
    Private dapEmp As New SqlDataAdapter
    Private cmdEmp As New SqlCommand
    Private dasEmp As New DataSet
    Private davEmp As New DataView
    Private datEmp As New DataTable
    '..............................................................
    Private dapCta As New SqlDataAdapter
    Private cmdCta As New SqlCommand
    Private dasCta As New DataSet
    Private davCta As New DataView
    Private datCta As New DataTable
    '..............................................................
    Private dapPdvEys As New SqlDataAdapter
    Private cmdPdvEys As New SqlCommand
    Private dasPdvEys As New DataSet
    Private davPdvEys As New DataView
    Private datPdvEys As New DataTable
    '..............................................................
    Private dapNomEys As New SqlDataAdapter
    Private cmdNomEys As New SqlCommand
    Private dasNomEys As New DataSet
    Private davNomEys As New DataView
    Private datNomEys As New DataTable
    '..............................................................
    Private dapNom As New SqlDataAdapter
    Private cmdNom As New SqlCommand
    Private dasNom As New DataSet
    Private davNom As New DataView
    Private datNom As New DataTable
    '..............................................................
    Private dapTkt As New SqlDataAdapter
    Private cmdTkt As New SqlCommand
    Private dasTkt As New DataSet
    Private davTkt As New DataView
    Private datTkt As New DataTable
    '..............................................................
    Private dapTkt2 As New SqlDataAdapter
    Private cmdTkt2 As New SqlCommand
    Private dasTkt2 As New DataSet
    Private davTkt2 As New DataView
    Private datTkt2 As New DataTable
    '..............................................................
    Private dapCodBar As New SqlDataAdapter
    Private cmdCodBar As New SqlCommand
    Private dasCodBar As New DataSet
    Private davCodBar As New DataView
    Private datCodBar As New DataTable
    '..............................................................
    Private dapTpo As New SqlDataAdapter
    ''' <summary>
    ''' This group and the next one declare no DataTable field, only a DataSet and a view.
    ''' </summary>
    Private cmdTpo As New SqlCommand
    Private dasTpo As New DataSet
    Private davTpo As New DataView
    '..............................................................
    Private dapMsg As New SqlDataAdapter
    Private cmdMsg As New SqlCommand
    Private dasMsg As New DataSet
    Private davMsg As New DataView
    '..............................................................
    Private dapTip As New SqlDataAdapter
    Private cmdTip As New SqlCommand
    Private dasTip As New DataSet
    Private davTip As New DataView
    Private datTip As New DataTable
    '..............................................................
    Private dapAnv As New SqlDataAdapter
    Private cmdAnv As New SqlCommand
    Private dasAnv As New DataSet
    Private davAnv As New DataView
    Private datAnv As New DataTable
    '..............................................................
    Private dapPag2 As New SqlDataAdapter
    Private cmdPag2 As New SqlCommand
    Private dasPag2 As New DataSet
    Private davPag2 As New DataView
    Private datPag2 As New DataTable
    '..............................................................
    Private cmdCla As New SqlCommand
    Private dasCla As New DataSet
    Private davCla As New DataView
    Private datCla As New DataTable
    '..............................................................
    Private dapCla As New SqlDataAdapter
    '..............................................................
    Private cmdDatos As New SqlCommand
    ''' <summary>
    ''' A general command and adapter pair that is not tied to one of the named areas above.
    ''' </summary>
    Private dapDatos As New SqlDataAdapter
    '..............................................................
    'Para actualizar la bd del pdv 
    Private ActualizaBDPdv As New dllActualizaBDPdv.claActBDPdv
    '..............................................................
    'Para saber si es una version que no esta autorizada
    Private claVersionAut As New claseVersionAutorizada
    '..............................................................
    'Para ejecutar exe externos
    Private proExe As New Process
    '..............................................................
    Private strDirUti As String = "\Utilerias SIERRA\Utilerias de Base de Datos SQL"
    Private strDirSie As String = "\Sistemas SIERRA"
    ''' <summary>
    ''' Mid(CurDir(), 1, 2) keeps the first two characters of the current directory at construction
    ''' time. For a current directory of C:\Apps\Pos, this gives C:, so the path becomes
    ''' C:\SierraBDBak\Pdv. The drive prefix is only a letter and colon when the process runs from a
    ''' lettered drive.
    ''' </summary>
    Private strPathBdBk As String = Mid(CurDir(), 1, 2) & "\SierraBDBak\Pdv"
    Private strPathBd As String = Mid(CurDir(), 1, 2) & "\SierraBD\Pdv"
    Private strPathBdAnv As String = Mid(CurDir(), 1, 2) & "\SierraBD\Anv"
    ''' <summary>
    ''' Unlike its neighbours, this path has no drive prefix and ends with a backslash. When used on
    ''' its own, it resolves against the root of whatever drive is current.
    ''' </summary>
    Private strPathBD2 As String = "\Pdv\Pdf\BdPdv\"
    Private strPathSierraDocs As String = Mid(CurDir(), 1, 2) & "\SierraDocs"
    Private strPathCs As String = Mid(CurDir(), 1, 2) & "\Cs"
    Private intSleep As Integer = 5000
    Private ZipForge As New ComponentAce.Compression.ZipForge.ZipForge
    ''..............................................................
    Private intMaxOpc As Integer = 39
    Private intMaxRep As Integer = 55
    ''' <summary>
    ''' A new Process has no StartInfo file name set, so Start fails until one is assigned. The same
    ''' is true of proExe.
    ''' </summary>
    Private proProc As New System.Diagnostics.Process
    '..............................................................
    Private decCanSup(8) As Decimal
    Private decSubSup(8) As Decimal
    Private decCanCla(5) As Decimal
    Private decSubCla(5) As Decimal
    ''' <summary>
    ''' The same value is kept both as a String and as an Integer, so comparisons need no
    ''' conversion. Changing one without the other makes the two disagree.
    ''' </summary>
    Private strSis As String = "45"
    Private intSisPdvWeb As Integer = 45
    '..............................................................
    Private cnnBDFol As New SqlConnection
    ''' <summary>
    ''' This connection and command are declared apart from the earlier connection block, but they
    ''' follow the same rule: each needs a connection string and a Connection assignment before use.
    ''' </summary>
    Private cmdFol As New SqlCommand

    Private bolCerrar As Boolean = False 'Para cerrar la forma que se deshabilita el 'x' en el menu pantalla 
    Private bolProcesoDeCierre As Boolean = False 'Para cerrarla desde este menu 
    '..............................................................
    Private bolAut As Boolean = True 'Para sacar del programa cuando no se tiene acceso y no hay sierra de alta.
    Private strDirPdv As String = "\Punto de Venta\Reps" 'para poder borrar los reps 
    ''' <summary>
    ''' A general DataTable that is not tied to any one data area. It starts with no columns or
    ''' rows.
    ''' </summary>
    Private datTabla As New DataTable
    '..............................................................
    Private claImpTxt As New claseImporteAtexto
    '..............................................................
    Private intMaxTam As Integer = 50

#End Region

    ''' <summary>
    ''' VB runs every field initializer above after the base Form constructor and before
    ''' InitializeComponent. All these objects and paths therefore exist before any control is
    ''' created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Marked as non-user code so that, with Just My Code enabled, the debugger steps over this
    ''' method.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form's Dispose still runs if disposing the
        ' components throws.
        Try
            ' components is Nothing when the designer added no components. AndAlso skips the call
            ' in that case and when disposing is False. Only this container is disposed here; the
            ' connection, adapter and thread fields declared above are not touched by this method.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
