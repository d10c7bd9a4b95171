<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddClass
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
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblStart = New System.Windows.Forms.Label()
        Me.dtpStart = New System.Windows.Forms.DateTimePicker()
        Me.lblEnd = New System.Windows.Forms.Label()
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lblName.Location = New System.Drawing.Point(12, 15)
        Me.lblName.Size = New System.Drawing.Size(90, 20)
        Me.lblName.Text = "Name:"
        Me.txtName.Location = New System.Drawing.Point(108, 12)
        Me.txtName.MaxLength = 150
        Me.txtName.Size = New System.Drawing.Size(250, 20)
        Me.txtName.Name = "txtName"
        Me.lblDescription.Location = New System.Drawing.Point(12, 41)
        Me.lblDescription.Size = New System.Drawing.Size(90, 20)
        Me.lblDescription.Text = "Description:"
        Me.txtDescription.Location = New System.Drawing.Point(108, 38)
        Me.txtDescription.Size = New System.Drawing.Size(250, 20)
        Me.txtDescription.Name = "txtDescription"
        Me.lblStart.Location = New System.Drawing.Point(12, 67)
        Me.lblStart.Size = New System.Drawing.Size(90, 20)
        Me.lblStart.Text = "Start date:"
        Me.dtpStart.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpStart.Location = New System.Drawing.Point(108, 64)
        Me.dtpStart.Size = New System.Drawing.Size(120, 20)
        Me.dtpStart.Name = "dtpStart"
        Me.lblEnd.Location = New System.Drawing.Point(12, 93)
        Me.lblEnd.Size = New System.Drawing.Size(90, 20)
        Me.lblEnd.Text = "End date:"
        Me.dtpEnd.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpEnd.Location = New System.Drawing.Point(108, 90)
        Me.dtpEnd.Size = New System.Drawing.Size(120, 20)
        Me.dtpEnd.Name = "dtpEnd"
        Me.btnOK.Location = New System.Drawing.Point(202, 124)
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(283, 124)
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(370, 161)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblName, Me.txtName, Me.lblDescription, Me.txtDescription, Me.lblStart, Me.dtpStart, Me.lblEnd, Me.dtpEnd, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddClass"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblEnd As System.Windows.Forms.Label
    Friend WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
