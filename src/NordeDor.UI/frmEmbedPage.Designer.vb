<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmbedPage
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
        Me.lblURL = New System.Windows.Forms.Label()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.lblEmbed = New System.Windows.Forms.Label()
        Me.txtEmbed = New System.Windows.Forms.TextBox()
        Me.lblPosition = New System.Windows.Forms.Label()
        Me.cboPosition = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lblURL.Location = New System.Drawing.Point(12, 15)
        Me.lblURL.Size = New System.Drawing.Size(90, 20)
        Me.lblURL.Text = "Address:"
        Me.txtURL.Location = New System.Drawing.Point(108, 12)
        Me.txtURL.Size = New System.Drawing.Size(219, 20)
        Me.txtURL.Name = "txtURL"
        Me.btnBrowse.Location = New System.Drawing.Point(333, 10)
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Text = "Browse..."
        Me.lblEmbed.Location = New System.Drawing.Point(12, 41)
        Me.lblEmbed.Size = New System.Drawing.Size(90, 20)
        Me.lblEmbed.Text = "Embed code:"
        Me.txtEmbed.Location = New System.Drawing.Point(108, 38)
        Me.txtEmbed.Multiline = True
        Me.txtEmbed.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtEmbed.Size = New System.Drawing.Size(300, 80)
        Me.txtEmbed.Name = "txtEmbed"
        Me.lblPosition.Location = New System.Drawing.Point(12, 129)
        Me.lblPosition.Size = New System.Drawing.Size(90, 20)
        Me.lblPosition.Text = "Position:"
        Me.cboPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPosition.Location = New System.Drawing.Point(108, 126)
        Me.cboPosition.Size = New System.Drawing.Size(150, 21)
        Me.cboPosition.Name = "cboPosition"
        Me.btnOK.Location = New System.Drawing.Point(252, 160)
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(333, 160)
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(420, 197)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblURL, Me.txtURL, Me.btnBrowse, Me.lblEmbed, Me.txtEmbed, Me.lblPosition, Me.cboPosition, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEmbedPage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Embed web page"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblURL As System.Windows.Forms.Label
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lblEmbed As System.Windows.Forms.Label
    Friend WithEvents txtEmbed As System.Windows.Forms.TextBox
    Friend WithEvents lblPosition As System.Windows.Forms.Label
    Friend WithEvents cboPosition As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
