''' <summary>
''' Checks that this machine's short date format is the day-first one (dd/MM/yyyy) that the
''' program's dates are written and read in.
''' </summary>
Public Class claseValidarFormatoFecha
    Public bolAutorizaFecha As Boolean

    Public Sub ValidaFormatoFecha()
        bolAutorizaFecha = (Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern = "dd/MM/yyyy")
    End Sub
End Class
