Imports System.Data.SqlClient

Partial Public Class frmSvr_MenuPrincipal

    ''' <summary>
    ''' Loads into davEys the employees' entries and exits still in vwEys (those with no exit yet,
    ''' once the purge has deleted the others).
    ''' </summary>
    Private Sub Leer_Eys()
        Try
            cnnBDEys.ConnectionString = modstrcnnBDPdv
            cnnBDEys.Open()
            dapEys.SelectCommand = New SqlCommand("SELECT * FROM vwEys", cnnBDEys)
            dasEys = New DataSet
            dapEys.Fill(dasEys, "tabEys")
            davEys = dasEys.Tables("tabEys").DefaultView
        Catch ex As Exception
            strMsgLog = "ERROR Leer_Eys - " & ex.Message.ToString
            Grabar_ErrLog()
        Finally
            dapEys.Dispose()
            dasEys.Dispose()
            cnnBDEys.Close()
            cnnBDEys.Dispose()
        End Try
    End Sub

    Private Sub Leer_TabBas()
    End Sub

    Private Sub Actualiza_TablaBase()
    End Sub

    Private Sub Calcular_TiempoPromedio()
    End Sub
End Class
