' Stand-in for the maker's other programs (the sales viewer VtaPdv.exe, the print server ImpPdv.exe,
' the close restarter CiePdv.exe) and the log viewer that the server starts; they cannot be had here.
' Copied under each of those names, it records in Ejecuciones.log beside itself that it ran and with
' what arguments. The log viewer then closes at once, as if the user had closed it; the others keep
' running, as the real ones do, until they are stopped by name (at most an hour).
Module Programa
    Sub Main(ByVal args As String())
        Dim nombre As String = IO.Path.GetFileNameWithoutExtension(Reflection.Assembly.GetEntryAssembly().Location)
        Dim carpeta As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location)
        IO.File.AppendAllText(IO.Path.Combine(carpeta, "Ejecuciones.log"), Now.ToString("yyyyMMdd HH:mm:ss") & vbTab & nombre & vbTab & String.Join(" ", args) & vbLf)
        If nombre.ToLower() = "notepad" Then Return
        ' Mono names every managed process after its runtime, so the server could not find this one
        ' by name to stop it: it waits on a copy of sleep that bears its name and ends with it.
        Dim marca As String = IO.Path.Combine(IO.Path.GetTempPath(), nombre & Process.GetCurrentProcess().Id)
        IO.Directory.CreateDirectory(marca)
        IO.File.Copy("/bin/sleep", IO.Path.Combine(marca, nombre), True)
        Process.Start(IO.Path.Combine(marca, nombre), "3600").WaitForExit()
        IO.Directory.Delete(marca, True)
    End Sub
End Module
