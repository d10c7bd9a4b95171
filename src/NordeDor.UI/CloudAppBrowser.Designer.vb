<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CloudAppBrowser
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lvCloudApps = New System.Windows.Forms.ListView()
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lvCloudApps
        '
        Me.lvCloudApps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvCloudApps.Location = New System.Drawing.Point(0, 0)
        Me.lvCloudApps.Name = "lvCloudApps"
        Me.lvCloudApps.Size = New System.Drawing.Size(338, 292)
        Me.lvCloudApps.TabIndex = 0
        Me.lvCloudApps.UseCompatibleStateImageBehavior = False
        '
        'lblLoading
        '
        Me.lblLoading.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLoading.AutoSize = True
        Me.lblLoading.BackColor = System.Drawing.SystemColors.Window
        Me.lblLoading.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.lblLoading.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLoading.Location = New System.Drawing.Point(130, 136)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(78, 20)
        Me.lblLoading.TabIndex = 7
        Me.lblLoading.Text = "Loading..."
        '
        'CloudAppBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblLoading)
        Me.Controls.Add(Me.lvCloudApps)
        Me.Name = "CloudAppBrowser"
        Me.Size = New System.Drawing.Size(338, 292)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvCloudApps As System.Windows.Forms.ListView
    Friend WithEvents lblLoading As System.Windows.Forms.Label
End Class
