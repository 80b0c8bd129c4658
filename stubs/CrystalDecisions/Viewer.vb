' Stand-in for the Crystal Reports runtime, which cannot be had here: the viewer shows the same
' plain-text rendering that ReportDocument.ExportToDisk writes.
Imports System.Drawing
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine

Namespace CrystalDecisions.Windows.Forms
    ''' <summary>
    ''' The viewer is a read-only text box that shows this stub's plain-text rendering of the
    ''' report. It does not lay out any pages as the Crystal viewer does.
    ''' </summary>
    Public Class CrystalReportViewer
        Inherits Control

        Private ReadOnly mBox As New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False,
            .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9)}
        Private mSource As Object

        Public Sub New()
            Controls.Add(mBox)
        End Sub

        Public Property ReportSource As Object
            Get
                Return mSource
            End Get
            Set(value As Object)
                mSource = value
                Dim r = TryCast(value, ReportDocument)
                ' Only a ReportDocument is shown. Any other source leaves the box empty, including
                ' the report file path that the Crystal viewer also accepts.
                mBox.Text = If(r Is Nothing, "", r.Render().Replace(vbLf, vbCrLf))
            End Set
        End Property

        ' 1 and 2 are the fit-to-width and whole-page modes; larger values are percentages.
        Public Sub Zoom(zoomLevel As Integer)
            If zoomLevel > 2 Then mBox.Font = New Font(FontFamily.GenericMonospace, 9.0F * zoomLevel / 100)
        End Sub

        Public Property ActiveViewIndex As Integer
        Public Property BorderStyle As BorderStyle
        Public Property DisplayGroupTree As Boolean
        Public Property ShowCloseButton As Boolean
        Public Property ShowGroupTreeButton As Boolean
        Public Property ShowRefreshButton As Boolean
        Public Property SelectionFormula As String
        Public Property ViewTimeSelectionFormula As String
    End Class

    Public Class PageView
        Inherits Control
    End Class
End Namespace
