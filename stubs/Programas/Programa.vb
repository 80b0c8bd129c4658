' Stand-in for the maker's other programs (the sales viewer VtaPdv.exe, the print server ImpPdv.exe,
' the close restarter CiePdv.exe) and the log viewer that the server starts; they cannot be had here.
' Copied under each of those names, it records in Ejecuciones.log beside itself that it ran and with
' what arguments. The log viewer then closes at once, as if the user had closed it; the others keep
' running, as the real ones do, until they are stopped (at most an hour).
Module Programa
    Sub Main(ByVal args As String())
        Dim nombre As String = IO.Path.GetFileNameWithoutExtension(Reflection.Assembly.GetEntryAssembly().Location)
        Dim carpeta As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location)
        IO.File.AppendAllText(IO.Path.Combine(carpeta, "Ejecuciones.log"), Now.ToString("yyyyMMdd HH:mm:ss") & vbTab & nombre & vbTab & String.Join(" ", args) & vbLf)
        If nombre.ToLower() <> "notepad" Then Threading.Thread.Sleep(3600000)
    End Sub
End Module
