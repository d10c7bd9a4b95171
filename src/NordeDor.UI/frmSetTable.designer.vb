<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetTable
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents lblCols As System.Windows.Forms.Label
    Public WithEvents lblRows As System.Windows.Forms.Label
    Public WithEvents numericRows As System.Windows.Forms.NumericUpDown
    Friend WithEvents gbTableSize As System.Windows.Forms.GroupBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents numericCols As System.Windows.Forms.NumericUpDown
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetTable))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblCols = New System.Windows.Forms.Label
        Me.lblRows = New System.Windows.Forms.Label
        Me.numericRows = New System.Windows.Forms.NumericUpDown
        Me.numericCols = New System.Windows.Forms.NumericUpDown
        Me.gbTableSize = New System.Windows.Forms.GroupBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        CType(Me.numericRows, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numericCols, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbTableSize.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCols
        '
        resources.ApplyResources(Me.lblCols, "lblCols")
        Me.lblCols.BackColor = System.Drawing.SystemColors.Control
        Me.lblCols.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCols.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCols.Name = "lblCols"
        '
        'lblRows
        '
        resources.ApplyResources(Me.lblRows, "lblRows")
        Me.lblRows.BackColor = System.Drawing.SystemColors.Control
        Me.lblRows.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRows.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRows.Name = "lblRows"
        '
        'numericRows
        '
        resources.ApplyResources(Me.numericRows, "numericRows")
        Me.numericRows.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numericRows.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numericRows.Name = "numericRows"
        Me.numericRows.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'numericCols
        '
        resources.ApplyResources(Me.numericCols, "numericCols")
        Me.numericCols.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numericCols.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numericCols.Name = "numericCols"
        Me.numericCols.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'gbTableSize
        '
        resources.ApplyResources(Me.gbTableSize, "gbTableSize")
        Me.gbTableSize.Controls.Add(Me.numericCols)
        Me.gbTableSize.Controls.Add(Me.lblCols)
        Me.gbTableSize.Controls.Add(Me.lblRows)
        Me.gbTableSize.Controls.Add(Me.numericRows)
        Me.gbTableSize.Name = "gbTableSize"
        Me.gbTableSize.TabStop = False
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Name = "btnOk"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmSetTable
        '
        Me.AcceptButton = Me.btnOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.gbTableSize)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetTable"
        Me.ShowInTaskbar = False
        CType(Me.numericRows, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numericCols, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbTableSize.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
