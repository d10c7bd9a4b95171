Partial Class frmNordeDorOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNordeDorOptions))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ipCommSettings = New DevComponents.DotNetBar.ItemPanel()
        Me.tbxCommunicationString = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.tbxProxy = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.btnClassicView = New System.Windows.Forms.Button()
        Me.ipClassic = New DevComponents.DotNetBar.ItemPanel()
        Me.tbxServerName = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.tbxServerID = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.tbxPort = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelItem12 = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer3 = New DevComponents.DotNetBar.ItemContainer()
        Me.cctbxServerName = New DevComponents.DotNetBar.ControlContainerItem()
        Me.LabelItem14 = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer9 = New DevComponents.DotNetBar.ItemContainer()
        Me.cctbxServerID = New DevComponents.DotNetBar.ControlContainerItem()
        Me.LabelItem15 = New DevComponents.DotNetBar.LabelItem()
        Me.cbSSL = New DevComponents.DotNetBar.CheckBoxItem()
        Me.LabelItem18 = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer10 = New DevComponents.DotNetBar.ItemContainer()
        Me.cctbxPort = New DevComponents.DotNetBar.ControlContainerItem()
        Me.lblCommSettingsHeader = New DevComponents.DotNetBar.LabelItem()
        Me.lblCommSettingsString = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer8 = New DevComponents.DotNetBar.ItemContainer()
        Me.cctbxCommunicationString = New DevComponents.DotNetBar.ControlContainerItem()
        Me.LabelItem13 = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer11 = New DevComponents.DotNetBar.ItemContainer()
        Me.ccBtnTest = New DevComponents.DotNetBar.ControlContainerItem()
        Me.lblComCheck = New DevComponents.DotNetBar.LabelItem()
        Me.LabelItem17 = New DevComponents.DotNetBar.LabelItem()
        Me.cbUseProxy = New DevComponents.DotNetBar.CheckBoxItem()
        Me.LabelItem19 = New DevComponents.DotNetBar.LabelItem()
        Me.lblProxySample = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer14 = New DevComponents.DotNetBar.ItemContainer()
        Me.ccTbxProxy = New DevComponents.DotNetBar.ControlContainerItem()
        Me.ccbtnClassicView = New DevComponents.DotNetBar.ItemContainer()
        Me.ControlContainerItem7 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.icipClassic = New DevComponents.DotNetBar.ItemContainer()
        Me.ccipClassic = New DevComponents.DotNetBar.ControlContainerItem()
        Me.ipToolOptions = New DevComponents.DotNetBar.ItemPanel()
        Me.lblPenSettings = New DevComponents.DotNetBar.LabelItem()
        Me.mnuPressure = New DevComponents.DotNetBar.CheckBoxItem()
        Me.mnuSmoothInk = New DevComponents.DotNetBar.CheckBoxItem()
        Me.lblTextSettings = New DevComponents.DotNetBar.LabelItem()
        Me.mnuSpellCheck = New DevComponents.DotNetBar.CheckBoxItem()
        Me.lblToolsExplanation = New DevComponents.DotNetBar.LabelItem()
        Me.lblExplanation = New DevComponents.DotNetBar.LabelItem()
        Me.cbDrawingColor = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbDrawingThickness = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbHighlighterColor = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbHighlighterThickness = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbTableDimensions = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbFontSize = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbFontFamily = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbFontStyle = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbSelectionTool = New DevComponents.DotNetBar.CheckBoxItem()
        Me.ipSession = New DevComponents.DotNetBar.ItemPanel()
        Me.btnSelectNotes = New System.Windows.Forms.Button()
        Me.btnWorkGroups = New System.Windows.Forms.Button()
        Me.lblWorkstartionRestrictions = New DevComponents.DotNetBar.LabelItem()
        Me.cbAllowPartBrowsing = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbAllowPartViewNonSess = New DevComponents.DotNetBar.CheckBoxItem()
        Me.lblPanelSubmissions = New DevComponents.DotNetBar.LabelItem()
        Me.cbAllowAnonSub = New DevComponents.DotNetBar.CheckBoxItem()
        Me.lblPrivateInkOptions = New DevComponents.DotNetBar.LabelItem()
        Me.cbTransmitInk = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbDisplayOnPrepared = New DevComponents.DotNetBar.CheckBoxItem()
        Me.lblAutoSynch = New DevComponents.DotNetBar.LabelItem()
        Me.icAutoSync = New DevComponents.DotNetBar.ItemContainer()
        Me.icAutoSyncLabel = New DevComponents.DotNetBar.ItemContainer()
        Me.lblAutoSynch2 = New DevComponents.DotNetBar.LabelItem()
        Me.cbAutoSynch = New DevComponents.DotNetBar.ComboBoxItem()
        Me.cbitemFollowOff = New DevComponents.Editors.ComboItem()
        Me.cbitemFollowOn = New DevComponents.Editors.ComboItem()
        Me.cbitemFollowLock = New DevComponents.Editors.ComboItem()
        Me.icAutoSyncSelect = New DevComponents.DotNetBar.ItemContainer()
        Me.lblAutoSynch3 = New DevComponents.DotNetBar.LabelItem()
        Me.LabelItem11 = New DevComponents.DotNetBar.LabelItem()
        Me.LabelItem4 = New DevComponents.DotNetBar.LabelItem()
        Me.lblPreparedName = New DevComponents.DotNetBar.LabelItem()
        Me.icPreparedNotes = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer12 = New DevComponents.DotNetBar.ItemContainer()
        Me.lblNote = New DevComponents.DotNetBar.LabelItem()
        Me.ControlContainerItem5 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.lblChatPref = New DevComponents.DotNetBar.LabelItem()
        Me.icChat = New DevComponents.DotNetBar.ItemContainer()
        Me.lblVisChat = New DevComponents.DotNetBar.LabelItem()
        Me.cbVisChat = New DevComponents.DotNetBar.ComboBoxItem()
        Me.cbitemPartToAll = New DevComponents.Editors.ComboItem()
        Me.cbitemPartToMod = New DevComponents.Editors.ComboItem()
        Me.cbitemPartDisabled = New DevComponents.Editors.ComboItem()
        Me.icMChat = New DevComponents.DotNetBar.ItemContainer()
        Me.lblMonChat = New DevComponents.DotNetBar.LabelItem()
        Me.cbMonChat = New DevComponents.DotNetBar.ComboBoxItem()
        Me.cbitemMonPartToAll = New DevComponents.Editors.ComboItem()
        Me.cbitemMonPartToMod = New DevComponents.Editors.ComboItem()
        Me.cbitemMonPartDisabled = New DevComponents.Editors.ComboItem()
        Me.cbitemMonPartOff = New DevComponents.Editors.ComboItem()
        Me.lblOfflineGroups = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer()
        Me.ccOfflineWorkGroups = New DevComponents.DotNetBar.ControlContainerItem()
        Me.btnAutoSynch = New System.Windows.Forms.Button()
        Me.btnManualSynch = New System.Windows.Forms.Button()
        Me.ControlContainerItem3 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.ControlContainerItem4 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.ipPopular = New DevComponents.DotNetBar.ItemPanel()
        Me.btnRestoreControlLocations = New System.Windows.Forms.Button()
        Me.nudAlertCountLimit = New System.Windows.Forms.NumericUpDown()
        Me.mnuChangePassword = New System.Windows.Forms.Button()
        Me.btnTestAudio = New System.Windows.Forms.Button()
        Me.lblDisplay = New DevComponents.DotNetBar.LabelItem()
        Me.mnuPreviewPanel = New DevComponents.DotNetBar.CheckBoxItem()
        Me.ItemContainer4 = New DevComponents.DotNetBar.ItemContainer()
        Me.lblPrivateNotesBackground = New DevComponents.DotNetBar.LabelItem()
        Me.cbDefaultPrivateNotesBackground = New DevComponents.DotNetBar.ComboBoxItem()
        Me.cbItemBlank = New DevComponents.Editors.ComboItem()
        Me.cbItemLined = New DevComponents.Editors.ComboItem()
        Me.cbItemGraph = New DevComponents.Editors.ComboItem()
        Me.mnuStatusBar = New DevComponents.DotNetBar.CheckBoxItem()
        Me.ItemContainer15 = New DevComponents.DotNetBar.ItemContainer()
        Me.lblTaskPanesDocksite = New DevComponents.DotNetBar.LabelItem()
        Me.cbDocksite = New DevComponents.DotNetBar.ComboBoxItem()
        Me.cbItemLeft = New DevComponents.Editors.ComboItem()
        Me.cbItemRight = New DevComponents.Editors.ComboItem()
        Me.cbItemBottom = New DevComponents.Editors.ComboItem()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.ControlContainerItem1 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.lblIdentify = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer6 = New DevComponents.DotNetBar.ItemContainer()
        Me.lblViewUsersBy = New DevComponents.DotNetBar.LabelItem()
        Me.cbViewUsersBy = New DevComponents.DotNetBar.ComboBoxItem()
        Me.cbitemUserID = New DevComponents.Editors.ComboItem()
        Me.cbitemName = New DevComponents.Editors.ComboItem()
        Me.mnuViewUserIDs = New DevComponents.DotNetBar.CheckBoxItem()
        Me.lblParticipantList = New DevComponents.DotNetBar.LabelItem()
        Me.cbPartListStatus = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbPartListName = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbPartListSubmitted = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbPartListControl = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbPartListLetters = New DevComponents.DotNetBar.CheckBoxItem()
        Me.cbAlertUser = New DevComponents.DotNetBar.CheckBoxItem()
        Me.icMaxNotifications = New DevComponents.DotNetBar.ItemContainer()
        Me.lbAlertCountLimit = New DevComponents.DotNetBar.LabelItem()
        Me.ccAlertCountLimit = New DevComponents.DotNetBar.ControlContainerItem()
        Me.lblPassword = New DevComponents.DotNetBar.LabelItem()
        Me.icChangePassword = New DevComponents.DotNetBar.ItemContainer()
        Me.ControlContainerItem2 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.lblTestAudio = New DevComponents.DotNetBar.LabelItem()
        Me.icTestAudio = New DevComponents.DotNetBar.ItemContainer()
        Me.ctrlContTestAudio = New DevComponents.DotNetBar.ControlContainerItem()
        Me.ipOptionsButtons = New DevComponents.DotNetBar.ItemPanel()
        Me.btnPopular = New DevComponents.DotNetBar.ButtonItem()
        Me.btnTools = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSession = New DevComponents.DotNetBar.ButtonItem()
        Me.bCommSettings = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCustomize = New DevComponents.DotNetBar.ButtonItem()
        Me.btnResources = New DevComponents.DotNetBar.ButtonItem()
        Me.ipCustomize = New DevComponents.DotNetBar.ItemPanel()
        Me.QatCustomizePanel1 = New DevComponents.DotNetBar.Ribbon.QatCustomizePanel()
        Me.ItemContainer13 = New DevComponents.DotNetBar.ItemContainer()
        Me.ipResources = New DevComponents.DotNetBar.ItemPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblMoTDDetail = New System.Windows.Forms.Label()
        Me.btnViewMoTD = New System.Windows.Forms.Button()
        Me.lblMoTD = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblModifyDetail = New System.Windows.Forms.Label()
        Me.btnModify = New System.Windows.Forms.Button()
        Me.lblModify = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblLoggingDetail = New System.Windows.Forms.Label()
        Me.btnLogging = New System.Windows.Forms.Button()
        Me.lblLogging = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblSendDiagnosticInfo = New System.Windows.Forms.Label()
        Me.btnSendInfo = New System.Windows.Forms.Button()
        Me.lblSendDiagInfo = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.btnAbout = New System.Windows.Forms.Button()
        Me.lblAboutNordeDor = New System.Windows.Forms.Label()
        Me.lblDivider = New System.Windows.Forms.Label()
        Me.LabelItem7 = New DevComponents.DotNetBar.LabelItem()
        Me.LabelItem9 = New DevComponents.DotNetBar.LabelItem()
        Me.LabelItem10 = New DevComponents.DotNetBar.LabelItem()
        Me.lbResources = New DevComponents.DotNetBar.LabelItem()
        Me.ipCommSettings.SuspendLayout()
        Me.ipClassic.SuspendLayout()
        Me.ipSession.SuspendLayout()
        Me.ipPopular.SuspendLayout()
        CType(Me.nudAlertCountLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ipCustomize.SuspendLayout()
        Me.ipResources.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ipCommSettings
        '
        resources.ApplyResources(Me.ipCommSettings, "ipCommSettings")
        '
        '
        '
        Me.ipCommSettings.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ipCommSettings.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipCommSettings.BackgroundStyle.BorderBottomWidth = 1
        Me.ipCommSettings.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ipCommSettings.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipCommSettings.BackgroundStyle.BorderLeftWidth = 1
        Me.ipCommSettings.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipCommSettings.BackgroundStyle.BorderRightWidth = 1
        Me.ipCommSettings.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipCommSettings.BackgroundStyle.BorderTopWidth = 1
        Me.ipCommSettings.BackgroundStyle.Class = ""
        Me.ipCommSettings.BackgroundStyle.PaddingBottom = 1
        Me.ipCommSettings.BackgroundStyle.PaddingLeft = 1
        Me.ipCommSettings.BackgroundStyle.PaddingRight = 1
        Me.ipCommSettings.BackgroundStyle.PaddingTop = 1
        Me.ipCommSettings.ContainerControlProcessDialogKey = True
        Me.ipCommSettings.Controls.Add(Me.tbxCommunicationString)
        Me.ipCommSettings.Controls.Add(Me.btnTest)
        Me.ipCommSettings.Controls.Add(Me.tbxProxy)
        Me.ipCommSettings.Controls.Add(Me.btnClassicView)
        Me.ipCommSettings.Controls.Add(Me.ipClassic)
        Me.ipCommSettings.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblCommSettingsHeader, Me.lblCommSettingsString, Me.ItemContainer8, Me.LabelItem13, Me.ItemContainer11, Me.LabelItem17, Me.cbUseProxy, Me.LabelItem19, Me.lblProxySample, Me.ItemContainer14, Me.ccbtnClassicView, Me.icipClassic})
        Me.ipCommSettings.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ipCommSettings.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ipCommSettings.Name = "ipCommSettings"
        '
        'tbxCommunicationString
        '
        resources.ApplyResources(Me.tbxCommunicationString, "tbxCommunicationString")
        '
        '
        '
        Me.tbxCommunicationString.Border.Class = "TextBoxBorder"
        Me.tbxCommunicationString.ButtonCustom.DisplayPosition = CType(resources.GetObject("tbxCommunicationString.ButtonCustom.DisplayPosition"), Integer)
        Me.tbxCommunicationString.ButtonCustom.Image = CType(resources.GetObject("tbxCommunicationString.ButtonCustom.Image"), System.Drawing.Image)
        Me.tbxCommunicationString.ButtonCustom.Text = resources.GetString("tbxCommunicationString.ButtonCustom.Text")
        Me.tbxCommunicationString.ButtonCustom2.DisplayPosition = CType(resources.GetObject("tbxCommunicationString.ButtonCustom2.DisplayPosition"), Integer)
        Me.tbxCommunicationString.ButtonCustom2.Image = CType(resources.GetObject("tbxCommunicationString.ButtonCustom2.Image"), System.Drawing.Image)
        Me.tbxCommunicationString.ButtonCustom2.Text = resources.GetString("tbxCommunicationString.ButtonCustom2.Text")
        Me.tbxCommunicationString.Name = "tbxCommunicationString"
        '
        'btnTest
        '
        resources.ApplyResources(Me.btnTest, "btnTest")
        Me.btnTest.Name = "btnTest"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'tbxProxy
        '
        resources.ApplyResources(Me.tbxProxy, "tbxProxy")
        '
        '
        '
        Me.tbxProxy.Border.Class = "TextBoxBorder"
        Me.tbxProxy.ButtonCustom.DisplayPosition = CType(resources.GetObject("tbxProxy.ButtonCustom.DisplayPosition"), Integer)
        Me.tbxProxy.ButtonCustom.Image = CType(resources.GetObject("tbxProxy.ButtonCustom.Image"), System.Drawing.Image)
        Me.tbxProxy.ButtonCustom.Text = resources.GetString("tbxProxy.ButtonCustom.Text")
        Me.tbxProxy.ButtonCustom2.DisplayPosition = CType(resources.GetObject("tbxProxy.ButtonCustom2.DisplayPosition"), Integer)
        Me.tbxProxy.ButtonCustom2.Image = CType(resources.GetObject("tbxProxy.ButtonCustom2.Image"), System.Drawing.Image)
        Me.tbxProxy.ButtonCustom2.Text = resources.GetString("tbxProxy.ButtonCustom2.Text")
        Me.tbxProxy.Name = "tbxProxy"
        '
        'btnClassicView
        '
        resources.ApplyResources(Me.btnClassicView, "btnClassicView")
        Me.btnClassicView.Name = "btnClassicView"
        Me.btnClassicView.UseVisualStyleBackColor = True
        '
        'ipClassic
        '
        resources.ApplyResources(Me.ipClassic, "ipClassic")
        '
        '
        '
        Me.ipClassic.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ipClassic.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipClassic.BackgroundStyle.BorderBottomWidth = 1
        Me.ipClassic.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ipClassic.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipClassic.BackgroundStyle.BorderLeftWidth = 1
        Me.ipClassic.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipClassic.BackgroundStyle.BorderRightWidth = 1
        Me.ipClassic.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipClassic.BackgroundStyle.BorderTopWidth = 1
        Me.ipClassic.BackgroundStyle.Class = ""
        Me.ipClassic.BackgroundStyle.PaddingBottom = 1
        Me.ipClassic.BackgroundStyle.PaddingLeft = 1
        Me.ipClassic.BackgroundStyle.PaddingRight = 1
        Me.ipClassic.BackgroundStyle.PaddingTop = 1
        Me.ipClassic.ContainerControlProcessDialogKey = True
        Me.ipClassic.Controls.Add(Me.tbxServerName)
        Me.ipClassic.Controls.Add(Me.tbxServerID)
        Me.ipClassic.Controls.Add(Me.tbxPort)
        Me.ipClassic.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem12, Me.ItemContainer3, Me.LabelItem14, Me.ItemContainer9, Me.LabelItem15, Me.cbSSL, Me.LabelItem18, Me.ItemContainer10})
        Me.ipClassic.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ipClassic.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ipClassic.Name = "ipClassic"
        '
        'tbxServerName
        '
        resources.ApplyResources(Me.tbxServerName, "tbxServerName")
        '
        '
        '
        Me.tbxServerName.Border.Class = "TextBoxBorder"
        Me.tbxServerName.ButtonCustom.DisplayPosition = CType(resources.GetObject("tbxServerName.ButtonCustom.DisplayPosition"), Integer)
        Me.tbxServerName.ButtonCustom.Image = CType(resources.GetObject("tbxServerName.ButtonCustom.Image"), System.Drawing.Image)
        Me.tbxServerName.ButtonCustom.Text = resources.GetString("tbxServerName.ButtonCustom.Text")
        Me.tbxServerName.ButtonCustom2.DisplayPosition = CType(resources.GetObject("tbxServerName.ButtonCustom2.DisplayPosition"), Integer)
        Me.tbxServerName.ButtonCustom2.Image = CType(resources.GetObject("tbxServerName.ButtonCustom2.Image"), System.Drawing.Image)
        Me.tbxServerName.ButtonCustom2.Text = resources.GetString("tbxServerName.ButtonCustom2.Text")
        Me.tbxServerName.Name = "tbxServerName"
        '
        'tbxServerID
        '
        resources.ApplyResources(Me.tbxServerID, "tbxServerID")
        '
        '
        '
        Me.tbxServerID.Border.Class = "TextBoxBorder"
        Me.tbxServerID.ButtonCustom.DisplayPosition = CType(resources.GetObject("tbxServerID.ButtonCustom.DisplayPosition"), Integer)
        Me.tbxServerID.ButtonCustom.Image = CType(resources.GetObject("tbxServerID.ButtonCustom.Image"), System.Drawing.Image)
        Me.tbxServerID.ButtonCustom.Text = resources.GetString("tbxServerID.ButtonCustom.Text")
        Me.tbxServerID.ButtonCustom2.DisplayPosition = CType(resources.GetObject("tbxServerID.ButtonCustom2.DisplayPosition"), Integer)
        Me.tbxServerID.ButtonCustom2.Image = CType(resources.GetObject("tbxServerID.ButtonCustom2.Image"), System.Drawing.Image)
        Me.tbxServerID.ButtonCustom2.Text = resources.GetString("tbxServerID.ButtonCustom2.Text")
        Me.tbxServerID.Name = "tbxServerID"
        '
        'tbxPort
        '
        resources.ApplyResources(Me.tbxPort, "tbxPort")
        '
        '
        '
        Me.tbxPort.Border.Class = "TextBoxBorder"
        Me.tbxPort.ButtonCustom.DisplayPosition = CType(resources.GetObject("tbxPort.ButtonCustom.DisplayPosition"), Integer)
        Me.tbxPort.ButtonCustom.Image = CType(resources.GetObject("tbxPort.ButtonCustom.Image"), System.Drawing.Image)
        Me.tbxPort.ButtonCustom.Text = resources.GetString("tbxPort.ButtonCustom.Text")
        Me.tbxPort.ButtonCustom2.DisplayPosition = CType(resources.GetObject("tbxPort.ButtonCustom2.DisplayPosition"), Integer)
        Me.tbxPort.ButtonCustom2.Image = CType(resources.GetObject("tbxPort.ButtonCustom2.Image"), System.Drawing.Image)
        Me.tbxPort.ButtonCustom2.Text = resources.GetString("tbxPort.ButtonCustom2.Text")
        Me.tbxPort.Name = "tbxPort"
        '
        'LabelItem12
        '
        Me.LabelItem12.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem12.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem12.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.LabelItem12, "LabelItem12")
        Me.LabelItem12.Name = "LabelItem12"
        Me.LabelItem12.Stretch = True
        '
        'ItemContainer3
        '
        Me.ItemContainer3.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer3, "ItemContainer3")
        Me.ItemContainer3.Name = "ItemContainer3"
        Me.ItemContainer3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.cctbxServerName})
        '
        'cctbxServerName
        '
        Me.cctbxServerName.AllowItemResize = True
        resources.ApplyResources(Me.cctbxServerName, "cctbxServerName")
        Me.cctbxServerName.Control = Me.tbxServerName
        Me.cctbxServerName.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.cctbxServerName.Name = "cctbxServerName"
        '
        'LabelItem14
        '
        Me.LabelItem14.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem14.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem14.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.LabelItem14, "LabelItem14")
        Me.LabelItem14.Name = "LabelItem14"
        Me.LabelItem14.Stretch = True
        '
        'ItemContainer9
        '
        Me.ItemContainer9.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer9, "ItemContainer9")
        Me.ItemContainer9.Name = "ItemContainer9"
        Me.ItemContainer9.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.cctbxServerID})
        '
        'cctbxServerID
        '
        Me.cctbxServerID.AllowItemResize = True
        resources.ApplyResources(Me.cctbxServerID, "cctbxServerID")
        Me.cctbxServerID.Control = Me.tbxServerID
        Me.cctbxServerID.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.cctbxServerID.Name = "cctbxServerID"
        '
        'LabelItem15
        '
        Me.LabelItem15.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem15.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem15.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.LabelItem15, "LabelItem15")
        Me.LabelItem15.Name = "LabelItem15"
        Me.LabelItem15.Stretch = True
        '
        'cbSSL
        '
        resources.ApplyResources(Me.cbSSL, "cbSSL")
        Me.cbSSL.Name = "cbSSL"
        '
        'LabelItem18
        '
        resources.ApplyResources(Me.LabelItem18, "LabelItem18")
        Me.LabelItem18.Name = "LabelItem18"
        '
        'ItemContainer10
        '
        Me.ItemContainer10.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer10, "ItemContainer10")
        Me.ItemContainer10.Name = "ItemContainer10"
        Me.ItemContainer10.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.cctbxPort})
        '
        'cctbxPort
        '
        Me.cctbxPort.AllowItemResize = True
        resources.ApplyResources(Me.cctbxPort, "cctbxPort")
        Me.cctbxPort.Control = Me.tbxPort
        Me.cctbxPort.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.cctbxPort.Name = "cctbxPort"
        '
        'lblCommSettingsHeader
        '
        Me.lblCommSettingsHeader.BorderType = DevComponents.DotNetBar.eBorderType.Etched
        resources.ApplyResources(Me.lblCommSettingsHeader, "lblCommSettingsHeader")
        Me.lblCommSettingsHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCommSettingsHeader.ForeColor = System.Drawing.Color.Black
        Me.lblCommSettingsHeader.Name = "lblCommSettingsHeader"
        Me.lblCommSettingsHeader.PaddingBottom = 10
        Me.lblCommSettingsHeader.PaddingTop = 10
        Me.lblCommSettingsHeader.TextAlignment = System.Drawing.StringAlignment.Center
        Me.lblCommSettingsHeader.Visible = False
        '
        'lblCommSettingsString
        '
        Me.lblCommSettingsString.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblCommSettingsString.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblCommSettingsString, "lblCommSettingsString")
        Me.lblCommSettingsString.Name = "lblCommSettingsString"
        '
        'ItemContainer8
        '
        Me.ItemContainer8.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer8, "ItemContainer8")
        Me.ItemContainer8.Name = "ItemContainer8"
        Me.ItemContainer8.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.cctbxCommunicationString})
        '
        'cctbxCommunicationString
        '
        Me.cctbxCommunicationString.AllowItemResize = False
        resources.ApplyResources(Me.cctbxCommunicationString, "cctbxCommunicationString")
        Me.cctbxCommunicationString.Control = Me.tbxCommunicationString
        Me.cctbxCommunicationString.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.cctbxCommunicationString.Name = "cctbxCommunicationString"
        '
        'LabelItem13
        '
        Me.LabelItem13.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem13.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem13.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.LabelItem13, "LabelItem13")
        Me.LabelItem13.Name = "LabelItem13"
        Me.LabelItem13.Stretch = True
        '
        'ItemContainer11
        '
        Me.ItemContainer11.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer11, "ItemContainer11")
        Me.ItemContainer11.Name = "ItemContainer11"
        Me.ItemContainer11.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ccBtnTest, Me.lblComCheck})
        '
        'ccBtnTest
        '
        Me.ccBtnTest.AllowItemResize = True
        resources.ApplyResources(Me.ccBtnTest, "ccBtnTest")
        Me.ccBtnTest.Control = Me.btnTest
        Me.ccBtnTest.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ccBtnTest.Name = "ccBtnTest"
        '
        'lblComCheck
        '
        resources.ApplyResources(Me.lblComCheck, "lblComCheck")
        Me.lblComCheck.Height = 60
        Me.lblComCheck.Name = "lblComCheck"
        Me.lblComCheck.Width = 435
        Me.lblComCheck.WordWrap = True
        '
        'LabelItem17
        '
        Me.LabelItem17.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem17.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem17.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.LabelItem17, "LabelItem17")
        Me.LabelItem17.Name = "LabelItem17"
        Me.LabelItem17.Stretch = True
        '
        'cbUseProxy
        '
        resources.ApplyResources(Me.cbUseProxy, "cbUseProxy")
        Me.cbUseProxy.Name = "cbUseProxy"
        '
        'LabelItem19
        '
        resources.ApplyResources(Me.LabelItem19, "LabelItem19")
        Me.LabelItem19.Name = "LabelItem19"
        Me.LabelItem19.PaddingLeft = 40
        '
        'lblProxySample
        '
        resources.ApplyResources(Me.lblProxySample, "lblProxySample")
        Me.lblProxySample.Name = "lblProxySample"
        Me.lblProxySample.PaddingLeft = 39
        '
        'ItemContainer14
        '
        Me.ItemContainer14.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer14, "ItemContainer14")
        Me.ItemContainer14.Name = "ItemContainer14"
        Me.ItemContainer14.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ccTbxProxy})
        '
        'ccTbxProxy
        '
        Me.ccTbxProxy.AllowItemResize = True
        resources.ApplyResources(Me.ccTbxProxy, "ccTbxProxy")
        Me.ccTbxProxy.Control = Me.tbxProxy
        Me.ccTbxProxy.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ccTbxProxy.Name = "ccTbxProxy"
        '
        'ccbtnClassicView
        '
        Me.ccbtnClassicView.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ccbtnClassicView, "ccbtnClassicView")
        Me.ccbtnClassicView.Name = "ccbtnClassicView"
        Me.ccbtnClassicView.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem7})
        '
        'ControlContainerItem7
        '
        Me.ControlContainerItem7.AllowItemResize = True
        resources.ApplyResources(Me.ControlContainerItem7, "ControlContainerItem7")
        Me.ControlContainerItem7.Control = Me.btnClassicView
        Me.ControlContainerItem7.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem7.Name = "ControlContainerItem7"
        '
        'icipClassic
        '
        Me.icipClassic.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icipClassic, "icipClassic")
        Me.icipClassic.Name = "icipClassic"
        Me.icipClassic.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ccipClassic})
        '
        'ccipClassic
        '
        Me.ccipClassic.AllowItemResize = True
        resources.ApplyResources(Me.ccipClassic, "ccipClassic")
        Me.ccipClassic.Control = Me.ipClassic
        Me.ccipClassic.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ccipClassic.Name = "ccipClassic"
        '
        'ipToolOptions
        '
        resources.ApplyResources(Me.ipToolOptions, "ipToolOptions")
        '
        '
        '
        Me.ipToolOptions.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ipToolOptions.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipToolOptions.BackgroundStyle.BorderBottomWidth = 1
        Me.ipToolOptions.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ipToolOptions.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipToolOptions.BackgroundStyle.BorderLeftWidth = 1
        Me.ipToolOptions.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipToolOptions.BackgroundStyle.BorderRightWidth = 1
        Me.ipToolOptions.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipToolOptions.BackgroundStyle.BorderTopWidth = 1
        Me.ipToolOptions.BackgroundStyle.Class = ""
        Me.ipToolOptions.BackgroundStyle.PaddingBottom = 1
        Me.ipToolOptions.BackgroundStyle.PaddingLeft = 1
        Me.ipToolOptions.BackgroundStyle.PaddingRight = 1
        Me.ipToolOptions.BackgroundStyle.PaddingTop = 1
        Me.ipToolOptions.ContainerControlProcessDialogKey = True
        Me.ipToolOptions.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblPenSettings, Me.mnuPressure, Me.mnuSmoothInk, Me.lblTextSettings, Me.mnuSpellCheck, Me.lblToolsExplanation, Me.lblExplanation, Me.cbDrawingColor, Me.cbDrawingThickness, Me.cbHighlighterColor, Me.cbHighlighterThickness, Me.cbTableDimensions, Me.cbFontSize, Me.cbFontFamily, Me.cbFontStyle, Me.cbSelectionTool})
        Me.ipToolOptions.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ipToolOptions.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ipToolOptions.Name = "ipToolOptions"
        '
        'lblPenSettings
        '
        Me.lblPenSettings.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblPenSettings.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblPenSettings.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblPenSettings, "lblPenSettings")
        Me.lblPenSettings.Name = "lblPenSettings"
        Me.lblPenSettings.Stretch = True
        '
        'mnuPressure
        '
        resources.ApplyResources(Me.mnuPressure, "mnuPressure")
        Me.mnuPressure.Checked = True
        Me.mnuPressure.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuPressure.GlobalName = "mnuPressure"
        Me.mnuPressure.Name = "mnuPressure"
        '
        'mnuSmoothInk
        '
        resources.ApplyResources(Me.mnuSmoothInk, "mnuSmoothInk")
        Me.mnuSmoothInk.GlobalName = "mnuSmoothInk"
        Me.mnuSmoothInk.Name = "mnuSmoothInk"
        '
        'lblTextSettings
        '
        Me.lblTextSettings.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblTextSettings.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblTextSettings.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblTextSettings, "lblTextSettings")
        Me.lblTextSettings.Name = "lblTextSettings"
        Me.lblTextSettings.Stretch = True
        '
        'mnuSpellCheck
        '
        resources.ApplyResources(Me.mnuSpellCheck, "mnuSpellCheck")
        Me.mnuSpellCheck.Checked = True
        Me.mnuSpellCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuSpellCheck.GlobalName = "mnuSpellCheck"
        Me.mnuSpellCheck.Name = "mnuSpellCheck"
        '
        'lblToolsExplanation
        '
        Me.lblToolsExplanation.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblToolsExplanation.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblToolsExplanation.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblToolsExplanation, "lblToolsExplanation")
        Me.lblToolsExplanation.Name = "lblToolsExplanation"
        Me.lblToolsExplanation.Stretch = True
        '
        'lblExplanation
        '
        resources.ApplyResources(Me.lblExplanation, "lblExplanation")
        Me.lblExplanation.Height = 35
        Me.lblExplanation.Name = "lblExplanation"
        Me.lblExplanation.Width = 435
        Me.lblExplanation.WordWrap = True
        '
        'cbDrawingColor
        '
        resources.ApplyResources(Me.cbDrawingColor, "cbDrawingColor")
        Me.cbDrawingColor.Name = "cbDrawingColor"
        '
        'cbDrawingThickness
        '
        resources.ApplyResources(Me.cbDrawingThickness, "cbDrawingThickness")
        Me.cbDrawingThickness.Name = "cbDrawingThickness"
        '
        'cbHighlighterColor
        '
        resources.ApplyResources(Me.cbHighlighterColor, "cbHighlighterColor")
        Me.cbHighlighterColor.Name = "cbHighlighterColor"
        '
        'cbHighlighterThickness
        '
        resources.ApplyResources(Me.cbHighlighterThickness, "cbHighlighterThickness")
        Me.cbHighlighterThickness.Name = "cbHighlighterThickness"
        '
        'cbTableDimensions
        '
        resources.ApplyResources(Me.cbTableDimensions, "cbTableDimensions")
        Me.cbTableDimensions.Name = "cbTableDimensions"
        '
        'cbFontSize
        '
        resources.ApplyResources(Me.cbFontSize, "cbFontSize")
        Me.cbFontSize.Name = "cbFontSize"
        '
        'cbFontFamily
        '
        resources.ApplyResources(Me.cbFontFamily, "cbFontFamily")
        Me.cbFontFamily.Name = "cbFontFamily"
        '
        'cbFontStyle
        '
        resources.ApplyResources(Me.cbFontStyle, "cbFontStyle")
        Me.cbFontStyle.Name = "cbFontStyle"
        '
        'cbSelectionTool
        '
        resources.ApplyResources(Me.cbSelectionTool, "cbSelectionTool")
        Me.cbSelectionTool.Name = "cbSelectionTool"
        '
        'ipSession
        '
        resources.ApplyResources(Me.ipSession, "ipSession")
        '
        '
        '
        Me.ipSession.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ipSession.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipSession.BackgroundStyle.BorderBottomWidth = 1
        Me.ipSession.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ipSession.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipSession.BackgroundStyle.BorderLeftWidth = 1
        Me.ipSession.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipSession.BackgroundStyle.BorderRightWidth = 1
        Me.ipSession.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipSession.BackgroundStyle.BorderTopWidth = 1
        Me.ipSession.BackgroundStyle.Class = ""
        Me.ipSession.BackgroundStyle.PaddingBottom = 1
        Me.ipSession.BackgroundStyle.PaddingLeft = 1
        Me.ipSession.BackgroundStyle.PaddingRight = 1
        Me.ipSession.BackgroundStyle.PaddingTop = 1
        Me.ipSession.ContainerControlProcessDialogKey = True
        Me.ipSession.Controls.Add(Me.btnSelectNotes)
        Me.ipSession.Controls.Add(Me.btnWorkGroups)
        Me.ipSession.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblWorkstartionRestrictions, Me.cbAllowPartBrowsing, Me.cbAllowPartViewNonSess, Me.lblPanelSubmissions, Me.cbAllowAnonSub, Me.lblPrivateInkOptions, Me.cbTransmitInk, Me.cbDisplayOnPrepared, Me.lblAutoSynch, Me.icAutoSync, Me.LabelItem11, Me.LabelItem4, Me.lblPreparedName, Me.icPreparedNotes, Me.lblChatPref, Me.icChat, Me.icMChat, Me.lblOfflineGroups, Me.ItemContainer2})
        Me.ipSession.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ipSession.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ipSession.Name = "ipSession"
        '
        'btnSelectNotes
        '
        resources.ApplyResources(Me.btnSelectNotes, "btnSelectNotes")
        Me.btnSelectNotes.Name = "btnSelectNotes"
        Me.btnSelectNotes.UseVisualStyleBackColor = True
        '
        'btnWorkGroups
        '
        resources.ApplyResources(Me.btnWorkGroups, "btnWorkGroups")
        Me.btnWorkGroups.Name = "btnWorkGroups"
        Me.btnWorkGroups.UseVisualStyleBackColor = True
        '
        'lblWorkstartionRestrictions
        '
        Me.lblWorkstartionRestrictions.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblWorkstartionRestrictions.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblWorkstartionRestrictions.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblWorkstartionRestrictions, "lblWorkstartionRestrictions")
        Me.lblWorkstartionRestrictions.Name = "lblWorkstartionRestrictions"
        Me.lblWorkstartionRestrictions.Stretch = True
        '
        'cbAllowPartBrowsing
        '
        Me.cbAllowPartBrowsing.BeginGroup = True
        resources.ApplyResources(Me.cbAllowPartBrowsing, "cbAllowPartBrowsing")
        Me.cbAllowPartBrowsing.Name = "cbAllowPartBrowsing"
        '
        'cbAllowPartViewNonSess
        '
        resources.ApplyResources(Me.cbAllowPartViewNonSess, "cbAllowPartViewNonSess")
        Me.cbAllowPartViewNonSess.Checked = True
        Me.cbAllowPartViewNonSess.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbAllowPartViewNonSess.Name = "cbAllowPartViewNonSess"
        '
        'lblPanelSubmissions
        '
        Me.lblPanelSubmissions.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblPanelSubmissions.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblPanelSubmissions.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblPanelSubmissions, "lblPanelSubmissions")
        Me.lblPanelSubmissions.Name = "lblPanelSubmissions"
        Me.lblPanelSubmissions.Stretch = True
        '
        'cbAllowAnonSub
        '
        resources.ApplyResources(Me.cbAllowAnonSub, "cbAllowAnonSub")
        Me.cbAllowAnonSub.Name = "cbAllowAnonSub"
        '
        'lblPrivateInkOptions
        '
        Me.lblPrivateInkOptions.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblPrivateInkOptions.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblPrivateInkOptions.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblPrivateInkOptions, "lblPrivateInkOptions")
        Me.lblPrivateInkOptions.Name = "lblPrivateInkOptions"
        Me.lblPrivateInkOptions.Stretch = True
        '
        'cbTransmitInk
        '
        resources.ApplyResources(Me.cbTransmitInk, "cbTransmitInk")
        Me.cbTransmitInk.Name = "cbTransmitInk"
        '
        'cbDisplayOnPrepared
        '
        resources.ApplyResources(Me.cbDisplayOnPrepared, "cbDisplayOnPrepared")
        Me.cbDisplayOnPrepared.Name = "cbDisplayOnPrepared"
        '
        'lblAutoSynch
        '
        Me.lblAutoSynch.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblAutoSynch.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblAutoSynch.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblAutoSynch, "lblAutoSynch")
        Me.lblAutoSynch.Name = "lblAutoSynch"
        Me.lblAutoSynch.Stretch = True
        '
        'icAutoSync
        '
        Me.icAutoSync.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icAutoSync, "icAutoSync")
        Me.icAutoSync.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icAutoSync.Name = "icAutoSync"
        Me.icAutoSync.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icAutoSyncLabel, Me.icAutoSyncSelect})
        '
        'icAutoSyncLabel
        '
        Me.icAutoSyncLabel.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icAutoSyncLabel, "icAutoSyncLabel")
        Me.icAutoSyncLabel.Name = "icAutoSyncLabel"
        Me.icAutoSyncLabel.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblAutoSynch2, Me.cbAutoSynch})
        '
        'lblAutoSynch2
        '
        resources.ApplyResources(Me.lblAutoSynch2, "lblAutoSynch2")
        Me.lblAutoSynch2.Name = "lblAutoSynch2"
        '
        'cbAutoSynch
        '
        resources.ApplyResources(Me.cbAutoSynch, "cbAutoSynch")
        Me.cbAutoSynch.ComboWidth = 150
        Me.cbAutoSynch.DropDownHeight = 106
        Me.cbAutoSynch.Items.AddRange(New Object() {Me.cbitemFollowOff, Me.cbitemFollowOn, Me.cbitemFollowLock})
        Me.cbAutoSynch.Name = "cbAutoSynch"
        '
        'cbitemFollowOff
        '
        resources.ApplyResources(Me.cbitemFollowOff, "cbitemFollowOff")
        '
        'cbitemFollowOn
        '
        resources.ApplyResources(Me.cbitemFollowOn, "cbitemFollowOn")
        '
        'cbitemFollowLock
        '
        resources.ApplyResources(Me.cbitemFollowLock, "cbitemFollowLock")
        '
        'icAutoSyncSelect
        '
        Me.icAutoSyncSelect.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icAutoSyncSelect, "icAutoSyncSelect")
        Me.icAutoSyncSelect.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icAutoSyncSelect.Name = "icAutoSyncSelect"
        Me.icAutoSyncSelect.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblAutoSynch3})
        '
        'lblAutoSynch3
        '
        resources.ApplyResources(Me.lblAutoSynch3, "lblAutoSynch3")
        Me.lblAutoSynch3.Name = "lblAutoSynch3"
        Me.lblAutoSynch3.PaddingTop = 5
        '
        'LabelItem11
        '
        Me.LabelItem11.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem11.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem11.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.LabelItem11, "LabelItem11")
        Me.LabelItem11.Name = "LabelItem11"
        Me.LabelItem11.Stretch = True
        '
        'LabelItem4
        '
        resources.ApplyResources(Me.LabelItem4, "LabelItem4")
        Me.LabelItem4.Name = "LabelItem4"
        '
        'lblPreparedName
        '
        resources.ApplyResources(Me.lblPreparedName, "lblPreparedName")
        Me.lblPreparedName.Name = "lblPreparedName"
        '
        'icPreparedNotes
        '
        Me.icPreparedNotes.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icPreparedNotes, "icPreparedNotes")
        Me.icPreparedNotes.Name = "icPreparedNotes"
        Me.icPreparedNotes.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer12, Me.ControlContainerItem5})
        '
        'ItemContainer12
        '
        Me.ItemContainer12.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer12, "ItemContainer12")
        Me.ItemContainer12.Name = "ItemContainer12"
        Me.ItemContainer12.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblNote})
        '
        'lblNote
        '
        resources.ApplyResources(Me.lblNote, "lblNote")
        Me.lblNote.ForeColor = System.Drawing.Color.Red
        Me.lblNote.Name = "lblNote"
        '
        'ControlContainerItem5
        '
        Me.ControlContainerItem5.AllowItemResize = True
        resources.ApplyResources(Me.ControlContainerItem5, "ControlContainerItem5")
        Me.ControlContainerItem5.Control = Me.btnSelectNotes
        Me.ControlContainerItem5.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem5.Name = "ControlContainerItem5"
        '
        'lblChatPref
        '
        Me.lblChatPref.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblChatPref.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblChatPref.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblChatPref, "lblChatPref")
        Me.lblChatPref.Name = "lblChatPref"
        Me.lblChatPref.Stretch = True
        '
        'icChat
        '
        Me.icChat.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icChat, "icChat")
        Me.icChat.Name = "icChat"
        Me.icChat.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblVisChat, Me.cbVisChat})
        '
        'lblVisChat
        '
        resources.ApplyResources(Me.lblVisChat, "lblVisChat")
        Me.lblVisChat.Name = "lblVisChat"
        '
        'cbVisChat
        '
        resources.ApplyResources(Me.cbVisChat, "cbVisChat")
        Me.cbVisChat.ComboWidth = 150
        Me.cbVisChat.DropDownHeight = 106
        Me.cbVisChat.Items.AddRange(New Object() {Me.cbitemPartToAll, Me.cbitemPartToMod, Me.cbitemPartDisabled})
        Me.cbVisChat.Name = "cbVisChat"
        '
        'cbitemPartToAll
        '
        resources.ApplyResources(Me.cbitemPartToAll, "cbitemPartToAll")
        '
        'cbitemPartToMod
        '
        resources.ApplyResources(Me.cbitemPartToMod, "cbitemPartToMod")
        '
        'cbitemPartDisabled
        '
        resources.ApplyResources(Me.cbitemPartDisabled, "cbitemPartDisabled")
        '
        'icMChat
        '
        Me.icMChat.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icMChat, "icMChat")
        Me.icMChat.Name = "icMChat"
        Me.icMChat.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblMonChat, Me.cbMonChat})
        '
        'lblMonChat
        '
        resources.ApplyResources(Me.lblMonChat, "lblMonChat")
        Me.lblMonChat.Name = "lblMonChat"
        '
        'cbMonChat
        '
        resources.ApplyResources(Me.cbMonChat, "cbMonChat")
        Me.cbMonChat.ComboWidth = 150
        Me.cbMonChat.DropDownHeight = 106
        Me.cbMonChat.Items.AddRange(New Object() {Me.cbitemMonPartToAll, Me.cbitemMonPartToMod, Me.cbitemMonPartDisabled, Me.cbitemMonPartOff})
        Me.cbMonChat.Name = "cbMonChat"
        '
        'cbitemMonPartToAll
        '
        resources.ApplyResources(Me.cbitemMonPartToAll, "cbitemMonPartToAll")
        '
        'cbitemMonPartToMod
        '
        resources.ApplyResources(Me.cbitemMonPartToMod, "cbitemMonPartToMod")
        '
        'cbitemMonPartDisabled
        '
        resources.ApplyResources(Me.cbitemMonPartDisabled, "cbitemMonPartDisabled")
        '
        'cbitemMonPartOff
        '
        resources.ApplyResources(Me.cbitemMonPartOff, "cbitemMonPartOff")
        '
        'lblOfflineGroups
        '
        Me.lblOfflineGroups.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblOfflineGroups.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblOfflineGroups.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblOfflineGroups, "lblOfflineGroups")
        Me.lblOfflineGroups.Name = "lblOfflineGroups"
        Me.lblOfflineGroups.Stretch = True
        '
        'ItemContainer2
        '
        Me.ItemContainer2.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer2, "ItemContainer2")
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ccOfflineWorkGroups})
        '
        'ccOfflineWorkGroups
        '
        Me.ccOfflineWorkGroups.AllowItemResize = True
        resources.ApplyResources(Me.ccOfflineWorkGroups, "ccOfflineWorkGroups")
        Me.ccOfflineWorkGroups.Control = Me.btnWorkGroups
        Me.ccOfflineWorkGroups.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ccOfflineWorkGroups.Name = "ccOfflineWorkGroups"
        '
        'btnAutoSynch
        '
        resources.ApplyResources(Me.btnAutoSynch, "btnAutoSynch")
        Me.btnAutoSynch.Name = "btnAutoSynch"
        Me.btnAutoSynch.UseVisualStyleBackColor = True
        '
        'btnManualSynch
        '
        resources.ApplyResources(Me.btnManualSynch, "btnManualSynch")
        Me.btnManualSynch.Name = "btnManualSynch"
        Me.btnManualSynch.UseVisualStyleBackColor = True
        '
        'ControlContainerItem3
        '
        Me.ControlContainerItem3.AllowItemResize = True
        resources.ApplyResources(Me.ControlContainerItem3, "ControlContainerItem3")
        Me.ControlContainerItem3.Control = Me.btnAutoSynch
        Me.ControlContainerItem3.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem3.Name = "ControlContainerItem3"
        '
        'ControlContainerItem4
        '
        Me.ControlContainerItem4.AllowItemResize = True
        resources.ApplyResources(Me.ControlContainerItem4, "ControlContainerItem4")
        Me.ControlContainerItem4.Control = Me.btnManualSynch
        Me.ControlContainerItem4.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem4.Name = "ControlContainerItem4"
        '
        'ipPopular
        '
        resources.ApplyResources(Me.ipPopular, "ipPopular")
        '
        '
        '
        Me.ipPopular.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ipPopular.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipPopular.BackgroundStyle.BorderBottomWidth = 1
        Me.ipPopular.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ipPopular.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipPopular.BackgroundStyle.BorderLeftWidth = 1
        Me.ipPopular.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipPopular.BackgroundStyle.BorderRightWidth = 1
        Me.ipPopular.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipPopular.BackgroundStyle.BorderTopWidth = 1
        Me.ipPopular.BackgroundStyle.Class = ""
        Me.ipPopular.BackgroundStyle.PaddingBottom = 1
        Me.ipPopular.BackgroundStyle.PaddingLeft = 1
        Me.ipPopular.BackgroundStyle.PaddingRight = 1
        Me.ipPopular.BackgroundStyle.PaddingTop = 1
        Me.ipPopular.ContainerControlProcessDialogKey = True
        Me.ipPopular.Controls.Add(Me.btnRestoreControlLocations)
        Me.ipPopular.Controls.Add(Me.nudAlertCountLimit)
        Me.ipPopular.Controls.Add(Me.mnuChangePassword)
        Me.ipPopular.Controls.Add(Me.btnTestAudio)
        Me.ipPopular.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblDisplay, Me.mnuPreviewPanel, Me.ItemContainer4, Me.mnuStatusBar, Me.ItemContainer15, Me.ItemContainer1, Me.lblIdentify, Me.ItemContainer6, Me.mnuViewUserIDs, Me.lblParticipantList, Me.cbPartListStatus, Me.cbPartListName, Me.cbPartListSubmitted, Me.cbPartListControl, Me.cbPartListLetters, Me.cbAlertUser, Me.icMaxNotifications, Me.lblPassword, Me.icChangePassword, Me.lblTestAudio, Me.icTestAudio})
        Me.ipPopular.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ipPopular.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ipPopular.Name = "ipPopular"
        '
        'btnRestoreControlLocations
        '
        resources.ApplyResources(Me.btnRestoreControlLocations, "btnRestoreControlLocations")
        Me.btnRestoreControlLocations.Name = "btnRestoreControlLocations"
        Me.btnRestoreControlLocations.UseVisualStyleBackColor = True
        '
        'nudAlertCountLimit
        '
        resources.ApplyResources(Me.nudAlertCountLimit, "nudAlertCountLimit")
        Me.nudAlertCountLimit.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAlertCountLimit.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudAlertCountLimit.Name = "nudAlertCountLimit"
        Me.nudAlertCountLimit.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'mnuChangePassword
        '
        resources.ApplyResources(Me.mnuChangePassword, "mnuChangePassword")
        Me.mnuChangePassword.Name = "mnuChangePassword"
        Me.mnuChangePassword.UseVisualStyleBackColor = True
        '
        'btnTestAudio
        '
        resources.ApplyResources(Me.btnTestAudio, "btnTestAudio")
        Me.btnTestAudio.Name = "btnTestAudio"
        Me.btnTestAudio.UseVisualStyleBackColor = True
        '
        'lblDisplay
        '
        Me.lblDisplay.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblDisplay.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblDisplay.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblDisplay, "lblDisplay")
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Stretch = True
        '
        'mnuPreviewPanel
        '
        resources.ApplyResources(Me.mnuPreviewPanel, "mnuPreviewPanel")
        Me.mnuPreviewPanel.Name = "mnuPreviewPanel"
        '
        'ItemContainer4
        '
        Me.ItemContainer4.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer4, "ItemContainer4")
        Me.ItemContainer4.Name = "ItemContainer4"
        Me.ItemContainer4.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblPrivateNotesBackground, Me.cbDefaultPrivateNotesBackground})
        '
        'lblPrivateNotesBackground
        '
        resources.ApplyResources(Me.lblPrivateNotesBackground, "lblPrivateNotesBackground")
        Me.lblPrivateNotesBackground.Name = "lblPrivateNotesBackground"
        '
        'cbDefaultPrivateNotesBackground
        '
        resources.ApplyResources(Me.cbDefaultPrivateNotesBackground, "cbDefaultPrivateNotesBackground")
        Me.cbDefaultPrivateNotesBackground.ComboWidth = 150
        Me.cbDefaultPrivateNotesBackground.DropDownHeight = 106
        Me.cbDefaultPrivateNotesBackground.Items.AddRange(New Object() {Me.cbItemBlank, Me.cbItemLined, Me.cbItemGraph})
        Me.cbDefaultPrivateNotesBackground.Name = "cbDefaultPrivateNotesBackground"
        '
        'cbItemBlank
        '
        resources.ApplyResources(Me.cbItemBlank, "cbItemBlank")
        '
        'cbItemLined
        '
        resources.ApplyResources(Me.cbItemLined, "cbItemLined")
        '
        'cbItemGraph
        '
        resources.ApplyResources(Me.cbItemGraph, "cbItemGraph")
        '
        'mnuStatusBar
        '
        resources.ApplyResources(Me.mnuStatusBar, "mnuStatusBar")
        Me.mnuStatusBar.Checked = True
        Me.mnuStatusBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuStatusBar.GlobalName = "mnuStatusBar"
        Me.mnuStatusBar.KeyTips = "S"
        Me.mnuStatusBar.Name = "mnuStatusBar"
        '
        'ItemContainer15
        '
        Me.ItemContainer15.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer15, "ItemContainer15")
        Me.ItemContainer15.Name = "ItemContainer15"
        Me.ItemContainer15.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblTaskPanesDocksite, Me.cbDocksite})
        '
        'lblTaskPanesDocksite
        '
        resources.ApplyResources(Me.lblTaskPanesDocksite, "lblTaskPanesDocksite")
        Me.lblTaskPanesDocksite.Name = "lblTaskPanesDocksite"
        '
        'cbDocksite
        '
        resources.ApplyResources(Me.cbDocksite, "cbDocksite")
        Me.cbDocksite.ComboWidth = 100
        Me.cbDocksite.DropDownHeight = 106
        Me.cbDocksite.Items.AddRange(New Object() {Me.cbItemLeft, Me.cbItemRight, Me.cbItemBottom})
        Me.cbDocksite.Name = "cbDocksite"
        '
        'cbItemLeft
        '
        resources.ApplyResources(Me.cbItemLeft, "cbItemLeft")
        '
        'cbItemRight
        '
        resources.ApplyResources(Me.cbItemRight, "cbItemRight")
        '
        'cbItemBottom
        '
        resources.ApplyResources(Me.cbItemBottom, "cbItemBottom")
        '
        'ItemContainer1
        '
        Me.ItemContainer1.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer1, "ItemContainer1")
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem1})
        '
        'ControlContainerItem1
        '
        Me.ControlContainerItem1.AllowItemResize = True
        resources.ApplyResources(Me.ControlContainerItem1, "ControlContainerItem1")
        Me.ControlContainerItem1.Control = Me.btnRestoreControlLocations
        Me.ControlContainerItem1.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem1.Name = "ControlContainerItem1"
        '
        'lblIdentify
        '
        Me.lblIdentify.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblIdentify.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblIdentify.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblIdentify, "lblIdentify")
        Me.lblIdentify.Name = "lblIdentify"
        Me.lblIdentify.Stretch = True
        '
        'ItemContainer6
        '
        Me.ItemContainer6.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer6, "ItemContainer6")
        Me.ItemContainer6.Name = "ItemContainer6"
        Me.ItemContainer6.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblViewUsersBy, Me.cbViewUsersBy})
        '
        'lblViewUsersBy
        '
        resources.ApplyResources(Me.lblViewUsersBy, "lblViewUsersBy")
        Me.lblViewUsersBy.Name = "lblViewUsersBy"
        '
        'cbViewUsersBy
        '
        resources.ApplyResources(Me.cbViewUsersBy, "cbViewUsersBy")
        Me.cbViewUsersBy.ComboWidth = 100
        Me.cbViewUsersBy.DropDownHeight = 106
        Me.cbViewUsersBy.Items.AddRange(New Object() {Me.cbitemUserID, Me.cbitemName})
        Me.cbViewUsersBy.Name = "cbViewUsersBy"
        '
        'cbitemUserID
        '
        resources.ApplyResources(Me.cbitemUserID, "cbitemUserID")
        '
        'cbitemName
        '
        resources.ApplyResources(Me.cbitemName, "cbitemName")
        '
        'mnuViewUserIDs
        '
        resources.ApplyResources(Me.mnuViewUserIDs, "mnuViewUserIDs")
        Me.mnuViewUserIDs.GlobalName = "mnuViewUserIDs"
        Me.mnuViewUserIDs.KeyTips = "I"
        Me.mnuViewUserIDs.Name = "mnuViewUserIDs"
        '
        'lblParticipantList
        '
        Me.lblParticipantList.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblParticipantList.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblParticipantList.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblParticipantList, "lblParticipantList")
        Me.lblParticipantList.Name = "lblParticipantList"
        Me.lblParticipantList.Stretch = True
        '
        'cbPartListStatus
        '
        resources.ApplyResources(Me.cbPartListStatus, "cbPartListStatus")
        Me.cbPartListStatus.Name = "cbPartListStatus"
        '
        'cbPartListName
        '
        resources.ApplyResources(Me.cbPartListName, "cbPartListName")
        Me.cbPartListName.Name = "cbPartListName"
        '
        'cbPartListSubmitted
        '
        resources.ApplyResources(Me.cbPartListSubmitted, "cbPartListSubmitted")
        Me.cbPartListSubmitted.Name = "cbPartListSubmitted"
        '
        'cbPartListControl
        '
        resources.ApplyResources(Me.cbPartListControl, "cbPartListControl")
        Me.cbPartListControl.Name = "cbPartListControl"
        '
        'cbPartListLetters
        '
        resources.ApplyResources(Me.cbPartListLetters, "cbPartListLetters")
        Me.cbPartListLetters.Name = "cbPartListLetters"
        '
        'cbAlertUser
        '
        resources.ApplyResources(Me.cbAlertUser, "cbAlertUser")
        Me.cbAlertUser.GlobalName = "cbAlertUser"
        Me.cbAlertUser.Name = "cbAlertUser"
        '
        'icMaxNotifications
        '
        Me.icMaxNotifications.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icMaxNotifications, "icMaxNotifications")
        Me.icMaxNotifications.Name = "icMaxNotifications"
        Me.icMaxNotifications.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lbAlertCountLimit, Me.ccAlertCountLimit})
        '
        'lbAlertCountLimit
        '
        resources.ApplyResources(Me.lbAlertCountLimit, "lbAlertCountLimit")
        Me.lbAlertCountLimit.Name = "lbAlertCountLimit"
        '
        'ccAlertCountLimit
        '
        Me.ccAlertCountLimit.AllowItemResize = True
        Me.ccAlertCountLimit.BeginGroup = True
        resources.ApplyResources(Me.ccAlertCountLimit, "ccAlertCountLimit")
        Me.ccAlertCountLimit.Control = Me.nudAlertCountLimit
        Me.ccAlertCountLimit.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ccAlertCountLimit.Name = "ccAlertCountLimit"
        '
        'lblPassword
        '
        Me.lblPassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblPassword.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblPassword.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Stretch = True
        '
        'icChangePassword
        '
        Me.icChangePassword.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icChangePassword, "icChangePassword")
        Me.icChangePassword.Name = "icChangePassword"
        Me.icChangePassword.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem2})
        '
        'ControlContainerItem2
        '
        Me.ControlContainerItem2.AllowItemResize = True
        resources.ApplyResources(Me.ControlContainerItem2, "ControlContainerItem2")
        Me.ControlContainerItem2.Control = Me.mnuChangePassword
        Me.ControlContainerItem2.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem2.Name = "ControlContainerItem2"
        '
        'lblTestAudio
        '
        Me.lblTestAudio.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblTestAudio.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblTestAudio.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.lblTestAudio, "lblTestAudio")
        Me.lblTestAudio.Name = "lblTestAudio"
        '
        'icTestAudio
        '
        Me.icTestAudio.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icTestAudio, "icTestAudio")
        Me.icTestAudio.Name = "icTestAudio"
        Me.icTestAudio.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ctrlContTestAudio})
        '
        'ctrlContTestAudio
        '
        Me.ctrlContTestAudio.AllowItemResize = True
        resources.ApplyResources(Me.ctrlContTestAudio, "ctrlContTestAudio")
        Me.ctrlContTestAudio.Control = Me.btnTestAudio
        Me.ctrlContTestAudio.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ctrlContTestAudio.Name = "ctrlContTestAudio"
        '
        'ipOptionsButtons
        '
        resources.ApplyResources(Me.ipOptionsButtons, "ipOptionsButtons")
        '
        '
        '
        Me.ipOptionsButtons.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ipOptionsButtons.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipOptionsButtons.BackgroundStyle.BorderBottomWidth = 1
        Me.ipOptionsButtons.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ipOptionsButtons.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipOptionsButtons.BackgroundStyle.BorderLeftWidth = 1
        Me.ipOptionsButtons.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipOptionsButtons.BackgroundStyle.BorderRightWidth = 1
        Me.ipOptionsButtons.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipOptionsButtons.BackgroundStyle.BorderTopWidth = 1
        Me.ipOptionsButtons.BackgroundStyle.Class = ""
        Me.ipOptionsButtons.BackgroundStyle.PaddingBottom = 1
        Me.ipOptionsButtons.BackgroundStyle.PaddingLeft = 1
        Me.ipOptionsButtons.BackgroundStyle.PaddingRight = 1
        Me.ipOptionsButtons.BackgroundStyle.PaddingTop = 1
        Me.ipOptionsButtons.ContainerControlProcessDialogKey = True
        Me.ipOptionsButtons.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnPopular, Me.btnTools, Me.btnSession, Me.bCommSettings, Me.btnCustomize, Me.btnResources})
        Me.ipOptionsButtons.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ipOptionsButtons.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ipOptionsButtons.Name = "ipOptionsButtons"
        '
        'btnPopular
        '
        resources.ApplyResources(Me.btnPopular, "btnPopular")
        Me.btnPopular.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnPopular.Checked = True
        Me.btnPopular.Name = "btnPopular"
        '
        'btnTools
        '
        resources.ApplyResources(Me.btnTools, "btnTools")
        Me.btnTools.Name = "btnTools"
        '
        'btnSession
        '
        resources.ApplyResources(Me.btnSession, "btnSession")
        Me.btnSession.Name = "btnSession"
        '
        'bCommSettings
        '
        resources.ApplyResources(Me.bCommSettings, "bCommSettings")
        Me.bCommSettings.Name = "bCommSettings"
        '
        'btnCustomize
        '
        resources.ApplyResources(Me.btnCustomize, "btnCustomize")
        Me.btnCustomize.BeginGroup = True
        Me.btnCustomize.Name = "btnCustomize"
        '
        'btnResources
        '
        resources.ApplyResources(Me.btnResources, "btnResources")
        Me.btnResources.Name = "btnResources"
        '
        'ipCustomize
        '
        resources.ApplyResources(Me.ipCustomize, "ipCustomize")
        '
        '
        '
        Me.ipCustomize.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ipCustomize.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipCustomize.BackgroundStyle.BorderBottomWidth = 1
        Me.ipCustomize.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ipCustomize.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipCustomize.BackgroundStyle.BorderLeftWidth = 1
        Me.ipCustomize.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipCustomize.BackgroundStyle.BorderRightWidth = 1
        Me.ipCustomize.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipCustomize.BackgroundStyle.BorderTopWidth = 1
        Me.ipCustomize.BackgroundStyle.Class = ""
        Me.ipCustomize.BackgroundStyle.PaddingBottom = 1
        Me.ipCustomize.BackgroundStyle.PaddingLeft = 1
        Me.ipCustomize.BackgroundStyle.PaddingRight = 1
        Me.ipCustomize.BackgroundStyle.PaddingTop = 1
        Me.ipCustomize.ContainerControlProcessDialogKey = True
        Me.ipCustomize.Controls.Add(Me.QatCustomizePanel1)
        Me.ipCustomize.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer13})
        Me.ipCustomize.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ipCustomize.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ipCustomize.Name = "ipCustomize"
        '
        'QatCustomizePanel1
        '
        resources.ApplyResources(Me.QatCustomizePanel1, "QatCustomizePanel1")
        Me.QatCustomizePanel1.BackColor = System.Drawing.Color.Transparent
        Me.QatCustomizePanel1.Name = "QatCustomizePanel1"
        '
        'ItemContainer13
        '
        Me.ItemContainer13.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer13, "ItemContainer13")
        Me.ItemContainer13.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer13.Name = "ItemContainer13"
        '
        'ipResources
        '
        resources.ApplyResources(Me.ipResources, "ipResources")
        '
        '
        '
        Me.ipResources.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ipResources.BackgroundStyle.BackgroundImagePosition = DevComponents.DotNetBar.eStyleBackgroundImage.Tile
        Me.ipResources.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipResources.BackgroundStyle.BorderBottomWidth = 1
        Me.ipResources.BackgroundStyle.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ipResources.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipResources.BackgroundStyle.BorderLeftWidth = 1
        Me.ipResources.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipResources.BackgroundStyle.BorderRightWidth = 1
        Me.ipResources.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipResources.BackgroundStyle.BorderTopWidth = 1
        Me.ipResources.BackgroundStyle.Class = ""
        Me.ipResources.ContainerControlProcessDialogKey = True
        Me.ipResources.Controls.Add(Me.Label1)
        Me.ipResources.Controls.Add(Me.lblMoTDDetail)
        Me.ipResources.Controls.Add(Me.btnViewMoTD)
        Me.ipResources.Controls.Add(Me.lblMoTD)
        Me.ipResources.Controls.Add(Me.Label6)
        Me.ipResources.Controls.Add(Me.lblModifyDetail)
        Me.ipResources.Controls.Add(Me.btnModify)
        Me.ipResources.Controls.Add(Me.lblModify)
        Me.ipResources.Controls.Add(Me.Label5)
        Me.ipResources.Controls.Add(Me.lblLoggingDetail)
        Me.ipResources.Controls.Add(Me.btnLogging)
        Me.ipResources.Controls.Add(Me.lblLogging)
        Me.ipResources.Controls.Add(Me.Label4)
        Me.ipResources.Controls.Add(Me.lblSendDiagnosticInfo)
        Me.ipResources.Controls.Add(Me.btnSendInfo)
        Me.ipResources.Controls.Add(Me.lblSendDiagInfo)
        Me.ipResources.Controls.Add(Me.Label3)
        Me.ipResources.Controls.Add(Me.lblVersion)
        Me.ipResources.Controls.Add(Me.btnAbout)
        Me.ipResources.Controls.Add(Me.lblAboutNordeDor)
        Me.ipResources.Controls.Add(Me.lblDivider)
        Me.ipResources.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ipResources.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ipResources.Name = "ipResources"
        Me.ipResources.ResizeItemsToFit = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label1.Name = "Label1"
        '
        'lblMoTDDetail
        '
        resources.ApplyResources(Me.lblMoTDDetail, "lblMoTDDetail")
        Me.lblMoTDDetail.BackColor = System.Drawing.Color.White
        Me.lblMoTDDetail.Name = "lblMoTDDetail"
        '
        'btnViewMoTD
        '
        resources.ApplyResources(Me.btnViewMoTD, "btnViewMoTD")
        Me.btnViewMoTD.Name = "btnViewMoTD"
        Me.btnViewMoTD.UseVisualStyleBackColor = True
        '
        'lblMoTD
        '
        resources.ApplyResources(Me.lblMoTD, "lblMoTD")
        Me.lblMoTD.BackColor = System.Drawing.Color.White
        Me.lblMoTD.Name = "lblMoTD"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label6.Name = "Label6"
        '
        'lblModifyDetail
        '
        resources.ApplyResources(Me.lblModifyDetail, "lblModifyDetail")
        Me.lblModifyDetail.BackColor = System.Drawing.Color.White
        Me.lblModifyDetail.Name = "lblModifyDetail"
        '
        'btnModify
        '
        resources.ApplyResources(Me.btnModify, "btnModify")
        Me.btnModify.Name = "btnModify"
        Me.btnModify.UseVisualStyleBackColor = True
        '
        'lblModify
        '
        resources.ApplyResources(Me.lblModify, "lblModify")
        Me.lblModify.BackColor = System.Drawing.Color.White
        Me.lblModify.Name = "lblModify"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label5.Name = "Label5"
        '
        'lblLoggingDetail
        '
        resources.ApplyResources(Me.lblLoggingDetail, "lblLoggingDetail")
        Me.lblLoggingDetail.BackColor = System.Drawing.Color.White
        Me.lblLoggingDetail.Name = "lblLoggingDetail"
        '
        'btnLogging
        '
        resources.ApplyResources(Me.btnLogging, "btnLogging")
        Me.btnLogging.Name = "btnLogging"
        Me.btnLogging.UseVisualStyleBackColor = True
        '
        'lblLogging
        '
        resources.ApplyResources(Me.lblLogging, "lblLogging")
        Me.lblLogging.BackColor = System.Drawing.Color.White
        Me.lblLogging.Name = "lblLogging"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label4.Name = "Label4"
        '
        'lblSendDiagnosticInfo
        '
        resources.ApplyResources(Me.lblSendDiagnosticInfo, "lblSendDiagnosticInfo")
        Me.lblSendDiagnosticInfo.BackColor = System.Drawing.Color.White
        Me.lblSendDiagnosticInfo.Name = "lblSendDiagnosticInfo"
        Me.lblSendDiagnosticInfo.MaximumSize = New System.Drawing.Size(450, 0)
        '
        'btnSendInfo
        '
        resources.ApplyResources(Me.btnSendInfo, "btnSendInfo")
        Me.btnSendInfo.Name = "btnSendInfo"
        Me.btnSendInfo.UseVisualStyleBackColor = True
        '
        'lblSendDiagInfo
        '
        resources.ApplyResources(Me.lblSendDiagInfo, "lblSendDiagInfo")
        Me.lblSendDiagInfo.BackColor = System.Drawing.Color.White
        Me.lblSendDiagInfo.Name = "lblSendDiagInfo"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label3.Name = "Label3"
        '
        'lblVersion
        '
        resources.ApplyResources(Me.lblVersion, "lblVersion")
        Me.lblVersion.BackColor = System.Drawing.Color.White
        Me.lblVersion.Name = "lblVersion"
        '
        'btnAbout
        '
        resources.ApplyResources(Me.btnAbout, "btnAbout")
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.UseVisualStyleBackColor = True
        '
        'lblAboutNordeDor
        '
        resources.ApplyResources(Me.lblAboutNordeDor, "lblAboutNordeDor")
        Me.lblAboutNordeDor.BackColor = System.Drawing.Color.Transparent
        Me.lblAboutNordeDor.Name = "lblAboutNordeDor"
        '
        'lblDivider
        '
        resources.ApplyResources(Me.lblDivider, "lblDivider")
        Me.lblDivider.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.lblDivider.Name = "lblDivider"
        '
        'LabelItem7
        '
        Me.LabelItem7.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem7.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem7.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.LabelItem7, "LabelItem7")
        Me.LabelItem7.Name = "LabelItem7"
        Me.LabelItem7.Stretch = True
        '
        'LabelItem9
        '
        Me.LabelItem9.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem9.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem9.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.LabelItem9, "LabelItem9")
        Me.LabelItem9.Name = "LabelItem9"
        Me.LabelItem9.Stretch = True
        '
        'LabelItem10
        '
        resources.ApplyResources(Me.LabelItem10, "LabelItem10")
        Me.LabelItem10.Name = "LabelItem10"
        '
        'lbResources
        '
        Me.lbResources.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.lbResources, "lbResources")
        Me.lbResources.Name = "lbResources"
        '
        'frmNordeDorOptions
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.ipPopular)
        Me.Controls.Add(Me.ipToolOptions)
        Me.Controls.Add(Me.ipCommSettings)
        Me.Controls.Add(Me.ipSession)
        Me.Controls.Add(Me.ipCustomize)
        Me.Controls.Add(Me.ipResources)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.ipOptionsButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNordeDorOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ipCommSettings.ResumeLayout(False)
        Me.ipCommSettings.PerformLayout()
        Me.ipClassic.ResumeLayout(False)
        Me.ipSession.ResumeLayout(False)
        Me.ipSession.PerformLayout()
        Me.ipPopular.ResumeLayout(False)
        Me.ipPopular.PerformLayout()
        CType(Me.nudAlertCountLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ipCustomize.ResumeLayout(False)
        Me.ipResources.ResumeLayout(False)
        Me.ipResources.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
