Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Imports System.IO

Friend Class frmViewReport
    Private This_Report As Report_Stuff
    Private exportPath As String
    Private myDiskFileDestinationOptions As DiskFileDestinationOptions
    Private myExportOptions As ExportOptions
    Private selectedNoFormat As Boolean = False

    ''' <summary>
    ''' Carries the report settings given to this form; the getter hands back whatever the setter
    ''' last stored.
    ''' </summary>
    Public Property Report_Info() As Report_Stuff
        Get
            Return This_Report
        End Get
        Set(ByVal Value As Report_Stuff)
            This_Report = Value
        End Set
    End Property

    Private Sub rptViewer_BackgroundImageChanged( _
     ByVal sender As System.Object, ByVal e As System.EventArgs _
     ) Handles rptViewer.BackgroundImageChanged
    End Sub


    ''' <summary>
    ''' Disposes the form as soon as it starts closing, releasing the report viewer and the other
    ''' controls with it, so this instance cannot be shown again.
    ''' </summary>
    Private Sub frmViewReport_FormClosing(ByVal sender As System.Object, _
         ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub


    ''' <summary>
    ''' Texts shown in the message label after an export attempt; FAILURE ends with a colon and a
    ''' space because ExportCompletion appends the exception message to it.
    ''' </summary>
    Public Class MessageConstants
        Public Const FORMAT_NOT_SUPPORTED As String = "That format is not supported."
        Public Const SUCCESS As String = "The action was successful."
        Public Const NOT_ALLOWED As String = "You are not allowed to do this action."
        Public Const FAILURE As String = "The action was not successful: "
        Public Const NO_MATCHES_FOUND As String = "No matches were found for the value submitted."
    End Class
    Private Sub frmViewReport_Load( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles MyBase.Load
        ' Lists every ExportFormatType value in the order Enum.GetValues returns them, which is
        ' ascending underlying value; ExportSelection picks a format by its position in this list,
        ' so the two must stay in step.
        Me.exportTypesList.DataSource = _
        [Enum].GetValues(GetType(CrystalDecisions.Shared.ExportFormatType))
    End Sub


    ''' <summary>
    ''' Must run before ExportSelection. It creates the destination options that the
    ''' ConfigureExportTo methods fill in, and it points myExportOptions at the ExportOptions of the
    ''' report in rptViewer, so later settings land on the object that Export reads. A report must
    ''' already be loaded, because ReportSource is read late-bound here and nothing catches an
    ''' exception from this sub.
    ''' </summary>
    Public Sub ExportSetup()
        ' Every format writes to a fixed file or folder name under this path, so repeated exports
        ' in one format target the same location.
        exportPath = "C:\Exported\"
        myDiskFileDestinationOptions = New CrystalDecisions.Shared.DiskFileDestinationOptions
        myExportOptions = rptViewer.ReportSource.ExportOptions
        myExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
        ' Cleared on each export so that HTML options from an earlier HTML export don't carry
        ' over; only the two HTML methods set FormatOptions again.
        myExportOptions.FormatOptions = Nothing
        If Not System.IO.Directory.Exists(exportPath) Then
            System.IO.Directory.CreateDirectory(exportPath.Replace("\", System.IO.Path.DirectorySeparatorChar))
        End If
    End Sub

    ''' <summary>
    ''' Turns the position of the chosen entry into a format: the list holds the ExportFormatType
    ''' values in order, so a position is the format's value. For a position with no case,
    ''' including -1 when nothing is chosen, only a message box appears and selectedNoFormat stays
    ''' False, so ExportCompletion still calls Export with whatever format the report's options
    ''' already hold.
    ''' </summary>
    Public Sub ExportSelection()
        Select Case exportTypesList.SelectedIndex
            Case ExportFormatType.NoFormat
                ' NoFormat has no export setup; the flag makes ExportCompletion skip Export
                ' and show FORMAT_NOT_SUPPORTED instead.
                selectedNoFormat = True
            Case ExportFormatType.CrystalReport
                ConfigureExportToRpt()
            Case ExportFormatType.RichText
                ConfigureExportToRtf()
            Case ExportFormatType.WordForWindows
                ConfigureExportToDoc()
            Case ExportFormatType.Excel
                ConfigureExportToXls()
            Case ExportFormatType.PortableDocFormat
                ConfigureExportToPdf()
            Case ExportFormatType.HTML32
                ConfigureExportToHtml32()
            Case ExportFormatType.HTML40
                ConfigureExportToHtml40()
            Case ExportFormatType.CharacterSeparatedValues
                ConfigureExportToCSV()
            Case ExportFormatType.EditableRTF
                ConfigureExportToEditableRTF()
            Case ExportFormatType.ExcelRecord
                ConfigureExportToRecordXls()
            Case ExportFormatType.Text
                ConfigureExportToText()
            Case ExportFormatType.Xml
                ConfigureExportToXML()
            Case ExportFormatType.TabSeperatedText
                ConfigureExportToTabSeparatedText()
            Case Else
                MsgBox("Whoops! Forgot " & exportTypesList.Text)
        End Select
    End Sub

    ''' <summary>
    ''' Runs the export that the previous two steps configured, unless the flag is set, and reports
    ''' the outcome in the label. Any exception, including one from converting ReportSource to a
    ''' ReportDocument, is caught and shown after FAILURE.
    ''' </summary>
    Public Sub ExportCompletion()
        Try
            If Not selectedNoFormat Then
                'Here's the killer, the export itself...
                Dim rptDoc As ReportDocument = rptViewer.ReportSource
                rptDoc.Export()
                message.Text = MessageConstants.SUCCESS
            Else
                message.Text = MessageConstants.FORMAT_NOT_SUPPORTED
            End If

        Catch ex As Exception
            message.Text = MessageConstants.FAILURE & ex.Message
        End Try
        ' The label starts hidden and stays visible after the first attempt, showing the latest
        ' result.
        message.Visible = True
        ' Reset so the next click starts unflagged, whatever was chosen this time.
        selectedNoFormat = False
    End Sub

    ''' <summary>
    ''' Each ConfigureExportTo method sets the format type, names the target file under exportPath
    ''' on the shared destination options, and hands those options to the report; PDF, for example,
    ''' goes to exportPath followed by PortableDoc.pdf.
    ''' </summary>
    Public Sub ConfigureExportToRpt()
        myExportOptions.ExportFormatType = ExportFormatType.CrystalReport
        myDiskFileDestinationOptions.DiskFileName = exportPath & "Report.rpt"
        myExportOptions.DestinationOptions = myDiskFileDestinationOptions
    End Sub
    Public Sub ConfigureExportToCSV()
        myExportOptions.ExportFormatType = ExportFormatType.CharacterSeparatedValues
        myDiskFileDestinationOptions.DiskFileName = exportPath & "CSV.CSV"
        myExportOptions.DestinationOptions = myDiskFileDestinationOptions
    End Sub
    Public Sub ConfigureExportToEditableRTF()
        myExportOptions.ExportFormatType = ExportFormatType.EditableRTF
        myDiskFileDestinationOptions.DiskFileName = exportPath & "EditableRTF.RTF"
        myExportOptions.DestinationOptions = myDiskFileDestinationOptions
    End Sub
    Public Sub ConfigureExportToRtf()
        myExportOptions.ExportFormatType = ExportFormatType.RichText
        myDiskFileDestinationOptions.DiskFileName = exportPath & "RichTextFormat.rtf"
        myExportOptions.DestinationOptions = myDiskFileDestinationOptions
    End Sub
    Public Sub ConfigureExportToXML()
        myExportOptions.ExportFormatType = ExportFormatType.Xml
        myDiskFileDestinationOptions.DiskFileName = exportPath & "Xml.XML"
        myExportOptions.DestinationOptions = myDiskFileDestinationOptions
    End Sub
    Public Sub ConfigureExportToDoc()
        myExportOptions.ExportFormatType = ExportFormatType.WordForWindows
        myDiskFileDestinationOptions.DiskFileName = exportPath & "Word.doc"
        myExportOptions.DestinationOptions = myDiskFileDestinationOptions
    End Sub
    Public Sub ConfigureExportToXls()
        myExportOptions.ExportFormatType = ExportFormatType.Excel
        myDiskFileDestinationOptions.DiskFileName = exportPath & "Excel.xls"
        myExportOptions.DestinationOptions = myDiskFileDestinationOptions
    End Sub
    Public Sub ConfigureExportToRecordXls()
        myExportOptions.ExportFormatType = ExportFormatType.ExcelRecord
        myDiskFileDestinationOptions.DiskFileName = exportPath & "ExcelRecord.xls"
        myExportOptions.DestinationOptions = myDiskFileDestinationOptions
    End Sub
    Public Sub ConfigureExportToText()
        myExportOptions.ExportFormatType = ExportFormatType.Text
        myDiskFileDestinationOptions.DiskFileName = exportPath & "Text.TXT"
        myExportOptions.DestinationOptions = myDiskFileDestinationOptions
    End Sub
    Public Sub ConfigureExportToTabSeparatedText()
        myExportOptions.ExportFormatType = ExportFormatType.TabSeperatedText
        myDiskFileDestinationOptions.DiskFileName = exportPath & "TabSeparated.TXT"
        myExportOptions.DestinationOptions = myDiskFileDestinationOptions
    End Sub
    Public Sub ConfigureExportToPdf()
        myExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
        myDiskFileDestinationOptions.DiskFileName = exportPath & "PortableDoc.pdf"
        myExportOptions.DestinationOptions = myDiskFileDestinationOptions
    End Sub
    ''' <summary>
    ''' The HTML exports set no DiskFileName; the folder and file name come through
    ''' HTMLFormatOptions, here as one file without separated pages or a navigator.
    ''' </summary>
    Public Sub ConfigureExportToHtml32()
        myExportOptions.ExportFormatType = ExportFormatType.HTML32
        Dim myHTMLFormatOptions As HTMLFormatOptions
        myHTMLFormatOptions = New HTMLFormatOptions
        myHTMLFormatOptions.HTMLBaseFolderName = exportPath & "Html32Folder"
        myHTMLFormatOptions.HTMLFileName = "html32.html"
        myHTMLFormatOptions.HTMLEnableSeparatedPages = False
        myHTMLFormatOptions.HTMLHasPageNavigator = False
        myExportOptions.FormatOptions = myHTMLFormatOptions
    End Sub


    ''' <summary>
    ''' Unlike the HTML 3.2 setup, this one splits pages, adds a navigator and gives a page range of
    ''' 1 to 3.
    ''' </summary>
    Public Sub ConfigureExportToHtml40()
        myExportOptions.ExportFormatType = ExportFormatType.HTML40
        Dim myHTMLFormatOptions As HTMLFormatOptions
        myHTMLFormatOptions = New HTMLFormatOptions
        myHTMLFormatOptions.HTMLEnableSeparatedPages = True
        myHTMLFormatOptions.HTMLBaseFolderName = exportPath & "Html40Folder"
        myHTMLFormatOptions.HTMLFileName = "html40.html"
        myHTMLFormatOptions.HTMLHasPageNavigator = True
        myHTMLFormatOptions.FirstPageNumber = 1
        myHTMLFormatOptions.LastPageNumber = 3
        myExportOptions.FormatOptions = myHTMLFormatOptions
    End Sub


    ''' <summary>
    ''' The calls must run in this order: ExportSelection writes into the options that ExportSetup
    ''' creates, and ExportCompletion acts on the flag that ExportSelection sets.
    ''' </summary>
    Private Sub exportByType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exportByType.Click
        ExportSetup()
        ' Configure and export options
        ExportSelection()
        ExportCompletion()

    End Sub
End Class
