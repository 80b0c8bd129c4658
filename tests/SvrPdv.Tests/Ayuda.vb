Imports System.Reflection

''' <summary>
''' What the tests share: the SQL Server stand-in that svrpdv.sh starts on 127.0.0.1, and the
''' program's own routines reached as the program joins them. Tests begin behind the licence check:
''' they set what the start would have set once the licence had passed.
''' </summary>
Public Module Ayuda
    Public ReadOnly Servidor As String = "127.0.0.1," & If(Environment.GetEnvironmentVariable("PUERTO"), "14330")
    Public ReadOnly Raiz As String = Mid(CurDir(), 1, 2)

    Public Function Cnn(ByVal bd As String) As String
        Return "Data Source=" & Servidor & ";User ID=sa;Password=x;Initial Catalog=" & bd & ";POOLING=FALSE"
    End Function

    ''' <summary>Runs SQL on a database; parameters go as name, value pairs.</summary>
    Public Function Ejecutar(ByVal bd As String, ByVal sql As String, ByVal ParamArray valores() As Object) As Integer
        Return CInt(EnComando(bd, sql, valores, Function(cmd) cmd.ExecuteNonQuery()))
    End Function

    Public Function Escalar(ByVal bd As String, ByVal sql As String, ByVal ParamArray valores() As Object) As Object
        Return EnComando(bd, sql, valores, Function(cmd) cmd.ExecuteScalar())
    End Function

    Private Function EnComando(ByVal bd As String, ByVal sql As String, ByVal valores() As Object, ByVal accion As Func(Of SqlCommand, Object)) As Object
        Using c As New SqlConnection(Cnn(bd))
            c.Open()
            Dim cmd As New SqlCommand(sql, c)
            For i As Integer = 0 To valores.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(valores(i)), valores(i + 1))
            Next
            Return accion(cmd)
        End Using
    End Function

    Public Function Tabla(ByVal bd As String, ByVal sql As String) As DataTable
        Dim t As New DataTable
        Using a As New SqlDataAdapter(sql, Cnn(bd))
            a.Fill(t)
        End Using
        Return t
    End Function

    ''' <summary>Calls a member of the program, private ones included.</summary>
    Public Function Llamar(ByVal objeto As Object, ByVal metodo As String, ByVal ParamArray args() As Object) As Object
        Dim m As MethodInfo = objeto.GetType().GetMethod(metodo, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        Try
            Return m.Invoke(objeto, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Public Function Campo(ByVal objeto As Object, ByVal nombre As String) As Object
        Return objeto.GetType().GetField(nombre, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(objeto)
    End Function

    Public Sub Asignar(ByVal objeto As Object, ByVal nombre As String, ByVal valor As Object)
        objeto.GetType().GetField(nombre, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).SetValue(objeto, valor)
    End Sub

    ''' <summary>
    ''' The main window as the program builds it, with what its start sets before and at the licence
    ''' check (instance, connections, licence key) and the parameters it then reads from BDPdv.
    ''' </summary>
    Public Function Menu(Optional ByVal licencia As String = "000001") As frmSvr_MenuPrincipal
        modSvrSql = Servidor
        modstrBDPdv = "BDPdv"
        modstrcnnBDPdv = "Data Source=" & modSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=BDPdv;POOLING=FALSE"
        modstrBDSeg = "BDSeg"
        modstrcnnBDSeg = "Data Source=" & modSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=BDSeg;POOLING=FALSE"
        Dim f As New frmSvr_MenuPrincipal
        Asignar(f, "strClaveLicencia", licencia)
        modClaveLicencia = licencia
        Llamar(f, "Leer_Parametros")
        Llamar(f, "Leer_DatGrl")
        Return f
    End Function

    ''' <summary>Reads a log file of the program under SierraDocs\Pdv ("" when missing).</summary>
    Public Function Bitacora(ByVal nombre As String) As String
        Dim ruta As String = Raiz & "/SierraDocs/Pdv/" & nombre
        Return If(IO.File.Exists(ruta), IO.File.ReadAllText(ruta), "")
    End Function

    ''' <summary>
    ''' Answers the program's modal windows while a job runs on this thread: the login gets the user
    ''' and password given and is accepted; any other modal window (a message, a MessageBox) has its
    ''' text kept in Vistos and is closed (a Yes/No box answers Yes unless respuestaNo). A window for
    ''' which atender returns True is left to it (it is asked on every tick while that window is open).
    ''' </summary>
    Public Vistos As New List(Of String)
    Private WithEvents Reloj As Windows.Forms.Timer
    Private mUsuario, mClave As String
    Private mNo As Boolean
    Private mAtender As Func(Of Windows.Forms.Form, Boolean)

    Public Sub Responder(ByVal usuario As String, ByVal clave As String, Optional ByVal respuestaNo As Boolean = False, Optional ByVal atender As Func(Of Windows.Forms.Form, Boolean) = Nothing)
        mUsuario = usuario : mClave = clave : mNo = respuestaNo : mAtender = atender
        Vistos.Clear()
        If Reloj Is Nothing Then Reloj = New Windows.Forms.Timer With {.Interval = 100}
        Reloj.Start()
    End Sub

    Private Sub Reloj_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Reloj.Tick
        For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList()
            If Not f.Modal Then Continue For
            If TypeOf f Is frmSvr_Acceso Then
                Dim a As frmSvr_Acceso = CType(f, frmSvr_Acceso)
                a.txtUsuario.Text = mUsuario
                a.txtPassword.Text = mClave
                a.btnAceptar.PerformClick()
            ElseIf mAtender Is Nothing OrElse Not mAtender(f) Then
                Dim m As PropertyInfo = f.GetType().GetProperty("UIAMessage", BindingFlags.Instance Or BindingFlags.NonPublic) ' Mono's MessageBox paints its text
                Vistos.Add(f.Text & ": " & If(m Is Nothing, "", m.GetValue(f) & " ") & String.Join(" ", f.Controls.Cast(Of Windows.Forms.Control).Select(Function(c) c.Text)))
                f.DialogResult = If(mNo, Windows.Forms.DialogResult.No, Windows.Forms.DialogResult.Yes)
                f.Close()
            End If
        Next
    End Sub
End Module
