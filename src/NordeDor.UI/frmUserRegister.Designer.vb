<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserRegister
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserRegister))
        Me.lblFName = New System.Windows.Forms.Label()
        Me.txtFName = New System.Windows.Forms.TextBox()
        Me.txtMInitial = New System.Windows.Forms.TextBox()
        Me.lblMInitial = New System.Windows.Forms.Label()
        Me.txtLName = New System.Windows.Forms.TextBox()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.txtEMail = New System.Windows.Forms.TextBox()
        Me.lblEMail = New System.Windows.Forms.Label()
        Me.btnSubmit = New System.Windows.Forms.Button()
        Me.lblRePass = New System.Windows.Forms.Label()
        Me.lblPass = New System.Windows.Forms.Label()
        Me.txtPassword2 = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblReqMid = New System.Windows.Forms.Label()
        Me.lblReqStudID = New System.Windows.Forms.Label()
        Me.lblReqEmail = New System.Windows.Forms.Label()
        Me.lblReqLast = New System.Windows.Forms.Label()
        Me.lblReqFname = New System.Windows.Forms.Label()
        Me.lblStudentID = New System.Windows.Forms.Label()
        Me.txtStudentID = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblReqRePass = New System.Windows.Forms.Label()
        Me.lblReqPass = New System.Windows.Forms.Label()
        Me.lblReqUserID = New System.Windows.Forms.Label()
        Me.lblUserID = New System.Windows.Forms.Label()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblGreeting = New System.Windows.Forms.Label()
        Me.lblRequiredMsg = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFName
        '
        resources.ApplyResources(Me.lblFName, "lblFName")
        Me.lblFName.Name = "lblFName"
        '
        'txtFName
        '
        resources.ApplyResources(Me.txtFName, "txtFName")
        Me.txtFName.Name = "txtFName"
        '
        'txtMInitial
        '
        resources.ApplyResources(Me.txtMInitial, "txtMInitial")
        Me.txtMInitial.Name = "txtMInitial"
        '
        'lblMInitial
        '
        resources.ApplyResources(Me.lblMInitial, "lblMInitial")
        Me.lblMInitial.Name = "lblMInitial"
        '
        'txtLName
        '
        resources.ApplyResources(Me.txtLName, "txtLName")
        Me.txtLName.Name = "txtLName"
        '
        'lblLastName
        '
        resources.ApplyResources(Me.lblLastName, "lblLastName")
        Me.lblLastName.Name = "lblLastName"
        '
        'txtEMail
        '
        resources.ApplyResources(Me.txtEMail, "txtEMail")
        Me.txtEMail.Name = "txtEMail"
        '
        'lblEMail
        '
        resources.ApplyResources(Me.lblEMail, "lblEMail")
        Me.lblEMail.Name = "lblEMail"
        '
        'btnSubmit
        '
        resources.ApplyResources(Me.btnSubmit, "btnSubmit")
        Me.btnSubmit.Name = "btnSubmit"
        '
        'lblRePass
        '
        resources.ApplyResources(Me.lblRePass, "lblRePass")
        Me.lblRePass.Name = "lblRePass"
        '
        'lblPass
        '
        resources.ApplyResources(Me.lblPass, "lblPass")
        Me.lblPass.Name = "lblPass"
        '
        'txtPassword2
        '
        resources.ApplyResources(Me.txtPassword2, "txtPassword2")
        Me.txtPassword2.Name = "txtPassword2"
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.lblReqMid)
        Me.Panel1.Controls.Add(Me.lblReqStudID)
        Me.Panel1.Controls.Add(Me.lblReqEmail)
        Me.Panel1.Controls.Add(Me.lblReqLast)
        Me.Panel1.Controls.Add(Me.lblReqFname)
        Me.Panel1.Controls.Add(Me.lblStudentID)
        Me.Panel1.Controls.Add(Me.txtStudentID)
        Me.Panel1.Controls.Add(Me.lblEMail)
        Me.Panel1.Controls.Add(Me.lblFName)
        Me.Panel1.Controls.Add(Me.lblMInitial)
        Me.Panel1.Controls.Add(Me.txtFName)
        Me.Panel1.Controls.Add(Me.txtLName)
        Me.Panel1.Controls.Add(Me.txtMInitial)
        Me.Panel1.Controls.Add(Me.lblLastName)
        Me.Panel1.Controls.Add(Me.txtEMail)
        Me.Panel1.Name = "Panel1"
        '
        'lblReqMid
        '
        resources.ApplyResources(Me.lblReqMid, "lblReqMid")
        Me.lblReqMid.Name = "lblReqMid"
        '
        'lblReqStudID
        '
        resources.ApplyResources(Me.lblReqStudID, "lblReqStudID")
        Me.lblReqStudID.Name = "lblReqStudID"
        '
        'lblReqEmail
        '
        resources.ApplyResources(Me.lblReqEmail, "lblReqEmail")
        Me.lblReqEmail.Name = "lblReqEmail"
        '
        'lblReqLast
        '
        resources.ApplyResources(Me.lblReqLast, "lblReqLast")
        Me.lblReqLast.Name = "lblReqLast"
        '
        'lblReqFname
        '
        resources.ApplyResources(Me.lblReqFname, "lblReqFname")
        Me.lblReqFname.Name = "lblReqFname"
        '
        'lblStudentID
        '
        resources.ApplyResources(Me.lblStudentID, "lblStudentID")
        Me.lblStudentID.Name = "lblStudentID"
        '
        'txtStudentID
        '
        resources.ApplyResources(Me.txtStudentID, "txtStudentID")
        Me.txtStudentID.Name = "txtStudentID"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.lblReqRePass)
        Me.GroupBox2.Controls.Add(Me.lblReqPass)
        Me.GroupBox2.Controls.Add(Me.lblReqUserID)
        Me.GroupBox2.Controls.Add(Me.lblUserID)
        Me.GroupBox2.Controls.Add(Me.txtUserID)
        Me.GroupBox2.Controls.Add(Me.txtPassword2)
        Me.GroupBox2.Controls.Add(Me.lblRePass)
        Me.GroupBox2.Controls.Add(Me.lblPass)
        Me.GroupBox2.Controls.Add(Me.txtPassword)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'lblReqRePass
        '
        resources.ApplyResources(Me.lblReqRePass, "lblReqRePass")
        Me.lblReqRePass.Name = "lblReqRePass"
        '
        'lblReqPass
        '
        resources.ApplyResources(Me.lblReqPass, "lblReqPass")
        Me.lblReqPass.Name = "lblReqPass"
        '
        'lblReqUserID
        '
        resources.ApplyResources(Me.lblReqUserID, "lblReqUserID")
        Me.lblReqUserID.Name = "lblReqUserID"
        '
        'lblUserID
        '
        resources.ApplyResources(Me.lblUserID, "lblUserID")
        Me.lblUserID.Name = "lblUserID"
        '
        'txtUserID
        '
        resources.ApplyResources(Me.txtUserID, "txtUserID")
        Me.txtUserID.Name = "txtUserID"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'lblGreeting
        '
        resources.ApplyResources(Me.lblGreeting, "lblGreeting")
        Me.lblGreeting.Name = "lblGreeting"
        '
        'lblRequiredMsg
        '
        resources.ApplyResources(Me.lblRequiredMsg, "lblRequiredMsg")
        Me.lblRequiredMsg.Name = "lblRequiredMsg"
        '
        'frmUserRegister
        '
        Me.AcceptButton = Me.btnSubmit
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.lblRequiredMsg)
        Me.Controls.Add(Me.lblGreeting)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSubmit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUserRegister"
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents txtFName As System.Windows.Forms.TextBox
    Friend WithEvents txtMInitial As System.Windows.Forms.TextBox
    Friend WithEvents txtLName As System.Windows.Forms.TextBox
    Friend WithEvents txtEMail As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtPassword2 As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtStudentID As System.Windows.Forms.TextBox
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents lblFName As System.Windows.Forms.Label
    Friend WithEvents lblMInitial As System.Windows.Forms.Label
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents lblEMail As System.Windows.Forms.Label
    Friend WithEvents lblRePass As System.Windows.Forms.Label
    Friend WithEvents lblPass As System.Windows.Forms.Label
    Friend WithEvents lblReqStudID As System.Windows.Forms.Label
    Friend WithEvents lblReqEmail As System.Windows.Forms.Label
    Friend WithEvents lblReqLast As System.Windows.Forms.Label
    Friend WithEvents lblReqFname As System.Windows.Forms.Label
    Friend WithEvents lblStudentID As System.Windows.Forms.Label
    Friend WithEvents lblReqRePass As System.Windows.Forms.Label
    Friend WithEvents lblReqPass As System.Windows.Forms.Label
    Friend WithEvents lblReqUserID As System.Windows.Forms.Label
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents lblGreeting As System.Windows.Forms.Label
    Friend WithEvents lblRequiredMsg As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblReqMid As System.Windows.Forms.Label
End Class
