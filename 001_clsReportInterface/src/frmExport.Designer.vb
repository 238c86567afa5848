<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExport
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
        Me.cmbExportFormat = New System.Windows.Forms.ComboBox()
        Me.cmdExport = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmbExportFormat
        '
        Me.cmbExportFormat.FormattingEnabled = True
        Me.cmbExportFormat.Location = New System.Drawing.Point(84, 6)
        Me.cmbExportFormat.Name = "cmbExportFormat"
        Me.cmbExportFormat.Size = New System.Drawing.Size(194, 21)
        Me.cmbExportFormat.TabIndex = 0
        '
        'cmdExport
        '
        Me.cmdExport.Location = New System.Drawing.Point(195, 223)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Size = New System.Drawing.Size(82, 34)
        Me.cmdExport.TabIndex = 1
        Me.cmdExport.Text = "Go!"
        Me.cmdExport.UseVisualStyleBackColor = True
        '
        'frmExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.cmdExport)
        Me.Controls.Add(Me.cmbExportFormat)
        Me.Name = "frmExport"
        Me.Text = "Export Report"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbExportFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cmdExport As System.Windows.Forms.Button
End Class
