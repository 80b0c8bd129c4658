' Shows a message dialog whose text, title, colours and size come from shared values that must be
' set before it loads; the Continuar button closes it.
Option Strict Off
Option Explicit On

Public Class frmSvr_Mensaje

    Private Sub frmSvr_Mensaje_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        lblMsg.Text = mMsg1
        Me.Text = mMsg1Aut
        Beep()

        ' Any value other than 0 or 1 keeps the designer's background and label colours.
        Select Case mintMsgAut
            Case 0
                Try
                    ' The drive comes from the first two characters of the current directory (for
                    ' example C:). If the image fails to load, the label colours are skipped too.
                    Me.BackgroundImage = Image.FromFile(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Botones\Planos\53.Bmp")

                    lblMsg.BackColor = Color.Red
                    lblMsg.ForeColor = Color.White
                Catch ex As Exception

                End Try

            Case 1
                Try
                    Me.BackgroundImage = Image.FromFile(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Botones\Planos\52.Bmp")

                    lblMsg.BackColor = Color.Green
                    lblMsg.ForeColor = Color.White
                Catch ex As Exception

                End Try

        End Select

        If mRes = 1 Then

            ' Scaling runs first, so the centring below uses the new size.
            Dim resize As New claseResizeForm
            resize.ResizeForm(Me, mWidht, mHeight)
            Me.CenterToScreen()

        End If
        Beep()
    End Sub

    Private Sub btnContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinuar.Click
        Me.Close()
    End Sub
End Class
