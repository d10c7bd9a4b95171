<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiskCache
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

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents nudDiskCacheSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents tbDiskCacheSize As System.Windows.Forms.TrackBar
    Friend WithEvents lblDetails As System.Windows.Forms.Label
    Friend WithEvents lblMB As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDiskCache))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.nudDiskCacheSize = New System.Windows.Forms.NumericUpDown()
        Me.tbDiskCacheSize = New System.Windows.Forms.TrackBar()
        Me.lblDetails = New System.Windows.Forms.Label()
        Me.lblMB = New System.Windows.Forms.Label()
        CType(Me.nudDiskCacheSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDiskCacheSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'nudDiskCacheSize
        '
        resources.ApplyResources(Me.nudDiskCacheSize, "nudDiskCacheSize")
        Me.nudDiskCacheSize.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudDiskCacheSize.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudDiskCacheSize.Name = "nudDiskCacheSize"
        Me.nudDiskCacheSize.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'tbDiskCacheSize
        '
        resources.ApplyResources(Me.tbDiskCacheSize, "tbDiskCacheSize")
        Me.tbDiskCacheSize.Maximum = 1000
        Me.tbDiskCacheSize.Minimum = 100
        Me.tbDiskCacheSize.Name = "tbDiskCacheSize"
        Me.tbDiskCacheSize.TickFrequency = 50
        Me.tbDiskCacheSize.Value = 100
        '
        'lblDetails
        '
        resources.ApplyResources(Me.lblDetails, "lblDetails")
        Me.lblDetails.Name = "lblDetails"
        '
        'lblMB
        '
        resources.ApplyResources(Me.lblMB, "lblMB")
        Me.lblMB.Name = "lblMB"
        '
        'frmDiskCache
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.lblMB)
        Me.Controls.Add(Me.lblDetails)
        Me.Controls.Add(Me.tbDiskCacheSize)
        Me.Controls.Add(Me.nudDiskCacheSize)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDiskCache"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.nudDiskCacheSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDiskCacheSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
