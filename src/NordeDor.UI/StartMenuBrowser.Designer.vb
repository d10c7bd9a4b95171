<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartMenuBrowser
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StartMenuBrowser))
        Me.tvStartMenu = New System.Windows.Forms.TreeView()
        Me.imgTree = New System.Windows.Forms.ImageList(Me.components)
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.imgStatic = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'tvStartMenu
        '
        resources.ApplyResources(Me.tvStartMenu, "tvStartMenu")
        Me.tvStartMenu.ImageList = Me.imgTree
        Me.tvStartMenu.Name = "tvStartMenu"
        '
        'imgTree
        '
        Me.imgTree.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.imgTree, "imgTree")
        Me.imgTree.TransparentColor = System.Drawing.Color.Transparent
        '
        'lblLoading
        '
        resources.ApplyResources(Me.lblLoading, "lblLoading")
        Me.lblLoading.BackColor = System.Drawing.SystemColors.Window
        Me.lblLoading.Name = "lblLoading"
        '
        'imgStatic
        '
        Me.imgStatic.ImageStream = CType(resources.GetObject("imgStatic.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgStatic.TransparentColor = System.Drawing.Color.Transparent
        Me.imgStatic.Images.SetKeyName(0, "Folder.ico")
        Me.imgStatic.Images.SetKeyName(1, "FolderOpen.ico")
        Me.imgStatic.Images.SetKeyName(2, "App.ico")
        '
        'StartMenuBrowser
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblLoading)
        Me.Controls.Add(Me.tvStartMenu)
        Me.Name = "StartMenuBrowser"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvStartMenu As System.Windows.Forms.TreeView
    Friend WithEvents imgTree As System.Windows.Forms.ImageList
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents imgStatic As System.Windows.Forms.ImageList

End Class
