''' <summary>
''' Reads the screen's resolution into mResolucion as "RS" + flag + width x height; the flag (third
''' character) is "1" when the screen differs from the design size mWidht x mHeight, which turns
''' resizing on.
''' </summary>
Public Class claseLeerResolucion
    Public Sub Leer_Resolucion()
        Dim recPantalla As Rectangle = Screen.PrimaryScreen.Bounds
        Dim strFlag As String = If(recPantalla.Width = mWidht And recPantalla.Height = mHeight, "0", "1")
        mResolucion = "RS" & strFlag & recPantalla.Width.ToString & "x" & recPantalla.Height.ToString
    End Sub
End Class
