<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDMBroadcaster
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

    Friend WithEvents bCapture As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bStop As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonBar1 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents balloonInfo As DevComponents.DotNetBar.BalloonTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDMBroadcaster))
        Me.RibbonBar1 = New DevComponents.DotNetBar.RibbonBar()
        Me.bCapture = New DevComponents.DotNetBar.ButtonItem()
        Me.bStop = New DevComponents.DotNetBar.ButtonItem()
        Me.balloonInfo = New DevComponents.DotNetBar.BalloonTip()
        Me.SuspendLayout()
        '
        'RibbonBar1
        '
        Me.RibbonBar1.AutoOverflowEnabled = True
        Me.RibbonBar1.BackgroundMouseOverStyle.Class = ""
        Me.RibbonBar1.BackgroundStyle.Class = ""
        Me.RibbonBar1.ContainerControlProcessDialogKey = True
        Me.RibbonBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bCapture, Me.bStop})
        Me.RibbonBar1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar1, "RibbonBar1")
        Me.RibbonBar1.Name = "RibbonBar1"
        Me.RibbonBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.RibbonBar1.TitleStyle.Class = ""
        Me.RibbonBar1.TitleStyleMouseOver.Class = ""
        '
        'bCapture
        '
        Me.bCapture.Image = CType(resources.GetObject("bCapture.Image"), System.Drawing.Image)
        Me.bCapture.ImageIndex = 0
        Me.bCapture.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bCapture.ImageSmall = CType(resources.GetObject("bCapture.ImageSmall"), System.Drawing.Image)
        Me.bCapture.Name = "bCapture"
        resources.ApplyResources(Me.bCapture, "bCapture")
        '
        'bStop
        '
        Me.bStop.BeginGroup = True
        Me.bStop.Image = CType(resources.GetObject("bStop.Image"), System.Drawing.Image)
        Me.bStop.ImagePaddingHorizontal = 20
        Me.bStop.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bStop.ImageSmall = CType(resources.GetObject("bStop.ImageSmall"), System.Drawing.Image)
        Me.bStop.Name = "bStop"
        resources.ApplyResources(Me.bStop, "bStop")
        '
        'balloonInfo
        '
        Me.balloonInfo.AlertAnimation = DevComponents.DotNetBar.eAlertAnimation.None
        '
        'frmDMBroadcaster
        '
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.RibbonBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDMBroadcaster"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
End Class
