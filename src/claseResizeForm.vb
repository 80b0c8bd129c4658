''' <summary>
''' Scales a form designed for width x height to the screen, and then the columns of mGrdView by
''' the same horizontal factor.
''' </summary>
Public Class claseResizeForm
    Private sngFactorX As Single = 1

    Public Sub ResizeForm(ByVal frm As Form, ByVal intWidth As Integer, ByVal intHeight As Integer)
        Dim recPantalla As Rectangle = Screen.PrimaryScreen.Bounds
        sngFactorX = CSng(recPantalla.Width / intWidth)
        frm.Scale(New SizeF(sngFactorX, CSng(recPantalla.Height / intHeight)))
    End Sub

    Public Sub ResizeGridView()
        For Each col As DataGridViewColumn In mGrdView.Columns
            col.Width = CInt(col.Width * sngFactorX)
        Next
    End Sub
End Class
