<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOpenCloseDetailDialog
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
        Me.lbApps = New System.Windows.Forms.ListBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lbApps.Location = New System.Drawing.Point(12, 12)
        Me.lbApps.Size = New System.Drawing.Size(250, 186)
        Me.lbApps.Sorted = True
        Me.lbApps.Name = "lbApps"
        Me.btnAdd.Location = New System.Drawing.Point(272, 12)
        Me.btnAdd.Size = New System.Drawing.Size(90, 25)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Text = "Add..."
        Me.btnRemove.Location = New System.Drawing.Point(272, 43)
        Me.btnRemove.Size = New System.Drawing.Size(90, 25)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Text = "Remove"
        Me.btnOK.Location = New System.Drawing.Point(206, 208)
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(287, 208)
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(374, 245)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbApps, Me.btnAdd, Me.btnRemove, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpenCloseDetailDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Applications"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lbApps As System.Windows.Forms.ListBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
