' Shows a timed message whose text, title and colour come from module fields set beforehand. On
' load it applies mMsg1 and mMsg1Aut, styles itself from mintMsgAut and resizes when mRes is 1. It
' then starts Timer1, whose ticks close the form.
Option Strict On
Option Explicit On
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D

Public Class frmSvr_MsgTemp

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Tick counter for Timer1; it starts at 0 for each new form.
    ''' </summary>
    Dim intI As Integer

    Private Sub frmSvr_MsgTemp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblMsg.Text = mMsg1
        Me.Text = mMsg1Aut

        Beep()
        ' In case 0 the image loads before the colours, so a missing file leaves the label in its
        ' designer colours.
        Select Case mintMsgAut
            Case 0
                Try
                    Me.BackgroundImage = Image.FromFile(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Botones\Planos\53.Bmp")
                    lblMsg.BackColor = Color.Red
                    lblMsg.ForeColor = Color.White
                Catch ex As Exception
                End Try
            Case 1
                'Color verde
                Try
                    ' The colours come first, so an image that fails to load still leaves the
                    ' label green.
                    lblMsg.BackColor = Color.Green
                    lblMsg.ForeColor = Color.White
                    Me.BackgroundImage = Image.FromFile(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Botones\Planos\52.Bmp")
                Catch ex As Exception
                End Try
        End Select
        'VALIDACION PARA REDIMENCIONAR EL FORMULARIO
        If mRes = 1 Then
            Dim claseResizeFormulario As New claseResizeForm()
            claseResizeFormulario.ResizeForm(Me, mWidht, mHeight)
            Me.CenterToScreen()
        End If
        Timer1.Enabled = True
        Beep()
    End Sub

    Private Sub frmSvr_MsgTemp_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Releases the bitmap read by Image.FromFile, which otherwise keeps the file open until it
        ' is collected.
        If Not Me.BackgroundImage Is Nothing Then Me.BackgroundImage.Dispose()
    End Sub

    Private Sub btnContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        intI = intI + 1
        ' The tick count is compared with the interval itself: with an Interval of 100 ms the form
        ' closes on tick 101, after roughly 10 seconds.
        If intI > Timer1.Interval Then
            Timer1.Enabled = False
            Me.Close()
        End If
    End Sub

End Class
