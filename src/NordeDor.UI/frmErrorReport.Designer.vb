Partial Class frmErrorReport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents cbClose As System.Windows.Forms.CheckBox
    Friend WithEvents btnDontSend As System.Windows.Forms.Button
    Friend WithEvents cbSendLogs As System.Windows.Forms.CheckBox
    Friend WithEvents LogSenderControl As LogSender

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmErrorReport))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.btnDontSend = New System.Windows.Forms.Button()
        Me.cbClose = New System.Windows.Forms.CheckBox()
        Me.cbSendLogs = New System.Windows.Forms.CheckBox()
        Me.LogSenderControl = New LogSender()
        Me.SuspendLayout()
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        '
        'label2
        '
        resources.ApplyResources(Me.label2, "label2")
        Me.label2.Name = "label2"
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'btnDontSend
        '
        resources.ApplyResources(Me.btnDontSend, "btnDontSend")
        Me.btnDontSend.Name = "btnDontSend"
        '
        'cbClose
        '
        resources.ApplyResources(Me.cbClose, "cbClose")
        Me.cbClose.Name = "cbClose"
        Me.cbClose.UseVisualStyleBackColor = True
        '
        'cbSendLogs
        '
        resources.ApplyResources(Me.cbSendLogs, "cbSendLogs")
        Me.cbSendLogs.Checked = True
        Me.cbSendLogs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbSendLogs.Name = "cbSendLogs"
        Me.cbSendLogs.UseVisualStyleBackColor = True
        '
        'LogSenderControl
        '
        resources.ApplyResources(Me.LogSenderControl, "LogSenderControl")
        Me.LogSenderControl.Name = "LogSenderControl"
        '
        'frmErrorReport
        '
        Me.AcceptButton = Me.btnClose
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.LogSenderControl)
        Me.Controls.Add(Me.cbSendLogs)
        Me.Controls.Add(Me.cbClose)
        Me.Controls.Add(Me.btnDontSend)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmErrorReport"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
