Imports System.Data.SqlClient

''' <summary>
''' Modal login: checks the user's key and password against SegUsuarios in BDSeg (the password
''' stored ciphered with EncDecMD5). It always leaves modPassword "True" or "False" (cancel gives
''' "False") and sets modClaveUsuario and modNombreUsuario.
''' </summary>
Public Class frmSvr_Acceso
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The key is trimmed before the lookup, but the password is ciphered exactly as typed.
    ''' </summary>
    Friend WithEvents txtUsuario As New TextBox With {.Location = New Point(110, 20), .Width = 150}
    Friend WithEvents txtPassword As New TextBox With {.Location = New Point(110, 55), .Width = 150, .PasswordChar = "*"c}
    Friend WithEvents btnAceptar As New Button With {.Text = "Aceptar", .Location = New Point(50, 95)}
    Friend WithEvents btnCancelar As New Button With {.Text = "Cancelar", .Location = New Point(160, 95)}

    Public Sub New()
        Me.Text = "Acceso"
        Me.ClientSize = New Size(290, 135)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ControlBox = False
        ' Enter runs btnAceptar_Click and Escape runs btnCancelar_Click; with no control box,
        ' these buttons are the usual way out.
        Me.AcceptButton = btnAceptar
        Me.CancelButton = btnCancelar
        Me.Controls.AddRange(New Control() {New Label With {.Text = "Usuario", .Location = New Point(20, 23)}, txtUsuario,
                                            New Label With {.Text = "Contraseña", .Location = New Point(20, 58)}, txtPassword, btnAceptar, btnCancelar})
        ' These defaults mean that if the form closes without a click, the caller still reads a
        ' refusal and empty user data.
        modPassword = "False"
        modClaveUsuario = ""
        modNombreUsuario = ""
    End Sub

    Private Sub btnAceptar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAceptar.Click
        modClaveUsuario = txtUsuario.Text.Trim
        ' Reset before each try, so an earlier success cannot remain after a failed lookup.
        modNombreUsuario = ""
        modPassword = "False"
        Try
            Using cnn As New SqlConnection(modstrcnnBDSeg)
                cnn.Open()
                Dim cmd As New SqlCommand("SELECT SegUsuarios_Nombre FROM SegUsuarios WHERE SegUsuarios_Clave = @Cve AND SegUsuarios_Password = @Psw", cnn)
                cmd.Parameters.AddWithValue("@Cve", modClaveUsuario)
                ' The login matches only when the stored password is the EncDecMD5 cipher of the
                ' same text, because the comparison is between ciphered values.
                cmd.Parameters.AddWithValue("@Psw", New EncDecMD5().EncryptPassword(txtPassword.Text))
                Dim objNombre As Object = cmd.ExecuteScalar()
                ' No matching row gives Nothing, and a null name gives DBNull; either one leaves
                ' the login refused.
                If objNombre IsNot Nothing AndAlso Not IsDBNull(objNombre) Then
                    modNombreUsuario = objNombre.ToString.Trim
                    modPassword = "True"
                End If
            End Using
        Catch ex As Exception
            ' Any failure, such as an unreachable server or a bad connection string, counts as a
            ' refusal and shows no message.
            modPassword = "False"
        End Try
        ' The dialog closes after a single attempt, whether it passed or failed, and the caller
        ' reads modPassword afterwards.
        Me.Close()
    End Sub

    Private Sub btnCancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancelar.Click
        modPassword = "False"
        Me.Close()
    End Sub
End Class
