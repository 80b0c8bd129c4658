Imports System.Text.RegularExpressions

''' <summary>The customer notes the close writes: Verificar_Tickets and what it rests on.</summary>
Public Class Notas
    ''' <summary>
    ''' Runs each statement on BDPdv in the order given.
    ''' </summary>
    Private Shared Sub Sql(ByVal ParamArray lineas() As String)
        For Each s As String In lineas
            Ejecutar("BDPdv", s)
        Next
    End Sub

    ''' <summary>
    ''' One closed account numbered con at 14:00 on 14 Dec 2026 at terminal 01, opened by 901 and
    ''' cashed by 902, paid by one cash payment of the full total: Cuenta(2, "1001", 100, 16, 10)
    ''' pays 126.
    ''' </summary>
    Private Shared Sub Cuenta(ByVal con As Integer, ByVal fol As String, ByVal sb As Decimal, ByVal iva As Decimal, ByVal pro As Decimal)
        Ejecutar("BDPdv", "INSERT INTO PdvCta (PdvCta_Con, PdvCta_Fec, PdvCta_Pos, PdvCta_Cta, PdvCta_Per, PdvCta_Abr, PdvCta_Caj, PdvCta_Hrc, PdvCta_Sub, PdvCta_Iva, PdvCta_Pro, PdvCta_StaAbi, PdvCta_FolTxt, PdvCta_Tip) " &
                  "VALUES (@c, @f, '01', @c, 2, '901', '902', '14:30', @s, @i, @p, '1', @fol, 1)", "@c", con, "@f", New Date(2026, 12, 14, 14, 0, 0), "@s", sb, "@i", iva, "@p", pro, "@fol", fol)
        Ejecutar("BDPdv", "INSERT INTO PdvPag (PdvPag_Ptr, PdvPag_Pos, PdvPag_Plu, PdvPag_Imp) VALUES (@c, '01', '91101', @t)", "@c", con, "@t", sb + iva + pro)
    End Sub

    ''' <summary>
    ''' One item line with subtotal can × uni and 16% tax on it: 2 × 40 gives 80 and 12.8; vod "V"
    ''' marks a line the note must leave out.
    ''' </summary>
    Private Shared Sub Linea(ByVal con As Integer, ByVal plu As String, ByVal nom As String, ByVal can As Decimal, ByVal uni As Decimal, ByVal vod As String)
        Ejecutar("BDPdv", "INSERT INTO PdvCdx (PdvCdx_Ptr, PdvCdx_Plu, PdvCdx_NomL, PdvCdx_Can, PdvCdx_Uni, PdvCdx_Sub, PdvCdx_Iva, PdvCdx_Vod) VALUES (@c, @p, @n, @k, @u, @s, @i, @v)",
                  "@c", con, "@p", plu, "@n", nom, "@k", can, "@u", uni, "@s", can * uni, "@i", can * uni * 0.16D, "@v", vod)
    End Sub

    <Fact>
    Public Sub El_cierre_escribe_una_nota_por_cuenta_cobrada_sin_repetir_las_hechas()
        ' Terminal flags 8, 25 and 71 set; the effect of 25 is checked below.
        Dim vec As String = StrDup(200, "0")
        Mid(vec, 8, 1) = "1" : Mid(vec, 25, 1) = "1" : Mid(vec, 71, 1) = "1"
        ' Clears every account, line, payment and terminal so only the rows below reach the close.
        Sql("UPDATE PdvPrm SET PdvPrm_Suc = '007', PdvPrm_Tc = 20 WHERE PdvPrm_Cve = '0001'", "UPDATE PdvDat SET PdvDat_NomCom = 'LA FONDA' WHERE PdvDat_Cve = '0001'",
            "DELETE FROM PdvPos", "DELETE FROM PdvCta", "DELETE FROM PdvCdx", "DELETE FROM PdvPag", "DELETE FROM PdvTpo", "DELETE FROM PdvMsg", "DELETE FROM PdvCodBar",
            "DELETE FROM PdvEmp WHERE PdvEmp_Cve IN ('901', '902')", "DELETE FROM PdvPlu WHERE PdvPlu_Cve = '91101'",
            "INSERT INTO PdvEmp (PdvEmp_Cve, PdvEmp_NomL, PdvEmp_NomC) VALUES ('901', 'JUAN PEREZ', 'JUAN')",
            "INSERT INTO PdvEmp (PdvEmp_Cve, PdvEmp_NomL, PdvEmp_NomC) VALUES ('902', 'ANA LOPEZ', 'ANA')",
            "INSERT INTO PdvPlu (PdvPlu_Cve, PdvPlu_NomL, PdvPlu_NomC) VALUES ('91101', 'EFECTIVO', 'EFE')",
            "INSERT INTO PdvTpo (PdvTpo_Cve, PdvTpo_Des) VALUES (1, 'Comedor')",
            "INSERT INTO PdvMsg (PdvMsg_Pos, PdvMsg_Lin, PdvMsg_Des) VALUES ('00', 1, 'GRACIAS POR SU VISITA')")
        ' PdvPos_ForNot 000 selects the report cyrNotaC000.rpt checked below.
        Ejecutar("BDPdv", "INSERT INTO PdvPos (PdvPos_Cve, PdvPos_Des, PdvPos_Vec, PdvPos_ImpNot, PdvPos_ForNot, PdvPos_Ip) VALUES ('01', 'Caja', @v, 'Termica', '000', '127.0.0.1')", "@v", vec)
        ' Account 1 with folio EntEfe must get no note.
        Cuenta(1, "EntEfe", 500, 0, 0)
        Cuenta(2, "1001", 100, 16, 10)
        Linea(2, "10001", "TACOS AL PASTOR", 2, 40, "0")
        Linea(2, "10002", "AGUA", 1, 20, "0")
        Linea(2, "10003", "REFRESCO", 1, 25, "V")
        Cuenta(3, "1002", 50, 8, 0)
        Linea(3, "10004", "SOPA", 1, 50, "0")
        ' Account 4, folio 1003, already has a note file, which must survive.
        Cuenta(4, "1003", 10, 1.6D, 0)
        Dim dir As String = Raiz & "/SierraDocs/Pdv/Pdf/Notas/" & Now.Year & "/"
        For Each n As String In {"1001", "1002", "EntEfe"}
            IO.File.Delete(dir & n & ".pdf")
        Next
        ' Deleted so its existence later shows this close wrote it.
        IO.File.Delete(Raiz & "/SierraDocs/Pdv/CodBar.jpg")

        Dim f As frmSvr_MenuPrincipal = Menu()
        Asignar(f, "strPF", Environment.GetEnvironmentVariable("programfiles"))
        ' Notes go under the year folder; dir above names the same place with forward slashes.
        Asignar(f, "strPathNotas", Raiz & "\SierraDocs\Pdv\Pdf\Notas\" & Today.Year & "\")
        mPathPdf = Raiz & "\SierraDocs\Pdv\Pdf\"
        Llamar(f, "Verifica_CarpetasPdv")
        Llamar(f, "Leer_Mensajes")
        IO.File.WriteAllText(dir & "1003.pdf", "previa")
        ' Log length before the close; nothing may be logged after it.
        Dim errores As Integer = Bitacora("Bitacora_SvrPdv.log").Length
        Llamar(f, "Exhibe_Tpo")
        Llamar(f, "Verificar_Tickets")

        Assert.Equal("", Bitacora("Bitacora_SvrPdv.log").Substring(errores))

        Assert.False(IO.File.Exists(dir & "EntEfe.pdf"))
        Assert.Equal("previa", IO.File.ReadAllText(dir & "1003.pdf"))
        Dim n1 As String = IO.File.ReadAllText(dir & "1001.pdf")
        Dim n2 As String = IO.File.ReadAllText(dir & "1002.pdf")
        ' The written file lists the report, its rows, parameters and subreports as text lines,
        ' which the checks match.
        Assert.StartsWith("Report: cyrNotaC000.rpt" & vbLf, n1)
        Assert.Matches("\nRow: 2(\.0*)?\tTACOS AL PASTOR\t", n1)
        Assert.Matches("\nRow: 1(\.0*)?\tAGUA\t", n1)
        Assert.DoesNotContain("REFRESCO", n1)
        ' Flag 25 marks the taxed items with "g".
        Assert.Matches("\nRow: 2(\.0*)?\tTACOS AL PASTOR\t[^\t]*\t[^\t]*\tg\t", n1)
        ' 126 = 100 subtotal + 16 tax + 10 in PdvCta_Pro of account 2.
        Assert.Matches("\nParameter: Total=126(\.0*)?\n", n1)
        Assert.Contains(vbLf & "Parameter: ImporteEnTexto=(CIENTO VEINTISEIS PESOS 00/100 M.N.)" & vbLf, n1)
        Assert.Contains(vbLf & "Parameter: Folio=Folio  1001" & vbLf, n1)
        Assert.Contains(vbLf & "Parameter: NombreComercial=LA FONDA" & vbLf, n1)
        Assert.Contains("GRACIAS POR SU VISITA", n1)
        ' Opened by waiter 901 and cashed by cashier 902: the note names the waiter.
        Assert.Contains(vbLf & "Parameter: Mesero=901" & vbLf & "Parameter: NombreM=JUAN" & vbLf, n1)
        ' Branch 007, folio 1001, 14 Dec 2026 (121426): 1+0+0+3+1+6+1+12+2+18 = 44, check digit 6.
        Assert.Contains(vbLf & "Parameter: CodBar=00710011214266" & vbLf, n1)
        ' The barcode subreport has one row holding image bytes.
        Assert.Matches("\nSubreport: CodBar\n[^\n]*\nRow: 1\tSystem.Byte\[\]\n", n1)
        Assert.True(IO.File.Exists(Raiz & "/SierraDocs/Pdv/CodBar.jpg"))
        Assert.Matches("\nRow: 1(\.0*)?\tSOPA\t", n2)
        Assert.DoesNotContain("TACOS", n2)
        ' 58 = 50 + 8, as account 3 has 0 in PdvCta_Pro.
        Assert.Matches("\nParameter: Total=58(\.0*)?\n", n2)
        Assert.Contains(vbLf & "Parameter: ImporteEnTexto=(CINCUENTA Y OCHO PESOS 00/100 M.N.)" & vbLf, n2)
        ' Branch, folio and date as before; the check digit after them is not asserted here.
        Assert.Contains(vbLf & "Parameter: CodBar=0071002121426", n2)
    End Sub

    <Fact>
    Public Sub Digito_verificador_e_importe_en_letras()
        Dim f As New frmSvr_MenuPrincipal
        ' Each case is folio, date and expected digit; with the weights of the other test, 1003
        ' sums to 50 giving 0, 999999 twice sums to 6 × (9 + 27) = 216 giving 4, and 100889 sums
        ' to 100 giving 0: a sum ending in 0 gives 0, not 10.
        For Each c In {({"1001", "121426", 6}), ({"1003", "121426", 0}), ({"999999", "999999", 4}), ({"100889", "121426", 0})}
            Asignar(f, "strFoln", c(0))
            Asignar(f, "strFecn", c(1))
            Llamar(f, "Calcular_DigVer")
            Assert.Equal(c(2), Campo(f, "intDig"))
        Next
        ' Cases cover the singular peso, an exact hundred, VEINTIUN before PESOS, cents as two
        ' digits, DE PESOS after whole millions and UN MILLON.
        For Each c In {({1D, "(UN PESO 00/100 M.N.)"}), ({100D, "(CIEN PESOS 00/100 M.N.)"}), ({21.07D, "(VEINTIUN PESOS 07/100 M.N.)"}),
                       ({1234.5D, "(MIL DOSCIENTOS TREINTA Y CUATRO PESOS 50/100 M.N.)"}),
                       ({2000000D, "(DOS MILLONES DE PESOS 00/100 M.N.)"}), ({1021101.99D, "(UN MILLON VEINTIUN MIL CIENTO UN PESOS 99/100 M.N.)"})}
            ' decTotTot is the amount read; the text comes back in the shared modImpTxt.
            Asignar(f, "decTotTot", c(0))
            Llamar(f, "Convertir_ImporteAtexto")
            Assert.Equal(c(1), modImpTxt)
        Next
    End Sub
End Class
