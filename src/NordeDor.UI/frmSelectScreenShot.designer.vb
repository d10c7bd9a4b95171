<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectScreenShot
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

    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents bSendToNordeDor As DevComponents.DotNetBar.ButtonItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectScreenShot))
        Me.Bar1 = New DevComponents.DotNetBar.Bar()
        Me.bSendToNordeDor = New DevComponents.DotNetBar.ButtonItem()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Bar1
        '
        resources.ApplyResources(Me.Bar1, "Bar1")
        Me.Bar1.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.Bar1.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bSendToNordeDor})
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.Bar1.TabStop = False
        '
        'bSendToNordeDor
        '
        resources.ApplyResources(Me.bSendToNordeDor, "bSendToNordeDor")
        Me.bSendToNordeDor.Image = CType(resources.GetObject("bSendToNordeDor.Image"), System.Drawing.Image)
        Me.bSendToNordeDor.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bSendToNordeDor.ImageSmall = CType(resources.GetObject("bSendToNordeDor.ImageSmall"), System.Drawing.Image)
        Me.bSendToNordeDor.Name = "bSendToNordeDor"
        '
        'frmSelectScreenShot
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Bar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.Name = "frmSelectScreenShot"
        Me.ShowInTaskbar = False
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
