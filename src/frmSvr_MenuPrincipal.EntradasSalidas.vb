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
            strMsgLog = "ERROR Leer_Eys - " & ex.Message
            Grabar_ErrLog()
        Finally
            dapEys.Dispose()
            dasEys.Dispose()
            cnnBDEys.Close()
            cnnBDEys.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Counts into intCta the base tables of BDPdv, read from its schema as RevisarBDPdv reads it
    ''' (0 when the schema can't be read).
    ''' </summary>
    Private Sub Leer_TabBas()
        intCta = 0
        Try
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            intCta = cnnBDSum.GetSchema("Tables").Select("TABLE_TYPE = 'BASE TABLE'").Length
        Catch ex As Exception
            strMsgLog = "ERROR Leer_TabBas - " & ex.Message
            Grabar_ErrLog()
        Finally
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' BDPdv has fewer base tables than the start expects: adds those the program creates itself
    ''' (RevisarBDPdv) and logs how many there are then.
    ''' </summary>
    Private Sub Actualiza_TablaBase()
        RevisarBDPdv()
        Leer_TabBas()
        strMsgLog = "BDPdv  " & intCta.ToString & " tablas base"
        Grabar_SvrLog()
    End Sub

    ''' <summary>
    ''' Sets mTiePrm to the average time the day's accounts stayed open, from aHor to aHrc, as
    ''' "HH:mm" (an end before the start crossed midnight, as in Rep_52). Only the accounts that
    ''' Calcular_Analisis counts as folios are taken; with none, mTiePrm is "" and shows no line.
    ''' </summary>
    Private Sub Calcular_TiempoPromedio()
        Dim intMin As Integer = 0, intCtas As Integer = 0, intIni, intFin As Integer
        mTiePrm = ""
        Try
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()
            cmdSum = New SqlCommand("SELECT aHor, aHrc FROM vwCta WHERE NOT aFolTxt IN (@p0, @p1, @p2, @p3, @p4)", cnnBDSum)
            Dim strFolX() As String = {"EntEfe", "SalEfe", "Cancel", "Antici", "Certif"}
            For intX As Integer = 0 To 4
                cmdSum.Parameters.AddWithValue("@p" & intX, strFolX(intX))
            Next
            Using darX As SqlDataReader = cmdSum.ExecuteReader()
                While darX.Read()
                    Try
                        intIni = CInt(Mid(darX.GetString(0).Trim, 1, 2)) * 60 + CInt(Mid(darX.GetString(0).Trim, 4, 2))
                        intFin = CInt(Mid(darX.GetString(1).Trim, 1, 2)) * 60 + CInt(Mid(darX.GetString(1).Trim, 4, 2))
                        intMin += If(intFin < intIni, 1440, 0) + intFin - intIni
                        intCtas += 1
                    Catch ex As Exception
                    End Try
                End While
            End Using
        Catch ex As Exception
            strMsgLog = "ERROR Calcular_TiempoPromedio - " & ex.Message
            Grabar_ErrLog()
        Finally
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try
        If intCtas > 0 Then
            intMin = CInt(Math.Round(intMin / intCtas))
            mTiePrm = Format(intMin \ 60, "00") & ":" & Format(intMin Mod 60, "00")
        End If
    End Sub
End Class
