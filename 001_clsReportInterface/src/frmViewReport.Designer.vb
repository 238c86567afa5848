<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewReport
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rptViewer = New CrystalDecisions.Windows.Forms.CrystalReportViewer
        Me.exportTypesList = New System.Windows.Forms.ComboBox
        Me.exportByType = New System.Windows.Forms.Button
        Me.message = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'rptViewer
        '
        Me.rptViewer.ActiveViewIndex = -1
        Me.rptViewer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rptViewer.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.rptViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rptViewer.Location = New System.Drawing.Point(0, 0)
        Me.rptViewer.Name = "rptViewer"
        Me.rptViewer.ReuseParameterValuesOnRefresh = True
        Me.rptViewer.Size = New System.Drawing.Size(667, 457)
        Me.rptViewer.TabIndex = 0
        Me.rptViewer.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        '
        'exportTypesList
        '
        Me.exportTypesList.FormattingEnabled = True
        Me.exportTypesList.Location = New System.Drawing.Point(0, 3)
        Me.exportTypesList.Name = "exportTypesList"
        Me.exportTypesList.Size = New System.Drawing.Size(277, 21)
        Me.exportTypesList.TabIndex = 1
        '
        'exportByType
        '
        Me.exportByType.Location = New System.Drawing.Point(283, 3)
        Me.exportByType.Name = "exportByType"
        Me.exportByType.Size = New System.Drawing.Size(156, 23)
        Me.exportByType.TabIndex = 2
        Me.exportByType.Text = "Export as Selected Type"
        Me.exportByType.UseVisualStyleBackColor = True
        '
        'message
        '
        Me.message.AutoSize = True
        Me.message.Location = New System.Drawing.Point(453, 4)
        Me.message.Name = "message"
        Me.message.Size = New System.Drawing.Size(0, 13)
        Me.message.TabIndex = 3
        Me.message.Visible = False
        '
        'frmViewReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(667, 457)
        Me.Padding = New System.Windows.Forms.Padding(0, 29, 0, 0)
        Me.Controls.Add(Me.rptViewer)
        Me.Controls.Add(Me.message)
        Me.Controls.Add(Me.exportByType)
        Me.Controls.Add(Me.exportTypesList)
        Me.Name = "frmViewReport"
        Me.Text = "frmViewReport"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rptViewer As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents exportTypesList As System.Windows.Forms.ComboBox
    Friend WithEvents exportByType As System.Windows.Forms.Button
    Friend WithEvents message As System.Windows.Forms.Label

End Class
