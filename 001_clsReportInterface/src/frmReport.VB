<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DataGridTables As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents TabSetup As System.Windows.Forms.TabPage
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents lblCopies As System.Windows.Forms.Label
    Friend WithEvents txtCopies As System.Windows.Forms.TextBox
    Friend WithEvents lblReportName As System.Windows.Forms.Label
    Friend WithEvents TabReports As System.Windows.Forms.TabPage
    Friend WithEvents pnlReportGrid As System.Windows.Forms.Panel
    Friend WithEvents DataGridReports As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents pnlReportDialog As System.Windows.Forms.Panel
    Friend WithEvents cmbReports As System.Windows.Forms.ComboBox
    Friend WithEvents cmdShowMyReports As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
#End Region

    '==========================================================
    ' Private class variables for properties
    '==========================================================
    Private m_SelectedStyle As System.Windows.Forms.DataGridViewCellStyle
    Private m_SelectedRow As Integer = -1

    Private booHasOptions As Boolean
    Private booHasParameters As Boolean

    ' MODULE-LEVEL VARIABLES
    Dim strApplication As String
    Dim strReportName As String
    Dim intCopies As Integer
    Dim strOutputType As String
    Dim strOutputDestination As String
    Dim strReportGroup As String
    Dim strSelectSQL As String
    Dim strFriendlySelectSQL As String
    Dim strParameters As String
    Dim strAutoSQL As String
    Dim strConnectionString As String
    Dim strConnectionStringParsed As String
    Dim strConnectionStringSys As String
    Dim strReportLocation As String
    Dim strCustomReportLocation As String
    Dim strUserID As String
    Dim strUseConnectionString As String
    Dim gstrUserPath As String = ""

    Dim lngReportID As Long = 0 ' ReportID
    Dim lngReportOptionsID As Long = 0  ' Report options
    Private objReport As New CrystalDecisions.CrystalReports.Engine.ReportDocument     'Report
    Private lngParam As Long = 0  '@ID
    Dim lngParamControls As Integer   '@ID
    Dim strMachineName As String    'Name of machine report is being run on
    Dim cn As New SqlClient.SqlConnection
    Dim lngReportUseID As Long = 0  ' ReportUse ID

    Dim lngMaxParams As Long = 20

    Dim strParamString As String

    Dim colRemovedTabs As New Collection
    Dim lngTableSelectID As Long
    Dim lngTableID As Long
    Dim strTableFriendlyName As String = ""
    Dim FieldInfo As DataRow
    Dim lngTableSelectFieldDetID As Long = 0
    Dim booInMyReports As Boolean
    Dim booUseCurrentSetup As Boolean = False
    Dim strRequiredParams As String = ""
    Dim strOptionalParams As String = ""
    Dim booPreviousReportRun As Boolean = False
    Dim strLastOperator As String = "Between"
    Dim booValueChanged = False
    Dim SpecificReport_Info As Report_Stuff
    Dim booSpecificReport As Boolean = False
    Dim strDebugFile As String

    Dim booIsStatements As Boolean = False
    Dim strConfirmationMessage As String = ""
    Dim booConfirmationResult As Boolean = True

    Dim dsFieldSelect As New DataSet
    Dim dsResult As New DataSet("Reports")  'Report Add
    Dim dsReports As New DataSet("Reports") 'reports selected
    Dim dsParams As New DataSet("Params")
    Dim dsParamUsed As New DataSet("ParamUsed")
    Dim dsTemp As New DataSet("Temp")
    Dim dsReportOptionsTableSelect As New DataSet
    Dim dsAgencySelect As New DataSet
    Dim dsCreditBalanceExclude As New DataSet
    Dim dsZeroBalanceExclude As New DataSet
    Dim dsAgency As New DataSet
    Dim dsReportUseTest As New DataSet("ReportUse")
    Dim dsReportOptionsTest As New DataSet("ReportOptions")
    Dim dsParamTest As New DataSet("Params")
    Dim dsMyReports As New DataSet("Reports")
    Dim dsTable As New DataSet
    Dim dsTableTest As New DataSet
    Dim dsField As New DataSet
    Dim dsTableSelectionAll As New DataSet
    Dim dsTableSelect As New DataSet
    Dim dsFieldInfo As New DataSet
    Dim dsFieldValue As New DataSet
    Dim dsFieldSelectValueGrid As New DataSet
    Dim dsTableSelectValGrid As New DataSet
    Dim dsTableOptions As New DataSet
    Dim dsTableSelectSaved As New DataSet
    Dim dsFieldCheck As New DataSet
    Dim dsMyReportTest As New DataSet
    Dim dsParamsPoPRpt As New DataSet
    Dim dsTableSelectCheckTbl As New DataSet
    Dim dsReportOptionsTableSelectUseSaved As New DataSet
    Dim dsReportSavedOptions As New DataSet
    Dim dsTableSelectPopTables As New DataSet

End Class
