<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAudioTransfer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAudioTransfer))
        Me.pgTransfer = New System.Windows.Forms.ProgressBar()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.dlgStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatusUpdate = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblTransferSpeed = New System.Windows.Forms.Label()
        Me.lblTransferSpeedData = New System.Windows.Forms.Label()
        Me.dlgStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'pgTransfer
        '
        resources.ApplyResources(Me.pgTransfer, "pgTransfer")
        Me.pgTransfer.Name = "pgTransfer"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dlgStatusStrip
        '
        resources.ApplyResources(Me.dlgStatusStrip, "dlgStatusStrip")
        Me.dlgStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.lblStatusUpdate})
        Me.dlgStatusStrip.Name = "dlgStatusStrip"
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Name = "lblStatus"
        '
        'lblStatusUpdate
        '
        resources.ApplyResources(Me.lblStatusUpdate, "lblStatusUpdate")
        Me.lblStatusUpdate.Name = "lblStatusUpdate"
        '
        'lblTransferSpeed
        '
        resources.ApplyResources(Me.lblTransferSpeed, "lblTransferSpeed")
        Me.lblTransferSpeed.Name = "lblTransferSpeed"
        '
        'lblTransferSpeedData
        '
        resources.ApplyResources(Me.lblTransferSpeedData, "lblTransferSpeedData")
        Me.lblTransferSpeedData.Name = "lblTransferSpeedData"
        '
        'frmAudioTransfer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTransferSpeedData)
        Me.Controls.Add(Me.lblTransferSpeed)
        Me.Controls.Add(Me.pgTransfer)
        Me.Controls.Add(Me.dlgStatusStrip)
        Me.Controls.Add(Me.btnCancel)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAudioTransfer"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.dlgStatusStrip.ResumeLayout(False)
        Me.dlgStatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pgTransfer As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents dlgStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatusUpdate As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblTransferSpeed As System.Windows.Forms.Label
    Friend WithEvents lblTransferSpeedData As System.Windows.Forms.Label
End Class
