Imports System.Data.SqlClient

''' <summary>
''' Writes one audit row (user, name, type, activity) to SegBitacora in BDSeg. It is built when the
''' module starts, so it opens its connection only when a row is written.
''' </summary>
Public Class claseRegistraSeguridad
    Public NumeroUsuario As String
    Public NombreUsuario As String
    Public Tipo As String
    Public Actividad As String

    Public Sub Registra_Seguridad()
        Using cnn As New SqlConnection(modstrcnnBDSeg)
            cnn.Open()
            Dim cmd As New SqlCommand("INSERT INTO SegBitacora (SegBitacora_Fecha, SegBitacora_Usuario, SegBitacora_Nombre, SegBitacora_Tipo, SegBitacora_Sistema, SegBitacora_Actividad) VALUES (@Fec, @Usu, @Nom, @Tip, @Sis, @Act)", cnn)
            cmd.Parameters.AddWithValue("@Fec", Now)
            cmd.Parameters.AddWithValue("@Usu", If(NumeroUsuario, ""))
            cmd.Parameters.AddWithValue("@Nom", If(NombreUsuario, ""))
            cmd.Parameters.AddWithValue("@Tip", If(Tipo, ""))
            cmd.Parameters.AddWithValue("@Sis", modSistema)
            cmd.Parameters.AddWithValue("@Act", If(Actividad, ""))
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Class
