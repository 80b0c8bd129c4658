' Stores backup-server settings in two one-line text files under SierraDocs\Pdv on the current
' drive: SvrBak.txt holds the license key followed by the backup instance, and SvrPdv.txt holds
' the point-of-sale instance. On load both files are read into text boxes, and toolbar buttons
' then clear the field, rewrite both files, or delete the backup file. The shared strLinea field
' carries each file's line, so the backup value must be copied out before Leer_SvrPdv reuses it.
Imports System.IO.StreamWriter
Imports System.IO.StreamReader
Imports System.IO

Public Class frmSvr_BakSvr

    Dim objStreamWriter As StreamWriter
    Dim objStreamReader As StreamReader
    Dim strMsgLog As String
    Dim strLinea As String

    Private Sub frmSvr_BakSvr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtLic.Text = modClaveLicencia
        txtInstanciaBak.Text = ""
        Try
            ' Mid(CurDir(), 1, 2) keeps only the drive, e.g. "C:" from "C:\Pos\Bin".
            objStreamReader = New System.IO.StreamReader(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\SvrBak.txt")
            strLinea = objStreamReader.ReadLine()
            objStreamReader.Close()
            ' An empty file makes ReadLine return Nothing, so TrimEnd throws and the catch leaves
            ' the field blank.
            strLinea = strLinea.TrimEnd()
            ' Skips six characters, because saving writes modClaveLicencia in front of the
            ' instance.
            txtInstanciaBak.Text = Mid(strLinea, 7)
        Catch ex As Exception

        End Try
        Leer_SvrPdv()
        txtInstanciaPdv.Text = strLinea
    End Sub

    Private Sub tbaPrincipal_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbaPrincipal.ButtonClick
        ' Only button indexes 2, 4 and 6 act; any other index does nothing.
        Select Case tbaPrincipal.Buttons.IndexOf(e.Button)
            Case 2 'Boton Cancelar
                txtInstanciaBak.Text = ""
            Case 4
                Try
                    ' The writer below opens in append mode, so the old file is deleted first to
                    ' keep a single line.
                    Kill(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\SvrBak.txt")
                Catch ex As Exception

                End Try
                Try
                    Dim objWriterBak As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\SvrBak.txt", True)
                    objWriterBak.WriteLine(modClaveLicencia & txtInstanciaBak.Text, False)
                    objWriterBak.Close()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    ' A write failure stops here, leaving SvrPdv.txt untouched and the form open.
                    Return
                End Try
                Try
                    Kill(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\SvrPdv.txt")
                Catch ex As Exception

                End Try
                Try
                    Dim objWriterPdv As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\SvrPdv.txt", True)
                    objWriterPdv.WriteLine(txtInstanciaPdv.Text, False)
                    objWriterPdv.Close()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Return
                End Try
                Beep()
                MessageBox.Show("Servidor de respaldo registrado...", "Autorizado", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            Case 6
                Try
                    Kill(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\SvrBak.txt")
                Catch ex As FileNotFoundException
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Return
                End Try
                txtInstanciaBak.Text = ""
                Beep()
                MessageBox.Show("Servidor de respaldo borrado...", "No autorizado", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
        End Select
    End Sub
    Private Sub Leer_SvrPdv()
        ' Cleared so that an unreadable SvrPdv.txt yields an empty instance instead of the backup
        ' line.
        strLinea = ""
        'Leer Servidor de punto de venta
        Try
            objStreamReader = New System.IO.StreamReader(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\SvrPdv.txt")
            strLinea = objStreamReader.ReadLine()
            objStreamReader.Close()
            strLinea = strLinea.TrimEnd()
        Catch ex As Exception

        End Try
    End Sub

End Class
