<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSave
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents detailedClassView As System.Windows.Forms.ListView
    Friend WithEvents iList As System.Windows.Forms.ImageList

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSave))
        Me.detailedClassView = New System.Windows.Forms.ListView()
        Me.iList = New System.Windows.Forms.ImageList(Me.components)
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.lblTop = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnSave = New System.Windows.Forms.Button()
        Me.pnlNordeDorServer = New System.Windows.Forms.Panel()
        Me.toolBar1 = New System.Windows.Forms.ToolBar()
        Me.tbFolderUp = New System.Windows.Forms.ToolBarButton()
        Me.tbNewFolder = New System.Windows.Forms.ToolBarButton()
        Me.tbViewMenu = New System.Windows.Forms.ToolBarButton()
        Me.imlTBButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.btnNordeDorServer = New System.Windows.Forms.Button()
        Me.imlPlaces = New System.Windows.Forms.ImageList(Me.components)
        Me.btnMyComputer = New System.Windows.Forms.Button()
        Me.pnlLocalMachine = New System.Windows.Forms.Panel()
        Me.ctrlLocalMachine = New NordeDor.ElviLio.Controls.FileManager2()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnNetworkPlaces = New System.Windows.Forms.Button()
        Me.btnDesktop = New System.Windows.Forms.Button()
        Me.btnMyDocuments = New System.Windows.Forms.Button()
        Me.lblBottom = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblFilters = New System.Windows.Forms.Label()
        Me.cbFilters = New System.Windows.Forms.ComboBox()
        Me.pnlNordeDorServer.SuspendLayout()
        Me.pnlLocalMachine.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'detailedClassView
        '
        resources.ApplyResources(Me.detailedClassView, "detailedClassView")
        Me.detailedClassView.FullRowSelect = True
        Me.detailedClassView.HideSelection = False
        Me.detailedClassView.LargeImageList = Me.iList
        Me.detailedClassView.MultiSelect = False
        Me.detailedClassView.Name = "detailedClassView"
        Me.detailedClassView.SmallImageList = Me.iList
        Me.detailedClassView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.detailedClassView.Tag = "Folder"
        Me.ToolTip1.SetToolTip(Me.detailedClassView, resources.GetString("detailedClassView.ToolTip"))
        Me.detailedClassView.UseCompatibleStateImageBehavior = False
        Me.detailedClassView.View = System.Windows.Forms.View.Details
        '
        'iList
        '
        Me.iList.ImageStream = CType(resources.GetObject("iList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iList.TransparentColor = System.Drawing.Color.Transparent
        Me.iList.Images.SetKeyName(0, "")
        Me.iList.Images.SetKeyName(1, "Notebook.jpg")
        Me.iList.Images.SetKeyName(2, "")
        Me.iList.Images.SetKeyName(3, "")
        Me.iList.Images.SetKeyName(4, "")
        Me.iList.Images.SetKeyName(5, "")
        Me.iList.Images.SetKeyName(6, "")
        Me.iList.Images.SetKeyName(7, "")
        Me.iList.Images.SetKeyName(8, "Shared.bmp")
        '
        'txtFolder
        '
        resources.ApplyResources(Me.txtFolder, "txtFolder")
        Me.txtFolder.BackColor = System.Drawing.Color.White
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtFolder, resources.GetString("txtFolder.ToolTip"))
        '
        'lblTop
        '
        resources.ApplyResources(Me.lblTop, "lblTop")
        Me.lblTop.Name = "lblTop"
        Me.ToolTip1.SetToolTip(Me.lblTop, resources.GetString("lblTop.ToolTip"))
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        Me.ToolTip1.SetToolTip(Me.btnSave, resources.GetString("btnSave.ToolTip"))
        '
        'pnlNordeDorServer
        '
        resources.ApplyResources(Me.pnlNordeDorServer, "pnlNordeDorServer")
        Me.pnlNordeDorServer.Controls.Add(Me.toolBar1)
        Me.pnlNordeDorServer.Controls.Add(Me.detailedClassView)
        Me.pnlNordeDorServer.Controls.Add(Me.txtFolder)
        Me.pnlNordeDorServer.Name = "pnlNordeDorServer"
        Me.ToolTip1.SetToolTip(Me.pnlNordeDorServer, resources.GetString("pnlNordeDorServer.ToolTip"))
        '
        'toolBar1
        '
        resources.ApplyResources(Me.toolBar1, "toolBar1")
        Me.toolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbFolderUp, Me.tbNewFolder, Me.tbViewMenu})
        Me.toolBar1.Divider = False
        Me.toolBar1.ImageList = Me.imlTBButtons
        Me.toolBar1.Name = "toolBar1"
        Me.ToolTip1.SetToolTip(Me.toolBar1, resources.GetString("toolBar1.ToolTip"))
        '
        'tbFolderUp
        '
        resources.ApplyResources(Me.tbFolderUp, "tbFolderUp")
        Me.tbFolderUp.Name = "tbFolderUp"
        '
        'tbNewFolder
        '
        resources.ApplyResources(Me.tbNewFolder, "tbNewFolder")
        Me.tbNewFolder.Name = "tbNewFolder"
        '
        'tbViewMenu
        '
        resources.ApplyResources(Me.tbViewMenu, "tbViewMenu")
        Me.tbViewMenu.Name = "tbViewMenu"
        Me.tbViewMenu.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'imlTBButtons
        '
        Me.imlTBButtons.ImageStream = CType(resources.GetObject("imlTBButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTBButtons.TransparentColor = System.Drawing.Color.Transparent
        Me.imlTBButtons.Images.SetKeyName(0, "")
        Me.imlTBButtons.Images.SetKeyName(1, "")
        Me.imlTBButtons.Images.SetKeyName(2, "")
        '
        'btnNordeDorServer
        '
        resources.ApplyResources(Me.btnNordeDorServer, "btnNordeDorServer")
        Me.btnNordeDorServer.BackColor = System.Drawing.SystemColors.Control
        Me.btnNordeDorServer.ImageList = Me.imlPlaces
        Me.btnNordeDorServer.Name = "btnNordeDorServer"
        Me.ToolTip1.SetToolTip(Me.btnNordeDorServer, resources.GetString("btnNordeDorServer.ToolTip"))
        Me.btnNordeDorServer.UseVisualStyleBackColor = False
        '
        'imlPlaces
        '
        Me.imlPlaces.ImageStream = CType(resources.GetObject("imlPlaces.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlPlaces.TransparentColor = System.Drawing.Color.Transparent
        Me.imlPlaces.Images.SetKeyName(0, "")
        Me.imlPlaces.Images.SetKeyName(1, "")
        Me.imlPlaces.Images.SetKeyName(2, "")
        Me.imlPlaces.Images.SetKeyName(3, "")
        Me.imlPlaces.Images.SetKeyName(4, "")
        '
        'btnMyComputer
        '
        resources.ApplyResources(Me.btnMyComputer, "btnMyComputer")
        Me.btnMyComputer.BackColor = System.Drawing.SystemColors.Control
        Me.btnMyComputer.ImageList = Me.imlPlaces
        Me.btnMyComputer.Name = "btnMyComputer"
        Me.ToolTip1.SetToolTip(Me.btnMyComputer, resources.GetString("btnMyComputer.ToolTip"))
        Me.btnMyComputer.UseVisualStyleBackColor = False
        '
        'pnlLocalMachine
        '
        resources.ApplyResources(Me.pnlLocalMachine, "pnlLocalMachine")
        Me.pnlLocalMachine.Controls.Add(Me.ctrlLocalMachine)
        Me.pnlLocalMachine.Name = "pnlLocalMachine"
        Me.ToolTip1.SetToolTip(Me.pnlLocalMachine, resources.GetString("pnlLocalMachine.ToolTip"))
        '
        'ctrlLocalMachine
        '
        resources.ApplyResources(Me.ctrlLocalMachine, "ctrlLocalMachine")
        Me.ctrlLocalMachine.FilePath = "C:\Users\eldemex\Documents"
        Me.ctrlLocalMachine.Filter = NordeDor.ElviLio.Controls.FilterTypes.NordeDorFiles
        Me.ctrlLocalMachine.Name = "ctrlLocalMachine"
        Me.ToolTip1.SetToolTip(Me.ctrlLocalMachine, resources.GetString("ctrlLocalMachine.ToolTip"))
        Me.ctrlLocalMachine.View = System.Windows.Forms.View.Details
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.btnNetworkPlaces)
        Me.Panel1.Controls.Add(Me.btnDesktop)
        Me.Panel1.Controls.Add(Me.btnMyDocuments)
        Me.Panel1.Controls.Add(Me.btnMyComputer)
        Me.Panel1.Controls.Add(Me.btnNordeDorServer)
        Me.Panel1.Name = "Panel1"
        Me.ToolTip1.SetToolTip(Me.Panel1, resources.GetString("Panel1.ToolTip"))
        '
        'btnNetworkPlaces
        '
        resources.ApplyResources(Me.btnNetworkPlaces, "btnNetworkPlaces")
        Me.btnNetworkPlaces.BackColor = System.Drawing.SystemColors.Control
        Me.btnNetworkPlaces.ImageList = Me.imlPlaces
        Me.btnNetworkPlaces.Name = "btnNetworkPlaces"
        Me.ToolTip1.SetToolTip(Me.btnNetworkPlaces, resources.GetString("btnNetworkPlaces.ToolTip"))
        Me.btnNetworkPlaces.UseVisualStyleBackColor = False
        '
        'btnDesktop
        '
        resources.ApplyResources(Me.btnDesktop, "btnDesktop")
        Me.btnDesktop.BackColor = System.Drawing.SystemColors.Control
        Me.btnDesktop.ImageList = Me.imlPlaces
        Me.btnDesktop.Name = "btnDesktop"
        Me.ToolTip1.SetToolTip(Me.btnDesktop, resources.GetString("btnDesktop.ToolTip"))
        Me.btnDesktop.UseVisualStyleBackColor = False
        '
        'btnMyDocuments
        '
        resources.ApplyResources(Me.btnMyDocuments, "btnMyDocuments")
        Me.btnMyDocuments.BackColor = System.Drawing.SystemColors.Control
        Me.btnMyDocuments.ImageList = Me.imlPlaces
        Me.btnMyDocuments.Name = "btnMyDocuments"
        Me.ToolTip1.SetToolTip(Me.btnMyDocuments, resources.GetString("btnMyDocuments.ToolTip"))
        Me.btnMyDocuments.UseVisualStyleBackColor = False
        '
        'lblBottom
        '
        resources.ApplyResources(Me.lblBottom, "lblBottom")
        Me.lblBottom.Name = "lblBottom"
        Me.ToolTip1.SetToolTip(Me.lblBottom, resources.GetString("lblBottom.ToolTip"))
        '
        'txtFileName
        '
        resources.ApplyResources(Me.txtFileName, "txtFileName")
        Me.txtFileName.Name = "txtFileName"
        Me.ToolTip1.SetToolTip(Me.txtFileName, resources.GetString("txtFileName.ToolTip"))
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.ToolTip1.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
        '
        'lblFilters
        '
        resources.ApplyResources(Me.lblFilters, "lblFilters")
        Me.lblFilters.Name = "lblFilters"
        Me.ToolTip1.SetToolTip(Me.lblFilters, resources.GetString("lblFilters.ToolTip"))
        '
        'cbFilters
        '
        resources.ApplyResources(Me.cbFilters, "cbFilters")
        Me.cbFilters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilters.Items.AddRange(New Object() {resources.GetString("cbFilters.Items"), resources.GetString("cbFilters.Items1"), resources.GetString("cbFilters.Items2")})
        Me.cbFilters.Name = "cbFilters"
        Me.ToolTip1.SetToolTip(Me.cbFilters, resources.GetString("cbFilters.ToolTip"))
        '
        'frmSave
        '
        Me.AcceptButton = Me.btnSave
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.cbFilters)
        Me.Controls.Add(Me.lblFilters)
        Me.Controls.Add(Me.lblBottom)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblTop)
        Me.Controls.Add(Me.pnlNordeDorServer)
        Me.Controls.Add(Me.pnlLocalMachine)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.Size(5.0!, 13.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSave"
        Me.ShowInTaskbar = False
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.pnlNordeDorServer.ResumeLayout(False)
        Me.pnlNordeDorServer.PerformLayout()
        Me.pnlLocalMachine.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnNordeDorServer As System.Windows.Forms.Button
    Friend WithEvents pnlNordeDorServer As System.Windows.Forms.Panel
    Friend WithEvents pnlLocalMachine As System.Windows.Forms.Panel
    Friend WithEvents ctrlLocalMachine As NordeDor.ElviLio.Controls.FileManager2
    Friend WithEvents toolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents tbFolderUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbNewFolder As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbViewMenu As System.Windows.Forms.ToolBarButton
    Friend WithEvents imlTBButtons As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblBottom As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblFilters As System.Windows.Forms.Label
    Friend WithEvents cbFilters As System.Windows.Forms.ComboBox
    Friend WithEvents btnMyDocuments As System.Windows.Forms.Button
    Friend WithEvents btnMyComputer As System.Windows.Forms.Button
    Friend WithEvents btnDesktop As System.Windows.Forms.Button
    Friend WithEvents imlPlaces As System.Windows.Forms.ImageList
    Friend WithEvents btnNetworkPlaces As System.Windows.Forms.Button
End Class
