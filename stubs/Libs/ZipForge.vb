' Stand-in for the ZipForge component (it cannot be had here): only the members the program
' calls, handing the work on to System.IO.Compression. Entries are named relative to BaseDir.
Imports System.IO
Imports System.IO.Compression

Namespace ComponentAce.Compression.ZipForge
    Public Class ZipForge
        Public Property FileName As String
        Public Property BaseDir As String
        Private mArchivo As ZipArchive

        Public Sub OpenArchive(ByVal modo As FileMode)
            mArchivo = New ZipArchive(New FileStream(FileName, modo), ZipArchiveMode.Update)
        End Sub

        Public Sub AddFiles(ByVal mascara As String)
            Dim archivos As IEnumerable(Of String)
            If Directory.Exists(mascara) Then
                archivos = Directory.GetFiles(mascara, "*", SearchOption.AllDirectories)
            Else
                archivos = Directory.GetFiles(Path.GetDirectoryName(mascara), Path.GetFileName(mascara))
            End If
            Dim baseFull As String = Path.GetFullPath(If(BaseDir, Directory.GetCurrentDirectory())).TrimEnd("/"c, "\"c) & Path.DirectorySeparatorChar
            For Each archivo As String In archivos
                Dim completo As String = Path.GetFullPath(archivo)
                Dim nombre As String = If(completo.StartsWith(baseFull), completo.Substring(baseFull.Length), Path.GetFileName(completo))
                If completo = Path.GetFullPath(FileName) Then Continue For
                Dim previa As ZipArchiveEntry = mArchivo.GetEntry(nombre.Replace("\"c, "/"c))
                If previa IsNot Nothing Then previa.Delete()
                mArchivo.CreateEntryFromFile(completo, nombre.Replace("\"c, "/"c))
            Next
        End Sub

        Public Sub CloseArchive()
            If mArchivo IsNot Nothing Then mArchivo.Dispose()
            mArchivo = Nothing
        End Sub
    End Class
End Namespace
