<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEnhancedScreenGrab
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEnhancedScreenGrab))
        Me.bPointer = New DevComponents.DotNetBar.ButtonItem()
        Me.bCrop = New DevComponents.DotNetBar.ButtonItem()
        Me.bCancel = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBar1 = New DevComponents.DotNetBar.RibbonBar()
        Me.SuspendLayout()
        '
        'bPointer
        '
        resources.ApplyResources(Me.bPointer, "bPointer")
        Me.bPointer.Image = CType(resources.GetObject("bPointer.Image"), System.Drawing.Image)
        Me.bPointer.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bPointer.Name = "bPointer"
        '
        'bCrop
        '
        resources.ApplyResources(Me.bCrop, "bCrop")
        Me.bCrop.Image = CType(resources.GetObject("bCrop.Image"), System.Drawing.Image)
        Me.bCrop.ImageIndex = 1
        Me.bCrop.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bCrop.Name = "bCrop"
        '
        'bCancel
        '
        resources.ApplyResources(Me.bCancel, "bCancel")
        Me.bCancel.BeginGroup = True
        Me.bCancel.Image = CType(resources.GetObject("bCancel.Image"), System.Drawing.Image)
        Me.bCancel.ImageIndex = 2
        Me.bCancel.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bCancel.Name = "bCancel"
        '
        'RibbonBar1
        '
        resources.ApplyResources(Me.RibbonBar1, "RibbonBar1")
        Me.RibbonBar1.AutoOverflowEnabled = True
        Me.RibbonBar1.BackgroundMouseOverStyle.Class = ""
        Me.RibbonBar1.BackgroundStyle.Class = ""
        Me.RibbonBar1.ContainerControlProcessDialogKey = True
        Me.RibbonBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bPointer, Me.bCrop, Me.bCancel})
        Me.RibbonBar1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBar1.Name = "RibbonBar1"
        Me.RibbonBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.RibbonBar1.TitleStyle.Class = ""
        Me.RibbonBar1.TitleStyleMouseOver.Class = ""
        '
        'frmEnhancedScreenGrab
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.ControlBox = False
        Me.Controls.Add(Me.RibbonBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEnhancedScreenGrab"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bPointer As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bCrop As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bCancel As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonBar1 As DevComponents.DotNetBar.RibbonBar
End Class
