<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDMReceiver
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents theOnePic As System.Windows.Forms.PictureBox
    Friend WithEvents pnlMsoftAutoScrollBug As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDMReceiver))
        Me.theOnePic = New System.Windows.Forms.PictureBox()
        Me.pnlMsoftAutoScrollBug = New System.Windows.Forms.Panel()
        CType(Me.theOnePic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMsoftAutoScrollBug.SuspendLayout()
        Me.SuspendLayout()
        '
        'theOnePic
        '
        resources.ApplyResources(Me.theOnePic, "theOnePic")
        Me.theOnePic.Name = "theOnePic"
        Me.theOnePic.TabStop = False
        '
        'pnlMsoftAutoScrollBug
        '
        resources.ApplyResources(Me.pnlMsoftAutoScrollBug, "pnlMsoftAutoScrollBug")
        Me.pnlMsoftAutoScrollBug.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.pnlMsoftAutoScrollBug.Controls.Add(Me.theOnePic)
        Me.pnlMsoftAutoScrollBug.Name = "pnlMsoftAutoScrollBug"
        '
        'frmDMReceiver
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnlMsoftAutoScrollBug)
        Me.Name = "frmDMReceiver"
        Me.ShowInTaskbar = False
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.theOnePic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMsoftAutoScrollBug.ResumeLayout(False)
        Me.ResumeLayout(False)

End Sub
End Class
