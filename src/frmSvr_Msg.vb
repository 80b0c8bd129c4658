''' <summary>
''' The message box of frmSvr_Mensaje showing mMensaje, closed by its Continuar button.
''' </summary>
Public Class frmSvr_Msg
    Inherits frmSvr_Mensaje

    Private Sub frmSvr_Msg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        lblMsg.Text = mMensaje
        Me.Text = ""
    End Sub
End Class
