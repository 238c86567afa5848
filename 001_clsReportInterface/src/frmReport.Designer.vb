Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridField_DisplayLayout_Appearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Band1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim DataGridTables_DisplayLayout_Appearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Band2 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim DataGridReports_DisplayLayout_Appearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Band3 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.lblSaveOptionalParams = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdMyReports = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButtonExport = New System.Windows.Forms.RadioButton
        Me.RadioButtonPrinterDefault = New System.Windows.Forms.RadioButton
        Me.RadioButtonPrinterSel = New System.Windows.Forms.RadioButton
        Me.RadioButtonWindow = New System.Windows.Forms.RadioButton
        Me.txtSelections = New System.Windows.Forms.TextBox
        Me.txtReportUseFriendlyName = New System.Windows.Forms.TextBox
        Me.cmbSavedOptionalParams = New System.Windows.Forms.ComboBox
        Me.lblChooseSavedParams = New System.Windows.Forms.Label
        Me.cmdUseSavedParams = New System.Windows.Forms.Button
        Me.pnlOutput = New System.Windows.Forms.Panel
        Me.pnlOutputSummary = New System.Windows.Forms.Panel
        Me.lblProgress = New System.Windows.Forms.Label
        Me.progressBarExport = New System.Windows.Forms.ProgressBar
        Me.pnlReportSelectionsUse = New System.Windows.Forms.Panel
        Me.cmdDeleteReportOptionalSelect = New System.Windows.Forms.Button
        Me.pnlOutputGo = New System.Windows.Forms.Panel
        Me.TabOptions = New System.Windows.Forms.TabPage
        Me.pnlTablestuff = New System.Windows.Forms.Panel
        Me.pnlTableSelect = New System.Windows.Forms.Panel
        Me.Button2 = New System.Windows.Forms.Button
        Me.lblSelect = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdTableSelectionUse = New System.Windows.Forms.Button
        Me.cmbTableSelect = New System.Windows.Forms.ComboBox
        Me.cmdField = New System.Windows.Forms.Button
        Me.pnlField = New System.Windows.Forms.Panel
        Me.DataGridField = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.pnlTableSaveStuff = New System.Windows.Forms.Panel
        Me.lblSavedTableSelects = New System.Windows.Forms.Label
        Me.cmbTableSelectSaved = New System.Windows.Forms.ComboBox
        Me.cmdUseTableSelect = New System.Windows.Forms.Button
        Me.pnlNameToSave = New System.Windows.Forms.Panel
        Me.cmdDeleteValue = New System.Windows.Forms.Button
        Me.txtFriendlyName = New System.Windows.Forms.TextBox
        Me.lblSaveTableSelectName = New System.Windows.Forms.Label
        Me.pnlAddValue = New System.Windows.Forms.Panel
        Me.chkValue = New System.Windows.Forms.CheckBox
        Me.cmdSaveTableSelect = New System.Windows.Forms.Button
        Me.cmdClearAll = New System.Windows.Forms.Button
        Me.cmbValues2 = New System.Windows.Forms.ComboBox
        Me.cmbValues = New System.Windows.Forms.ComboBox
        Me.lblFieldInfo = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.cmdAddValue = New System.Windows.Forms.Button
        Me.dtmValue2 = New System.Windows.Forms.DateTimePicker
        Me.cmbOperator = New System.Windows.Forms.ComboBox
        Me.dtmValue = New System.Windows.Forms.DateTimePicker
        Me.txtFieldName = New System.Windows.Forms.TextBox
        Me.lblField = New System.Windows.Forms.Label
        Me.txtTableName = New System.Windows.Forms.TextBox
        Me.DataGridTables = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.TabSetup = New System.Windows.Forms.TabPage
        Me.lblOutput = New System.Windows.Forms.Label
        Me.lblCopies = New System.Windows.Forms.Label
        Me.txtCopies = New System.Windows.Forms.TextBox
        Me.lblReportName = New System.Windows.Forms.Label
        Me.TabReports = New System.Windows.Forms.TabPage
        Me.pnlReportGrid = New System.Windows.Forms.Panel
        Me.DataGridReports = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.pnlReportDialog = New System.Windows.Forms.Panel
        Me.cmbReports = New System.Windows.Forms.ComboBox
        Me.cmdShowMyReports = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.GroupBox1.SuspendLayout()
        Me.pnlOutput.SuspendLayout()
        Me.pnlOutputSummary.SuspendLayout()
        Me.pnlReportSelectionsUse.SuspendLayout()
        Me.pnlOutputGo.SuspendLayout()
        Me.TabOptions.SuspendLayout()
        Me.pnlTablestuff.SuspendLayout()
        Me.pnlTableSelect.SuspendLayout()
        Me.pnlField.SuspendLayout()
        CType(Me.DataGridField, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTableSaveStuff.SuspendLayout()
        Me.pnlNameToSave.SuspendLayout()
        Me.pnlAddValue.SuspendLayout()
        CType(Me.DataGridTables, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabSetup.SuspendLayout()
        Me.TabReports.SuspendLayout()
        Me.pnlReportGrid.SuspendLayout()
        CType(Me.DataGridReports, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReportDialog.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSaveOptionalParams
        '
        Me.lblSaveOptionalParams.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaveOptionalParams.AutoSize = True
        Me.lblSaveOptionalParams.Location = New System.Drawing.Point(191, 14)
        Me.lblSaveOptionalParams.Name = "lblSaveOptionalParams"
        Me.lblSaveOptionalParams.Size = New System.Drawing.Size(144, 13)
        Me.lblSaveOptionalParams.TabIndex = 29
        Me.lblSaveOptionalParams.Text = "Save Optional Selections As:"
        Me.lblSaveOptionalParams.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(428, 6)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(113, 29)
        Me.cmdOK.TabIndex = 24
        Me.cmdOK.Text = "Preview"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdMyReports
        '
        Me.cmdMyReports.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdMyReports.Location = New System.Drawing.Point(3, 6)
        Me.cmdMyReports.Name = "cmdMyReports"
        Me.cmdMyReports.Size = New System.Drawing.Size(179, 29)
        Me.cmdMyReports.TabIndex = 25
        Me.cmdMyReports.Text = "Save to My Reports"
        Me.cmdMyReports.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.RadioButtonExport)
        Me.GroupBox1.Controls.Add(Me.RadioButtonPrinterDefault)
        Me.GroupBox1.Controls.Add(Me.RadioButtonPrinterSel)
        Me.GroupBox1.Controls.Add(Me.RadioButtonWindow)
        Me.GroupBox1.Location = New System.Drawing.Point(335, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(207, 111)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Destination"
        '
        'RadioButtonExport
        '
        Me.RadioButtonExport.AutoSize = True
        Me.RadioButtonExport.Location = New System.Drawing.Point(6, 88)
        Me.RadioButtonExport.Name = "RadioButtonExport"
        Me.RadioButtonExport.Size = New System.Drawing.Size(55, 17)
        Me.RadioButtonExport.TabIndex = 3
        Me.RadioButtonExport.TabStop = True
        Me.RadioButtonExport.Text = "Export"
        Me.RadioButtonExport.UseVisualStyleBackColor = True
        '
        'RadioButtonPrinterDefault
        '
        Me.RadioButtonPrinterDefault.AutoSize = True
        Me.RadioButtonPrinterDefault.Location = New System.Drawing.Point(6, 65)
        Me.RadioButtonPrinterDefault.Name = "RadioButtonPrinterDefault"
        Me.RadioButtonPrinterDefault.Size = New System.Drawing.Size(147, 17)
        Me.RadioButtonPrinterDefault.TabIndex = 2
        Me.RadioButtonPrinterDefault.TabStop = True
        Me.RadioButtonPrinterDefault.Text = "To Printer (Default Printer)"
        Me.RadioButtonPrinterDefault.UseVisualStyleBackColor = True
        '
        'RadioButtonPrinterSel
        '
        Me.RadioButtonPrinterSel.AutoSize = True
        Me.RadioButtonPrinterSel.Location = New System.Drawing.Point(6, 42)
        Me.RadioButtonPrinterSel.Name = "RadioButtonPrinterSel"
        Me.RadioButtonPrinterSel.Size = New System.Drawing.Size(143, 17)
        Me.RadioButtonPrinterSel.TabIndex = 1
        Me.RadioButtonPrinterSel.TabStop = True
        Me.RadioButtonPrinterSel.Text = "To Printer (Select Printer)"
        Me.RadioButtonPrinterSel.UseVisualStyleBackColor = True
        '
        'RadioButtonWindow
        '
        Me.RadioButtonWindow.AutoSize = True
        Me.RadioButtonWindow.Location = New System.Drawing.Point(6, 19)
        Me.RadioButtonWindow.Name = "RadioButtonWindow"
        Me.RadioButtonWindow.Size = New System.Drawing.Size(80, 17)
        Me.RadioButtonWindow.TabIndex = 0
        Me.RadioButtonWindow.TabStop = True
        Me.RadioButtonWindow.Text = "To Window"
        Me.RadioButtonWindow.UseVisualStyleBackColor = True
        '
        'txtSelections
        '
        Me.txtSelections.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSelections.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtSelections.Location = New System.Drawing.Point(3, 11)
        Me.txtSelections.MinimumSize = New System.Drawing.Size(4, 55)
        Me.txtSelections.Multiline = True
        Me.txtSelections.Name = "txtSelections"
        Me.txtSelections.ReadOnly = True
        Me.txtSelections.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSelections.Size = New System.Drawing.Size(320, 107)
        Me.txtSelections.TabIndex = 27
        '
        'txtReportUseFriendlyName
        '
        Me.txtReportUseFriendlyName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReportUseFriendlyName.Location = New System.Drawing.Point(341, 11)
        Me.txtReportUseFriendlyName.Name = "txtReportUseFriendlyName"
        Me.txtReportUseFriendlyName.Size = New System.Drawing.Size(80, 20)
        Me.txtReportUseFriendlyName.TabIndex = 28
        Me.txtReportUseFriendlyName.Visible = False
        '
        'cmbSavedOptionalParams
        '
        Me.cmbSavedOptionalParams.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSavedOptionalParams.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSavedOptionalParams.FormattingEnabled = True
        Me.cmbSavedOptionalParams.Location = New System.Drawing.Point(131, 5)
        Me.cmbSavedOptionalParams.Name = "cmbSavedOptionalParams"
        Me.cmbSavedOptionalParams.Size = New System.Drawing.Size(310, 21)
        Me.cmbSavedOptionalParams.TabIndex = 30
        '
        'lblChooseSavedParams
        '
        Me.lblChooseSavedParams.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblChooseSavedParams.AutoSize = True
        Me.lblChooseSavedParams.Location = New System.Drawing.Point(4, 8)
        Me.lblChooseSavedParams.Name = "lblChooseSavedParams"
        Me.lblChooseSavedParams.Size = New System.Drawing.Size(123, 13)
        Me.lblChooseSavedParams.TabIndex = 31
        Me.lblChooseSavedParams.Text = "Use Optional Selections:"
        '
        'cmdUseSavedParams
        '
        Me.cmdUseSavedParams.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUseSavedParams.Location = New System.Drawing.Point(447, 5)
        Me.cmdUseSavedParams.Name = "cmdUseSavedParams"
        Me.cmdUseSavedParams.Size = New System.Drawing.Size(37, 23)
        Me.cmdUseSavedParams.TabIndex = 32
        Me.cmdUseSavedParams.Text = "Use"
        Me.cmdUseSavedParams.UseVisualStyleBackColor = True
        '
        'pnlOutput
        '
        Me.pnlOutput.Controls.Add(Me.pnlOutputSummary)
        Me.pnlOutput.Controls.Add(Me.pnlReportSelectionsUse)
        Me.pnlOutput.Controls.Add(Me.pnlOutputGo)
        Me.pnlOutput.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOutput.Location = New System.Drawing.Point(0, 396)
        Me.pnlOutput.Name = "pnlOutput"
        Me.pnlOutput.Size = New System.Drawing.Size(545, 189)
        Me.pnlOutput.TabIndex = 33
        Me.pnlOutput.Visible = False
        '
        'pnlOutputSummary
        '
        Me.pnlOutputSummary.Controls.Add(Me.lblProgress)
        Me.pnlOutputSummary.Controls.Add(Me.progressBarExport)
        Me.pnlOutputSummary.Controls.Add(Me.txtSelections)
        Me.pnlOutputSummary.Controls.Add(Me.GroupBox1)
        Me.pnlOutputSummary.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOutputSummary.Location = New System.Drawing.Point(0, -5)
        Me.pnlOutputSummary.Name = "pnlOutputSummary"
        Me.pnlOutputSummary.Size = New System.Drawing.Size(545, 124)
        Me.pnlOutputSummary.TabIndex = 35
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblProgress.Location = New System.Drawing.Point(0, 85)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(39, 13)
        Me.lblProgress.TabIndex = 29
        Me.lblProgress.Text = "Label1"
        Me.lblProgress.Visible = False
        '
        'progressBarExport
        '
        Me.progressBarExport.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.progressBarExport.Location = New System.Drawing.Point(0, 98)
        Me.progressBarExport.Name = "progressBarExport"
        Me.progressBarExport.Size = New System.Drawing.Size(545, 26)
        Me.progressBarExport.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.progressBarExport.TabIndex = 28
        Me.progressBarExport.Visible = False
        '
        'pnlReportSelectionsUse
        '
        Me.pnlReportSelectionsUse.Controls.Add(Me.cmdDeleteReportOptionalSelect)
        Me.pnlReportSelectionsUse.Controls.Add(Me.lblChooseSavedParams)
        Me.pnlReportSelectionsUse.Controls.Add(Me.cmbSavedOptionalParams)
        Me.pnlReportSelectionsUse.Controls.Add(Me.cmdUseSavedParams)
        Me.pnlReportSelectionsUse.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlReportSelectionsUse.Location = New System.Drawing.Point(0, 119)
        Me.pnlReportSelectionsUse.Name = "pnlReportSelectionsUse"
        Me.pnlReportSelectionsUse.Size = New System.Drawing.Size(545, 32)
        Me.pnlReportSelectionsUse.TabIndex = 34
        '
        'cmdDeleteReportOptionalSelect
        '
        Me.cmdDeleteReportOptionalSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteReportOptionalSelect.Location = New System.Drawing.Point(493, 5)
        Me.cmdDeleteReportOptionalSelect.Name = "cmdDeleteReportOptionalSelect"
        Me.cmdDeleteReportOptionalSelect.Size = New System.Drawing.Size(46, 23)
        Me.cmdDeleteReportOptionalSelect.TabIndex = 33
        Me.cmdDeleteReportOptionalSelect.Text = "Delete"
        Me.cmdDeleteReportOptionalSelect.UseVisualStyleBackColor = True
        '
        'pnlOutputGo
        '
        Me.pnlOutputGo.Controls.Add(Me.cmdMyReports)
        Me.pnlOutputGo.Controls.Add(Me.cmdOK)
        Me.pnlOutputGo.Controls.Add(Me.lblSaveOptionalParams)
        Me.pnlOutputGo.Controls.Add(Me.txtReportUseFriendlyName)
        Me.pnlOutputGo.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOutputGo.Location = New System.Drawing.Point(0, 151)
        Me.pnlOutputGo.Name = "pnlOutputGo"
        Me.pnlOutputGo.Size = New System.Drawing.Size(545, 38)
        Me.pnlOutputGo.TabIndex = 33
        '
        'TabOptions
        '
        Me.TabOptions.Controls.Add(Me.pnlTablestuff)
        Me.TabOptions.Controls.Add(Me.DataGridTables)
        Me.TabOptions.Location = New System.Drawing.Point(4, 22)
        Me.TabOptions.Name = "TabOptions"
        Me.TabOptions.Padding = New System.Windows.Forms.Padding(3)
        Me.TabOptions.Size = New System.Drawing.Size(537, 370)
        Me.TabOptions.TabIndex = 2
        Me.TabOptions.Text = "Optional Selections"
        Me.TabOptions.UseVisualStyleBackColor = True
        '
        'pnlTablestuff
        '
        Me.pnlTablestuff.Controls.Add(Me.pnlTableSelect)
        Me.pnlTablestuff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTablestuff.Location = New System.Drawing.Point(3, 3)
        Me.pnlTablestuff.MinimumSize = New System.Drawing.Size(0, 210)
        Me.pnlTablestuff.Name = "pnlTablestuff"
        Me.pnlTablestuff.Size = New System.Drawing.Size(531, 364)
        Me.pnlTablestuff.TabIndex = 6
        Me.pnlTablestuff.Visible = False
        '
        'pnlTableSelect
        '
        Me.pnlTableSelect.Controls.Add(Me.Button2)
        Me.pnlTableSelect.Controls.Add(Me.lblSelect)
        Me.pnlTableSelect.Controls.Add(Me.ComboBox1)
        Me.pnlTableSelect.Controls.Add(Me.Label2)
        Me.pnlTableSelect.Controls.Add(Me.cmdTableSelectionUse)
        Me.pnlTableSelect.Controls.Add(Me.cmbTableSelect)
        Me.pnlTableSelect.Controls.Add(Me.cmdField)
        Me.pnlTableSelect.Controls.Add(Me.pnlField)
        Me.pnlTableSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTableSelect.Location = New System.Drawing.Point(0, 0)
        Me.pnlTableSelect.MinimumSize = New System.Drawing.Size(0, 80)
        Me.pnlTableSelect.Name = "pnlTableSelect"
        Me.pnlTableSelect.Size = New System.Drawing.Size(531, 364)
        Me.pnlTableSelect.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(536, 302)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(10, 21)
        Me.Button2.TabIndex = 21
        Me.Button2.Text = "Add"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(-83, -37)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(90, 13)
        Me.lblSelect.TabIndex = 10
        Me.lblSelect.Text = "Saved Selections"
        '
        'ComboBox1
        '
        Me.ComboBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(-84, 385)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(623, 21)
        Me.ComboBox1.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(-83, -7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Selection"
        '
        'cmdTableSelectionUse
        '
        Me.cmdTableSelectionUse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTableSelectionUse.Location = New System.Drawing.Point(542, -41)
        Me.cmdTableSelectionUse.Name = "cmdTableSelectionUse"
        Me.cmdTableSelectionUse.Size = New System.Drawing.Size(72, 21)
        Me.cmdTableSelectionUse.TabIndex = 16
        Me.cmdTableSelectionUse.Text = "Use This"
        Me.cmdTableSelectionUse.UseVisualStyleBackColor = True
        '
        'cmbTableSelect
        '
        Me.cmbTableSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTableSelect.FormattingEnabled = True
        Me.cmbTableSelect.Location = New System.Drawing.Point(9, -40)
        Me.cmbTableSelect.Name = "cmbTableSelect"
        Me.cmbTableSelect.Size = New System.Drawing.Size(523, 21)
        Me.cmbTableSelect.TabIndex = 11
        '
        'cmdField
        '
        Me.cmdField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdField.Location = New System.Drawing.Point(553, 385)
        Me.cmdField.Name = "cmdField"
        Me.cmdField.Size = New System.Drawing.Size(62, 21)
        Me.cmdField.TabIndex = 13
        Me.cmdField.Text = "Add"
        Me.cmdField.UseVisualStyleBackColor = True
        '
        'pnlField
        '
        Me.pnlField.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlField.Controls.Add(Me.DataGridField)
        Me.pnlField.Controls.Add(Me.pnlTableSaveStuff)
        Me.pnlField.Controls.Add(Me.pnlNameToSave)
        Me.pnlField.Controls.Add(Me.pnlAddValue)
        Me.pnlField.Location = New System.Drawing.Point(0, 0)
        Me.pnlField.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlField.Name = "pnlField"
        Me.pnlField.Size = New System.Drawing.Size(531, 364)
        Me.pnlField.TabIndex = 44
        '
        'DataGridField
        '
        DataGridField_DisplayLayout_Appearance.BackColor = System.Drawing.SystemColors.Window
        DataGridField_DisplayLayout_Appearance.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.DataGridField.DisplayLayout.Appearance = DataGridField_DisplayLayout_Appearance
        Band1.GroupHeadersVisible = False
        Band1.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        Band1.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Band1.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
        Band1.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.VisibleRows
        Band1.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.EntireColumn
        Band1.Override.GroupByColumnsHidden = Infragistics.Win.DefaultableBoolean.False
        Me.DataGridField.DisplayLayout.BandsSerializer.Add(Band1)
        Me.DataGridField.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.DataGridField.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False
        Appearance1.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance1.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance1.BorderColor = System.Drawing.SystemColors.Window
        Me.DataGridField.DisplayLayout.GroupByBox.Appearance = Appearance1
        Appearance2.ForeColor = System.Drawing.SystemColors.GrayText
        Me.DataGridField.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance2
        Me.DataGridField.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance3.BackColor2 = System.Drawing.SystemColors.Control
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.DataGridField.DisplayLayout.GroupByBox.PromptAppearance = Appearance3
        Me.DataGridField.DisplayLayout.MaxColScrollRegions = 1
        Me.DataGridField.DisplayLayout.MaxRowScrollRegions = 1
        Appearance4.BackColor = System.Drawing.SystemColors.Window
        Appearance4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridField.DisplayLayout.Override.ActiveCellAppearance = Appearance4
        Appearance5.BackColor = System.Drawing.SystemColors.Highlight
        Appearance5.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.DataGridField.DisplayLayout.Override.ActiveRowAppearance = Appearance5
        Me.DataGridField.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        Me.DataGridField.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Me.DataGridField.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.DataGridField.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance6.BackColor = System.Drawing.SystemColors.Window
        Me.DataGridField.DisplayLayout.Override.CardAreaAppearance = Appearance6
        Appearance7.BorderColor = System.Drawing.Color.Silver
        Appearance7.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.DataGridField.DisplayLayout.Override.CellAppearance = Appearance7
        Me.DataGridField.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.DataGridField.DisplayLayout.Override.CellPadding = 0
        Appearance8.BackColor = System.Drawing.SystemColors.Control
        Appearance8.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance8.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance8.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance8.BorderColor = System.Drawing.SystemColors.Window
        Me.DataGridField.DisplayLayout.Override.GroupByRowAppearance = Appearance8
        Appearance9.TextHAlignAsString = "Left"
        Me.DataGridField.DisplayLayout.Override.HeaderAppearance = Appearance9
        Me.DataGridField.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.DataGridField.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance10.BackColor = System.Drawing.SystemColors.Window
        Appearance10.BorderColor = System.Drawing.Color.Silver
        Me.DataGridField.DisplayLayout.Override.RowAppearance = Appearance10
        Me.DataGridField.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        Appearance11.BackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridField.DisplayLayout.Override.TemplateAddRowAppearance = Appearance11
        Me.DataGridField.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.DataGridField.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.DataGridField.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.DataGridField.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridField.Location = New System.Drawing.Point(0, 114)
        Me.DataGridField.Name = "DataGridField"
        Me.DataGridField.Size = New System.Drawing.Size(531, 168)
        Me.DataGridField.TabIndex = 66
        Me.DataGridField.Text = "Reports"
        '
        'pnlTableSaveStuff
        '
        Me.pnlTableSaveStuff.Controls.Add(Me.lblSavedTableSelects)
        Me.pnlTableSaveStuff.Controls.Add(Me.cmbTableSelectSaved)
        Me.pnlTableSaveStuff.Controls.Add(Me.cmdUseTableSelect)
        Me.pnlTableSaveStuff.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlTableSaveStuff.Location = New System.Drawing.Point(0, 282)
        Me.pnlTableSaveStuff.Name = "pnlTableSaveStuff"
        Me.pnlTableSaveStuff.Size = New System.Drawing.Size(531, 34)
        Me.pnlTableSaveStuff.TabIndex = 72
        '
        'lblSavedTableSelects
        '
        Me.lblSavedTableSelects.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSavedTableSelects.AutoSize = True
        Me.lblSavedTableSelects.Location = New System.Drawing.Point(5, 10)
        Me.lblSavedTableSelects.Name = "lblSavedTableSelects"
        Me.lblSavedTableSelects.Size = New System.Drawing.Size(127, 13)
        Me.lblSavedTableSelects.TabIndex = 44
        Me.lblSavedTableSelects.Text = "Saved TABLE Selections"
        '
        'cmbTableSelectSaved
        '
        Me.cmbTableSelectSaved.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTableSelectSaved.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTableSelectSaved.FormattingEnabled = True
        Me.cmbTableSelectSaved.Location = New System.Drawing.Point(138, 7)
        Me.cmbTableSelectSaved.Name = "cmbTableSelectSaved"
        Me.cmbTableSelectSaved.Size = New System.Drawing.Size(312, 21)
        Me.cmbTableSelectSaved.TabIndex = 46
        '
        'cmdUseTableSelect
        '
        Me.cmdUseTableSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUseTableSelect.Location = New System.Drawing.Point(456, 6)
        Me.cmdUseTableSelect.Name = "cmdUseTableSelect"
        Me.cmdUseTableSelect.Size = New System.Drawing.Size(72, 21)
        Me.cmdUseTableSelect.TabIndex = 48
        Me.cmdUseTableSelect.Text = "Use This"
        Me.cmdUseTableSelect.UseVisualStyleBackColor = True
        '
        'pnlNameToSave
        '
        Me.pnlNameToSave.Controls.Add(Me.cmdDeleteValue)
        Me.pnlNameToSave.Controls.Add(Me.txtFriendlyName)
        Me.pnlNameToSave.Controls.Add(Me.lblSaveTableSelectName)
        Me.pnlNameToSave.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlNameToSave.Location = New System.Drawing.Point(0, 316)
        Me.pnlNameToSave.Name = "pnlNameToSave"
        Me.pnlNameToSave.Size = New System.Drawing.Size(531, 48)
        Me.pnlNameToSave.TabIndex = 71
        '
        'cmdDeleteValue
        '
        Me.cmdDeleteValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteValue.Location = New System.Drawing.Point(468, 19)
        Me.cmdDeleteValue.Name = "cmdDeleteValue"
        Me.cmdDeleteValue.Size = New System.Drawing.Size(58, 19)
        Me.cmdDeleteValue.TabIndex = 47
        Me.cmdDeleteValue.Text = "Delete"
        Me.cmdDeleteValue.UseVisualStyleBackColor = True
        '
        'txtFriendlyName
        '
        Me.txtFriendlyName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFriendlyName.Location = New System.Drawing.Point(8, 19)
        Me.txtFriendlyName.Name = "txtFriendlyName"
        Me.txtFriendlyName.Size = New System.Drawing.Size(442, 20)
        Me.txtFriendlyName.TabIndex = 52
        '
        'lblSaveTableSelectName
        '
        Me.lblSaveTableSelectName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaveTableSelectName.AutoSize = True
        Me.lblSaveTableSelectName.Location = New System.Drawing.Point(5, 3)
        Me.lblSaveTableSelectName.Name = "lblSaveTableSelectName"
        Me.lblSaveTableSelectName.Size = New System.Drawing.Size(451, 13)
        Me.lblSaveTableSelectName.TabIndex = 53
        Me.lblSaveTableSelectName.Text = "Optional: Enter a name below to save the optional selections for this table for u" & _
            "se in any report:"
        '
        'pnlAddValue
        '
        Me.pnlAddValue.Controls.Add(Me.chkValue)
        Me.pnlAddValue.Controls.Add(Me.cmdSaveTableSelect)
        Me.pnlAddValue.Controls.Add(Me.cmdClearAll)
        Me.pnlAddValue.Controls.Add(Me.cmbValues2)
        Me.pnlAddValue.Controls.Add(Me.cmbValues)
        Me.pnlAddValue.Controls.Add(Me.lblFieldInfo)
        Me.pnlAddValue.Controls.Add(Me.lblTo)
        Me.pnlAddValue.Controls.Add(Me.cmdAddValue)
        Me.pnlAddValue.Controls.Add(Me.dtmValue2)
        Me.pnlAddValue.Controls.Add(Me.cmbOperator)
        Me.pnlAddValue.Controls.Add(Me.dtmValue)
        Me.pnlAddValue.Controls.Add(Me.txtFieldName)
        Me.pnlAddValue.Controls.Add(Me.lblField)
        Me.pnlAddValue.Controls.Add(Me.txtTableName)
        Me.pnlAddValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAddValue.Location = New System.Drawing.Point(0, 0)
        Me.pnlAddValue.Name = "pnlAddValue"
        Me.pnlAddValue.Size = New System.Drawing.Size(531, 114)
        Me.pnlAddValue.TabIndex = 69
        '
        'chkValue
        '
        Me.chkValue.AutoSize = True
        Me.chkValue.Location = New System.Drawing.Point(158, 51)
        Me.chkValue.Name = "chkValue"
        Me.chkValue.Size = New System.Drawing.Size(15, 14)
        Me.chkValue.TabIndex = 68
        Me.chkValue.UseVisualStyleBackColor = True
        Me.chkValue.Visible = False
        '
        'cmdSaveTableSelect
        '
        Me.cmdSaveTableSelect.Location = New System.Drawing.Point(78, 3)
        Me.cmdSaveTableSelect.Name = "cmdSaveTableSelect"
        Me.cmdSaveTableSelect.Size = New System.Drawing.Size(102, 19)
        Me.cmdSaveTableSelect.TabIndex = 49
        Me.cmdSaveTableSelect.Text = "Save and Close"
        Me.cmdSaveTableSelect.UseVisualStyleBackColor = True
        '
        'cmdClearAll
        '
        Me.cmdClearAll.Location = New System.Drawing.Point(187, 3)
        Me.cmdClearAll.Name = "cmdClearAll"
        Me.cmdClearAll.Size = New System.Drawing.Size(102, 19)
        Me.cmdClearAll.TabIndex = 67
        Me.cmdClearAll.Text = "Reset"
        Me.cmdClearAll.UseVisualStyleBackColor = True
        '
        'cmbValues2
        '
        Me.cmbValues2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbValues2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbValues2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbValues2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbValues2.FormattingEnabled = True
        Me.cmbValues2.Location = New System.Drawing.Point(155, 79)
        Me.cmbValues2.Name = "cmbValues2"
        Me.cmbValues2.Size = New System.Drawing.Size(371, 21)
        Me.cmbValues2.TabIndex = 60
        '
        'cmbValues
        '
        Me.cmbValues.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbValues.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbValues.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbValues.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbValues.FormattingEnabled = True
        Me.cmbValues.Location = New System.Drawing.Point(155, 49)
        Me.cmbValues.Name = "cmbValues"
        Me.cmbValues.Size = New System.Drawing.Size(371, 21)
        Me.cmbValues.TabIndex = 59
        '
        'lblFieldInfo
        '
        Me.lblFieldInfo.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblFieldInfo.AutoSize = True
        Me.lblFieldInfo.Location = New System.Drawing.Point(394, 36)
        Me.lblFieldInfo.Name = "lblFieldInfo"
        Me.lblFieldInfo.Size = New System.Drawing.Size(37, 13)
        Me.lblFieldInfo.TabIndex = 55
        Me.lblFieldInfo.Text = "Table:"
        Me.lblFieldInfo.Visible = False
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.Location = New System.Drawing.Point(122, 84)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(20, 13)
        Me.lblTo.TabIndex = 54
        Me.lblTo.Text = "To"
        '
        'cmdAddValue
        '
        Me.cmdAddValue.Location = New System.Drawing.Point(8, 3)
        Me.cmdAddValue.Name = "cmdAddValue"
        Me.cmdAddValue.Size = New System.Drawing.Size(64, 19)
        Me.cmdAddValue.TabIndex = 45
        Me.cmdAddValue.Text = "Add"
        Me.cmdAddValue.UseVisualStyleBackColor = True
        '
        'dtmValue2
        '
        Me.dtmValue2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtmValue2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtmValue2.Location = New System.Drawing.Point(158, 80)
        Me.dtmValue2.Name = "dtmValue2"
        Me.dtmValue2.Size = New System.Drawing.Size(194, 20)
        Me.dtmValue2.TabIndex = 63
        '
        'cmbOperator
        '
        Me.cmbOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperator.FormattingEnabled = True
        Me.cmbOperator.Location = New System.Drawing.Point(8, 49)
        Me.cmbOperator.Name = "cmbOperator"
        Me.cmbOperator.Size = New System.Drawing.Size(141, 21)
        Me.cmbOperator.Sorted = True
        Me.cmbOperator.TabIndex = 53
        '
        'dtmValue
        '
        Me.dtmValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtmValue.CustomFormat = "mm/dd/yyyy"
        Me.dtmValue.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtmValue.Location = New System.Drawing.Point(155, 49)
        Me.dtmValue.Name = "dtmValue"
        Me.dtmValue.Size = New System.Drawing.Size(194, 20)
        Me.dtmValue.TabIndex = 62
        '
        'txtFieldName
        '
        Me.txtFieldName.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.txtFieldName.Location = New System.Drawing.Point(428, 65)
        Me.txtFieldName.Name = "txtFieldName"
        Me.txtFieldName.Size = New System.Drawing.Size(100, 20)
        Me.txtFieldName.TabIndex = 57
        Me.txtFieldName.Visible = False
        '
        'lblField
        '
        Me.lblField.AutoSize = True
        Me.lblField.Location = New System.Drawing.Point(5, 33)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(32, 13)
        Me.lblField.TabIndex = 56
        Me.lblField.Text = "Field:"
        '
        'txtTableName
        '
        Me.txtTableName.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.txtTableName.Location = New System.Drawing.Point(431, 40)
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.Size = New System.Drawing.Size(100, 20)
        Me.txtTableName.TabIndex = 58
        Me.txtTableName.Visible = False
        '
        'DataGridTables
        '
        DataGridTables_DisplayLayout_Appearance.BackColor = System.Drawing.SystemColors.Window
        DataGridTables_DisplayLayout_Appearance.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.DataGridTables.DisplayLayout.Appearance = DataGridTables_DisplayLayout_Appearance
        Band2.GroupHeadersVisible = False
        Band2.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        Band2.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Band2.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
        Band2.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.VisibleRows
        Band2.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.EntireColumn
        Band2.Override.GroupByColumnsHidden = Infragistics.Win.DefaultableBoolean.False
        Me.DataGridTables.DisplayLayout.BandsSerializer.Add(Band2)
        Me.DataGridTables.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.DataGridTables.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False
        Appearance12.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance12.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance12.BorderColor = System.Drawing.SystemColors.Window
        Me.DataGridTables.DisplayLayout.GroupByBox.Appearance = Appearance12
        Appearance13.ForeColor = System.Drawing.SystemColors.GrayText
        Me.DataGridTables.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance13
        Me.DataGridTables.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance14.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance14.BackColor2 = System.Drawing.SystemColors.Control
        Appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance14.ForeColor = System.Drawing.SystemColors.GrayText
        Me.DataGridTables.DisplayLayout.GroupByBox.PromptAppearance = Appearance14
        Me.DataGridTables.DisplayLayout.MaxColScrollRegions = 1
        Me.DataGridTables.DisplayLayout.MaxRowScrollRegions = 1
        Appearance15.BackColor = System.Drawing.SystemColors.Window
        Appearance15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridTables.DisplayLayout.Override.ActiveCellAppearance = Appearance15
        Appearance16.BackColor = System.Drawing.SystemColors.Highlight
        Appearance16.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.DataGridTables.DisplayLayout.Override.ActiveRowAppearance = Appearance16
        Me.DataGridTables.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        Me.DataGridTables.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Me.DataGridTables.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
        Me.DataGridTables.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.DataGridTables.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance17.BackColor = System.Drawing.SystemColors.Window
        Me.DataGridTables.DisplayLayout.Override.CardAreaAppearance = Appearance17
        Appearance18.BorderColor = System.Drawing.Color.Silver
        Appearance18.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.DataGridTables.DisplayLayout.Override.CellAppearance = Appearance18
        Me.DataGridTables.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.DataGridTables.DisplayLayout.Override.CellPadding = 0
        Me.DataGridTables.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.VisibleRows
        Me.DataGridTables.DisplayLayout.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.EntireColumn
        Appearance19.BackColor = System.Drawing.SystemColors.Control
        Appearance19.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance19.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance19.BorderColor = System.Drawing.SystemColors.Window
        Me.DataGridTables.DisplayLayout.Override.GroupByRowAppearance = Appearance19
        Appearance20.TextHAlignAsString = "Left"
        Me.DataGridTables.DisplayLayout.Override.HeaderAppearance = Appearance20
        Me.DataGridTables.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.DataGridTables.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance21.BackColor = System.Drawing.SystemColors.Window
        Appearance21.BorderColor = System.Drawing.Color.Silver
        Me.DataGridTables.DisplayLayout.Override.RowAppearance = Appearance21
        Me.DataGridTables.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        Appearance22.BackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridTables.DisplayLayout.Override.TemplateAddRowAppearance = Appearance22
        Me.DataGridTables.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.DataGridTables.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.DataGridTables.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.DataGridTables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridTables.Location = New System.Drawing.Point(3, 3)
        Me.DataGridTables.Name = "DataGridTables"
        Me.DataGridTables.Size = New System.Drawing.Size(531, 364)
        Me.DataGridTables.TabIndex = 7
        Me.DataGridTables.Text = "Reports"
        '
        'TabSetup
        '
        Me.TabSetup.Controls.Add(Me.lblOutput)
        Me.TabSetup.Controls.Add(Me.lblCopies)
        Me.TabSetup.Controls.Add(Me.txtCopies)
        Me.TabSetup.Controls.Add(Me.lblReportName)
        Me.TabSetup.Location = New System.Drawing.Point(4, 22)
        Me.TabSetup.Name = "TabSetup"
        Me.TabSetup.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSetup.Size = New System.Drawing.Size(537, 370)
        Me.TabSetup.TabIndex = 1
        Me.TabSetup.Text = "Required Setup"
        Me.TabSetup.UseVisualStyleBackColor = True
        '
        'lblOutput
        '
        Me.lblOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOutput.AutoSize = True
        Me.lblOutput.Location = New System.Drawing.Point(240, 70)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.Size = New System.Drawing.Size(39, 13)
        Me.lblOutput.TabIndex = 16
        Me.lblOutput.Text = "Output"
        Me.lblOutput.Visible = False
        '
        'lblCopies
        '
        Me.lblCopies.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCopies.AutoSize = True
        Me.lblCopies.Location = New System.Drawing.Point(178, 118)
        Me.lblCopies.Name = "lblCopies"
        Me.lblCopies.Size = New System.Drawing.Size(45, 13)
        Me.lblCopies.TabIndex = 14
        Me.lblCopies.Text = "Copies?"
        Me.lblCopies.Visible = False
        '
        'txtCopies
        '
        Me.txtCopies.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCopies.Location = New System.Drawing.Point(229, 116)
        Me.txtCopies.Name = "txtCopies"
        Me.txtCopies.Size = New System.Drawing.Size(50, 20)
        Me.txtCopies.TabIndex = 12
        Me.txtCopies.Visible = False
        '
        'lblReportName
        '
        Me.lblReportName.AutoSize = True
        Me.lblReportName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblReportName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportName.Location = New System.Drawing.Point(3, 3)
        Me.lblReportName.Name = "lblReportName"
        Me.lblReportName.Size = New System.Drawing.Size(77, 13)
        Me.lblReportName.TabIndex = 7
        Me.lblReportName.Text = "ReportName"
        '
        'TabReports
        '
        Me.TabReports.Controls.Add(Me.pnlReportGrid)
        Me.TabReports.Controls.Add(Me.pnlReportDialog)
        Me.TabReports.Location = New System.Drawing.Point(4, 22)
        Me.TabReports.Name = "TabReports"
        Me.TabReports.Padding = New System.Windows.Forms.Padding(3)
        Me.TabReports.Size = New System.Drawing.Size(537, 370)
        Me.TabReports.TabIndex = 0
        Me.TabReports.Text = "Reports"
        Me.TabReports.UseVisualStyleBackColor = True
        '
        'pnlReportGrid
        '
        Me.pnlReportGrid.Controls.Add(Me.DataGridReports)
        Me.pnlReportGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReportGrid.Location = New System.Drawing.Point(3, 35)
        Me.pnlReportGrid.Name = "pnlReportGrid"
        Me.pnlReportGrid.Size = New System.Drawing.Size(531, 332)
        Me.pnlReportGrid.TabIndex = 6
        '
        'DataGridReports
        '
        DataGridReports_DisplayLayout_Appearance.BackColor = System.Drawing.SystemColors.Window
        DataGridReports_DisplayLayout_Appearance.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.DataGridReports.DisplayLayout.Appearance = DataGridReports_DisplayLayout_Appearance
        Band3.GroupHeadersVisible = False
        Band3.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        Band3.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Band3.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
        Band3.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.VisibleRows
        Band3.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.EntireColumn
        Band3.Override.GroupByColumnsHidden = Infragistics.Win.DefaultableBoolean.False
        Me.DataGridReports.DisplayLayout.BandsSerializer.Add(Band3)
        Me.DataGridReports.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.DataGridReports.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False
        Appearance23.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance23.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance23.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance23.BorderColor = System.Drawing.SystemColors.Window
        Me.DataGridReports.DisplayLayout.GroupByBox.Appearance = Appearance23
        Appearance24.ForeColor = System.Drawing.SystemColors.GrayText
        Me.DataGridReports.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance24
        Me.DataGridReports.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance25.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance25.BackColor2 = System.Drawing.SystemColors.Control
        Appearance25.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance25.ForeColor = System.Drawing.SystemColors.GrayText
        Me.DataGridReports.DisplayLayout.GroupByBox.PromptAppearance = Appearance25
        Me.DataGridReports.DisplayLayout.MaxColScrollRegions = 1
        Me.DataGridReports.DisplayLayout.MaxRowScrollRegions = 1
        Appearance26.BackColor = System.Drawing.SystemColors.Window
        Appearance26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridReports.DisplayLayout.Override.ActiveCellAppearance = Appearance26
        Appearance27.BackColor = System.Drawing.SystemColors.Highlight
        Appearance27.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.DataGridReports.DisplayLayout.Override.ActiveRowAppearance = Appearance27
        Me.DataGridReports.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        Me.DataGridReports.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Me.DataGridReports.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.DataGridReports.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance28.BackColor = System.Drawing.SystemColors.Window
        Me.DataGridReports.DisplayLayout.Override.CardAreaAppearance = Appearance28
        Appearance29.BorderColor = System.Drawing.Color.Silver
        Appearance29.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.DataGridReports.DisplayLayout.Override.CellAppearance = Appearance29
        Me.DataGridReports.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.DataGridReports.DisplayLayout.Override.CellPadding = 0
        Appearance30.BackColor = System.Drawing.SystemColors.Control
        Appearance30.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance30.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance30.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance30.BorderColor = System.Drawing.SystemColors.Window
        Me.DataGridReports.DisplayLayout.Override.GroupByRowAppearance = Appearance30
        Appearance31.TextHAlignAsString = "Left"
        Me.DataGridReports.DisplayLayout.Override.HeaderAppearance = Appearance31
        Me.DataGridReports.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.DataGridReports.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance32.BackColor = System.Drawing.SystemColors.Window
        Appearance32.BorderColor = System.Drawing.Color.Silver
        Me.DataGridReports.DisplayLayout.Override.RowAppearance = Appearance32
        Me.DataGridReports.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        Appearance33.BackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridReports.DisplayLayout.Override.TemplateAddRowAppearance = Appearance33
        Me.DataGridReports.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.DataGridReports.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.DataGridReports.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.DataGridReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridReports.Location = New System.Drawing.Point(0, 0)
        Me.DataGridReports.Name = "DataGridReports"
        Me.DataGridReports.Size = New System.Drawing.Size(531, 332)
        Me.DataGridReports.TabIndex = 4
        Me.DataGridReports.Text = "Reports"
        '
        'pnlReportDialog
        '
        Me.pnlReportDialog.Controls.Add(Me.cmbReports)
        Me.pnlReportDialog.Controls.Add(Me.cmdShowMyReports)
        Me.pnlReportDialog.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlReportDialog.Location = New System.Drawing.Point(3, 3)
        Me.pnlReportDialog.Name = "pnlReportDialog"
        Me.pnlReportDialog.Size = New System.Drawing.Size(531, 32)
        Me.pnlReportDialog.TabIndex = 5
        '
        'cmbReports
        '
        Me.cmbReports.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbReports.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbReports.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbReports.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReports.FormattingEnabled = True
        Me.cmbReports.Location = New System.Drawing.Point(2, 3)
        Me.cmbReports.Margin = New System.Windows.Forms.Padding(40, 3, 3, 3)
        Me.cmbReports.Name = "cmbReports"
        Me.cmbReports.Size = New System.Drawing.Size(425, 21)
        Me.cmbReports.TabIndex = 1
        '
        'cmdShowMyReports
        '
        Me.cmdShowMyReports.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdShowMyReports.Location = New System.Drawing.Point(432, 3)
        Me.cmdShowMyReports.Name = "cmdShowMyReports"
        Me.cmdShowMyReports.Size = New System.Drawing.Size(99, 24)
        Me.cmdShowMyReports.TabIndex = 3
        Me.cmdShowMyReports.Text = "My &Reports"
        Me.cmdShowMyReports.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabReports)
        Me.TabControl1.Controls.Add(Me.TabSetup)
        Me.TabControl1.Controls.Add(Me.TabOptions)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(545, 396)
        Me.TabControl1.TabIndex = 4
        '
        'frmReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(545, 585)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.pnlOutput)
        Me.MinimumSize = New System.Drawing.Size(553, 619)
        Me.Name = "frmReport"
        Me.Text = "Reports"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlOutput.ResumeLayout(False)
        Me.pnlOutputSummary.ResumeLayout(False)
        Me.pnlOutputSummary.PerformLayout()
        Me.pnlReportSelectionsUse.ResumeLayout(False)
        Me.pnlReportSelectionsUse.PerformLayout()
        Me.pnlOutputGo.ResumeLayout(False)
        Me.pnlOutputGo.PerformLayout()
        Me.TabOptions.ResumeLayout(False)
        Me.pnlTablestuff.ResumeLayout(False)
        Me.pnlTableSelect.ResumeLayout(False)
        Me.pnlTableSelect.PerformLayout()
        Me.pnlField.ResumeLayout(False)
        CType(Me.DataGridField, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTableSaveStuff.ResumeLayout(False)
        Me.pnlTableSaveStuff.PerformLayout()
        Me.pnlNameToSave.ResumeLayout(False)
        Me.pnlNameToSave.PerformLayout()
        Me.pnlAddValue.ResumeLayout(False)
        Me.pnlAddValue.PerformLayout()
        CType(Me.DataGridTables, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabSetup.ResumeLayout(False)
        Me.TabSetup.PerformLayout()
        Me.TabReports.ResumeLayout(False)
        Me.pnlReportGrid.ResumeLayout(False)
        CType(Me.DataGridReports, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReportDialog.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
