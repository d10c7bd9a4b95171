<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSessionAdvanced2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSessionAdvanced2))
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
        Me.GroupBox1.SuspendLayout()
        Me.grpClass.SuspendLayout()
        Me.grpModConfig.SuspendLayout()
        CType(Me.nudBoardO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSyncOff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbSaveName.SuspendLayout()
        Me.gbAudio.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.txtPrepared)
        Me.GroupBox1.Controls.Add(Me.btnBrowse)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        Me.ttPreparedNB.SetToolTip(Me.GroupBox1, resources.GetString("GroupBox1.ToolTip"))
        '
        'txtPrepared
        '
        resources.ApplyResources(Me.txtPrepared, "txtPrepared")
        Me.txtPrepared.BackColor = System.Drawing.Color.White
        Me.txtPrepared.Name = "txtPrepared"
        Me.txtPrepared.ReadOnly = True
        Me.ttPreparedNB.SetToolTip(Me.txtPrepared, resources.GetString("txtPrepared.ToolTip"))
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.Name = "btnBrowse"
        Me.ttPreparedNB.SetToolTip(Me.btnBrowse, resources.GetString("btnBrowse.ToolTip"))
        '
        'grpClass
        '
        resources.ApplyResources(Me.grpClass, "grpClass")
        Me.grpClass.Controls.Add(Me.cboClasses)
        Me.grpClass.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpClass.Name = "grpClass"
        Me.grpClass.TabStop = False
        Me.ttPreparedNB.SetToolTip(Me.grpClass, resources.GetString("grpClass.ToolTip"))
        '
        'cboClasses
        '
        resources.ApplyResources(Me.cboClasses, "cboClasses")
        Me.cboClasses.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClasses.Name = "cboClasses"
        Me.ttPreparedNB.SetToolTip(Me.cboClasses, resources.GetString("cboClasses.ToolTip"))
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.ttPreparedNB.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        Me.ttPreparedNB.SetToolTip(Me.btnOk, resources.GetString("btnOk.ToolTip"))
        '
        'grpModConfig
        '
        resources.ApplyResources(Me.grpModConfig, "grpModConfig")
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
        Me.grpModConfig.Name = "grpModConfig"
        Me.grpModConfig.TabStop = False
        Me.ttPreparedNB.SetToolTip(Me.grpModConfig, resources.GetString("grpModConfig.ToolTip"))
        '
        'cbQuietExit
        '
        resources.ApplyResources(Me.cbQuietExit, "cbQuietExit")
        Me.cbQuietExit.Name = "cbQuietExit"
        Me.ttPreparedNB.SetToolTip(Me.cbQuietExit, resources.GetString("cbQuietExit.ToolTip"))
        '
        'cbTerminateOnSessEnd
        '
        resources.ApplyResources(Me.cbTerminateOnSessEnd, "cbTerminateOnSessEnd")
        Me.cbTerminateOnSessEnd.Name = "cbTerminateOnSessEnd"
        Me.ttPreparedNB.SetToolTip(Me.cbTerminateOnSessEnd, resources.GetString("cbTerminateOnSessEnd.ToolTip"))
        '
        'nudBoardO
        '
        resources.ApplyResources(Me.nudBoardO, "nudBoardO")
        Me.nudBoardO.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudBoardO.Name = "nudBoardO"
        Me.ttPreparedNB.SetToolTip(Me.nudBoardO, resources.GetString("nudBoardO.ToolTip"))
        Me.nudBoardO.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblIndex
        '
        resources.ApplyResources(Me.lblIndex, "lblIndex")
        Me.lblIndex.Name = "lblIndex"
        Me.ttPreparedNB.SetToolTip(Me.lblIndex, resources.GetString("lblIndex.ToolTip"))
        '
        'nudSyncOff
        '
        resources.ApplyResources(Me.nudSyncOff, "nudSyncOff")
        Me.nudSyncOff.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudSyncOff.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.nudSyncOff.Name = "nudSyncOff"
        Me.ttPreparedNB.SetToolTip(Me.nudSyncOff, resources.GetString("nudSyncOff.ToolTip"))
        '
        'lblOffset
        '
        resources.ApplyResources(Me.lblOffset, "lblOffset")
        Me.lblOffset.Name = "lblOffset"
        Me.ttPreparedNB.SetToolTip(Me.lblOffset, resources.GetString("lblOffset.ToolTip"))
        '
        'rbCustom
        '
        resources.ApplyResources(Me.rbCustom, "rbCustom")
        Me.rbCustom.Name = "rbCustom"
        Me.ttPreparedNB.SetToolTip(Me.rbCustom, resources.GetString("rbCustom.ToolTip"))
        '
        'rbWalkAbout
        '
        resources.ApplyResources(Me.rbWalkAbout, "rbWalkAbout")
        Me.rbWalkAbout.Name = "rbWalkAbout"
        Me.ttPreparedNB.SetToolTip(Me.rbWalkAbout, resources.GetString("rbWalkAbout.ToolTip"))
        '
        'rbPrimary
        '
        resources.ApplyResources(Me.rbPrimary, "rbPrimary")
        Me.rbPrimary.Checked = True
        Me.rbPrimary.Name = "rbPrimary"
        Me.rbPrimary.TabStop = True
        Me.ttPreparedNB.SetToolTip(Me.rbPrimary, resources.GetString("rbPrimary.ToolTip"))
        '
        'gbSaveName
        '
        resources.ApplyResources(Me.gbSaveName, "gbSaveName")
        Me.gbSaveName.Controls.Add(Me.txtSaveName)
        Me.gbSaveName.Name = "gbSaveName"
        Me.gbSaveName.TabStop = False
        Me.ttPreparedNB.SetToolTip(Me.gbSaveName, resources.GetString("gbSaveName.ToolTip"))
        '
        'txtSaveName
        '
        resources.ApplyResources(Me.txtSaveName, "txtSaveName")
        Me.txtSaveName.Name = "txtSaveName"
        Me.ttPreparedNB.SetToolTip(Me.txtSaveName, resources.GetString("txtSaveName.ToolTip"))
        '
        'btnAudioCapture
        '
        resources.ApplyResources(Me.btnAudioCapture, "btnAudioCapture")
        Me.btnAudioCapture.Name = "btnAudioCapture"
        Me.ttPreparedNB.SetToolTip(Me.btnAudioCapture, resources.GetString("btnAudioCapture.ToolTip"))
        Me.btnAudioCapture.UseVisualStyleBackColor = True
        '
        'gbAudio
        '
        resources.ApplyResources(Me.gbAudio, "gbAudio")
        Me.gbAudio.Controls.Add(Me.lblDevice)
        Me.gbAudio.Controls.Add(Me.lblAudioCapture)
        Me.gbAudio.Controls.Add(Me.lblUseMedia)
        Me.gbAudio.Controls.Add(Me.btnAudioCapture)
        Me.gbAudio.Controls.Add(Me.cbUseMedia)
        Me.gbAudio.Controls.Add(Me.cbAudioCapture)
        Me.gbAudio.Name = "gbAudio"
        Me.gbAudio.TabStop = False
        Me.ttPreparedNB.SetToolTip(Me.gbAudio, resources.GetString("gbAudio.ToolTip"))
        '
        'lblDevice
        '
        resources.ApplyResources(Me.lblDevice, "lblDevice")
        Me.lblDevice.Name = "lblDevice"
        Me.ttPreparedNB.SetToolTip(Me.lblDevice, resources.GetString("lblDevice.ToolTip"))
        '
        'lblAudioCapture
        '
        resources.ApplyResources(Me.lblAudioCapture, "lblAudioCapture")
        '
        '
        '
        Me.lblAudioCapture.BackgroundStyle.Class = ""
        Me.lblAudioCapture.ForeColor = System.Drawing.Color.Black
        Me.lblAudioCapture.Name = "lblAudioCapture"
        Me.ttPreparedNB.SetToolTip(Me.lblAudioCapture, resources.GetString("lblAudioCapture.ToolTip"))
        Me.lblAudioCapture.WordWrap = True
        '
        'lblUseMedia
        '
        resources.ApplyResources(Me.lblUseMedia, "lblUseMedia")
        '
        '
        '
        Me.lblUseMedia.BackgroundStyle.Class = ""
        Me.lblUseMedia.ForeColor = System.Drawing.Color.Black
        Me.lblUseMedia.Name = "lblUseMedia"
        Me.ttPreparedNB.SetToolTip(Me.lblUseMedia, resources.GetString("lblUseMedia.ToolTip"))
        Me.lblUseMedia.WordWrap = True
        '
        'cbUseMedia
        '
        resources.ApplyResources(Me.cbUseMedia, "cbUseMedia")
        Me.cbUseMedia.Name = "cbUseMedia"
        Me.ttPreparedNB.SetToolTip(Me.cbUseMedia, resources.GetString("cbUseMedia.ToolTip"))
        '
        'cbAudioCapture
        '
        resources.ApplyResources(Me.cbAudioCapture, "cbAudioCapture")
        Me.cbAudioCapture.Name = "cbAudioCapture"
        Me.ttPreparedNB.SetToolTip(Me.cbAudioCapture, resources.GetString("cbAudioCapture.ToolTip"))
        '
        'cbAdvanced
        '
        resources.ApplyResources(Me.cbAdvanced, "cbAdvanced")
        Me.cbAdvanced.Name = "cbAdvanced"
        Me.ttPreparedNB.SetToolTip(Me.cbAdvanced, resources.GetString("cbAdvanced.ToolTip"))
        '
        'frmSessionAdvanced2
        '
        Me.AcceptButton = Me.btnOk
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.gbAudio)
        Me.Controls.Add(Me.gbSaveName)
        Me.Controls.Add(Me.cbAdvanced)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grpClass)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpModConfig)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSessionAdvanced2"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ttPreparedNB.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpClass.ResumeLayout(False)
        Me.grpModConfig.ResumeLayout(False)
        CType(Me.nudBoardO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSyncOff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbSaveName.ResumeLayout(False)
        Me.gbSaveName.PerformLayout()
        Me.gbAudio.ResumeLayout(False)
        Me.gbAudio.PerformLayout()
        Me.ResumeLayout(False)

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
    Friend WithEvents gbSaveName As System.Windows.Forms.GroupBox
    Friend WithEvents txtSaveName As System.Windows.Forms.TextBox
    Friend WithEvents gbAudio As System.Windows.Forms.GroupBox
    Friend WithEvents btnAudioCapture As System.Windows.Forms.Button
    Friend WithEvents cbAudioCapture As System.Windows.Forms.CheckBox
    Friend WithEvents lblAudioCapture As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblUseMedia As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblDevice As System.Windows.Forms.Label
    Friend WithEvents cbUseMedia As CheckBox
End Class
