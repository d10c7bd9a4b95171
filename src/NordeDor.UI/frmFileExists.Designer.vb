<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileExists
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
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.btnYes = New System.Windows.Forms.Button()
        Me.btnYesToAll = New System.Windows.Forms.Button()
        Me.btnNo = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lblMessage.Location = New System.Drawing.Point(12, 12)
        Me.lblMessage.Size = New System.Drawing.Size(380, 48)
        Me.lblMessage.Name = "lblMessage"
        Me.btnYes.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnYes.Location = New System.Drawing.Point(12, 70)
        Me.btnYes.Size = New System.Drawing.Size(90, 25)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Text = "&Yes"
        Me.btnYesToAll.Location = New System.Drawing.Point(108, 70)
        Me.btnYesToAll.Size = New System.Drawing.Size(90, 25)
        Me.btnYesToAll.Name = "btnYesToAll"
        Me.btnYesToAll.Text = "Yes to &all"
        Me.btnNo.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btnNo.Location = New System.Drawing.Point(204, 70)
        Me.btnNo.Size = New System.Drawing.Size(90, 25)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Text = "&No"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(300, 70)
        Me.btnCancel.Size = New System.Drawing.Size(90, 25)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnYes
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(404, 107)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.btnYesToAll)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFileExists"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "File exists"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents btnYesToAll As System.Windows.Forms.Button
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
