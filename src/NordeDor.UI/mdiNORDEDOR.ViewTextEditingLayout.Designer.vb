Partial Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiNORDEDOR))
        Me.lblAttentionSetup.CanCustomize = False
        resources.ApplyResources(Me.lblAttentionSetup, "lblAttentionSetup")
        Me.lblAttentionSetup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblAttentionSetup.Name = "lblAttentionSetup"
        Me.lblAttentionSetup.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.bFreeAttention, "bFreeAttention")
        Me.bFreeAttention.CanCustomize = False
        Me.bFreeAttention.GlobalName = "bFreeAttention"
        Me.bFreeAttention.KeyTips = "F"
        Me.bFreeAttention.Name = "bFreeAttention"
        resources.ApplyResources(Me.bMoreAttention, "bMoreAttention")
        Me.bMoreAttention.CanCustomize = False
        Me.bMoreAttention.GlobalName = "bMoreAttention"
        Me.bMoreAttention.KeyTips = "M"
        Me.bMoreAttention.Name = "bMoreAttention"
        resources.ApplyResources(Me.btnReceiveFiles, "btnReceiveFiles")
        Me.btnReceiveFiles.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnReceiveFiles.Enabled = False
        Me.btnReceiveFiles.GlobalName = "btnReceiveFiles"
        Me.btnReceiveFiles.Image = CType(resources.GetObject("btnReceiveFiles.Image"), System.Drawing.Image)
        Me.btnReceiveFiles.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnReceiveFiles.ImageSmall = CType(resources.GetObject("btnReceiveFiles.ImageSmall"), System.Drawing.Image)
        Me.btnReceiveFiles.Name = "btnReceiveFiles"
        Me.btnReceiveFiles.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.bTransferFile, "bTransferFile")
        Me.bTransferFile.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bTransferFile.Enabled = False
        Me.bTransferFile.GlobalName = "bTransferFile"
        Me.bTransferFile.Image = CType(resources.GetObject("bTransferFile.Image"), System.Drawing.Image)
        Me.bTransferFile.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bTransferFile.ImageSmall = CType(resources.GetObject("bTransferFile.ImageSmall"), System.Drawing.Image)
        Me.bTransferFile.KeyTips = "T"
        Me.bTransferFile.Name = "bTransferFile"
        resources.ApplyResources(Me.btnPollMonitor, "btnPollMonitor")
        Me.btnPollMonitor.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnPollMonitor.Enabled = False
        Me.btnPollMonitor.GlobalName = "btnPollMonitor"
        Me.btnPollMonitor.Image = CType(resources.GetObject("btnPollMonitor.Image"), System.Drawing.Image)
        Me.btnPollMonitor.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnPollMonitor.ImageSmall = CType(resources.GetObject("btnPollMonitor.ImageSmall"), System.Drawing.Image)
        Me.btnPollMonitor.KeyTips = "PP"
        Me.btnPollMonitor.Name = "btnPollMonitor"
        Me.btnPollMonitor.SubItemsExpandWidth = 14
        Me.btnPollMonitor.Visible = False
        resources.ApplyResources(Me.btnShutDownWks, "btnShutDownWks")
        Me.btnShutDownWks.Enabled = False
        Me.btnShutDownWks.GlobalName = "btnShutDownWks"
        Me.btnShutDownWks.Image = My.Resources.Resources.shutdown32
        Me.btnShutDownWks.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnShutDownWks.ImageSmall = My.Resources.Resources.shutdown16
        Me.btnShutDownWks.KeyTips = "SD"
        Me.btnShutDownWks.Name = "btnShutDownWks"
        Me.btnShutDownWks.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.rbMonitor, "rbMonitor")
        Me.rbMonitor.AutoOverflowEnabled = False
        Me.rbMonitor.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbMonitor.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbMonitor.BackgroundMouseOverStyle.Class = ""
        Me.rbMonitor.BackgroundStyle.Class = ""
        Me.rbMonitor.CanCustomize = False
        Me.rbMonitor.ContainerControlProcessDialogKey = True
        Me.rbMonitor.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bStartMCR, Me.bStopMCR})
        Me.rbMonitor.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbMonitor.Name = "rbMonitor"
        Me.rbMonitor.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbMonitor.TitleStyle.Class = ""
        Me.rbMonitor.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbMonitor, resources.GetString("rbMonitor.ToolTip"))
        resources.ApplyResources(Me.bStartMCR, "bStartMCR")
        Me.bStartMCR.BeginGroup = True
        Me.bStartMCR.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bStartMCR.GlobalName = "bStartMCR"
        Me.bStartMCR.Image = My.Resources.Resources.startmonitor32
        Me.bStartMCR.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bStartMCR.ImageSmall = My.Resources.Resources.startmonitor16
        Me.bStartMCR.KeyTips = "ST"
        Me.bStartMCR.Name = "bStartMCR"
        Me.bStartMCR.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F8)
        resources.ApplyResources(Me.bStopMCR, "bStopMCR")
        Me.bStopMCR.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bStopMCR.Enabled = False
        Me.bStopMCR.GlobalName = "bStopMCR"
        Me.bStopMCR.Image = CType(resources.GetObject("bStopMCR.Image"), System.Drawing.Image)
        Me.bStopMCR.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bStopMCR.ImageSmall = CType(resources.GetObject("bStopMCR.ImageSmall"), System.Drawing.Image)
        Me.bStopMCR.KeyTips = "SP"
        Me.bStopMCR.Name = "bStopMCR"
        resources.ApplyResources(Me.rpView, "rpView")
        Me.rpView.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpView.Controls.Add(Me.rbOptions)
        Me.rpView.Controls.Add(Me.rbViewer)
        Me.rpView.Controls.Add(Me.rbReview)
        Me.rpView.Controls.Add(Me.rbNavigation)
        Me.rpView.Controls.Add(Me.rbScreen)
        Me.rpView.Name = "rpView"
        Me.rpView.Style.Class = ""
        Me.rpView.StyleMouseDown.Class = ""
        Me.rpView.StyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rpView, resources.GetString("rpView.ToolTip"))
        resources.ApplyResources(Me.rbOptions, "rbOptions")
        Me.rbOptions.AutoOverflowEnabled = False
        Me.rbOptions.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbOptions.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbOptions.BackgroundMouseOverStyle.Class = ""
        Me.rbOptions.BackgroundStyle.Class = ""
        Me.rbOptions.CanCustomize = False
        Me.rbOptions.ContainerControlProcessDialogKey = True
        Me.rbOptions.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuViewBy, Me.mnuDisplayMode, Me.btnNordeDorOptions})
        Me.rbOptions.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbOptions.Name = "rbOptions"
        Me.rbOptions.ResizeOrderIndex = 1
        Me.rbOptions.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbOptions.TitleStyle.Class = ""
        Me.rbOptions.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbOptions, resources.GetString("rbOptions.ToolTip"))
        resources.ApplyResources(Me.mnuViewBy, "mnuViewBy")
        Me.mnuViewBy.AutoExpandOnClick = True
        Me.mnuViewBy.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuViewBy.Enabled = False
        Me.mnuViewBy.GlobalName = "mnuViewBy"
        Me.mnuViewBy.Image = CType(resources.GetObject("mnuViewBy.Image"), System.Drawing.Image)
        Me.mnuViewBy.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.mnuViewBy.ImageSmall = CType(resources.GetObject("mnuViewBy.ImageSmall"), System.Drawing.Image)
        Me.mnuViewBy.KeyTips = "V"
        Me.mnuViewBy.Name = "mnuViewBy"
        Me.mnuViewBy.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuViewUserName, Me.mnuViewFullName})
        resources.ApplyResources(Me.mnuViewUserName, "mnuViewUserName")
        Me.mnuViewUserName.CanCustomize = False
        Me.mnuViewUserName.Checked = True
        Me.mnuViewUserName.GlobalName = "mnuViewUserName"
        Me.mnuViewUserName.Name = "mnuViewUserName"
        resources.ApplyResources(Me.mnuViewFullName, "mnuViewFullName")
        Me.mnuViewFullName.CanCustomize = False
        Me.mnuViewFullName.GlobalName = "mnuViewFullName"
        Me.mnuViewFullName.Name = "mnuViewFullName"
        resources.ApplyResources(Me.mnuDisplayMode, "mnuDisplayMode")
        Me.mnuDisplayMode.AutoExpandOnClick = True
        Me.mnuDisplayMode.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuDisplayMode.Enabled = False
        Me.mnuDisplayMode.GlobalName = "mnuDisplayMode"
        Me.mnuDisplayMode.Image = CType(resources.GetObject("mnuDisplayMode.Image"), System.Drawing.Image)
        Me.mnuDisplayMode.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.mnuDisplayMode.ImageSmall = CType(resources.GetObject("mnuDisplayMode.ImageSmall"), System.Drawing.Image)
        Me.mnuDisplayMode.KeyTips = "SL"
        Me.mnuDisplayMode.Name = "mnuDisplayMode"
        Me.mnuDisplayMode.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuViewModObjs, Me.mnuViewPartObjs, Me.mnuViewBackObjs})
        resources.ApplyResources(Me.mnuViewModObjs, "mnuViewModObjs")
        Me.mnuViewModObjs.CanCustomize = False
        Me.mnuViewModObjs.GlobalName = "mnuViewModObjs"
        Me.mnuViewModObjs.Name = "mnuViewModObjs"
        resources.ApplyResources(Me.mnuViewPartObjs, "mnuViewPartObjs")
        Me.mnuViewPartObjs.CanCustomize = False
        Me.mnuViewPartObjs.GlobalName = "mnuViewPartObjs"
        Me.mnuViewPartObjs.Name = "mnuViewPartObjs"
        resources.ApplyResources(Me.mnuViewBackObjs, "mnuViewBackObjs")
        Me.mnuViewBackObjs.CanCustomize = False
        Me.mnuViewBackObjs.GlobalName = "mnuViewBackObjs"
        Me.mnuViewBackObjs.Name = "mnuViewBackObjs"
        resources.ApplyResources(Me.btnNordeDorOptions, "btnNordeDorOptions")
        Me.btnNordeDorOptions.Image = CType(resources.GetObject("btnNordeDorOptions.Image"), System.Drawing.Image)
        Me.btnNordeDorOptions.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnNordeDorOptions.ImageSmall = CType(resources.GetObject("btnNordeDorOptions.ImageSmall"), System.Drawing.Image)
        Me.btnNordeDorOptions.KeyTips = "O"
        Me.btnNordeDorOptions.Name = "btnNordeDorOptions"
        Me.btnNordeDorOptions.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.rbViewer, "rbViewer")
        Me.rbViewer.AutoOverflowEnabled = False
        Me.rbViewer.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbViewer.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbViewer.BackgroundMouseOverStyle.Class = ""
        Me.rbViewer.BackgroundStyle.Class = ""
        Me.rbViewer.CanCustomize = False
        Me.rbViewer.ContainerControlProcessDialogKey = True
        Me.rbViewer.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnViewControls, Me.btnUnDockedControls})
        Me.rbViewer.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbViewer.Name = "rbViewer"
        Me.rbViewer.ResizeOrderIndex = 1
        Me.rbViewer.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbViewer.TitleStyle.Class = ""
        Me.rbViewer.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbViewer, resources.GetString("rbViewer.ToolTip"))
        resources.ApplyResources(Me.btnViewControls, "btnViewControls")
        Me.btnViewControls.AutoExpandOnClick = True
        Me.btnViewControls.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnViewControls.Enabled = False
        Me.btnViewControls.Image = CType(resources.GetObject("btnViewControls.Image"), System.Drawing.Image)
        Me.btnViewControls.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnViewControls.ImageSmall = CType(resources.GetObject("btnViewControls.ImageSmall"), System.Drawing.Image)
        Me.btnViewControls.KeyTips = "DK"
        Me.btnViewControls.Name = "btnViewControls"
        Me.btnViewControls.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer13})
        Me.btnViewControls.SubItemsExpandWidth = 14
        Me.ItemContainer13.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer13, "ItemContainer13")
        Me.ItemContainer13.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer13.Name = "ItemContainer13"
        Me.ItemContainer13.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer11, Me.ItemContainer16})
        Me.ItemContainer11.BackgroundStyle.Class = ""
        Me.ItemContainer11.CanCustomize = False
        resources.ApplyResources(Me.ItemContainer11, "ItemContainer11")
        Me.ItemContainer11.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ItemContainer11.ItemSpacing = 25
        Me.ItemContainer11.Name = "ItemContainer11"
        Me.ItemContainer11.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnLeft, Me.btnRight})
        resources.ApplyResources(Me.btnLeft, "btnLeft")
        Me.btnLeft.AutoCheckOnClick = True
        Me.btnLeft.CanCustomize = False
        Me.btnLeft.KeyTips = "L"
        Me.btnLeft.Name = "btnLeft"
        resources.ApplyResources(Me.btnRight, "btnRight")
        Me.btnRight.AutoCheckOnClick = True
        Me.btnRight.CanCustomize = False
        Me.btnRight.Checked = True
        Me.btnRight.KeyTips = "R"
        Me.btnRight.Name = "btnRight"
        Me.ItemContainer16.BackgroundStyle.Class = ""
        Me.ItemContainer16.CanCustomize = False
        resources.ApplyResources(Me.ItemContainer16, "ItemContainer16")
        Me.ItemContainer16.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ItemContainer16.Name = "ItemContainer16"
        Me.ItemContainer16.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnBottom})
        resources.ApplyResources(Me.btnBottom, "btnBottom")
        Me.btnBottom.AutoCheckOnClick = True
        Me.btnBottom.CanCustomize = False
        Me.btnBottom.KeyTips = "B"
        Me.btnBottom.Name = "btnBottom"
        resources.ApplyResources(Me.btnUnDockedControls, "btnUnDockedControls")
        Me.btnUnDockedControls.AutoExpandOnClick = True
        Me.btnUnDockedControls.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnUnDockedControls.Image = CType(resources.GetObject("btnUnDockedControls.Image"), System.Drawing.Image)
        Me.btnUnDockedControls.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnUnDockedControls.ImageSmall = CType(resources.GetObject("btnUnDockedControls.ImageSmall"), System.Drawing.Image)
        Me.btnUnDockedControls.KeyTips = "U"
        Me.btnUnDockedControls.Name = "btnUnDockedControls"
        Me.btnUnDockedControls.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuPrivateNotes, Me.mnuChat, Me.mnuDockAll})
        Me.btnUnDockedControls.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.mnuPrivateNotes, "mnuPrivateNotes")
        Me.mnuPrivateNotes.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuPrivateNotes.CanCustomize = False
        Me.mnuPrivateNotes.Enabled = False
        Me.mnuPrivateNotes.GlobalName = "mnuPrivateNotes"
        Me.mnuPrivateNotes.Icon = CType(resources.GetObject("mnuPrivateNotes.Icon"), System.Drawing.Icon)
        Me.mnuPrivateNotes.Name = "mnuPrivateNotes"
        Me.mnuPrivateNotes.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlF2)
        resources.ApplyResources(Me.mnuChat, "mnuChat")
        Me.mnuChat.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuChat.CanCustomize = False
        Me.mnuChat.Enabled = False
        Me.mnuChat.GlobalName = "mnuChat"
        Me.mnuChat.Icon = CType(resources.GetObject("mnuChat.Icon"), System.Drawing.Icon)
        Me.mnuChat.Name = "mnuChat"
        Me.mnuChat.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlF3)
        resources.ApplyResources(Me.mnuDockAll, "mnuDockAll")
        Me.mnuDockAll.BeginGroup = True
        Me.mnuDockAll.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuDockAll.CanCustomize = False
        Me.mnuDockAll.Enabled = False
        Me.mnuDockAll.Name = "mnuDockAll"
        resources.ApplyResources(Me.rbReview, "rbReview")
        Me.rbReview.AutoOverflowEnabled = False
        Me.rbReview.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbReview.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbReview.BackgroundMouseOverStyle.Class = ""
        Me.rbReview.BackgroundStyle.Class = ""
        Me.rbReview.CanCustomize = False
        Me.rbReview.ContainerControlProcessDialogKey = True
        Me.rbReview.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuReplay, Me.mnuFindText})
        Me.rbReview.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbReview.Name = "rbReview"
        Me.rbReview.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbReview.TitleStyle.Class = ""
        Me.rbReview.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbReview, resources.GetString("rbReview.ToolTip"))
        resources.ApplyResources(Me.mnuReplay, "mnuReplay")
        Me.mnuReplay.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuReplay.Enabled = False
        Me.mnuReplay.GlobalName = "mnuReplay"
        Me.mnuReplay.Image = CType(resources.GetObject("mnuReplay.Image"), System.Drawing.Image)
        Me.mnuReplay.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.mnuReplay.ImageSmall = CType(resources.GetObject("mnuReplay.ImageSmall"), System.Drawing.Image)
        Me.mnuReplay.KeyTips = "RP"
        Me.mnuReplay.Name = "mnuReplay"
        Me.mnuReplay.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlR)
        resources.ApplyResources(Me.mnuFindText, "mnuFindText")
        Me.mnuFindText.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuFindText.Enabled = False
        Me.mnuFindText.GlobalName = "mnuFindText"
        Me.mnuFindText.Image = CType(resources.GetObject("mnuFindText.Image"), System.Drawing.Image)
        Me.mnuFindText.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.mnuFindText.ImageSmall = CType(resources.GetObject("mnuFindText.ImageSmall"), System.Drawing.Image)
        Me.mnuFindText.KeyTips = "FD"
        Me.mnuFindText.Name = "mnuFindText"
        Me.mnuFindText.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlF)
        resources.ApplyResources(Me.rbNavigation, "rbNavigation")
        Me.rbNavigation.AutoOverflowEnabled = False
        Me.rbNavigation.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbNavigation.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbNavigation.BackgroundMouseOverStyle.Class = ""
        Me.rbNavigation.BackgroundStyle.Class = ""
        Me.rbNavigation.CanCustomize = False
        Me.rbNavigation.ContainerControlProcessDialogKey = True
        Me.rbNavigation.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuJumpToPanel, Me.bPin, Me.icNavigationVertical})
        Me.rbNavigation.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbNavigation.Name = "rbNavigation"
        Me.rbNavigation.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbNavigation.TitleStyle.Class = ""
        Me.rbNavigation.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbNavigation, resources.GetString("rbNavigation.ToolTip"))
        resources.ApplyResources(Me.mnuJumpToPanel, "mnuJumpToPanel")
        Me.mnuJumpToPanel.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuJumpToPanel.Enabled = False
        Me.mnuJumpToPanel.GlobalName = "mnuJumpToPanel"
        Me.mnuJumpToPanel.Image = CType(resources.GetObject("mnuJumpToPanel.Image"), System.Drawing.Image)
        Me.mnuJumpToPanel.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.mnuJumpToPanel.ImageSmall = CType(resources.GetObject("mnuJumpToPanel.ImageSmall"), System.Drawing.Image)
        Me.mnuJumpToPanel.KeyTips = "J"
        Me.mnuJumpToPanel.Name = "mnuJumpToPanel"
        Me.mnuJumpToPanel.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlJ)
        resources.ApplyResources(Me.bPin, "bPin")
        Me.bPin.GlobalName = "bPin"
        Me.bPin.Image = My.Resources.Resources.pinned32
        Me.bPin.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bPin.ImageSmall = My.Resources.Resources.pinned16
        Me.bPin.KeyTips = "S"
        Me.bPin.Name = "bPin"
        Me.icNavigationVertical.BackgroundStyle.Class = ""
        Me.icNavigationVertical.CanCustomize = False
        resources.ApplyResources(Me.icNavigationVertical, "icNavigationVertical")
        Me.icNavigationVertical.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.icNavigationVertical.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icNavigationVertical.Name = "icNavigationVertical"
        Me.icNavigationVertical.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblSync, Me.SyncContainer})
        Me.icNavigationVertical.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        Me.lblSync.CanCustomize = False
        resources.ApplyResources(Me.lblSync, "lblSync")
        Me.lblSync.Name = "lblSync"
        Me.lblSync.Visible = False
        Me.SyncContainer.BackgroundStyle.Class = ""
        Me.SyncContainer.CanCustomize = False
        resources.ApplyResources(Me.SyncContainer, "SyncContainer")
        Me.SyncContainer.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.SyncContainer.Name = "SyncContainer"
        Me.SyncContainer.Visible = False
        resources.ApplyResources(Me.rbScreen, "rbScreen")
        Me.rbScreen.AutoOverflowEnabled = False
        Me.rbScreen.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbScreen.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbScreen.BackgroundMouseOverStyle.Class = ""
        Me.rbScreen.BackgroundStyle.Class = ""
        Me.rbScreen.CanCustomize = False
        Me.rbScreen.ContainerControlProcessDialogKey = True
        Me.rbScreen.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bRefresh, Me.icZoom, Me.bFullScreen, Me.mnuProjectorMode, Me.mnuStartPage})
        Me.rbScreen.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbScreen.Name = "rbScreen"
        Me.rbScreen.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbScreen.TitleStyle.Class = ""
        Me.rbScreen.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbScreen, resources.GetString("rbScreen.ToolTip"))
        resources.ApplyResources(Me.bRefresh, "bRefresh")
        Me.bRefresh.Enabled = False
        Me.bRefresh.GlobalName = "bRefresh"
        Me.bRefresh.Image = CType(resources.GetObject("bRefresh.Image"), System.Drawing.Image)
        Me.bRefresh.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bRefresh.ImageSmall = CType(resources.GetObject("bRefresh.ImageSmall"), System.Drawing.Image)
        Me.bRefresh.KeyTips = "RF"
        Me.bRefresh.Name = "bRefresh"
        Me.bRefresh.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        Me.icZoom.BackgroundStyle.Class = ""
        Me.icZoom.CanCustomize = False
        resources.ApplyResources(Me.icZoom, "icZoom")
        Me.icZoom.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icZoom.Name = "icZoom"
        Me.icZoom.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblZoom, Me.cbZoom})
        Me.icZoom.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        Me.lblZoom.CanCustomize = False
        resources.ApplyResources(Me.lblZoom, "lblZoom")
        Me.lblZoom.Name = "lblZoom"
        resources.ApplyResources(Me.cbZoom, "cbZoom")
        Me.cbZoom.ComboWidth = 55
        Me.cbZoom.DropDownHeight = 106
        Me.cbZoom.Enabled = False
        Me.cbZoom.GlobalName = "cbZoom"
        Me.cbZoom.ItemHeight = 14
        Me.cbZoom.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2, Me.ComboItem3, Me.ComboItem4, Me.ComboItem5, Me.ComboItem6, Me.ComboItem7})
        Me.cbZoom.KeyTips = "Z"
        Me.cbZoom.Name = "cbZoom"
        resources.ApplyResources(Me.ComboItem1, "ComboItem1")
        resources.ApplyResources(Me.ComboItem2, "ComboItem2")
        resources.ApplyResources(Me.ComboItem3, "ComboItem3")
        resources.ApplyResources(Me.ComboItem4, "ComboItem4")
        resources.ApplyResources(Me.ComboItem5, "ComboItem5")
        resources.ApplyResources(Me.ComboItem6, "ComboItem6")
        resources.ApplyResources(Me.ComboItem7, "ComboItem7")
        resources.ApplyResources(Me.bFullScreen, "bFullScreen")
        Me.bFullScreen.GlobalName = "bFullScreen"
        Me.bFullScreen.Image = CType(resources.GetObject("bFullScreen.Image"), System.Drawing.Image)
        Me.bFullScreen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bFullScreen.ImageSmall = CType(resources.GetObject("bFullScreen.ImageSmall"), System.Drawing.Image)
        Me.bFullScreen.KeyTips = "FS"
        Me.bFullScreen.Name = "bFullScreen"
        Me.bFullScreen.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F11)
        resources.ApplyResources(Me.mnuProjectorMode, "mnuProjectorMode")
        Me.mnuProjectorMode.Enabled = False
        Me.mnuProjectorMode.GlobalName = "mnuProjectorMode"
        Me.mnuProjectorMode.Image = CType(resources.GetObject("mnuProjectorMode.Image"), System.Drawing.Image)
        Me.mnuProjectorMode.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.mnuProjectorMode.ImageSmall = CType(resources.GetObject("mnuProjectorMode.ImageSmall"), System.Drawing.Image)
        Me.mnuProjectorMode.KeyTips = "P"
        Me.mnuProjectorMode.Name = "mnuProjectorMode"
        Me.mnuProjectorMode.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftP)
        resources.ApplyResources(Me.mnuStartPage, "mnuStartPage")
        Me.mnuStartPage.GlobalName = "mnuStartPage"
        Me.mnuStartPage.Image = CType(resources.GetObject("mnuStartPage.Image"), System.Drawing.Image)
        Me.mnuStartPage.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.mnuStartPage.ImageSmall = CType(resources.GetObject("mnuStartPage.ImageSmall"), System.Drawing.Image)
        Me.mnuStartPage.KeyTips = "M"
        Me.mnuStartPage.Name = "mnuStartPage"
        Me.mnuStartPage.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F6)
        resources.ApplyResources(Me.rpTextEditing, "rpTextEditing")
        Me.rpTextEditing.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpTextEditing.Controls.Add(Me.rbTextEditing)
        Me.rpTextEditing.DefaultLayout = True
        Me.rpTextEditing.Name = "rpTextEditing"
        Me.rpTextEditing.Style.Class = ""
        Me.rpTextEditing.StyleMouseDown.Class = ""
        Me.rpTextEditing.StyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rpTextEditing, resources.GetString("rpTextEditing.ToolTip"))
        resources.ApplyResources(Me.rbTextEditing, "rbTextEditing")
        Me.rbTextEditing.AutoOverflowEnabled = False
        Me.rbTextEditing.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbTextEditing.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbTextEditing.BackgroundMouseOverStyle.Class = ""
        Me.rbTextEditing.BackgroundStyle.Class = ""
        Me.rbTextEditing.CanCustomize = False
        Me.rbTextEditing.ContainerControlProcessDialogKey = True
        Me.rbTextEditing.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bLeftJustify, Me.bCenterJustify, Me.bRightJustify, Me.bBold, Me.bItalic, Me.bUnderline, Me.bFontFamily, Me.bFontSize, Me.bStdBullet, Me.bNumberedList, Me.bLineSpacing, Me.bIndent, Me.bOutdent, Me.bColorTextEditing, Me.btnExitTextMode})
        Me.rbTextEditing.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbTextEditing.Name = "rbTextEditing"
        Me.rbTextEditing.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbTextEditing.TitleStyle.Class = ""
        Me.rbTextEditing.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbTextEditing, resources.GetString("rbTextEditing.ToolTip"))
        resources.ApplyResources(Me.bLeftJustify, "bLeftJustify")
        Me.bLeftJustify.Enabled = False
        Me.bLeftJustify.GlobalName = "bLeftJustify"
        Me.bLeftJustify.Image = CType(resources.GetObject("bLeftJustify.Image"), System.Drawing.Image)
        Me.bLeftJustify.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bLeftJustify.ImageSmall = CType(resources.GetObject("bLeftJustify.ImageSmall"), System.Drawing.Image)
        Me.bLeftJustify.KeyTips = "AL"
        Me.bLeftJustify.Name = "bLeftJustify"
        resources.ApplyResources(Me.bCenterJustify, "bCenterJustify")
        Me.bCenterJustify.Enabled = False
        Me.bCenterJustify.GlobalName = "bCenterJustify"
        Me.bCenterJustify.Image = CType(resources.GetObject("bCenterJustify.Image"), System.Drawing.Image)
        Me.bCenterJustify.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bCenterJustify.ImageSmall = CType(resources.GetObject("bCenterJustify.ImageSmall"), System.Drawing.Image)
        Me.bCenterJustify.KeyTips = "AC"
        Me.bCenterJustify.Name = "bCenterJustify"
        resources.ApplyResources(Me.bRightJustify, "bRightJustify")
        Me.bRightJustify.Enabled = False
        Me.bRightJustify.GlobalName = "bRightJustify"
        Me.bRightJustify.Image = CType(resources.GetObject("bRightJustify.Image"), System.Drawing.Image)
        Me.bRightJustify.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bRightJustify.ImageSmall = CType(resources.GetObject("bRightJustify.ImageSmall"), System.Drawing.Image)
        Me.bRightJustify.KeyTips = "AR"
        Me.bRightJustify.Name = "bRightJustify"
        resources.ApplyResources(Me.bBold, "bBold")
        Me.bBold.BeginGroup = True
        Me.bBold.Enabled = False
        Me.bBold.GlobalName = "bBold"
        Me.bBold.Image = CType(resources.GetObject("bBold.Image"), System.Drawing.Image)
        Me.bBold.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bBold.ImageSmall = CType(resources.GetObject("bBold.ImageSmall"), System.Drawing.Image)
        Me.bBold.KeyTips = "1"
        Me.bBold.Name = "bBold"
        resources.ApplyResources(Me.bItalic, "bItalic")
        Me.bItalic.Enabled = False
        Me.bItalic.GlobalName = "bItalic"
        Me.bItalic.Image = CType(resources.GetObject("bItalic.Image"), System.Drawing.Image)
        Me.bItalic.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bItalic.ImageSmall = CType(resources.GetObject("bItalic.ImageSmall"), System.Drawing.Image)
        Me.bItalic.KeyTips = "2"
        Me.bItalic.Name = "bItalic"
        resources.ApplyResources(Me.bUnderline, "bUnderline")
        Me.bUnderline.Enabled = False
        Me.bUnderline.GlobalName = "bUnderline"
        Me.bUnderline.Image = CType(resources.GetObject("bUnderline.Image"), System.Drawing.Image)
        Me.bUnderline.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bUnderline.ImageSmall = CType(resources.GetObject("bUnderline.ImageSmall"), System.Drawing.Image)
        Me.bUnderline.KeyTips = "3"
        Me.bUnderline.Name = "bUnderline"
        Me.bFontFamily.BeginGroup = True
        resources.ApplyResources(Me.bFontFamily, "bFontFamily")
        Me.bFontFamily.ComboWidth = 152
        Me.bFontFamily.DropDownHeight = 463
        Me.bFontFamily.DropDownWidth = 220
        Me.bFontFamily.Enabled = False
        Me.bFontFamily.GlobalName = "bFontFamily"
        Me.bFontFamily.ItemHeight = 14
        Me.bFontFamily.KeyTips = "FF"
        Me.bFontFamily.Name = "bFontFamily"
        resources.ApplyResources(Me.bFontSize, "bFontSize")
        Me.bFontSize.ComboWidth = 52
        Me.bFontSize.DropDownHeight = 106
        Me.bFontSize.Enabled = False
        Me.bFontSize.GlobalName = "bFontSize"
        Me.bFontSize.ItemHeight = 14
        Me.bFontSize.Items.AddRange(New Object() {Me.ComboItem8, Me.ComboItem9, Me.ComboItem10, Me.ComboItem11, Me.ComboItem12, Me.ComboItem13, Me.ComboItem14, Me.ComboItem15, Me.ComboItem16, Me.ComboItem17, Me.ComboItem18, Me.ComboItem19, Me.ComboItem22, Me.ComboItem20, Me.ComboItem21})
        Me.bFontSize.KeyTips = "FS"
        Me.bFontSize.Name = "bFontSize"
        resources.ApplyResources(Me.ComboItem8, "ComboItem8")
        resources.ApplyResources(Me.ComboItem9, "ComboItem9")
        resources.ApplyResources(Me.ComboItem10, "ComboItem10")
        resources.ApplyResources(Me.ComboItem11, "ComboItem11")
        resources.ApplyResources(Me.ComboItem12, "ComboItem12")
        resources.ApplyResources(Me.ComboItem13, "ComboItem13")
        resources.ApplyResources(Me.ComboItem14, "ComboItem14")
        resources.ApplyResources(Me.ComboItem15, "ComboItem15")
        resources.ApplyResources(Me.ComboItem16, "ComboItem16")
        resources.ApplyResources(Me.ComboItem17, "ComboItem17")
        resources.ApplyResources(Me.ComboItem18, "ComboItem18")
        resources.ApplyResources(Me.ComboItem19, "ComboItem19")
        resources.ApplyResources(Me.ComboItem22, "ComboItem22")
        resources.ApplyResources(Me.ComboItem20, "ComboItem20")
        resources.ApplyResources(Me.ComboItem21, "ComboItem21")
        resources.ApplyResources(Me.bStdBullet, "bStdBullet")
        Me.bStdBullet.Enabled = False
        Me.bStdBullet.GlobalName = "bStdBullet"
        Me.bStdBullet.Image = CType(resources.GetObject("bStdBullet.Image"), System.Drawing.Image)
        Me.bStdBullet.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bStdBullet.ImageSmall = CType(resources.GetObject("bStdBullet.ImageSmall"), System.Drawing.Image)
        Me.bStdBullet.KeyTips = "U"
        Me.bStdBullet.Name = "bStdBullet"
        resources.ApplyResources(Me.bNumberedList, "bNumberedList")
        Me.bNumberedList.Enabled = False
        Me.bNumberedList.GlobalName = "bNumberedList"
        Me.bNumberedList.Image = CType(resources.GetObject("bNumberedList.Image"), System.Drawing.Image)
        Me.bNumberedList.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bNumberedList.ImageSmall = CType(resources.GetObject("bNumberedList.ImageSmall"), System.Drawing.Image)
        Me.bNumberedList.KeyTips = "N"
        Me.bNumberedList.Name = "bNumberedList"
        resources.ApplyResources(Me.bLineSpacing, "bLineSpacing")
        Me.bLineSpacing.AutoExpandOnClick = True
        Me.bLineSpacing.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bLineSpacing.Enabled = False
        Me.bLineSpacing.GlobalName = "bLineSpacing"
        Me.bLineSpacing.Image = CType(resources.GetObject("bLineSpacing.Image"), System.Drawing.Image)
        Me.bLineSpacing.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bLineSpacing.ImageSmall = CType(resources.GetObject("bLineSpacing.ImageSmall"), System.Drawing.Image)
        Me.bLineSpacing.KeyTips = "K"
        Me.bLineSpacing.Name = "bLineSpacing"
        Me.bLineSpacing.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bLine1, Me.bLine15, Me.bLine2})
        resources.ApplyResources(Me.bLine1, "bLine1")
        Me.bLine1.CanCustomize = False
        Me.bLine1.GlobalName = "bLine1"
        Me.bLine1.Name = "bLine1"
        resources.ApplyResources(Me.bLine15, "bLine15")
        Me.bLine15.CanCustomize = False
        Me.bLine15.GlobalName = "bLine15"
        Me.bLine15.Name = "bLine15"
        resources.ApplyResources(Me.bLine2, "bLine2")
        Me.bLine2.CanCustomize = False
        Me.bLine2.GlobalName = "bLine2"
        Me.bLine2.Name = "bLine2"
        resources.ApplyResources(Me.bIndent, "bIndent")
        Me.bIndent.Enabled = False
        Me.bIndent.GlobalName = "bIndent"
        Me.bIndent.Image = CType(resources.GetObject("bIndent.Image"), System.Drawing.Image)
        Me.bIndent.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bIndent.ImageSmall = CType(resources.GetObject("bIndent.ImageSmall"), System.Drawing.Image)
        Me.bIndent.KeyTips = "AI"
        Me.bIndent.Name = "bIndent"
        resources.ApplyResources(Me.bOutdent, "bOutdent")
        Me.bOutdent.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bOutdent.Enabled = False
        Me.bOutdent.GlobalName = "bOutdent"
        Me.bOutdent.Image = CType(resources.GetObject("bOutdent.Image"), System.Drawing.Image)
        Me.bOutdent.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bOutdent.ImageSmall = CType(resources.GetObject("bOutdent.ImageSmall"), System.Drawing.Image)
        Me.bOutdent.KeyTips = "AO"
        Me.bOutdent.Name = "bOutdent"
        resources.ApplyResources(Me.bColorTextEditing, "bColorTextEditing")
        Me.bColorTextEditing.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bColorTextEditing.Enabled = False
        Me.bColorTextEditing.GlobalName = "bColor"
        Me.bColorTextEditing.Image = My.Resources.Resources.colorthickness_black32
        Me.bColorTextEditing.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bColorTextEditing.ImageSmall = My.Resources.Resources.colorthickness_black16
        Me.bColorTextEditing.KeyTips = "FC"
        Me.bColorTextEditing.Name = "bColorTextEditing"
        Me.bColorTextEditing.SplitButton = True
        Me.bColorTextEditing.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblUsertypeTextEditing, Me.btnUsertypeTextEditing})
        Me.lblUsertypeTextEditing.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblUsertypeTextEditing.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblUsertypeTextEditing.CanCustomize = False
        resources.ApplyResources(Me.lblUsertypeTextEditing, "lblUsertypeTextEditing")
        Me.lblUsertypeTextEditing.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblUsertypeTextEditing.Name = "lblUsertypeTextEditing"
        Me.lblUsertypeTextEditing.PaddingBottom = 1
        Me.lblUsertypeTextEditing.PaddingLeft = 10
        Me.lblUsertypeTextEditing.PaddingTop = 1
        Me.lblUsertypeTextEditing.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.btnUsertypeTextEditing, "btnUsertypeTextEditing")
        Me.btnUsertypeTextEditing.CanCustomize = False
        Me.btnUsertypeTextEditing.GlobalName = "mnuUsertype"
        Me.btnUsertypeTextEditing.Name = "btnUsertypeTextEditing"
        Me.btnUsertypeTextEditing.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuModeratorTextEditing, Me.mnuParticipantTextEditing})
        resources.ApplyResources(Me.mnuModeratorTextEditing, "mnuModeratorTextEditing")
        Me.mnuModeratorTextEditing.CanCustomize = False
        Me.mnuModeratorTextEditing.GlobalName = "mnuModerator"
        Me.mnuModeratorTextEditing.Name = "mnuModeratorTextEditing"
        resources.ApplyResources(Me.mnuParticipantTextEditing, "mnuParticipantTextEditing")
        Me.mnuParticipantTextEditing.CanCustomize = False
        Me.mnuParticipantTextEditing.GlobalName = "mnuParticipant"
        Me.mnuParticipantTextEditing.Name = "mnuParticipantTextEditing"
        resources.ApplyResources(Me.btnExitTextMode, "btnExitTextMode")
        Me.btnExitTextMode.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnExitTextMode.Enabled = False
        Me.btnExitTextMode.GlobalName = "btnExitTextMode"
        Me.btnExitTextMode.Image = CType(resources.GetObject("btnExitTextMode.Image"), System.Drawing.Image)
        Me.btnExitTextMode.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnExitTextMode.ImageSmall = CType(resources.GetObject("btnExitTextMode.ImageSmall"), System.Drawing.Image)
        Me.btnExitTextMode.KeyTips = "E"
        Me.btnExitTextMode.Name = "btnExitTextMode"
        Me.btnExitTextMode.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.rpEmbeddedPollEditing, "rpEmbeddedPollEditing")
        Me.rpEmbeddedPollEditing.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpEmbeddedPollEditing.Controls.Add(Me.rbEmbeddedPollEditing)
        Me.rpEmbeddedPollEditing.DefaultLayout = True
        Me.rpEmbeddedPollEditing.Name = "rpEmbeddedPollEditing"
        Me.rpEmbeddedPollEditing.Style.Class = ""
        Me.rpEmbeddedPollEditing.StyleMouseDown.Class = ""
        Me.rpEmbeddedPollEditing.StyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rpEmbeddedPollEditing, resources.GetString("rpEmbeddedPollEditing.ToolTip"))
        resources.ApplyResources(Me.rbEmbeddedPollEditing, "rbEmbeddedPollEditing")
        Me.rbEmbeddedPollEditing.AutoOverflowEnabled = False
        Me.rbEmbeddedPollEditing.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbEmbeddedPollEditing.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbEmbeddedPollEditing.BackgroundMouseOverStyle.Class = ""
        Me.rbEmbeddedPollEditing.BackgroundStyle.Class = ""
        Me.rbEmbeddedPollEditing.CanCustomize = False
        Me.rbEmbeddedPollEditing.ContainerControlProcessDialogKey = True
        Me.rbEmbeddedPollEditing.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnEditEmbeddedPoll, Me.btnPollFontSize, Me.btnColorPoll})
        Me.rbEmbeddedPollEditing.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbEmbeddedPollEditing.Name = "rbEmbeddedPollEditing"
        Me.rbEmbeddedPollEditing.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbEmbeddedPollEditing.TitleStyle.Class = ""
        Me.rbEmbeddedPollEditing.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbEmbeddedPollEditing, resources.GetString("rbEmbeddedPollEditing.ToolTip"))
        resources.ApplyResources(Me.btnEditEmbeddedPoll, "btnEditEmbeddedPoll")
        Me.btnEditEmbeddedPoll.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnEditEmbeddedPoll.GlobalName = "btnEditEmbeddedPoll"
        Me.btnEditEmbeddedPoll.Image = CType(resources.GetObject("btnEditEmbeddedPoll.Image"), System.Drawing.Image)
        Me.btnEditEmbeddedPoll.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnEditEmbeddedPoll.KeyTips = "PO"
        Me.btnEditEmbeddedPoll.Name = "btnEditEmbeddedPoll"
        Me.btnPollFontSize.AlwaysShowCaption = True
        resources.ApplyResources(Me.btnPollFontSize, "btnPollFontSize")
    End Sub

End Class
