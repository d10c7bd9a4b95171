<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUrlPlanDetailDialog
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
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtPolicyName = New System.Windows.Forms.TextBox()
        Me.rdoAllow = New System.Windows.Forms.RadioButton()
        Me.rdoBlock = New System.Windows.Forms.RadioButton()
        Me.lblSites = New System.Windows.Forms.Label()
        Me.txtUrl = New System.Windows.Forms.TextBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.lbException = New System.Windows.Forms.ListBox()
        Me.btnRemoveException = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lblName.Location = New System.Drawing.Point(12, 15)
        Me.lblName.Size = New System.Drawing.Size(80, 20)
        Me.lblName.Text = "Plan name:"
        Me.txtPolicyName.Location = New System.Drawing.Point(98, 12)
        Me.txtPolicyName.MaxLength = 100
        Me.txtPolicyName.Size = New System.Drawing.Size(270, 20)
        Me.txtPolicyName.Name = "txtPolicyName"
        Me.rdoAllow.Location = New System.Drawing.Point(12, 40)
        Me.rdoAllow.Size = New System.Drawing.Size(356, 22)
        Me.rdoAllow.Name = "rdoAllow"
        Me.rdoAllow.Text = "Allow all sites except the ones listed"
        Me.rdoBlock.Location = New System.Drawing.Point(12, 64)
        Me.rdoBlock.Size = New System.Drawing.Size(356, 22)
        Me.rdoBlock.Name = "rdoBlock"
        Me.rdoBlock.Text = "Block all sites except the ones listed"
        Me.lblSites.Location = New System.Drawing.Point(12, 96)
        Me.lblSites.Size = New System.Drawing.Size(80, 20)
        Me.lblSites.Text = "Site:"
        Me.txtUrl.Location = New System.Drawing.Point(98, 93)
        Me.txtUrl.Size = New System.Drawing.Size(189, 20)
        Me.txtUrl.Name = "txtUrl"
        Me.btnAdd.Location = New System.Drawing.Point(293, 91)
        Me.btnAdd.Size = New System.Drawing.Size(75, 24)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Text = "Add"
        Me.lbException.Location = New System.Drawing.Point(98, 120)
        Me.lbException.Size = New System.Drawing.Size(189, 134)
        Me.lbException.Sorted = True
        Me.lbException.Name = "lbException"
        Me.btnRemoveException.Location = New System.Drawing.Point(293, 120)
        Me.btnRemoveException.Size = New System.Drawing.Size(75, 24)
        Me.btnRemoveException.Name = "btnRemoveException"
        Me.btnRemoveException.Text = "Remove"
        Me.btnSave.Location = New System.Drawing.Point(212, 266)
        Me.btnSave.Size = New System.Drawing.Size(75, 25)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Text = "Save"
        Me.btnCancel.Location = New System.Drawing.Point(293, 266)
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnSave
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(380, 303)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblName, Me.txtPolicyName, Me.rdoAllow, Me.rdoBlock, Me.lblSites, Me.txtUrl, Me.btnAdd, Me.lbException, Me.btnRemoveException, Me.btnSave, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUrlPlanDetailDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtPolicyName As System.Windows.Forms.TextBox
    Friend WithEvents rdoAllow As System.Windows.Forms.RadioButton
    Friend WithEvents rdoBlock As System.Windows.Forms.RadioButton
    Friend WithEvents lblSites As System.Windows.Forms.Label
    Friend WithEvents txtUrl As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents lbException As System.Windows.Forms.ListBox
    Friend WithEvents btnRemoveException As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
