<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVisionMonitorStart2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVisionMonitorStart2))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtPrepared = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.grpClass = New System.Windows.Forms.GroupBox()
        Me.cboClasses = New System.Windows.Forms.ComboBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.grpModConfig = New System.Windows.Forms.GroupBox()
        Me.cbQuietExit = New System.Windows.Forms.CheckBox()
        Me.cbTerminateOnSessEnd = New System.Windows.Forms.CheckBox()
        Me.nudBoardO = New System.Windows.Forms.NumericUpDown()
        Me.lblIndex = New System.Windows.Forms.Label()
        Me.nudSyncOff = New System.Windows.Forms.NumericUpDown()
        Me.lblOffset = New System.Windows.Forms.Label()
        Me.rbCustom = New System.Windows.Forms.RadioButton()
        Me.rbWalkAbout = New System.Windows.Forms.RadioButton()
        Me.rbPrimary = New System.Windows.Forms.RadioButton()
        Me.ttPreparedNB = New System.Windows.Forms.ToolTip(Me.components)
        Me.groupMonitor = New System.Windows.Forms.GroupBox()
        Me.cbShowWorkstationName = New System.Windows.Forms.CheckBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.cboLab = New System.Windows.Forms.ComboBox()
        Me.cbMonitorUserWks = New System.Windows.Forms.CheckBox()
        Me.gbSaveName = New System.Windows.Forms.GroupBox()
        Me.txtSaveName = New System.Windows.Forms.TextBox()
        Me.btnAudioCapture = New System.Windows.Forms.Button()
        Me.gbAudio = New System.Windows.Forms.GroupBox()
        Me.lblDevice = New System.Windows.Forms.Label()
        Me.lblAudioCapture = New DevComponents.DotNetBar.LabelX()
        Me.lblUseMedia = New DevComponents.DotNetBar.LabelX()
        Me.cbUseMedia = New System.Windows.Forms.CheckBox()
        Me.cbAudioCapture = New System.Windows.Forms.CheckBox()
        Me.cbAdvanced = New System.Windows.Forms.CheckBox()
        Me.cbMonitor = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout
        Me.grpClass.SuspendLayout
        Me.grpModConfig.SuspendLayout
        CType(Me.nudBoardO,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.nudSyncOff,System.ComponentModel.ISupportInitialize).BeginInit
        Me.groupMonitor.SuspendLayout
        Me.gbSaveName.SuspendLayout
        Me.gbAudio.SuspendLayout
        Me.SuspendLayout
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtPrepared)
        Me.GroupBox1.Controls.Add(Me.btnBrowse)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = false
        '
        'txtPrepared
        '
        resources.ApplyResources(Me.txtPrepared, "txtPrepared")
        Me.txtPrepared.BackColor = System.Drawing.Color.White
        Me.txtPrepared.Name = "txtPrepared"
        Me.txtPrepared.ReadOnly = true
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.Name = "btnBrowse"
        '
        'grpClass
        '
        Me.grpClass.Controls.Add(Me.cboClasses)
        Me.grpClass.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpClass, "grpClass")
        Me.grpClass.Name = "grpClass"
        Me.grpClass.TabStop = false
        '
        'cboClasses
        '
        resources.ApplyResources(Me.cboClasses, "cboClasses")
        Me.cboClasses.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClasses.Name = "cboClasses"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        '
        'grpModConfig
        '
        Me.grpModConfig.Controls.Add(Me.cbQuietExit)
        Me.grpModConfig.Controls.Add(Me.cbTerminateOnSessEnd)
        Me.grpModConfig.Controls.Add(Me.nudBoardO)
        Me.grpModConfig.Controls.Add(Me.lblIndex)
        Me.grpModConfig.Controls.Add(Me.nudSyncOff)
        Me.grpModConfig.Controls.Add(Me.lblOffset)
        Me.grpModConfig.Controls.Add(Me.rbCustom)
        Me.grpModConfig.Controls.Add(Me.rbWalkAbout)
        Me.grpModConfig.Controls.Add(Me.rbPrimary)
        Me.grpModConfig.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpModConfig, "grpModConfig")
        Me.grpModConfig.Name = "grpModConfig"
        Me.grpModConfig.TabStop = false
        '
        'cbQuietExit
        '
        resources.ApplyResources(Me.cbQuietExit, "cbQuietExit")
        Me.cbQuietExit.Name = "cbQuietExit"
        '
        'cbTerminateOnSessEnd
        '
        resources.ApplyResources(Me.cbTerminateOnSessEnd, "cbTerminateOnSessEnd")
        Me.cbTerminateOnSessEnd.Name = "cbTerminateOnSessEnd"
        '
        'nudBoardO
        '
        resources.ApplyResources(Me.nudBoardO, "nudBoardO")
        Me.nudBoardO.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudBoardO.Name = "nudBoardO"
        Me.nudBoardO.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblIndex
        '
        resources.ApplyResources(Me.lblIndex, "lblIndex")
        Me.lblIndex.Name = "lblIndex"
        '
        'nudSyncOff
        '
        resources.ApplyResources(Me.nudSyncOff, "nudSyncOff")
        Me.nudSyncOff.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudSyncOff.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.nudSyncOff.Name = "nudSyncOff"
        '
        'lblOffset
        '
        resources.ApplyResources(Me.lblOffset, "lblOffset")
        Me.lblOffset.Name = "lblOffset"
        '
        'rbCustom
        '
        resources.ApplyResources(Me.rbCustom, "rbCustom")
        Me.rbCustom.Name = "rbCustom"
        '
        'rbWalkAbout
        '
        resources.ApplyResources(Me.rbWalkAbout, "rbWalkAbout")
        Me.rbWalkAbout.Name = "rbWalkAbout"
        '
        'rbPrimary
        '
        Me.rbPrimary.Checked = true
        resources.ApplyResources(Me.rbPrimary, "rbPrimary")
        Me.rbPrimary.Name = "rbPrimary"
        Me.rbPrimary.TabStop = true
        '
        'groupMonitor
        '
        Me.groupMonitor.Controls.Add(Me.cbShowWorkstationName)
        Me.groupMonitor.Controls.Add(Me.label1)
        Me.groupMonitor.Controls.Add(Me.cboLab)
        Me.groupMonitor.Controls.Add(Me.cbMonitorUserWks)
        Me.groupMonitor.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.groupMonitor, "groupMonitor")
        Me.groupMonitor.Name = "groupMonitor"
        Me.groupMonitor.TabStop = false
        '
        'cbShowWorkstationName
        '
        resources.ApplyResources(Me.cbShowWorkstationName, "cbShowWorkstationName")
        Me.cbShowWorkstationName.Name = "cbShowWorkstationName"
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'cboLab
        '
        Me.cboLab.AllowDrop = true
        resources.ApplyResources(Me.cboLab, "cboLab")
        Me.cboLab.DisplayMember = "Display"
        Me.cboLab.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLab.Name = "cboLab"
        Me.cboLab.ValueMember = "_Value"
        '
        'cbMonitorUserWks
        '
        resources.ApplyResources(Me.cbMonitorUserWks, "cbMonitorUserWks")
        Me.cbMonitorUserWks.Name = "cbMonitorUserWks"
        '
        'gbSaveName
        '
        Me.gbSaveName.Controls.Add(Me.txtSaveName)
        resources.ApplyResources(Me.gbSaveName, "gbSaveName")
        Me.gbSaveName.Name = "gbSaveName"
        Me.gbSaveName.TabStop = false
        '
        'txtSaveName
        '
        resources.ApplyResources(Me.txtSaveName, "txtSaveName")
        Me.txtSaveName.Name = "txtSaveName"
        '
        'btnAudioCapture
        '
        resources.ApplyResources(Me.btnAudioCapture, "btnAudioCapture")
        Me.btnAudioCapture.Name = "btnAudioCapture"
        Me.btnAudioCapture.UseVisualStyleBackColor = true
        '
        'gbAudio
        '
        Me.gbAudio.Controls.Add(Me.lblDevice)
        Me.gbAudio.Controls.Add(Me.lblAudioCapture)
        Me.gbAudio.Controls.Add(Me.lblUseMedia)
        Me.gbAudio.Controls.Add(Me.btnAudioCapture)
        Me.gbAudio.Controls.Add(Me.cbUseMedia)
        Me.gbAudio.Controls.Add(Me.cbAudioCapture)
        resources.ApplyResources(Me.gbAudio, "gbAudio")
        Me.gbAudio.Name = "gbAudio"
        Me.gbAudio.TabStop = false
        '
        'lblDevice
        '
        resources.ApplyResources(Me.lblDevice, "lblDevice")
        Me.lblDevice.Name = "lblDevice"
        '
        'lblAudioCapture
        '
        resources.ApplyResources(Me.lblAudioCapture, "lblAudioCapture")
        '
        '
        '
        Me.lblAudioCapture.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblAudioCapture.ForeColor = System.Drawing.Color.Black
        Me.lblAudioCapture.Name = "lblAudioCapture"
        Me.lblAudioCapture.WordWrap = true
        '
        'lblUseMedia
        '
        resources.ApplyResources(Me.lblUseMedia, "lblUseMedia")
        '
        '
        '
        Me.lblUseMedia.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblUseMedia.ForeColor = System.Drawing.Color.Black
        Me.lblUseMedia.Name = "lblUseMedia"
        Me.lblUseMedia.WordWrap = true
        '
        'cbUseMedia
        '
        resources.ApplyResources(Me.cbUseMedia, "cbUseMedia")
        Me.cbUseMedia.Name = "cbUseMedia"
        '
        'cbAudioCapture
        '
        resources.ApplyResources(Me.cbAudioCapture, "cbAudioCapture")
        Me.cbAudioCapture.Name = "cbAudioCapture"
        '
        'cbAdvanced
        '
        resources.ApplyResources(Me.cbAdvanced, "cbAdvanced")
        Me.cbAdvanced.Name = "cbAdvanced"
        '
        'cbMonitor
        '
        resources.ApplyResources(Me.cbMonitor, "cbMonitor")
        Me.cbMonitor.Name = "cbMonitor"
        '
        'frmVisionMonitorStart2
        '
        Me.AcceptButton = Me.btnOk
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.gbAudio)
        Me.Controls.Add(Me.gbSaveName)
        Me.Controls.Add(Me.cbAdvanced)
        Me.Controls.Add(Me.cbMonitor)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grpClass)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.groupMonitor)
        Me.Controls.Add(Me.grpModConfig)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5!, 13!)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frmVisionMonitorStart2"
        Me.ShowInTaskbar = false
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.grpClass.ResumeLayout(false)
        Me.grpModConfig.ResumeLayout(false)
        CType(Me.nudBoardO,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.nudSyncOff,System.ComponentModel.ISupportInitialize).EndInit
        Me.groupMonitor.ResumeLayout(false)
        Me.gbSaveName.ResumeLayout(false)
        Me.gbSaveName.PerformLayout
        Me.gbAudio.ResumeLayout(false)
        Me.gbAudio.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPrepared As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents grpClass As System.Windows.Forms.GroupBox
    Friend WithEvents cboClasses As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents grpModConfig As System.Windows.Forms.GroupBox
    Friend WithEvents rbPrimary As System.Windows.Forms.RadioButton
    Friend WithEvents rbWalkAbout As System.Windows.Forms.RadioButton
    Friend WithEvents rbCustom As System.Windows.Forms.RadioButton
    Friend WithEvents nudSyncOff As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblOffset As System.Windows.Forms.Label
    Friend WithEvents nudBoardO As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblIndex As System.Windows.Forms.Label
    Friend WithEvents cbTerminateOnSessEnd As System.Windows.Forms.CheckBox
    Friend WithEvents cbQuietExit As System.Windows.Forms.CheckBox
    Friend WithEvents ttPreparedNB As System.Windows.Forms.ToolTip
    Friend WithEvents cbAdvanced As System.Windows.Forms.CheckBox
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents cboLab As System.Windows.Forms.ComboBox
    Friend WithEvents cbMonitorUserWks As System.Windows.Forms.CheckBox
    Friend WithEvents cbMonitor As System.Windows.Forms.CheckBox
    Friend WithEvents groupMonitor As System.Windows.Forms.GroupBox
    Friend WithEvents gbSaveName As System.Windows.Forms.GroupBox
    Friend WithEvents txtSaveName As System.Windows.Forms.TextBox
    Friend WithEvents cbAudioCapture As System.Windows.Forms.CheckBox
    Friend WithEvents btnAudioCapture As System.Windows.Forms.Button
    Friend WithEvents gbAudio As System.Windows.Forms.GroupBox
    Friend WithEvents lblUseMedia As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblAudioCapture As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblDevice As System.Windows.Forms.Label
    Friend WithEvents cbShowWorkstationName As System.Windows.Forms.CheckBox
    Friend WithEvents cbUseMedia As System.Windows.Forms.CheckBox
End Class
