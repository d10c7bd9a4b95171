<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendDiagnosticInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendDiagnosticInfo))
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtInstitution = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtEmail = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtUsername = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtName = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtNotes = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LogSenderControl = New NordeDor.UI.LogSender()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dtpStartDate
        '
        resources.ApplyResources(Me.dtpStartDate, "dtpStartDate")
        Me.dtpStartDate.Name = "dtpStartDate"
        '
        'dtpEndDate
        '
        resources.ApplyResources(Me.dtpEndDate, "dtpEndDate")
        Me.dtpEndDate.Name = "dtpEndDate"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'btnSend
        '
        resources.ApplyResources(Me.btnSend, "btnSend")
        Me.btnSend.Name = "btnSend"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.txtInstitution)
        Me.GroupBox1.Controls.Add(Me.txtEmail)
        Me.GroupBox1.Controls.Add(Me.txtUsername)
        Me.GroupBox1.Controls.Add(Me.txtName)
        Me.GroupBox1.Controls.Add(Me.txtNotes)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'txtInstitution
        '
        resources.ApplyResources(Me.txtInstitution, "txtInstitution")
        '
        '
        '
        Me.txtInstitution.Border.Class = "TextBoxBorder"
        Me.txtInstitution.ButtonCustom.DisplayPosition = CType(resources.GetObject("txtInstitution.ButtonCustom.DisplayPosition"), Integer)
        Me.txtInstitution.ButtonCustom.Image = CType(resources.GetObject("txtInstitution.ButtonCustom.Image"), System.Drawing.Image)
        Me.txtInstitution.ButtonCustom.Text = resources.GetString("txtInstitution.ButtonCustom.Text")
        Me.txtInstitution.ButtonCustom2.DisplayPosition = CType(resources.GetObject("txtInstitution.ButtonCustom2.DisplayPosition"), Integer)
        Me.txtInstitution.ButtonCustom2.Image = CType(resources.GetObject("txtInstitution.ButtonCustom2.Image"), System.Drawing.Image)
        Me.txtInstitution.ButtonCustom2.Text = resources.GetString("txtInstitution.ButtonCustom2.Text")
        Me.txtInstitution.Name = "txtInstitution"
        '
        'txtEmail
        '
        resources.ApplyResources(Me.txtEmail, "txtEmail")
        '
        '
        '
        Me.txtEmail.Border.Class = "TextBoxBorder"
        Me.txtEmail.ButtonCustom.DisplayPosition = CType(resources.GetObject("txtEmail.ButtonCustom.DisplayPosition"), Integer)
        Me.txtEmail.ButtonCustom.Image = CType(resources.GetObject("txtEmail.ButtonCustom.Image"), System.Drawing.Image)
        Me.txtEmail.ButtonCustom.Text = resources.GetString("txtEmail.ButtonCustom.Text")
        Me.txtEmail.ButtonCustom2.DisplayPosition = CType(resources.GetObject("txtEmail.ButtonCustom2.DisplayPosition"), Integer)
        Me.txtEmail.ButtonCustom2.Image = CType(resources.GetObject("txtEmail.ButtonCustom2.Image"), System.Drawing.Image)
        Me.txtEmail.ButtonCustom2.Text = resources.GetString("txtEmail.ButtonCustom2.Text")
        Me.txtEmail.Name = "txtEmail"
        '
        'txtUsername
        '
        resources.ApplyResources(Me.txtUsername, "txtUsername")
        '
        '
        '
        Me.txtUsername.Border.Class = "TextBoxBorder"
        Me.txtUsername.ButtonCustom.DisplayPosition = CType(resources.GetObject("txtUsername.ButtonCustom.DisplayPosition"), Integer)
        Me.txtUsername.ButtonCustom.Image = CType(resources.GetObject("txtUsername.ButtonCustom.Image"), System.Drawing.Image)
        Me.txtUsername.ButtonCustom.Text = resources.GetString("txtUsername.ButtonCustom.Text")
        Me.txtUsername.ButtonCustom2.DisplayPosition = CType(resources.GetObject("txtUsername.ButtonCustom2.DisplayPosition"), Integer)
        Me.txtUsername.ButtonCustom2.Image = CType(resources.GetObject("txtUsername.ButtonCustom2.Image"), System.Drawing.Image)
        Me.txtUsername.ButtonCustom2.Text = resources.GetString("txtUsername.ButtonCustom2.Text")
        Me.txtUsername.Name = "txtUsername"
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        '
        '
        '
        Me.txtName.Border.Class = "TextBoxBorder"
        Me.txtName.ButtonCustom.DisplayPosition = CType(resources.GetObject("txtName.ButtonCustom.DisplayPosition"), Integer)
        Me.txtName.ButtonCustom.Image = CType(resources.GetObject("txtName.ButtonCustom.Image"), System.Drawing.Image)
        Me.txtName.ButtonCustom.Text = resources.GetString("txtName.ButtonCustom.Text")
        Me.txtName.ButtonCustom2.DisplayPosition = CType(resources.GetObject("txtName.ButtonCustom2.DisplayPosition"), Integer)
        Me.txtName.ButtonCustom2.Image = CType(resources.GetObject("txtName.ButtonCustom2.Image"), System.Drawing.Image)
        Me.txtName.ButtonCustom2.Text = resources.GetString("txtName.ButtonCustom2.Text")
        Me.txtName.Name = "txtName"
        '
        'txtNotes
        '
        resources.ApplyResources(Me.txtNotes, "txtNotes")
        '
        '
        '
        Me.txtNotes.Border.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.txtNotes.Border.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtNotes.Border.BorderColor2 = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtNotes.Border.BorderColorLight = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtNotes.Border.BorderColorLight2 = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtNotes.Border.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.txtNotes.Border.BorderLeftWidth = 1
        Me.txtNotes.Border.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.txtNotes.Border.BorderRightWidth = 1
        Me.txtNotes.Border.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.txtNotes.Border.BorderTopWidth = 1
        Me.txtNotes.Border.Class = "TextBoxBorder"
        Me.txtNotes.ButtonCustom.DisplayPosition = CType(resources.GetObject("txtNotes.ButtonCustom.DisplayPosition"), Integer)
        Me.txtNotes.ButtonCustom.Image = CType(resources.GetObject("txtNotes.ButtonCustom.Image"), System.Drawing.Image)
        Me.txtNotes.ButtonCustom.Text = resources.GetString("txtNotes.ButtonCustom.Text")
        Me.txtNotes.ButtonCustom2.DisplayPosition = CType(resources.GetObject("txtNotes.ButtonCustom2.DisplayPosition"), Integer)
        Me.txtNotes.ButtonCustom2.Image = CType(resources.GetObject("txtNotes.ButtonCustom2.Image"), System.Drawing.Image)
        Me.txtNotes.ButtonCustom2.Text = resources.GetString("txtNotes.ButtonCustom2.Text")
        Me.txtNotes.Name = "txtNotes"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'LogSenderControl
        '
        resources.ApplyResources(Me.LogSenderControl, "LogSenderControl")
        Me.LogSenderControl.Name = "LogSenderControl"
        '
        'frmSendDiagnosticInfo
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LogSenderControl)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpEndDate)
        Me.Controls.Add(Me.dtpStartDate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSendDiagnosticInfo"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtNotes As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtEmail As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtUsername As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtName As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtInstitution As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LogSenderControl As NordeDor.UI.LogSender
End Class
