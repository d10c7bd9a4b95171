<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoggingOverride
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbServerDefault = New System.Windows.Forms.RadioButton()
        Me.rbAlwaysOn = New System.Windows.Forms.RadioButton()
        Me.rbAlwaysOff = New System.Windows.Forms.RadioButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.rbServerDefault.Location = New System.Drawing.Point(12, 12)
        Me.rbServerDefault.Size = New System.Drawing.Size(260, 22)
        Me.rbServerDefault.Name = "rbServerDefault"
        Me.rbServerDefault.Text = "Use the server's logging setting"
        Me.rbAlwaysOn.Location = New System.Drawing.Point(12, 38)
        Me.rbAlwaysOn.Size = New System.Drawing.Size(260, 22)
        Me.rbAlwaysOn.Name = "rbAlwaysOn"
        Me.rbAlwaysOn.Text = "Always log on this computer"
        Me.rbAlwaysOff.Location = New System.Drawing.Point(12, 64)
        Me.rbAlwaysOff.Size = New System.Drawing.Size(260, 22)
        Me.rbAlwaysOff.Name = "rbAlwaysOff"
        Me.rbAlwaysOff.Text = "Never log on this computer"
        Me.btnOK.Location = New System.Drawing.Point(116, 98)
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(197, 98)
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(284, 135)
        Me.Controls.Add(Me.rbServerDefault)
        Me.Controls.Add(Me.rbAlwaysOn)
        Me.Controls.Add(Me.rbAlwaysOff)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLoggingOverride"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Logging"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents rbServerDefault As System.Windows.Forms.RadioButton
    Friend WithEvents rbAlwaysOn As System.Windows.Forms.RadioButton
    Friend WithEvents rbAlwaysOff As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
