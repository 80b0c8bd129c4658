''' <summary>
''' The timed message of frmSvr_MsgTemp, shown without waiting: Show(text) paints the text at once,
''' before its caller sleeps.
''' </summary>
Public Class frmSvr_msgConec
    Inherits frmSvr_MsgTemp

    Public Overloads Sub Show(ByVal strTexto As String)
        MyBase.Show()
        lblMsg.Text = strTexto
        Me.Refresh()
    End Sub
End Class
