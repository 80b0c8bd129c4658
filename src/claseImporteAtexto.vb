''' <summary>
''' Writes an amount in Spanish words for the ticket: 1234.5 in "P" gives
''' "(MIL DOSCIENTOS TREINTA Y CUATRO PESOS 50/100"; the caller closes it with " M.N.)".
''' </summary>
Public Class claseImporteAtexto
    ''' <summary>
    ''' Input amount; it must not be negative, since a value below zero reaches Convertir and
    ''' indexes strUnidades below zero.
    ''' </summary>
    Public Clase_DblImporte As Double
    ''' <summary>
    ''' Only "P" is turned into PESO or PESOS by the whole part; any other value is copied into the
    ''' text as given.
    ''' </summary>
    Public Clase_StrMoneda As String
    ''' <summary>
    ''' Output, set only by Clase_ConvierteImporteAtexto; it opens with "(" and is left unclosed.
    ''' </summary>
    Public Clase_StrImporte As String

    ''' <summary>
    ''' Indexed directly by value for 0 to 29, so the 1 reads "UN" and 21 reads "VEINTIUN".
    ''' </summary>
    Private Shared ReadOnly strUnidades() As String = Split("CERO UN DOS TRES CUATRO CINCO SEIS SIETE OCHO NUEVE DIEZ ONCE DOCE TRECE CATORCE QUINCE DIECISEIS DIECISIETE DIECIOCHO DIECINUEVE VEINTE VEINTIUN VEINTIDOS VEINTITRES VEINTICUATRO VEINTICINCO VEINTISEIS VEINTISIETE VEINTIOCHO VEINTINUEVE", " ")
    ''' <summary>
    ''' Indexes 0 to 2 are placeholders, because values under 30 never reach this table.
    ''' </summary>
    Private Shared ReadOnly strDecenas() As String = Split("_ _ _ TREINTA CUARENTA CINCUENTA SESENTA SETENTA OCHENTA NOVENTA", " ")
    Private Shared ReadOnly strCentenas() As String = Split("_ CIENTO DOSCIENTOS TRESCIENTOS CUATROCIENTOS QUINIENTOS SEISCIENTOS SETECIENTOS OCHOCIENTOS NOVECIENTOS", " ")

    Public Sub Clase_ConvierteImporteAtexto()
        ' Rounding in Decimal keeps the cents exact: 1234.5 splits into 1234 and 50, printed as
        ' "50/100".
        Dim decImporte As Decimal = Math.Round(CDec(Clase_DblImporte), 2)
        Dim lngEntero As Long = CLng(Math.Truncate(decImporte))
        Dim intCentavos As Integer = CInt((decImporte - lngEntero) * 100)
        Dim strMoneda As String = If(Clase_StrMoneda = "P", If(lngEntero = 1, "PESO", "PESOS"), Clase_StrMoneda)
        ' Whole millions take "DE": 2000000 gives "DOS MILLONES DE PESOS".
        Dim strDe As String = If(lngEntero >= 1000000 And lngEntero Mod 1000000 = 0, " DE", "")
        Clase_StrImporte = "(" & Convertir(lngEntero) & strDe & " " & strMoneda & " " & intCentavos.ToString("00") & "/100"
    End Sub

    Private Function Convertir(ByVal lngNum As Long) As String
        If lngNum < 30 Then Return strUnidades(lngNum)
        If lngNum < 100 Then Return strDecenas(lngNum \ 10) & If(lngNum Mod 10 = 0, "", " Y " & strUnidades(lngNum Mod 10))
        If lngNum = 100 Then Return "CIEN"
        If lngNum < 1000 Then Return strCentenas(lngNum \ 100) & If(lngNum Mod 100 = 0, "", " " & Convertir(lngNum Mod 100))
        ' Exactly one thousand is "MIL", not "UN MIL"; 21500 gives "VEINTIUN MIL QUINIENTOS".
        If lngNum < 1000000 Then Return If(lngNum \ 1000 = 1, "MIL", Convertir(lngNum \ 1000) & " MIL") & If(lngNum Mod 1000 = 0, "", " " & Convertir(lngNum Mod 1000))
        ' Trace for 2500000: "DOS MILLONES" plus Convertir(500000), which gives "QUINIENTOS MIL".
        Return If(lngNum \ 1000000 = 1, "UN MILLON", Convertir(lngNum \ 1000000) & " MILLONES") & If(lngNum Mod 1000000 = 0, "", " " & Convertir(lngNum Mod 1000000))
    End Function
End Class
