<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDMBasicInit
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

    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents gbSelectBroadcast As System.Windows.Forms.GroupBox
    Friend WithEvents lbBroadcaster As System.Windows.Forms.ListBox
    Friend WithEvents rbPart As System.Windows.Forms.RadioButton
    Friend WithEvents rbMod As System.Windows.Forms.RadioButton
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnSwitch As System.Windows.Forms.Button
    Friend WithEvents rbHighBandwidth As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rbLowBandwidth As System.Windows.Forms.RadioButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDMBasicInit))
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbSelectBroadcast = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rbPart = New System.Windows.Forms.RadioButton()
        Me.lbBroadcaster = New System.Windows.Forms.ListBox()
        Me.rbMod = New System.Windows.Forms.RadioButton()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnSwitch = New System.Windows.Forms.Button()
        Me.rbHighBandwidth = New System.Windows.Forms.RadioButton()
        Me.rbLowBandwidth = New System.Windows.Forms.RadioButton()
        Me.gbSelectBroadcast.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnStart
        '
        resources.ApplyResources(Me.btnStart, "btnStart")
        Me.btnStart.Name = "btnStart"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'gbSelectBroadcast
        '
        resources.ApplyResources(Me.gbSelectBroadcast, "gbSelectBroadcast")
        Me.gbSelectBroadcast.Controls.Add(Me.Label1)
        Me.gbSelectBroadcast.Controls.Add(Me.rbPart)
        Me.gbSelectBroadcast.Controls.Add(Me.lbBroadcaster)
        Me.gbSelectBroadcast.Controls.Add(Me.rbMod)
        Me.gbSelectBroadcast.Controls.Add(Me.btnRefresh)
        Me.gbSelectBroadcast.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbSelectBroadcast.Name = "gbSelectBroadcast"
        Me.gbSelectBroadcast.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'rbPart
        '
        resources.ApplyResources(Me.rbPart, "rbPart")
        Me.rbPart.Name = "rbPart"
        '
        'lbBroadcaster
        '
        resources.ApplyResources(Me.lbBroadcaster, "lbBroadcaster")
        Me.lbBroadcaster.Name = "lbBroadcaster"
        '
        'rbMod
        '
        resources.ApplyResources(Me.rbMod, "rbMod")
        Me.rbMod.Checked = True
        Me.rbMod.Name = "rbMod"
        Me.rbMod.TabStop = True
        '
        'btnRefresh
        '
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.Name = "btnRefresh"
        '
        'btnSwitch
        '
        resources.ApplyResources(Me.btnSwitch, "btnSwitch")
        Me.btnSwitch.Name = "btnSwitch"
        '
        'rbHighBandwidth
        '
        resources.ApplyResources(Me.rbHighBandwidth, "rbHighBandwidth")
        Me.rbHighBandwidth.Checked = True
        Me.rbHighBandwidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbHighBandwidth.Name = "rbHighBandwidth"
        Me.rbHighBandwidth.TabStop = True
        '
        'rbLowBandwidth
        '
        resources.ApplyResources(Me.rbLowBandwidth, "rbLowBandwidth")
        Me.rbLowBandwidth.Name = "rbLowBandwidth"
        '
        'frmDMBasicInit
        '
        Me.AcceptButton = Me.btnStart
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.rbLowBandwidth)
        Me.Controls.Add(Me.rbHighBandwidth)
        Me.Controls.Add(Me.btnSwitch)
        Me.Controls.Add(Me.gbSelectBroadcast)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnStart)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.Name = "frmDMBasicInit"
        Me.ShowInTaskbar = False
        Me.gbSelectBroadcast.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
