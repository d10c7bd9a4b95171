Partial Class frmAdvPowerPoint
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbVertJustify As System.Windows.Forms.ComboBox
    Friend WithEvents cbHorizJustify As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cbFitToPage As System.Windows.Forms.CheckBox
    Friend WithEvents cbAspect As System.Windows.Forms.CheckBox
    Friend WithEvents txtYScale As System.Windows.Forms.TextBox
    Friend WithEvents txtXScale As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents pnlStatus As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatusMsg As System.Windows.Forms.Label
    Friend WithEvents grpQuality As System.Windows.Forms.GroupBox
    Friend WithEvents radJPG As System.Windows.Forms.RadioButton
    Friend WithEvents radPNG As System.Windows.Forms.RadioButton
    Friend WithEvents RadAdv As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents pnlImage As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvPowerPoint))
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbVertJustify = New System.Windows.Forms.ComboBox
        Me.cbHorizJustify = New System.Windows.Forms.ComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.cbFitToPage = New System.Windows.Forms.CheckBox
        Me.cbAspect = New System.Windows.Forms.CheckBox
        Me.txtYScale = New System.Windows.Forms.TextBox
        Me.txtXScale = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlSettings = New System.Windows.Forms.Panel
        Me.pnlImage = New System.Windows.Forms.Panel
        Me.grpQuality = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.RadAdv = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.radPNG = New System.Windows.Forms.RadioButton
        Me.radJPG = New System.Windows.Forms.RadioButton
        Me.pnlStatus = New System.Windows.Forms.Panel
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lblStatusMsg = New System.Windows.Forms.Label
        Me.pnlSettings.SuspendLayout()
        Me.pnlImage.SuspendLayout()
        Me.grpQuality.SuspendLayout()
        Me.pnlStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'cbVertJustify
        '
        resources.ApplyResources(Me.cbVertJustify, "cbVertJustify")
        Me.cbVertJustify.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVertJustify.Items.AddRange(New Object() {resources.GetString("cbVertJustify.Items"), resources.GetString("cbVertJustify.Items1"), resources.GetString("cbVertJustify.Items2")})
        Me.cbVertJustify.Name = "cbVertJustify"
        '
        'cbHorizJustify
        '
        resources.ApplyResources(Me.cbHorizJustify, "cbHorizJustify")
        Me.cbHorizJustify.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHorizJustify.Items.AddRange(New Object() {resources.GetString("cbHorizJustify.Items"), resources.GetString("cbHorizJustify.Items1"), resources.GetString("cbHorizJustify.Items2")})
        Me.cbHorizJustify.Name = "cbHorizJustify"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'cbFitToPage
        '
        resources.ApplyResources(Me.cbFitToPage, "cbFitToPage")
        Me.cbFitToPage.Checked = True
        Me.cbFitToPage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbFitToPage.Name = "cbFitToPage"
        '
        'cbAspect
        '
        resources.ApplyResources(Me.cbAspect, "cbAspect")
        Me.cbAspect.Checked = True
        Me.cbAspect.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbAspect.Name = "cbAspect"
        '
        'txtYScale
        '
        resources.ApplyResources(Me.txtYScale, "txtYScale")
        Me.txtYScale.Name = "txtYScale"
        '
        'txtXScale
        '
        resources.ApplyResources(Me.txtXScale, "txtXScale")
        Me.txtXScale.Name = "txtXScale"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'pnlSettings
        '
        resources.ApplyResources(Me.pnlSettings, "pnlSettings")
        Me.pnlSettings.Controls.Add(Me.pnlImage)
        Me.pnlSettings.Controls.Add(Me.grpQuality)
        Me.pnlSettings.Name = "pnlSettings"
        '
        'pnlImage
        '
        resources.ApplyResources(Me.pnlImage, "pnlImage")
        Me.pnlImage.Controls.Add(Me.Label3)
        Me.pnlImage.Controls.Add(Me.txtXScale)
        Me.pnlImage.Controls.Add(Me.cbVertJustify)
        Me.pnlImage.Controls.Add(Me.cbFitToPage)
        Me.pnlImage.Controls.Add(Me.cbHorizJustify)
        Me.pnlImage.Controls.Add(Me.cbAspect)
        Me.pnlImage.Controls.Add(Me.txtYScale)
        Me.pnlImage.Controls.Add(Me.Label1)
        Me.pnlImage.Controls.Add(Me.Label4)
        Me.pnlImage.Controls.Add(Me.Label2)
        Me.pnlImage.Name = "pnlImage"
        '
        'grpQuality
        '
        resources.ApplyResources(Me.grpQuality, "grpQuality")
        Me.grpQuality.Controls.Add(Me.Label8)
        Me.grpQuality.Controls.Add(Me.Label7)
        Me.grpQuality.Controls.Add(Me.Label6)
        Me.grpQuality.Controls.Add(Me.RadAdv)
        Me.grpQuality.Controls.Add(Me.Label5)
        Me.grpQuality.Controls.Add(Me.radPNG)
        Me.grpQuality.Controls.Add(Me.radJPG)
        Me.grpQuality.Name = "grpQuality"
        Me.grpQuality.TabStop = False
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
        'RadAdv
        '
        resources.ApplyResources(Me.RadAdv, "RadAdv")
        Me.RadAdv.Checked = True
        Me.RadAdv.Name = "RadAdv"
        Me.RadAdv.TabStop = True
        Me.RadAdv.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'radPNG
        '
        resources.ApplyResources(Me.radPNG, "radPNG")
        Me.radPNG.Name = "radPNG"
        '
        'radJPG
        '
        resources.ApplyResources(Me.radJPG, "radJPG")
        Me.radJPG.Name = "radJPG"
        '
        'pnlStatus
        '
        resources.ApplyResources(Me.pnlStatus, "pnlStatus")
        Me.pnlStatus.Controls.Add(Me.ProgressBar1)
        Me.pnlStatus.Controls.Add(Me.lblStatusMsg)
        Me.pnlStatus.Name = "pnlStatus"
        '
        'ProgressBar1
        '
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.Name = "ProgressBar1"
        '
        'lblStatusMsg
        '
        resources.ApplyResources(Me.lblStatusMsg, "lblStatusMsg")
        Me.lblStatusMsg.Name = "lblStatusMsg"
        '
        'frmAdvPowerPoint
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlStatus)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pnlSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmAdvPowerPoint"
        Me.ShowInTaskbar = False
        Me.pnlSettings.ResumeLayout(False)
        Me.pnlImage.ResumeLayout(False)
        Me.pnlImage.PerformLayout()
        Me.grpQuality.ResumeLayout(False)
        Me.pnlStatus.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
