' Stand-in for the Crystal Reports runtime, which cannot be had here. A report keeps what the program
' gives it (data tables, parameter values, subreports); ExportToDisk writes no PDF but a plain-text
' rendering of all of it, line by line:
'   Report: <name>                 (Subreport: <name> for each subreport used, after the report)
'   Parameter: <name>=<value>      (in the order first set)
'   Columns: <col>\t<col>...       (only when SetDataSource was called)
'   Row: <value>\t<value>...
' Values are invariant (dates yyyy-MM-dd HH:mm:ss); \, tab, CR and LF inside them are written \\ \t \r \n.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Inherits Component

        Private mName As String = ""
        Private mData As DataTable
        Private ReadOnly mSubs As New List(Of ReportDocument)
        Public ReadOnly Property PrintOptions As New PrintOptions
        Public ReadOnly Property ReportDefinition As New ReportDefinition
        Public ReadOnly Property DataDefinition As New DataDefinition

        ' The layout file must exist; only its name is kept, since its layout is not rendered here.
        Public Sub Load(filename As String)
            If Not File.Exists(filename) Then Throw New FileNotFoundException("Load report failed.", filename)
            mName = filename.Substring(filename.LastIndexOfAny({"\"c, "/"c}) + 1)
        End Sub

        Public Sub SetDataSource(dataTable As DataTable)
            mData = dataTable.Copy()
        End Sub

        Public Sub SetParameterValue(name As String, val As Object)
            Dim p = DataDefinition.ParameterFields.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            If p Is Nothing Then
                p = New ParameterFieldDefinition(name)
                DataDefinition.ParameterFields.Add(p)
            End If
            p.Value = val
        End Sub

        Public ReadOnly Property Subreports(name As String) As ReportDocument
            Get
                Dim s = mSubs.Find(Function(x) String.Equals(x.mName, name, StringComparison.OrdinalIgnoreCase))
                If s Is Nothing Then
                    s = New ReportDocument With {.mName = name}
                    mSubs.Add(s)
                End If
                Return s
            End Get
        End Property

        Public Sub ExportToDisk(formatType As ExportFormatType, fileName As String)
            File.WriteAllText(fileName, Render(), New UTF8Encoding(False))
        End Sub

        Public Sub Close()
            mData = Nothing
            mSubs.Clear()
            DataDefinition.ParameterFields.Clear()
        End Sub

        Friend Overridable Function DocName() As String
            Return mName
        End Function

        Friend Function Render() As String
            Dim sb As New StringBuilder
            Render(sb, "Report")
            Return sb.ToString()
        End Function

        Private Sub Render(sb As StringBuilder, head As String)
            sb.Append(head).Append(": ").Append(Txt(DocName())).Append(vbLf)
            For Each p In DataDefinition.ParameterFields
                sb.Append("Parameter: ").Append(p.Name).Append("="c).Append(Txt(p.Value)).Append(vbLf)
            Next
            If mData IsNot Nothing Then
                sb.Append("Columns: ")
                sb.Append(String.Join(vbTab, mData.Columns.Cast(Of DataColumn).Select(Function(c) Txt(c.ColumnName)))).Append(vbLf)
                For Each r As DataRow In mData.Rows
                    sb.Append("Row: ").Append(String.Join(vbTab, r.ItemArray.Select(AddressOf Txt))).Append(vbLf)
                Next
            End If
            For Each s In mSubs
                s.Render(sb, "Subreport")
            Next
        End Sub

        Private Shared Function Txt(v As Object) As String
            Dim s As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then
                s = ""
            ElseIf TypeOf v Is Date Then
                s = DirectCast(v, Date).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            Else
                s = Convert.ToString(v, CultureInfo.InvariantCulture)
            End If
            Return s.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbCr, "\r").Replace(vbLf, "\n")
        End Function
    End Class

    Public Class ReportClass
        Inherits ReportDocument

        Public Overridable Property ResourceName As String
        Public Overridable Property NewGenerator As Boolean
        Public Overridable Property FullResourceName As String

        Friend Overrides Function DocName() As String
            Return ResourceName
        End Function
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
    End Class

    ' No layout is loaded, so a report has no sections.
    Public Class ReportDefinition
        Public ReadOnly Property Sections As New List(Of Section)
    End Class

    Public Class Section
    End Class

    Public Class DataDefinition
        Public ReadOnly Property ParameterFields As New List(Of ParameterFieldDefinition)
    End Class

    Public Class ParameterFieldDefinition
        Implements IParameterField

        Friend ReadOnly Name As String
        Friend Value As Object

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class
End Namespace
