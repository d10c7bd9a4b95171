Imports System.Windows.Forms.Form

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInsertPoll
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInsertPoll))
        Me.gbButtons = New System.Windows.Forms.GroupBox()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnStartOver = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.PollCreator1 = New NordeDor.ElviLio.Controls.PollCreator()
        Me.gbButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbButtons
        '
        resources.ApplyResources(Me.gbButtons, "gbButtons")
        Me.gbButtons.Controls.Add(Me.btnBack)
        Me.gbButtons.Controls.Add(Me.btnStartOver)
        Me.gbButtons.Controls.Add(Me.btnClose)
        Me.gbButtons.Controls.Add(Me.btnNext)
        Me.gbButtons.Name = "gbButtons"
        Me.gbButtons.TabStop = False
        '
        'btnBack
        '
        resources.ApplyResources(Me.btnBack, "btnBack")
        Me.btnBack.Name = "btnBack"
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'btnStartOver
        '
        resources.ApplyResources(Me.btnStartOver, "btnStartOver")
        Me.btnStartOver.Name = "btnStartOver"
        Me.btnStartOver.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.btnNext.Name = "btnNext"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'PollCreator1
        '
        resources.ApplyResources(Me.PollCreator1, "PollCreator1")
        Me.PollCreator1.IsVisionPoll = True
        Me.PollCreator1.Name = "PollCreator1"
        Me.PollCreator1.ShowSendLast = True
        Me.PollCreator1.WizardCanContinue = False
        '
        'frmInsertPoll
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ControlBox = False
        Me.Controls.Add(Me.gbButtons)
        Me.Controls.Add(Me.PollCreator1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInsertPoll"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.gbButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PollCreator1 As NordeDor.ElviLio.Controls.PollCreator
    Friend WithEvents gbButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnStartOver As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button

End Class
