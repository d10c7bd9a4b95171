<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReplay2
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

    Friend WithEvents ReplayClock As System.Windows.Forms.Timer
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ReplayImages As System.Windows.Forms.ImageList
    Friend WithEvents tbPlay As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbPause As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbStop As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbForward As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ReplayToolbar As System.Windows.Forms.ToolBar
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents tbExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents cbReplayPenStrokes As System.Windows.Forms.CheckBox
    Friend WithEvents rbNoAudio As System.Windows.Forms.RadioButton
    Friend WithEvents rbSingleAudio As System.Windows.Forms.RadioButton
    Friend WithEvents rbNotebookAudio As System.Windows.Forms.RadioButton
    Friend WithEvents lblNoAudio As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReplay2))
        Me.ReplayClock = New System.Windows.Forms.Timer(Me.components)
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ReplayToolbar = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.tbPlay = New System.Windows.Forms.ToolBarButton()
        Me.tbPause = New System.Windows.Forms.ToolBarButton()
        Me.tbStop = New System.Windows.Forms.ToolBarButton()
        Me.tbForward = New System.Windows.Forms.ToolBarButton()
        Me.tbExit = New System.Windows.Forms.ToolBarButton()
        Me.ReplayImages = New System.Windows.Forms.ImageList(Me.components)
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.cbReplayPenStrokes = New System.Windows.Forms.CheckBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.rbNoAudio = New System.Windows.Forms.RadioButton()
        Me.rbSingleAudio = New System.Windows.Forms.RadioButton()
        Me.rbNotebookAudio = New System.Windows.Forms.RadioButton()
        Me.lblNoAudio = New System.Windows.Forms.Label()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ReplayClock
        '
        Me.ReplayClock.Interval = 500
        '
        'TrackBar1
        '
        resources.ApplyResources(Me.TrackBar1, "TrackBar1")
        Me.TrackBar1.LargeChange = 50
        Me.TrackBar1.Maximum = 800
        Me.TrackBar1.Minimum = 50
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackBar1.Value = 350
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
        'ReplayToolbar
        '
        resources.ApplyResources(Me.ReplayToolbar, "ReplayToolbar")
        Me.ReplayToolbar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ReplayToolbar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton1, Me.tbPlay, Me.tbPause, Me.tbStop, Me.tbForward, Me.tbExit})
        Me.ReplayToolbar.ImageList = Me.ReplayImages
        Me.ReplayToolbar.Name = "ReplayToolbar"
        '
        'ToolBarButton1
        '
        resources.ApplyResources(Me.ToolBarButton1, "ToolBarButton1")
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbPlay
        '
        resources.ApplyResources(Me.tbPlay, "tbPlay")
        Me.tbPlay.Name = "tbPlay"
        Me.tbPlay.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbPlay.Tag = "Play"
        '
        'tbPause
        '
        resources.ApplyResources(Me.tbPause, "tbPause")
        Me.tbPause.Name = "tbPause"
        Me.tbPause.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbPause.Tag = "Pause"
        '
        'tbStop
        '
        resources.ApplyResources(Me.tbStop, "tbStop")
        Me.tbStop.Name = "tbStop"
        Me.tbStop.Tag = "Stop"
        '
        'tbForward
        '
        resources.ApplyResources(Me.tbForward, "tbForward")
        Me.tbForward.Name = "tbForward"
        Me.tbForward.Tag = "Forward"
        '
        'tbExit
        '
        resources.ApplyResources(Me.tbExit, "tbExit")
        Me.tbExit.Name = "tbExit"
        Me.tbExit.Tag = "Exit"
        '
        'ReplayImages
        '
        Me.ReplayImages.ImageStream = CType(resources.GetObject("ReplayImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ReplayImages.TransparentColor = System.Drawing.Color.Transparent
        Me.ReplayImages.Images.SetKeyName(0, "")
        Me.ReplayImages.Images.SetKeyName(1, "")
        Me.ReplayImages.Images.SetKeyName(2, "")
        Me.ReplayImages.Images.SetKeyName(3, "")
        Me.ReplayImages.Images.SetKeyName(4, "")
        '
        'ProgressBar1
        '
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.Name = "ProgressBar1"
        '
        'cbReplayPenStrokes
        '
        resources.ApplyResources(Me.cbReplayPenStrokes, "cbReplayPenStrokes")
        Me.cbReplayPenStrokes.Name = "cbReplayPenStrokes"
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Name = "btnClose"
        '
        'rbNoAudio
        '
        resources.ApplyResources(Me.rbNoAudio, "rbNoAudio")
        Me.rbNoAudio.Checked = True
        Me.rbNoAudio.Name = "rbNoAudio"
        Me.rbNoAudio.TabStop = True
        Me.rbNoAudio.UseVisualStyleBackColor = True
        '
        'rbSingleAudio
        '
        resources.ApplyResources(Me.rbSingleAudio, "rbSingleAudio")
        Me.rbSingleAudio.Name = "rbSingleAudio"
        Me.rbSingleAudio.UseVisualStyleBackColor = True
        '
        'rbNotebookAudio
        '
        resources.ApplyResources(Me.rbNotebookAudio, "rbNotebookAudio")
        Me.rbNotebookAudio.Name = "rbNotebookAudio"
        Me.rbNotebookAudio.UseVisualStyleBackColor = True
        '
        'lblNoAudio
        '
        resources.ApplyResources(Me.lblNoAudio, "lblNoAudio")
        Me.lblNoAudio.Name = "lblNoAudio"
        '
        'frmReplay2
        '
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnClose
        Me.ControlBox = False
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblNoAudio)
        Me.Controls.Add(Me.rbNotebookAudio)
        Me.Controls.Add(Me.rbSingleAudio)
        Me.Controls.Add(Me.rbNoAudio)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.cbReplayPenStrokes)
        Me.Controls.Add(Me.ReplayToolbar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TrackBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReplay2"
        Me.ShowInTaskbar = False
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
