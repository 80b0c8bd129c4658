''' <summary>The start, run as its users run it, up to the licence check that refuses it.</summary>
Public Class Arranque
    <Fact>
    Public Sub El_arranque_llega_a_la_licencia_y_termina()
        Dim log As String = Raiz & "/SierraDocs/Pdv/Bitacora_SvrPdv.log"
        ' The log is deleted first so that the assertions below read only what this start writes,
        ' not lines left by an earlier run.
        If IO.File.Exists(log) Then IO.File.Delete(log)
        Dim exe As String = Environment.GetEnvironmentVariable("programfiles") & "/Sistemas SIERRA/Punto de Venta/SvrPdv.exe"
        ' Runs the installed program under mono with licence key 000001 and the test server as its
        ' arguments, the way its users start it.
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ 000001 " & Servidor) With {.UseShellExecute = False, .WorkingDirectory = CurDir()})
        Assert.True(p.WaitForExit(120000))
        Dim texto As String = IO.File.ReadAllText(log)
        Assert.DoesNotContain("No hay conexión", texto)
        Assert.Contains("licencia no autorizada", texto)
        Assert.Equal(1L, CLng(Escalar("BDPdv", "SELECT COUNT(*) FROM PdvPrm")))
    End Sub
End Class
