<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAudioTest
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAudioTest))
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pnlStep1 = New System.Windows.Forms.Panel()
        Me.cbDevices = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlStep4 = New System.Windows.Forms.Panel()
        Me.btnStartOver = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlStep3 = New System.Windows.Forms.Panel()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnPlay = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlStep2 = New System.Windows.Forms.Panel()
        Me.VuMeter1 = New NordeDor.ElviLio.Controls.VUMeter()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnConfigure = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.pnlStep1.SuspendLayout()
        Me.pnlStep4.SuspendLayout()
        Me.pnlStep3.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnNext
        '
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.btnNext.Name = "btnNext"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.pnlStep3)
        Me.GroupBox1.Controls.Add(Me.pnlStep2)
        Me.GroupBox1.Controls.Add(Me.pnlStep1)
        Me.GroupBox1.Controls.Add(Me.pnlStep4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'pnlStep1
        '
        resources.ApplyResources(Me.pnlStep1, "pnlStep1")
        Me.pnlStep1.Controls.Add(Me.cbDevices)
        Me.pnlStep1.Controls.Add(Me.Label1)
        Me.pnlStep1.Name = "pnlStep1"
        '
        'cbDevices
        '
        resources.ApplyResources(Me.cbDevices, "cbDevices")
        Me.cbDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDevices.FormattingEnabled = True
        Me.cbDevices.Name = "cbDevices"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'pnlStep4
        '
        resources.ApplyResources(Me.pnlStep4, "pnlStep4")
        Me.pnlStep4.Controls.Add(Me.btnStartOver)
        Me.pnlStep4.Controls.Add(Me.Label4)
        Me.pnlStep4.Name = "pnlStep4"
        '
        'btnStartOver
        '
        resources.ApplyResources(Me.btnStartOver, "btnStartOver")
        Me.btnStartOver.Name = "btnStartOver"
        Me.btnStartOver.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'pnlStep3
        '
        resources.ApplyResources(Me.pnlStep3, "pnlStep3")
        Me.pnlStep3.Controls.Add(Me.btnTest)
        Me.pnlStep3.Controls.Add(Me.Label6)
        Me.pnlStep3.Controls.Add(Me.btnPlay)
        Me.pnlStep3.Controls.Add(Me.Label3)
        Me.pnlStep3.Controls.Add(Me.Label5)
        Me.pnlStep3.Name = "pnlStep3"
        '
        'btnTest
        '
        resources.ApplyResources(Me.btnTest, "btnTest")
        Me.btnTest.Name = "btnTest"
        Me.btnTest.UseVisualStyleBackColor = True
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
        'btnPlay
        '
        resources.ApplyResources(Me.btnPlay, "btnPlay")
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'pnlStep2
        '
        resources.ApplyResources(Me.pnlStep2, "pnlStep2")
        Me.pnlStep2.Controls.Add(Me.VuMeter1)
        Me.pnlStep2.Controls.Add(Me.btnStart)
        Me.pnlStep2.Controls.Add(Me.Label7)
        Me.pnlStep2.Controls.Add(Me.Label2)
        Me.pnlStep2.Name = "pnlStep2"
        '
        'VuMeter1
        '
        resources.ApplyResources(Me.VuMeter1, "VuMeter1")
        Me.VuMeter1.BackColor = System.Drawing.Color.Transparent
        Me.VuMeter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.VuMeter1.Name = "VuMeter1"
        '
        'btnStart
        '
        resources.ApplyResources(Me.btnStart, "btnStart")
        Me.btnStart.Name = "btnStart"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'btnConfigure
        '
        resources.ApplyResources(Me.btnConfigure, "btnConfigure")
        Me.btnConfigure.Name = "btnConfigure"
        Me.btnConfigure.UseVisualStyleBackColor = True
        '
        'frmAudioTest
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.btnConfigure)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAudioTest"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep4.ResumeLayout(False)
        Me.pnlStep3.ResumeLayout(False)
        Me.pnlStep3.PerformLayout()
        Me.pnlStep2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlStep1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents pnlStep3 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents btnPlay As System.Windows.Forms.Button
    Friend WithEvents pnlStep4 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnStartOver As System.Windows.Forms.Button
    Friend WithEvents cbDevices As System.Windows.Forms.ComboBox
    Friend WithEvents btnConfigure As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents VuMeter1 As NordeDor.ElviLio.Controls.VUMeter

End Class
