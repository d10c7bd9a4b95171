Partial Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart7()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiNORDEDOR))
        '
        'btnPollFontSize
        '
        Me.btnPollFontSize.ComboWidth = 52
        Me.btnPollFontSize.DropDownHeight = 106
        Me.btnPollFontSize.Enabled = False
        Me.btnPollFontSize.GlobalName = "btnPollFontSize"
        Me.btnPollFontSize.ItemHeight = 14
        Me.btnPollFontSize.Items.AddRange(New Object() {Me.ComboItem8, Me.ComboItem9, Me.ComboItem10, Me.ComboItem11, Me.ComboItem12, Me.ComboItem13, Me.ComboItem14, Me.ComboItem15, Me.ComboItem16, Me.ComboItem17, Me.ComboItem18, Me.ComboItem19, Me.ComboItem22, Me.ComboItem20, Me.ComboItem21})
        Me.btnPollFontSize.KeyTips = "FS"
        Me.btnPollFontSize.Name = "btnPollFontSize"
        '
        'btnColorPoll
        '
        resources.ApplyResources(Me.btnColorPoll, "btnColorPoll")
        Me.btnColorPoll.AutoExpandOnClick = True
        Me.btnColorPoll.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnColorPoll.GlobalName = "btnColorPoll"
        Me.btnColorPoll.Image = CType(resources.GetObject("btnColorPoll.Image"), System.Drawing.Image)
        Me.btnColorPoll.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnColorPoll.KeyTips = "C"
        Me.btnColorPoll.Name = "btnColorPoll"
        Me.btnColorPoll.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblColorPollLabel})
        '
        'lblColorPollLabel
        '
        Me.lblColorPollLabel.CanCustomize = False
        resources.ApplyResources(Me.lblColorPollLabel, "lblColorPollLabel")
        Me.lblColorPollLabel.Enabled = False
        Me.lblColorPollLabel.Name = "lblColorPollLabel"
        '
        'rpBrowser
        '
        resources.ApplyResources(Me.rpBrowser, "rpBrowser")
        Me.rpBrowser.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpBrowser.Controls.Add(Me.rbBrowser)
        Me.rpBrowser.Name = "rpBrowser"
        Me.rpBrowser.Style.Class = ""
        Me.rpBrowser.StyleMouseDown.Class = ""
        Me.rpBrowser.StyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rpBrowser, resources.GetString("rpBrowser.ToolTip"))
        '
        'rbBrowser
        '
        resources.ApplyResources(Me.rbBrowser, "rbBrowser")
        Me.rbBrowser.AutoOverflowEnabled = True
        Me.rbBrowser.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbBrowser.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbBrowser.BackgroundMouseOverStyle.Class = ""
        Me.rbBrowser.BackgroundStyle.Class = ""
        Me.rbBrowser.CanCustomize = False
        Me.rbBrowser.ContainerControlProcessDialogKey = True
        Me.rbBrowser.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bNewWebPage, Me.bCaptureWebPage, Me.bCommitWebPage, Me.btnPartBrowsing, Me.bBackWebPage})
        Me.rbBrowser.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbBrowser.Name = "rbBrowser"
        Me.rbBrowser.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbBrowser.TitleStyle.Class = ""
        Me.rbBrowser.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbBrowser, resources.GetString("rbBrowser.ToolTip"))
        '
        'bNewWebPage
        '
        resources.ApplyResources(Me.bNewWebPage, "bNewWebPage")
        Me.bNewWebPage.GlobalName = "bNewWebPage"
        Me.bNewWebPage.Image = CType(resources.GetObject("bNewWebPage.Image"), System.Drawing.Image)
        Me.bNewWebPage.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bNewWebPage.ImageSmall = CType(resources.GetObject("bNewWebPage.ImageSmall"), System.Drawing.Image)
        Me.bNewWebPage.KeyTips = "N"
        Me.bNewWebPage.Name = "bNewWebPage"
        '
        'bCaptureWebPage
        '
        resources.ApplyResources(Me.bCaptureWebPage, "bCaptureWebPage")
        Me.bCaptureWebPage.GlobalName = "bCaptureWebPage"
        Me.bCaptureWebPage.Image = CType(resources.GetObject("bCaptureWebPage.Image"), System.Drawing.Image)
        Me.bCaptureWebPage.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bCaptureWebPage.ImageSmall = CType(resources.GetObject("bCaptureWebPage.ImageSmall"), System.Drawing.Image)
        Me.bCaptureWebPage.KeyTips = "CA"
        Me.bCaptureWebPage.Name = "bCaptureWebPage"
        '
        'bCommitWebPage
        '
        resources.ApplyResources(Me.bCommitWebPage, "bCommitWebPage")
        Me.bCommitWebPage.GlobalName = "bCommitWebPage"
        Me.bCommitWebPage.Image = CType(resources.GetObject("bCommitWebPage.Image"), System.Drawing.Image)
        Me.bCommitWebPage.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bCommitWebPage.ImageSmall = CType(resources.GetObject("bCommitWebPage.ImageSmall"), System.Drawing.Image)
        Me.bCommitWebPage.KeyTips = "CM"
        Me.bCommitWebPage.Name = "bCommitWebPage"
        '
        'btnPartBrowsing
        '
        resources.ApplyResources(Me.btnPartBrowsing, "btnPartBrowsing")
        Me.btnPartBrowsing.Checked = True
        Me.btnPartBrowsing.GlobalName = "bPartBrowsing"
        Me.btnPartBrowsing.Image = My.Resources.Resources.allowparticipant32
        Me.btnPartBrowsing.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnPartBrowsing.ImageSmall = My.Resources.Resources.allowparticipant16
        Me.btnPartBrowsing.KeyTips = "BR"
        Me.btnPartBrowsing.Name = "btnPartBrowsing"
        '
        'bBackWebPage
        '
        resources.ApplyResources(Me.bBackWebPage, "bBackWebPage")
        Me.bBackWebPage.GlobalName = "bBackWebPage"
        Me.bBackWebPage.Image = CType(resources.GetObject("bBackWebPage.Image"), System.Drawing.Image)
        Me.bBackWebPage.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bBackWebPage.ImageSmall = CType(resources.GetObject("bBackWebPage.ImageSmall"), System.Drawing.Image)
        Me.bBackWebPage.KeyTips = "B"
        Me.bBackWebPage.Name = "bBackWebPage"
        '
        'rpRTDS
        '
        resources.ApplyResources(Me.rpRTDS, "rpRTDS")
        Me.rpRTDS.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpRTDS.Controls.Add(Me.rbRC)
        Me.rpRTDS.Controls.Add(Me.rbRTDS)
        Me.rpRTDS.Name = "rpRTDS"
        Me.rpRTDS.Style.Class = ""
        Me.rpRTDS.StyleMouseDown.Class = ""
        Me.rpRTDS.StyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rpRTDS, resources.GetString("rpRTDS.ToolTip"))
        '
        'rbRC
        '
        resources.ApplyResources(Me.rbRC, "rbRC")
        Me.rbRC.AutoOverflowEnabled = True
        Me.rbRC.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbRC.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbRC.BackgroundMouseOverStyle.Class = ""
        Me.rbRC.BackgroundStyle.Class = ""
        Me.rbRC.ContainerControlProcessDialogKey = True
        Me.rbRC.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.rbRC.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnRC})
        Me.rbRC.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbRC.Name = "rbRC"
        Me.rbRC.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbRC.TitleStyle.Class = ""
        Me.rbRC.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbRC, resources.GetString("rbRC.ToolTip"))
        '
        'btnRC
        '
        resources.ApplyResources(Me.btnRC, "btnRC")
        Me.btnRC.CanCustomize = False
        Me.btnRC.GlobalName = "btnRC"
        Me.btnRC.Image = CType(resources.GetObject("btnRC.Image"), System.Drawing.Image)
        Me.btnRC.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnRC.KeyTips = "R"
        Me.btnRC.Name = "btnRC"
        Me.btnRC.SubItemsExpandWidth = 14
        '
        'rbRTDS
        '
        resources.ApplyResources(Me.rbRTDS, "rbRTDS")
        Me.rbRTDS.AutoOverflowEnabled = True
        Me.rbRTDS.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbRTDS.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbRTDS.BackgroundMouseOverStyle.Class = ""
        Me.rbRTDS.BackgroundStyle.Class = ""
        Me.rbRTDS.ContainerControlProcessDialogKey = True
        Me.rbRTDS.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.rbRTDS.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnRSStop, Me.btnRSCapture})
        Me.rbRTDS.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbRTDS.Name = "rbRTDS"
        Me.rbRTDS.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbRTDS.TitleStyle.Class = ""
        Me.rbRTDS.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbRTDS, resources.GetString("rbRTDS.ToolTip"))
        '
        'btnRSStop
        '
        resources.ApplyResources(Me.btnRSStop, "btnRSStop")
        Me.btnRSStop.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnRSStop.CanCustomize = False
        Me.btnRSStop.GlobalName = "btnRSStop"
        Me.btnRSStop.Image = My.Resources.Resources.icon32a
        Me.btnRSStop.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnRSStop.KeyTips = "S"
        Me.btnRSStop.Name = "btnRSStop"
        Me.btnRSStop.SubItemsExpandWidth = 14
        '
        'btnRSCapture
        '
        resources.ApplyResources(Me.btnRSCapture, "btnRSCapture")
        Me.btnRSCapture.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnRSCapture.CanCustomize = False
        Me.btnRSCapture.GlobalName = "btnRSCapture"
        Me.btnRSCapture.Image = My.Resources.Resources.icon32a
        Me.btnRSCapture.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnRSCapture.KeyTips = "C"
        Me.btnRSCapture.Name = "btnRSCapture"
        Me.btnRSCapture.SubItemsExpandWidth = 14
        '
        'rtabHome
        '
        resources.ApplyResources(Me.rtabHome, "rtabHome")
        Me.rtabHome.Checked = True
        Me.rtabHome.Name = "rtabHome"
        Me.rtabHome.Panel = Me.rpHome
        '
        'rtabAuthoring1
        '
        resources.ApplyResources(Me.rtabAuthoring1, "rtabAuthoring1")
        Me.rtabAuthoring1.KeyTips = "I"
        Me.rtabAuthoring1.Name = "rtabAuthoring1"
        Me.rtabAuthoring1.Panel = Me.rpAuthoring1
        '
        'x
        '
        resources.ApplyResources(Me.x, "x")
        Me.x.KeyTips = "AU"
        Me.x.Name = "x"
        Me.x.Panel = Me.rpAuthoring2
        '
        'rTabAnimation
        '
        resources.ApplyResources(Me.rTabAnimation, "rTabAnimation")
        Me.rTabAnimation.KeyTips = "AN"
        Me.rTabAnimation.Name = "rTabAnimation"
        Me.rTabAnimation.Panel = Me.rpAnimation
        '
        'rtabVision1
        '
        resources.ApplyResources(Me.rtabVision1, "rtabVision1")
        Me.rtabVision1.KeyTips = "D"
        Me.rtabVision1.Name = "rtabVision1"
        Me.rtabVision1.Panel = Me.rpVision1
        Me.rtabVision1.Visible = False
        '
        'rtabVision2
        '
        resources.ApplyResources(Me.rtabVision2, "rtabVision2")
        Me.rtabVision2.KeyTips = "S"
        Me.rtabVision2.Name = "rtabVision2"
        Me.rtabVision2.Panel = Me.rpVision2
        Me.rtabVision2.Visible = False
        '
        'rtabMonitor
        '
        resources.ApplyResources(Me.rtabMonitor, "rtabMonitor")
        Me.rtabMonitor.KeyTips = "M"
        Me.rtabMonitor.Name = "rtabMonitor"
        Me.rtabMonitor.Panel = Me.rpMonitor
        Me.rtabMonitor.Visible = False
        '
        'rtabView
        '
        resources.ApplyResources(Me.rtabView, "rtabView")
        Me.rtabView.KeyTips = "V"
        Me.rtabView.Name = "rtabView"
        Me.rtabView.Panel = Me.rpView
        '
        'rtabTextEditing
        '
        resources.ApplyResources(Me.rtabTextEditing, "rtabTextEditing")
        Me.rtabTextEditing.Group = Me.rtabGroupTextEditing
        Me.rtabTextEditing.KeyTips = "T"
        Me.rtabTextEditing.Name = "rtabTextEditing"
        Me.rtabTextEditing.Panel = Me.rpTextEditing
        Me.rtabTextEditing.Visible = False
        '
        'rtabGroupTextEditing
        '
        Me.rtabGroupTextEditing.Color = CType(2, DevComponents.DotNetBar.eRibbonTabGroupColor)
        resources.ApplyResources(Me.rtabGroupTextEditing, "rtabGroupTextEditing")
        Me.rtabGroupTextEditing.Name = "rtabGroupTextEditing"
        '
        '
        '
        Me.rtabGroupTextEditing.Style.BackColor = System.Drawing.Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.rtabGroupTextEditing.Style.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.rtabGroupTextEditing.Style.BackColorGradientAngle = 90
        Me.rtabGroupTextEditing.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupTextEditing.Style.BorderBottomWidth = 1
        Me.rtabGroupTextEditing.Style.BorderColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(59, Byte), Integer))
        Me.rtabGroupTextEditing.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupTextEditing.Style.BorderLeftWidth = 1
        Me.rtabGroupTextEditing.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupTextEditing.Style.BorderRightWidth = 1
        Me.rtabGroupTextEditing.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupTextEditing.Style.BorderTopWidth = 1
        Me.rtabGroupTextEditing.Style.Class = ""
        Me.rtabGroupTextEditing.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.rtabGroupTextEditing.Style.TextColor = System.Drawing.Color.White
        Me.rtabGroupTextEditing.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.rtabGroupTextEditing.Style.TextShadowColor = System.Drawing.Color.Black
        Me.rtabGroupTextEditing.Style.TextShadowOffset = New System.Drawing.Point(1, 1)
        '
        'rtabEmbeddedPollEditing
        '
        resources.ApplyResources(Me.rtabEmbeddedPollEditing, "rtabEmbeddedPollEditing")
        Me.rtabEmbeddedPollEditing.Group = Me.rtabGroupEmbeddedPoll
        Me.rtabEmbeddedPollEditing.KeyTips = "E"
        Me.rtabEmbeddedPollEditing.Name = "rtabEmbeddedPollEditing"
        Me.rtabEmbeddedPollEditing.Panel = Me.rpEmbeddedPollEditing
        Me.rtabEmbeddedPollEditing.Visible = False
        '
        'rtabGroupEmbeddedPoll
        '
        Me.rtabGroupEmbeddedPoll.Color = CType(2, DevComponents.DotNetBar.eRibbonTabGroupColor)
        resources.ApplyResources(Me.rtabGroupEmbeddedPoll, "rtabGroupEmbeddedPoll")
        Me.rtabGroupEmbeddedPoll.Name = "rtabGroupEmbeddedPoll"
        '
        '
        '
        Me.rtabGroupEmbeddedPoll.Style.BackColor = System.Drawing.Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.rtabGroupEmbeddedPoll.Style.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.rtabGroupEmbeddedPoll.Style.BackColorGradientAngle = 90
        Me.rtabGroupEmbeddedPoll.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupEmbeddedPoll.Style.BorderBottomWidth = 1
        Me.rtabGroupEmbeddedPoll.Style.BorderColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(59, Byte), Integer))
        Me.rtabGroupEmbeddedPoll.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupEmbeddedPoll.Style.BorderLeftWidth = 1
        Me.rtabGroupEmbeddedPoll.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupEmbeddedPoll.Style.BorderRightWidth = 1
        Me.rtabGroupEmbeddedPoll.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupEmbeddedPoll.Style.BorderTopWidth = 1
        Me.rtabGroupEmbeddedPoll.Style.Class = ""
        Me.rtabGroupEmbeddedPoll.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.rtabGroupEmbeddedPoll.Style.TextColor = System.Drawing.Color.White
        Me.rtabGroupEmbeddedPoll.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.rtabGroupEmbeddedPoll.Style.TextShadowColor = System.Drawing.Color.Black
        Me.rtabGroupEmbeddedPoll.Style.TextShadowOffset = New System.Drawing.Point(1, 1)
        '
        'rtabBrowser
        '
        resources.ApplyResources(Me.rtabBrowser, "rtabBrowser")
        Me.rtabBrowser.Group = Me.rtabGroupBrowser
        Me.rtabBrowser.KeyTips = "B"
        Me.rtabBrowser.Name = "rtabBrowser"
        Me.rtabBrowser.Panel = Me.rpBrowser
        Me.rtabBrowser.Visible = False
        '
        'rtabGroupBrowser
        '
        Me.rtabGroupBrowser.Color = CType(3, DevComponents.DotNetBar.eRibbonTabGroupColor)
        resources.ApplyResources(Me.rtabGroupBrowser, "rtabGroupBrowser")
        Me.rtabGroupBrowser.Name = "rtabGroupBrowser"
        '
        '
        '
        Me.rtabGroupBrowser.Style.BackColor = System.Drawing.Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.rtabGroupBrowser.Style.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.rtabGroupBrowser.Style.BackColorGradientAngle = 90
        Me.rtabGroupBrowser.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupBrowser.Style.BorderBottomWidth = 1
        Me.rtabGroupBrowser.Style.BorderColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(59, Byte), Integer))
        Me.rtabGroupBrowser.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupBrowser.Style.BorderLeftWidth = 1
        Me.rtabGroupBrowser.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupBrowser.Style.BorderRightWidth = 1
        Me.rtabGroupBrowser.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupBrowser.Style.BorderTopWidth = 1
        Me.rtabGroupBrowser.Style.Class = ""
        Me.rtabGroupBrowser.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.rtabGroupBrowser.Style.TextColor = System.Drawing.Color.White
        Me.rtabGroupBrowser.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.rtabGroupBrowser.Style.TextShadowColor = System.Drawing.Color.Black
        Me.rtabGroupBrowser.Style.TextShadowOffset = New System.Drawing.Point(1, 1)
        '
        'rtabRTDS
        '
        resources.ApplyResources(Me.rtabRTDS, "rtabRTDS")
        Me.rtabRTDS.Group = Me.rtabGroupRTS
        Me.rtabRTDS.KeyTips = "L"
        Me.rtabRTDS.Name = "rtabRTDS"
        Me.rtabRTDS.Panel = Me.rpRTDS
        Me.rtabRTDS.Visible = False
        '
        'rtabGroupRTS
        '
        resources.ApplyResources(Me.rtabGroupRTS, "rtabGroupRTS")
        Me.rtabGroupRTS.Name = "rtabGroupRTS"
        '
        '
        '
        Me.rtabGroupRTS.Style.BackColor = System.Drawing.Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.rtabGroupRTS.Style.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.rtabGroupRTS.Style.BackColorGradientAngle = 90
        Me.rtabGroupRTS.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupRTS.Style.BorderBottomWidth = 1
        Me.rtabGroupRTS.Style.BorderColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(59, Byte), Integer))
        Me.rtabGroupRTS.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupRTS.Style.BorderLeftWidth = 1
        Me.rtabGroupRTS.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupRTS.Style.BorderRightWidth = 1
        Me.rtabGroupRTS.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.rtabGroupRTS.Style.BorderTopWidth = 1
        Me.rtabGroupRTS.Style.Class = ""
        Me.rtabGroupRTS.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.rtabGroupRTS.Style.TextColor = System.Drawing.Color.White
        Me.rtabGroupRTS.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.rtabGroupRTS.Style.TextShadowColor = System.Drawing.Color.Black
        Me.rtabGroupRTS.Style.TextShadowOffset = New System.Drawing.Point(1, 1)
        '
        'mnuContents
        '
        resources.ApplyResources(Me.mnuContents, "mnuContents")
        Me.mnuContents.GlobalName = "mnuContents"
        Me.mnuContents.Image = CType(resources.GetObject("mnuContents.Image"), System.Drawing.Image)
        Me.mnuContents.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.mnuContents.Name = "mnuContents"
        Me.mnuContents.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        '
        'Office2007StartButton1
        '
        resources.ApplyResources(Me.Office2007StartButton1, "Office2007StartButton1")
        Me.Office2007StartButton1.AutoExpandOnClick = True
        Me.Office2007StartButton1.CanCustomize = False
        Me.Office2007StartButton1.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.Office2007StartButton1.Image = CType(resources.GetObject("Office2007StartButton1.Image"), System.Drawing.Image)
        Me.Office2007StartButton1.ImagePaddingHorizontal = 2
        Me.Office2007StartButton1.ImagePaddingVertical = 2
        Me.Office2007StartButton1.Name = "Office2007StartButton1"
        Me.Office2007StartButton1.ShowSubItems = False
        Me.Office2007StartButton1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer1})
        '
        'ItemContainer1
        '
        Me.ItemContainer1.BackgroundStyle.Class = "RibbonFileMenuContainer"
        Me.ItemContainer1.CanCustomize = False
        resources.ApplyResources(Me.ItemContainer1, "ItemContainer1")
        Me.ItemContainer1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer2, Me.ItemContainer5})
        '
        'ItemContainer2
        '
        Me.ItemContainer2.BackgroundStyle.Class = "RibbonFileMenuTwoColumnContainer"
        resources.ApplyResources(Me.ItemContainer2, "ItemContainer2")
        Me.ItemContainer2.ItemSpacing = 0
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer3, Me.icRecentDocs})
        '
        'ItemContainer3
        '
        Me.ItemContainer3.BackgroundStyle.Class = "RibbonFileMenuColumnOneContainer"
        resources.ApplyResources(Me.ItemContainer3, "ItemContainer3")
        Me.ItemContainer3.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer3.MinimumSize = New System.Drawing.Size(120, 0)
        Me.ItemContainer3.Name = "ItemContainer3"
        Me.ItemContainer3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bNewNotebook, Me.bOpen, Me.bSave, Me.mnuSaveAs, Me.mnuCurrentNotebookMenu, Me.mnuSignOn, Me.mnuSignOff, Me.mnuPrint, Me.mnuCloseNotebook, Me.mnuCloseAllNotebooks})
        '
        'bNewNotebook
        '
        resources.ApplyResources(Me.bNewNotebook, "bNewNotebook")
        Me.bNewNotebook.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bNewNotebook.GlobalName = "bNewNotebook"
        Me.bNewNotebook.Image = CType(resources.GetObject("bNewNotebook.Image"), System.Drawing.Image)
        Me.bNewNotebook.ImageSmall = CType(resources.GetObject("bNewNotebook.ImageSmall"), System.Drawing.Image)
        Me.bNewNotebook.Name = "bNewNotebook"
        Me.bNewNotebook.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.bNewNotebook.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlN)
        '
        'bOpen
        '
        resources.ApplyResources(Me.bOpen, "bOpen")
        Me.bOpen.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bOpen.GlobalName = "bOpen"
        Me.bOpen.Image = CType(resources.GetObject("bOpen.Image"), System.Drawing.Image)
        Me.bOpen.ImageSmall = CType(resources.GetObject("bOpen.ImageSmall"), System.Drawing.Image)
        Me.bOpen.Name = "bOpen"
        Me.bOpen.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlO)
        Me.bOpen.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icOpen})
        Me.bOpen.SubItemsExpandWidth = 24
        '
        'icOpen
        '
        Me.icOpen.BackgroundStyle.Class = ""
        Me.icOpen.CanCustomize = False
        resources.ApplyResources(Me.icOpen, "icOpen")
        Me.icOpen.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icOpen.MinimumSize = New System.Drawing.Size(180, 250)
        Me.icOpen.Name = "icOpen"
        Me.icOpen.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblOpen, Me.bOpen2, Me.mnuOpenPreparedNotes})
        '
        'lblOpen
        '
        Me.lblOpen.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblOpen.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblOpen.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblOpen.CanCustomize = False
        resources.ApplyResources(Me.lblOpen, "lblOpen")
        Me.lblOpen.Name = "lblOpen"
        Me.lblOpen.PaddingBottom = 2
        Me.lblOpen.PaddingTop = 2
        '
        'bOpen2
        '
        resources.ApplyResources(Me.bOpen2, "bOpen2")
        Me.bOpen2.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bOpen2.GlobalName = "bOpen2"
        Me.bOpen2.Image = CType(resources.GetObject("bOpen2.Image"), System.Drawing.Image)
        Me.bOpen2.ImageSmall = CType(resources.GetObject("bOpen2.ImageSmall"), System.Drawing.Image)
        Me.bOpen2.Name = "bOpen2"
        '
        'mnuOpenPreparedNotes
        '
        resources.ApplyResources(Me.mnuOpenPreparedNotes, "mnuOpenPreparedNotes")
        Me.mnuOpenPreparedNotes.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuOpenPreparedNotes.GlobalName = "mnuOpenPreparedNotes"
        Me.mnuOpenPreparedNotes.Image = CType(resources.GetObject("mnuOpenPreparedNotes.Image"), System.Drawing.Image)
        Me.mnuOpenPreparedNotes.ImageSmall = CType(resources.GetObject("mnuOpenPreparedNotes.ImageSmall"), System.Drawing.Image)
        Me.mnuOpenPreparedNotes.Name = "mnuOpenPreparedNotes"
        Me.mnuOpenPreparedNotes.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftO)
        '
        'bSave
        '
        resources.ApplyResources(Me.bSave, "bSave")
        Me.bSave.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bSave.Enabled = False
        Me.bSave.GlobalName = "bSave"
        Me.bSave.Image = CType(resources.GetObject("bSave.Image"), System.Drawing.Image)
        Me.bSave.ImageSmall = CType(resources.GetObject("bSave.ImageSmall"), System.Drawing.Image)
        Me.bSave.Name = "bSave"
        Me.bSave.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlS)
        Me.bSave.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icSave})
        Me.bSave.SubItemsExpandWidth = 24
        '
        'icSave
        '
        Me.icSave.BackgroundStyle.Class = ""
        Me.icSave.CanCustomize = False
        resources.ApplyResources(Me.icSave, "icSave")
        Me.icSave.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icSave.MinimumSize = New System.Drawing.Size(180, 250)
        Me.icSave.Name = "icSave"
        Me.icSave.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblSave, Me.bSave2, Me.mnuSaveAll, Me.mnuForceSave})
        '
        'lblSave
        '
        Me.lblSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblSave.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblSave.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblSave.CanCustomize = False
        resources.ApplyResources(Me.lblSave, "lblSave")
        Me.lblSave.Name = "lblSave"
        Me.lblSave.PaddingBottom = 2
        Me.lblSave.PaddingTop = 2
        '
        'bSave2
        '
        resources.ApplyResources(Me.bSave2, "bSave2")
        Me.bSave2.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bSave2.Enabled = False
        Me.bSave2.GlobalItem = False
        Me.bSave2.Image = CType(resources.GetObject("bSave2.Image"), System.Drawing.Image)
        Me.bSave2.ImageSmall = CType(resources.GetObject("bSave2.ImageSmall"), System.Drawing.Image)
        Me.bSave2.Name = "bSave2"
        '
        'mnuSaveAll
        '
        resources.ApplyResources(Me.mnuSaveAll, "mnuSaveAll")
        Me.mnuSaveAll.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuSaveAll.Enabled = False
        Me.mnuSaveAll.GlobalName = "mnuSaveAll"
        Me.mnuSaveAll.Image = CType(resources.GetObject("mnuSaveAll.Image"), System.Drawing.Image)
        Me.mnuSaveAll.ImageSmall = CType(resources.GetObject("mnuSaveAll.ImageSmall"), System.Drawing.Image)
        Me.mnuSaveAll.Name = "mnuSaveAll"
        Me.mnuSaveAll.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftS)
        '
        'mnuForceSave
        '
        resources.ApplyResources(Me.mnuForceSave, "mnuForceSave")
        Me.mnuForceSave.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuForceSave.Enabled = False
        Me.mnuForceSave.GlobalItem = False
        Me.mnuForceSave.Image = CType(resources.GetObject("mnuForceSave.Image"), System.Drawing.Image)
        Me.mnuForceSave.ImageSmall = CType(resources.GetObject("mnuForceSave.ImageSmall"), System.Drawing.Image)
        Me.mnuForceSave.Name = "mnuForceSave"
        '
        'mnuSaveAs
        '
        resources.ApplyResources(Me.mnuSaveAs, "mnuSaveAs")
        Me.mnuSaveAs.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuSaveAs.Enabled = False
        Me.mnuSaveAs.GlobalName = "mnuSaveAs"
        Me.mnuSaveAs.Image = CType(resources.GetObject("mnuSaveAs.Image"), System.Drawing.Image)
        Me.mnuSaveAs.ImageSmall = CType(resources.GetObject("mnuSaveAs.ImageSmall"), System.Drawing.Image)
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F12)
        '
        'mnuCurrentNotebookMenu
        '
        resources.ApplyResources(Me.mnuCurrentNotebookMenu, "mnuCurrentNotebookMenu")
        Me.mnuCurrentNotebookMenu.BeginGroup = True
        Me.mnuCurrentNotebookMenu.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuCurrentNotebookMenu.CanCustomize = False
        Me.mnuCurrentNotebookMenu.GlobalName = "mnuCurrentNotebookMenu"
        Me.mnuCurrentNotebookMenu.Image = CType(resources.GetObject("mnuCurrentNotebookMenu.Image"), System.Drawing.Image)
        Me.mnuCurrentNotebookMenu.ImageSmall = CType(resources.GetObject("mnuCurrentNotebookMenu.ImageSmall"), System.Drawing.Image)
        Me.mnuCurrentNotebookMenu.Name = "mnuCurrentNotebookMenu"
        Me.mnuCurrentNotebookMenu.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icCurrentNotebookMenu})
        Me.mnuCurrentNotebookMenu.SubItemsExpandWidth = 24
        '
        'icCurrentNotebookMenu
        '
        Me.icCurrentNotebookMenu.BackgroundStyle.Class = ""
        Me.icCurrentNotebookMenu.CanCustomize = False
        resources.ApplyResources(Me.icCurrentNotebookMenu, "icCurrentNotebookMenu")
        Me.icCurrentNotebookMenu.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icCurrentNotebookMenu.MinimumSize = New System.Drawing.Size(180, 250)
        Me.icCurrentNotebookMenu.Name = "icCurrentNotebookMenu"
        Me.icCurrentNotebookMenu.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblCurrentNotebookMenu, Me.mnuAppendNotebook, Me.mnuUseActiveAsPrepared, Me.mnuReturnPanelsActiveNotebook})
        '
        'lblCurrentNotebookMenu
        '
        Me.lblCurrentNotebookMenu.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblCurrentNotebookMenu.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblCurrentNotebookMenu.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblCurrentNotebookMenu.CanCustomize = False
        resources.ApplyResources(Me.lblCurrentNotebookMenu, "lblCurrentNotebookMenu")
        Me.lblCurrentNotebookMenu.Name = "lblCurrentNotebookMenu"
        Me.lblCurrentNotebookMenu.PaddingBottom = 2
        Me.lblCurrentNotebookMenu.PaddingTop = 2
        '
        'mnuAppendNotebook
        '
        resources.ApplyResources(Me.mnuAppendNotebook, "mnuAppendNotebook")
        Me.mnuAppendNotebook.BeginGroup = True
        Me.mnuAppendNotebook.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuAppendNotebook.Enabled = False
        Me.mnuAppendNotebook.GlobalName = "mnuAppendNotebook"
        Me.mnuAppendNotebook.Image = CType(resources.GetObject("mnuAppendNotebook.Image"), System.Drawing.Image)
        Me.mnuAppendNotebook.ImageSmall = CType(resources.GetObject("mnuAppendNotebook.ImageSmall"), System.Drawing.Image)
        Me.mnuAppendNotebook.Name = "mnuAppendNotebook"
        '
        'mnuUseActiveAsPrepared
        '
        resources.ApplyResources(Me.mnuUseActiveAsPrepared, "mnuUseActiveAsPrepared")
        Me.mnuUseActiveAsPrepared.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuUseActiveAsPrepared.GlobalName = "mnuUseActiveAsPrepared"
        Me.mnuUseActiveAsPrepared.Image = CType(resources.GetObject("mnuUseActiveAsPrepared.Image"), System.Drawing.Image)
        Me.mnuUseActiveAsPrepared.ImageSmall = CType(resources.GetObject("mnuUseActiveAsPrepared.ImageSmall"), System.Drawing.Image)
        Me.mnuUseActiveAsPrepared.Name = "mnuUseActiveAsPrepared"
        Me.mnuUseActiveAsPrepared.Visible = False
        '
        'mnuReturnPanelsActiveNotebook
        '
        resources.ApplyResources(Me.mnuReturnPanelsActiveNotebook, "mnuReturnPanelsActiveNotebook")
        Me.mnuReturnPanelsActiveNotebook.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuReturnPanelsActiveNotebook.Enabled = False
        Me.mnuReturnPanelsActiveNotebook.GlobalName = "mnuReturnPanelsActiveNotebook"
        Me.mnuReturnPanelsActiveNotebook.Image = CType(resources.GetObject("mnuReturnPanelsActiveNotebook.Image"), System.Drawing.Image)
        Me.mnuReturnPanelsActiveNotebook.ImageSmall = CType(resources.GetObject("mnuReturnPanelsActiveNotebook.ImageSmall"), System.Drawing.Image)
        Me.mnuReturnPanelsActiveNotebook.Name = "mnuReturnPanelsActiveNotebook"
        '
        'mnuSignOn
        '
        resources.ApplyResources(Me.mnuSignOn, "mnuSignOn")
        Me.mnuSignOn.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuSignOn.GlobalName = "mnuSignOn"
        Me.mnuSignOn.Image = CType(resources.GetObject("mnuSignOn.Image"), System.Drawing.Image)
        Me.mnuSignOn.ImageSmall = CType(resources.GetObject("mnuSignOn.ImageSmall"), System.Drawing.Image)
        Me.mnuSignOn.Name = "mnuSignOn"
        Me.mnuSignOn.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F9)
        '
        'mnuSignOff
        '
        resources.ApplyResources(Me.mnuSignOff, "mnuSignOff")
        Me.mnuSignOff.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuSignOff.GlobalName = "mnuSignOff"
        Me.mnuSignOff.Image = CType(resources.GetObject("mnuSignOff.Image"), System.Drawing.Image)
        Me.mnuSignOff.ImageSmall = CType(resources.GetObject("mnuSignOff.ImageSmall"), System.Drawing.Image)
        Me.mnuSignOff.Name = "mnuSignOff"
        Me.mnuSignOff.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F9)
        Me.mnuSignOff.Visible = False
        '
        'mnuPrint
        '
        resources.ApplyResources(Me.mnuPrint, "mnuPrint")
        Me.mnuPrint.BeginGroup = True
        Me.mnuPrint.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuPrint.Enabled = False
        Me.mnuPrint.GlobalName = "mnuPrint"
        Me.mnuPrint.Image = CType(resources.GetObject("mnuPrint.Image"), System.Drawing.Image)
        Me.mnuPrint.ImageSmall = CType(resources.GetObject("mnuPrint.ImageSmall"), System.Drawing.Image)
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlP)
        '
        'mnuCloseNotebook
        '
        resources.ApplyResources(Me.mnuCloseNotebook, "mnuCloseNotebook")
        Me.mnuCloseNotebook.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuCloseNotebook.Enabled = False
        Me.mnuCloseNotebook.GlobalName = "mnuCloseNotebook"
        Me.mnuCloseNotebook.Image = CType(resources.GetObject("mnuCloseNotebook.Image"), System.Drawing.Image)
        Me.mnuCloseNotebook.ImageSmall = CType(resources.GetObject("mnuCloseNotebook.ImageSmall"), System.Drawing.Image)
        Me.mnuCloseNotebook.Name = "mnuCloseNotebook"
        '
        'mnuCloseAllNotebooks
        '
        resources.ApplyResources(Me.mnuCloseAllNotebooks, "mnuCloseAllNotebooks")
        Me.mnuCloseAllNotebooks.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuCloseAllNotebooks.Enabled = False
        Me.mnuCloseAllNotebooks.GlobalName = "mnuCloseAllNotebooks"
        Me.mnuCloseAllNotebooks.Image = CType(resources.GetObject("mnuCloseAllNotebooks.Image"), System.Drawing.Image)
        Me.mnuCloseAllNotebooks.ImageSmall = CType(resources.GetObject("mnuCloseAllNotebooks.ImageSmall"), System.Drawing.Image)
        Me.mnuCloseAllNotebooks.Name = "mnuCloseAllNotebooks"
        '
        'icRecentDocs
        '
        Me.icRecentDocs.BackgroundStyle.Class = "RibbonFileMenuColumnTwoContainer"
        Me.icRecentDocs.CanCustomize = False
        resources.ApplyResources(Me.icRecentDocs, "icRecentDocs")
        Me.icRecentDocs.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icRecentDocs.MinimumSize = New System.Drawing.Size(250, 250)
        Me.icRecentDocs.Name = "icRecentDocs"
        Me.icRecentDocs.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblRecentNotebooks})
        '
        'lblRecentNotebooks
        '
        Me.lblRecentNotebooks.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblRecentNotebooks.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblRecentNotebooks.CanCustomize = False
        resources.ApplyResources(Me.lblRecentNotebooks, "lblRecentNotebooks")
        Me.lblRecentNotebooks.Name = "lblRecentNotebooks"
        Me.lblRecentNotebooks.PaddingBottom = 2
        Me.lblRecentNotebooks.PaddingTop = 2
        Me.lblRecentNotebooks.Stretch = True
        '
        'ItemContainer5
        '
        Me.ItemContainer5.BackgroundStyle.Class = "RibbonFileMenuBottomContainer"
        Me.ItemContainer5.CanCustomize = False
        resources.ApplyResources(Me.ItemContainer5, "ItemContainer5")
        Me.ItemContainer5.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Right
        Me.ItemContainer5.ItemSpacing = 8
        Me.ItemContainer5.Name = "ItemContainer5"
        Me.ItemContainer5.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuNordeDorOptions, Me.mnuExit})
        '
        'mnuNordeDorOptions
        '
        resources.ApplyResources(Me.mnuNordeDorOptions, "mnuNordeDorOptions")
        Me.mnuNordeDorOptions.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuNordeDorOptions.CanCustomize = False
        Me.mnuNordeDorOptions.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.mnuNordeDorOptions.Image = CType(resources.GetObject("mnuNordeDorOptions.Image"), System.Drawing.Image)
        Me.mnuNordeDorOptions.ImageSmall = CType(resources.GetObject("mnuNordeDorOptions.ImageSmall"), System.Drawing.Image)
        Me.mnuNordeDorOptions.Name = "mnuNordeDorOptions"
        '
        'mnuExit
        '
        resources.ApplyResources(Me.mnuExit, "mnuExit")
        Me.mnuExit.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuExit.CanCustomize = False
        Me.mnuExit.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.mnuExit.GlobalName = "mnuExit"
        Me.mnuExit.Image = CType(resources.GetObject("mnuExit.Image"), System.Drawing.Image)
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.AltF4)
        '
        'bUndo
        '
        resources.ApplyResources(Me.bUndo, "bUndo")
        Me.bUndo.Enabled = False
        Me.bUndo.GlobalName = "bUndo"
        Me.bUndo.Image = CType(resources.GetObject("bUndo.Image"), System.Drawing.Image)
        Me.bUndo.ImageSmall = CType(resources.GetObject("bUndo.ImageSmall"), System.Drawing.Image)
        Me.bUndo.Name = "bUndo"
        Me.bUndo.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlZ)
        '
        'QatCustomizeItem1
        '
        resources.ApplyResources(Me.QatCustomizeItem1, "QatCustomizeItem1")
        Me.QatCustomizeItem1.Name = "QatCustomizeItem1"
        '
        'RibbonTabItemGroup2
        '
        resources.ApplyResources(Me.RibbonTabItemGroup2, "RibbonTabItemGroup2")
        Me.RibbonTabItemGroup2.Name = "RibbonTabItemGroup2"
        '
        '
        '
        Me.RibbonTabItemGroup2.Style.BackColor = System.Drawing.Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.RibbonTabItemGroup2.Style.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.RibbonTabItemGroup2.Style.BackColorGradientAngle = 90
        Me.RibbonTabItemGroup2.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.RibbonTabItemGroup2.Style.BorderBottomWidth = 1
        Me.RibbonTabItemGroup2.Style.BorderColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(59, Byte), Integer))
        Me.RibbonTabItemGroup2.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.RibbonTabItemGroup2.Style.BorderLeftWidth = 1
        Me.RibbonTabItemGroup2.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.RibbonTabItemGroup2.Style.BorderRightWidth = 1
        Me.RibbonTabItemGroup2.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.RibbonTabItemGroup2.Style.BorderTopWidth = 1
        Me.RibbonTabItemGroup2.Style.Class = ""
        Me.RibbonTabItemGroup2.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.RibbonTabItemGroup2.Style.TextColor = System.Drawing.Color.White
        Me.RibbonTabItemGroup2.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.RibbonTabItemGroup2.Style.TextShadowColor = System.Drawing.Color.Black
        Me.RibbonTabItemGroup2.Style.TextShadowOffset = New System.Drawing.Point(1, 1)
        '
        'rbZoomAndRefresh
        '
        resources.ApplyResources(Me.rbZoomAndRefresh, "rbZoomAndRefresh")
        Me.rbZoomAndRefresh.AutoOverflowEnabled = True
        Me.rbZoomAndRefresh.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbZoomAndRefresh.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbZoomAndRefresh.BackgroundMouseOverStyle.Class = ""
        Me.rbZoomAndRefresh.BackgroundStyle.Class = ""
        Me.rbZoomAndRefresh.CanCustomize = False
        Me.rbZoomAndRefresh.ContainerControlProcessDialogKey = True
        Me.rbZoomAndRefresh.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbZoomAndRefresh.Name = "rbZoomAndRefresh"
        Me.rbZoomAndRefresh.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbZoomAndRefresh.TitleStyle.Class = ""
        Me.rbZoomAndRefresh.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbZoomAndRefresh, resources.GetString("rbZoomAndRefresh.ToolTip"))
        Me.rbZoomAndRefresh.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'splitterControls
        '
        resources.ApplyResources(Me.splitterControls, "splitterControls")
        Me.splitterControls.Name = "splitterControls"
        Me.splitterControls.TabStop = False
        Me.ToolTip1.SetToolTip(Me.splitterControls, resources.GetString("splitterControls.ToolTip"))
        '
        'StatusWindow
        '
        resources.ApplyResources(Me.StatusWindow, "StatusWindow")
        Me.StatusWindow.AllowUpdates = True
        Me.StatusWindow.AllUsersLastSort = "ClassStatus"
        Me.StatusWindow.IsVertical = True
        Me.StatusWindow.Name = "StatusWindow"
        Me.StatusWindow.SupressLayoutChanges = False
    End Sub

End Class
