Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
''' <summary>
''' The caller passes a report and its settings through PassReport and PassReport_Info before
''' showing the form.
''' </summary>
Public Class frmExport

    Private objReport As ReportDocument
    Private Report_info As Report_Stuff
    Public Property PassReport() As ReportDocument
        Get
            Return objReport
        End Get
        Set(ByVal value As ReportDocument)
            objReport = value
        End Set
    End Property
    Public Property PassReport_Info() As Report_Stuff
        Get
            Return Report_info
        End Get
        Set(ByVal value As Report_Stuff)
            Report_info = value
        End Set
    End Property
    Private Sub frmExport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Lists every Crystal ExportFormatType value, so SelectedItem holds an enum value rather
        ' than text.
        cmbExportFormat.DataSource = [Enum].GetValues(GetType(ExportFormatType))
    End Sub


    Private Sub cmdExport_Click(sender As Object, e As EventArgs) Handles cmdExport.Click

    End Sub
End Class
