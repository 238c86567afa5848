' Stand-in for Crystal Reports' CrystalDecisions.Windows.Forms viewer: it shows the report's
' rendering (its text export) in a read-only text box and exports it through a save-file dialog.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.Windows.Forms

    Public Enum ToolPanelViewType
        None
    End Enum

    Public Class CrystalReportViewer
        Inherits UserControl
        Public Property ActiveViewIndex As Integer
        Public Property ReuseParameterValuesOnRefresh As Boolean
        Public Property ToolPanelView As ToolPanelViewType
        Private ReadOnly View As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill}
        Private Source As Object

        Public Sub New()
            Controls.Add(View)
        End Sub

        Public Property ReportSource As Object
            Get
                Return Source
            End Get
            Set(value As Object)
                Source = value
                Dim report = TryCast(value, ReportDocument)
                ' Only a ReportDocument is shown; a report file path, which the Crystal viewer
                ' would load and display, leaves the view empty here.
                View.Text = If(report Is Nothing, "", String.Join(vbCrLf, report.TextLines()))
                View.Select(0, 0)
            End Set
        End Property

        ' The chosen file type gives the format.
        Public Sub ExportReport()
            Dim formats = {ExportFormatType.PortableDocFormat, ExportFormatType.CrystalReport, ExportFormatType.WordForWindows,
                ExportFormatType.Excel, ExportFormatType.RichText, ExportFormatType.CharacterSeparatedValues,
                ExportFormatType.Text, ExportFormatType.Xml, ExportFormatType.HTML40}
            Using dialog As New SaveFileDialog With {.Filter = "Adobe Acrobat (*.pdf)|*.pdf|Crystal Reports (*.rpt)|*.rpt|Microsoft Word (*.doc)|*.doc|" &
                "Microsoft Excel (*.xls)|*.xls|Rich Text Format (*.rtf)|*.rtf|Character-separated values (*.csv)|*.csv|" &
                "Text (*.txt)|*.txt|XML (*.xml)|*.xml|HTML (*.html)|*.html"}
                If dialog.ShowDialog(Me) = DialogResult.OK Then CType(Source, ReportDocument).ExportToDisk(formats(dialog.FilterIndex - 1), dialog.FileName)
            End Using
        End Sub
    End Class
End Namespace
