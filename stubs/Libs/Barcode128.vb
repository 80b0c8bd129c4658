' Stand-in for the barcode classes of the PDF library the program names (not served for this
' framework): a Code 128 encoder drawing to a System.Drawing bitmap.
Imports System.Drawing

Namespace iTextSharp.text.pdf
    Public MustInherit Class Barcode
        Public Const CODE128 As Integer = 9
        Public Property BarHeight As Single
        Public Property Code As String
        Public Property GenerateChecksum As Boolean
        Public Property CodeType As Integer
        Public MustOverride Function CreateDrawingImage(ByVal foreground As Color, ByVal background As Color) As Image
    End Class

    Public Class Barcode128
        Inherits Barcode

        Private Shared ReadOnly Patrones() As String = Split(
            "212222 222122 222221 121223 121322 131222 122213 122312 132212 221213 221312 231212 112232 122132 122231 113222 123122 123221 223211 221132 " &
            "221231 213212 223112 312131 311222 321122 321221 312212 322112 322211 212123 212321 232121 111323 131123 131321 112313 132113 132311 211313 " &
            "231113 231311 112133 112331 132131 113123 113321 133121 313121 211331 231131 213113 213311 213131 311123 311321 331121 312113 312311 332111 " &
            "314111 221411 431111 111224 111422 121124 121421 141122 141221 112214 112412 122114 122411 142112 142211 241211 221114 413111 241112 134111 " &
            "111242 121142 121241 114212 124112 124211 411212 421112 421211 212141 214121 412121 111143 111341 131141 114113 114311 411113 411311 113141 " &
            "114131 311141 411131 211412 211214 211232 2331112", " ")

        ' Symbol values of the code set B text with its start (104), check (weighted modulo 103) and stop (106).
        Public Function Simbolos() As List(Of Integer)
            ' Every code is written in code set B. iTextSharp switches to code set C for runs of
            ' digits, so its bars for a numeric code differ from these.
            Dim valores As New List(Of Integer) From {104}
            For Each c As Char In Code
                valores.Add(AscW(c) - 32)
            Next
            Dim suma As Integer = valores(0)
            For i As Integer = 1 To valores.Count - 1
                suma += valores(i) * i
            Next
            valores.Add(suma Mod 103)
            valores.Add(106)
            Return valores
        End Function

        ''' <summary>
        ''' CodeType is never read here, so the UCC and raw code types of iTextSharp's Barcode128
        ''' are drawn as plain text.
        ''' </summary>
        Public Overrides Function CreateDrawingImage(ByVal foreground As Color, ByVal background As Color) As Image
            Dim barras As New System.Text.StringBuilder
            For Each v As Integer In Simbolos()
                barras.Append(Patrones(v))
            Next
            Dim ancho As Integer = 0
            For Each d As Char In barras.ToString()
                ancho += AscW(d) - 48
            Next
            Dim alto As Integer = Math.Max(1, CInt(BarHeight))
            Dim imagen As New Bitmap(ancho, alto)
            Using g As Graphics = Graphics.FromImage(imagen)
                g.Clear(background)
                Dim x As Integer = 0
                For i As Integer = 0 To barras.Length - 1
                    Dim w As Integer = AscW(barras(i)) - 48
                    If i Mod 2 = 0 Then g.FillRectangle(New SolidBrush(foreground), x, 0, w, alto)
                    x += w
                Next
            End Using
            Return imagen
        End Function
    End Class
End Namespace
