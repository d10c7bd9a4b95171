<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetAppBlocking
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
        Me.lbPlans = New System.Windows.Forms.ListBox()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnMakeDefault = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ssProgress = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssProgress.SuspendLayout()
        Me.SuspendLayout()
        Me.lbPlans.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbPlans.Location = New System.Drawing.Point(12, 12)
        Me.lbPlans.Size = New System.Drawing.Size(250, 186)
        Me.lbPlans.Name = "lbPlans"
        Me.btnNew.Location = New System.Drawing.Point(272, 12)
        Me.btnNew.Size = New System.Drawing.Size(90, 25)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Text = "New..."
        Me.btnEdit.Location = New System.Drawing.Point(272, 43)
        Me.btnEdit.Size = New System.Drawing.Size(90, 25)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Text = "Edit..."
        Me.btnDelete.Location = New System.Drawing.Point(272, 74)
        Me.btnDelete.Size = New System.Drawing.Size(90, 25)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Text = "Delete"
        Me.btnMakeDefault.Location = New System.Drawing.Point(272, 105)
        Me.btnMakeDefault.Size = New System.Drawing.Size(90, 25)
        Me.btnMakeDefault.Name = "btnMakeDefault"
        Me.btnMakeDefault.Text = "Make default"
        Me.btnOK.Location = New System.Drawing.Point(206, 208)
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(287, 208)
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Cancel"
        Me.ssProgress.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.ssProgress.Name = "ssProgress"
        Me.lblStatus.Name = "lblStatus"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(374, 266)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbPlans, Me.btnNew, Me.btnEdit, Me.btnDelete, Me.btnMakeDefault, Me.btnOK, Me.btnCancel, Me.ssProgress})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetAppBlocking"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Application blocking"
        Me.ssProgress.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lbPlans As System.Windows.Forms.ListBox
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnMakeDefault As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ssProgress As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
End Class
