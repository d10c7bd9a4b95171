Partial Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiNORDEDOR))
        Me.OpenDlg = New System.Windows.Forms.OpenFileDialog()
        Me.tbNewImages = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.barBottomDockSite = New DevComponents.DotNetBar.DockSite()
        Me.mdiBottomDockSite = New DevComponents.DotNetBar.DockSite()
        Me.barStatus = New DevComponents.DotNetBar.Bar()
        Me.statusvuMeter = New NordeDor.ElviLio.Controls.VUMeter()
        Me.sbpMonitor = New DevComponents.DotNetBar.LabelItem()
        Me.sbpTool = New DevComponents.DotNetBar.LabelItem()
        Me.cbStatus = New DevComponents.DotNetBar.ComboBoxItem()
        Me.vuMeterContainer = New DevComponents.DotNetBar.ControlContainerItem()
        Me.spbTimer = New DevComponents.DotNetBar.LabelItem()
        Me.btnRecoverSub = New DevComponents.DotNetBar.ButtonItem()
        Me.sbpSave = New DevComponents.DotNetBar.LabelItem()
        Me.sbpAutoSynch = New DevComponents.DotNetBar.LabelItem()
        Me.sbpAM = New DevComponents.DotNetBar.LabelItem()
        Me.sbpSharedControl = New DevComponents.DotNetBar.LabelItem()
        Me.sbpPageInfo = New DevComponents.DotNetBar.LabelItem()
        Me.sbpConnection = New DevComponents.DotNetBar.LabelItem()
        Me.GroupNum = New DevComponents.DotNetBar.LabelItem()
        Me.btnGroupNum = New DevComponents.DotNetBar.ButtonItem()
        Me.lblGroupMembers = New DevComponents.DotNetBar.LabelItem()
        Me.mdiLeftDockSite = New DevComponents.DotNetBar.DockSite()
        Me.mdiRightDockSite = New DevComponents.DotNetBar.DockSite()
        Me.mdiTopDockSite = New DevComponents.DotNetBar.DockSite()
        Me.TabStrip1 = New DevComponents.DotNetBar.TabStrip()
        Me.RibbonControl1 = New DevComponents.DotNetBar.RibbonControl()
        Me.rpHome = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbMonitorHome = New DevComponents.DotNetBar.RibbonBar()
        Me.bStartMCRHome = New DevComponents.DotNetBar.ButtonItem()
        Me.btnGoToMonitorHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bAttentionHome = New DevComponents.DotNetBar.ButtonItem()
        Me.icAttentionHomeContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.lblAttentionHomeDefault = New DevComponents.DotNetBar.LabelItem()
        Me.bApplyAttentionHome = New DevComponents.DotNetBar.ButtonItem()
        Me.lblAttentionHomeSetup = New DevComponents.DotNetBar.LabelItem()
        Me.bFreeAttentionHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bMoreAttentionHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bAppBlockingHome = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer6 = New DevComponents.DotNetBar.ItemContainer()
        Me.lblDefaultAppPlanHome = New DevComponents.DotNetBar.LabelItem()
        Me.btnAppBlockDefaultHome = New DevComponents.DotNetBar.ButtonItem()
        Me.lblConfigureAppPlansHome = New DevComponents.DotNetBar.LabelItem()
        Me.LabelItem6 = New DevComponents.DotNetBar.LabelItem()
        Me.bUrlWhitelistHome = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer17 = New DevComponents.DotNetBar.ItemContainer()
        Me.lblDefaultURLPlanHome = New DevComponents.DotNetBar.LabelItem()
        Me.btnURLWhitelistDefaultHome = New DevComponents.DotNetBar.ButtonItem()
        Me.lblConfigureURLPlansHome = New DevComponents.DotNetBar.LabelItem()
        Me.lblRecentURLPlansHome = New DevComponents.DotNetBar.LabelItem()
        Me.btnViewScreenHome = New DevComponents.DotNetBar.ButtonItem()
        Me.btnPollMonitorHome = New DevComponents.DotNetBar.ButtonItem()
        Me.rbStudent = New DevComponents.DotNetBar.RibbonBar()
        Me.bSubmitPanel = New DevComponents.DotNetBar.ButtonItem()
        Me.btnReplayHome = New DevComponents.DotNetBar.ButtonItem()
        Me.btnFindHome = New DevComponents.DotNetBar.ButtonItem()
        Me.rbInteraction = New DevComponents.DotNetBar.RibbonBar()
        Me.bStartSessionHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bStartSessionHomeSub = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuStartSessionUsingActiveHome = New DevComponents.DotNetBar.ButtonItem()
        Me.btnGoToSessionHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bMCAnswers = New DevComponents.DotNetBar.ButtonItem()
        Me.bAnswerManagement = New DevComponents.DotNetBar.ButtonItem()
        Me.bPartControlHome = New DevComponents.DotNetBar.ButtonItem()
        Me.btnRequestStatusHome = New DevComponents.DotNetBar.ButtonItem()
        Me.rbClipboard = New DevComponents.DotNetBar.RibbonBar()
        Me.bPaste = New DevComponents.DotNetBar.ButtonItem()
        Me.icClipboardItems = New DevComponents.DotNetBar.ItemContainer()
        Me.bCut = New DevComponents.DotNetBar.ButtonItem()
        Me.bCopy = New DevComponents.DotNetBar.ButtonItem()
        Me.bDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.rbShapesHome = New DevComponents.DotNetBar.RibbonBar()
        Me.bLineHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bRectangleHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bStraightLineHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bSolidHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bDashedHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bTableHome = New DevComponents.DotNetBar.ButtonItem()
        Me.btnTableDimensionsHome = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSetupTableHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bArrowHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bCircleHome = New DevComponents.DotNetBar.ButtonItem()
        Me.rbInputBoxesHome = New DevComponents.DotNetBar.RibbonBar()
        Me.bAnswerBoxHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bRichTextHome = New DevComponents.DotNetBar.ButtonItem()
        Me.rbBasicEditing = New DevComponents.DotNetBar.RibbonBar()
        Me.bPen = New DevComponents.DotNetBar.ButtonItem()
        Me.bEraser = New DevComponents.DotNetBar.ButtonItem()
        Me.bModeratorEraser = New DevComponents.DotNetBar.ButtonItem()
        Me.bParticipantEraser = New DevComponents.DotNetBar.ButtonItem()
        Me.bColor = New DevComponents.DotNetBar.ButtonItem()
        Me.icColorsItems = New DevComponents.DotNetBar.ItemContainer()
        Me.LblColors = New DevComponents.DotNetBar.LabelItem()
        Me.icColorHorizontalContainers = New DevComponents.DotNetBar.ItemContainer()
        Me.icColors1 = New DevComponents.DotNetBar.ItemContainer()
        Me.bBlack = New DevComponents.DotNetBar.ButtonItem()
        Me.bLime = New DevComponents.DotNetBar.ButtonItem()
        Me.bFuchsia = New DevComponents.DotNetBar.ButtonItem()
        Me.icColors2 = New DevComponents.DotNetBar.ItemContainer()
        Me.bNavy = New DevComponents.DotNetBar.ButtonItem()
        Me.bSaddleBrown = New DevComponents.DotNetBar.ButtonItem()
        Me.bWhite = New DevComponents.DotNetBar.ButtonItem()
        Me.icColors3 = New DevComponents.DotNetBar.ItemContainer()
        Me.bGreen = New DevComponents.DotNetBar.ButtonItem()
        Me.bRed = New DevComponents.DotNetBar.ButtonItem()
        Me.bAqua = New DevComponents.DotNetBar.ButtonItem()
        Me.icColors4 = New DevComponents.DotNetBar.ItemContainer()
        Me.bSeaGreen = New DevComponents.DotNetBar.ButtonItem()
        Me.bSilver = New DevComponents.DotNetBar.ButtonItem()
        Me.bYellow = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer32 = New DevComponents.DotNetBar.ItemContainer()
        Me.bMaroon = New DevComponents.DotNetBar.ButtonItem()
        Me.bTeal = New DevComponents.DotNetBar.ButtonItem()
        Me.bGold = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer33 = New DevComponents.DotNetBar.ItemContainer()
        Me.bGray = New DevComponents.DotNetBar.ButtonItem()
        Me.bOlive = New DevComponents.DotNetBar.ButtonItem()
        Me.bPurple = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer34 = New DevComponents.DotNetBar.ItemContainer()
        Me.bBlue = New DevComponents.DotNetBar.ButtonItem()
        Me.bOrange = New DevComponents.DotNetBar.ButtonItem()
        Me.lblDrawingThickness = New DevComponents.DotNetBar.LabelItem()
        Me.sliderThickness = New DevComponents.DotNetBar.SliderItem()
        Me.LblUsertype = New DevComponents.DotNetBar.LabelItem()
        Me.mnuUsertype = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuModerator = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuParticipant = New DevComponents.DotNetBar.ButtonItem()
        Me.bHighlighter = New DevComponents.DotNetBar.ButtonItem()
        Me.bYellowHighlight = New DevComponents.DotNetBar.ButtonItem()
        Me.bAquaHighlight = New DevComponents.DotNetBar.ButtonItem()
        Me.bLimeHighlight = New DevComponents.DotNetBar.ButtonItem()
        Me.bFuchsiaHighlight = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuHighlighterSize = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuSmallHighlighter = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuMediumHighlighter = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuLargeHighlighter = New DevComponents.DotNetBar.ButtonItem()
        Me.bTextMode = New DevComponents.DotNetBar.ButtonItem()
        Me.bSelection = New DevComponents.DotNetBar.ButtonItem()
        Me.bSelectionBox = New DevComponents.DotNetBar.ButtonItem()
        Me.bSelectionLasso = New DevComponents.DotNetBar.ButtonItem()
        Me.rbLastColorsUsed = New DevComponents.DotNetBar.RibbonBar()
        Me.speed1 = New DevComponents.DotNetBar.ButtonItem()
        Me.speed2 = New DevComponents.DotNetBar.ButtonItem()
        Me.speed3 = New DevComponents.DotNetBar.ButtonItem()
        Me.rpAuthoring1 = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbShapes = New DevComponents.DotNetBar.RibbonBar()
        Me.bLine = New DevComponents.DotNetBar.ButtonItem()
        Me.bRectangle = New DevComponents.DotNetBar.ButtonItem()
        Me.bStraightLine = New DevComponents.DotNetBar.ButtonItem()
        Me.bSolid = New DevComponents.DotNetBar.ButtonItem()
        Me.bDashed = New DevComponents.DotNetBar.ButtonItem()
        Me.bTable = New DevComponents.DotNetBar.ButtonItem()
        Me.btnTableDimensions = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSetupTable = New DevComponents.DotNetBar.ButtonItem()
        Me.bArrow = New DevComponents.DotNetBar.ButtonItem()
        Me.bCircle = New DevComponents.DotNetBar.ButtonItem()
        Me.rbInputBoxes = New DevComponents.DotNetBar.RibbonBar()
        Me.bAnswerBox = New DevComponents.DotNetBar.ButtonItem()
        Me.bRichText = New DevComponents.DotNetBar.ButtonItem()
        Me.rbInsert = New DevComponents.DotNetBar.RibbonBar()
        Me.mnuInsertScreenGrab = New DevComponents.DotNetBar.ButtonItem()
        Me.btnInsertEmbeddedPoll = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer9 = New DevComponents.DotNetBar.ItemContainer()
        Me.mnuInsertImage = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuInsertLink = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer10 = New DevComponents.DotNetBar.ItemContainer()
        Me.mnuEmbeddedWebPage = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuInsertBackground = New DevComponents.DotNetBar.ButtonItem()
        Me.bPalette = New DevComponents.DotNetBar.ButtonItem()
        Me.rbNewPanel = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer19 = New DevComponents.DotNetBar.ItemContainer()
        Me.mnuInsertNewPanelBefore = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuInsertNewPanelAfter = New DevComponents.DotNetBar.ButtonItem()
        Me.rpAuthoring2 = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbInputBoxesAuthoring = New DevComponents.DotNetBar.RibbonBar()
        Me.bAnswerBoxAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bRichTextAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.rbReplayTools = New DevComponents.DotNetBar.RibbonBar()
        Me.icReplayTools = New DevComponents.DotNetBar.ItemContainer()
        Me.mnuClearPanelHistory = New DevComponents.DotNetBar.ButtonItem()
        Me.bGrouping = New DevComponents.DotNetBar.ButtonItem()
        Me.rbClipboardAuthoring = New DevComponents.DotNetBar.RibbonBar()
        Me.btnPaste = New DevComponents.DotNetBar.ButtonItem()
        Me.icClipboard = New DevComponents.DotNetBar.ItemContainer()
        Me.btnCut = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCopy = New DevComponents.DotNetBar.ButtonItem()
        Me.btnDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.rbPanelTools = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer12 = New DevComponents.DotNetBar.ItemContainer()
        Me.mnuDeletePanel = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuSelectPanel = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuClearPanel = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuReturnPanels = New DevComponents.DotNetBar.ButtonItem()
        Me.rbBasicEditingAuthoring = New DevComponents.DotNetBar.RibbonBar()
        Me.bPenAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bEraserAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bModeratorEraserAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bParticipantEraserAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bColorAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItem3 = New DevComponents.DotNetBar.LabelItem()
        Me.mnuUsertypeAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuModeratorAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuParticipantAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bHighlighterAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bYellowHighlightAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bAquaHighlightAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bLimeHighlightAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bFuchsiaHighlightAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuHighlighterSizeAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuSmallHighlighterAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuMediumHighlighterAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuLargeHighlighterAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bTextModeAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bSelectionAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bSelectionBoxAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.bSelectionLassoAuthoring = New DevComponents.DotNetBar.ButtonItem()
        Me.rbLastColorsUsedAuthoring = New DevComponents.DotNetBar.RibbonBar()
        Me.speed1Authoring = New DevComponents.DotNetBar.ButtonItem()
        Me.speed2Authoring = New DevComponents.DotNetBar.ButtonItem()
        Me.speed3Authoring = New DevComponents.DotNetBar.ButtonItem()
        Me.rpAnimation = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbAnimationPreview = New DevComponents.DotNetBar.RibbonBar()
        Me.btnAnimationPreviewStart = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAnimationPreviewNext = New DevComponents.DotNetBar.ButtonItem()
        Me.rbAnimationTiming = New DevComponents.DotNetBar.RibbonBar()
        Me.btnShowTimeline = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAnimationClearAll = New DevComponents.DotNetBar.ButtonItem()
        Me.rbAnimationStyles = New DevComponents.DotNetBar.RibbonBar()
        Me.btnAnimationNone = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAnimationAppearByObject = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAnimationAppearByParagraph = New DevComponents.DotNetBar.ButtonItem()
        Me.rpVision1 = New DevComponents.DotNetBar.RibbonPanel()
        Me.rpVision2 = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbParticipantVision = New DevComponents.DotNetBar.RibbonBar()
        Me.btnSubmitPanelVision = New DevComponents.DotNetBar.ButtonItem()
        Me.bGPCircleParticipant = New DevComponents.DotNetBar.ButtonItem()
        Me.rbAttendanceVision = New DevComponents.DotNetBar.RibbonBar()
        Me.mnuAttendanceVision = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer21 = New DevComponents.DotNetBar.ItemContainer()
        Me.bSaveAttendanceVision = New DevComponents.DotNetBar.ButtonItem()
        Me.bPrintAttendanceVision = New DevComponents.DotNetBar.ButtonItem()
        Me.rbInteractionVision = New DevComponents.DotNetBar.RibbonBar()
        Me.btnFollowMe = New DevComponents.DotNetBar.ButtonItem()
        Me.bFollowMeLock = New DevComponents.DotNetBar.ButtonItem()
        Me.bMCAnswersInteraction = New DevComponents.DotNetBar.ButtonItem()
        Me.bAnswerManagementVision = New DevComponents.DotNetBar.ButtonItem()
        Me.bPartControl = New DevComponents.DotNetBar.ButtonItem()
        Me.btnRequestStatus = New DevComponents.DotNetBar.ButtonItem()
        Me.bWorkgroup = New DevComponents.DotNetBar.ButtonItem()
        Me.rbShow = New DevComponents.DotNetBar.RibbonBar()
        Me.bDemonstration = New DevComponents.DotNetBar.ButtonItem()
        Me.bGPCircle = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuClock = New DevComponents.DotNetBar.ButtonItem()
        Me.rbBroadcastAudio = New DevComponents.DotNetBar.RibbonBar()
        Me.bRelaunchMedia = New DevComponents.DotNetBar.ButtonItem()
        Me.rbAudio = New DevComponents.DotNetBar.RibbonBar()
        Me.bStartAudio = New DevComponents.DotNetBar.ButtonItem()
        Me.bMuteAudio = New DevComponents.DotNetBar.ButtonItem()
        Me.rbMyNordeDor = New DevComponents.DotNetBar.RibbonBar()
        Me.bStartSession = New DevComponents.DotNetBar.ButtonItem()
        Me.bStartSessionSub = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuStartSessionUsingActive = New DevComponents.DotNetBar.ButtonItem()
        Me.bEndSession = New DevComponents.DotNetBar.ButtonItem()
        Me.rpMonitor = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbAttendance = New DevComponents.DotNetBar.RibbonBar()
        Me.mnuAttendance = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer20 = New DevComponents.DotNetBar.ItemContainer()
        Me.bSaveAttendance = New DevComponents.DotNetBar.ButtonItem()
        Me.bPrintAttendance = New DevComponents.DotNetBar.ButtonItem()
        Me.rbViewMonitor = New DevComponents.DotNetBar.RibbonBar()
        Me.btnBroadcastMonitor = New DevComponents.DotNetBar.ButtonItem()
        Me.bRS = New DevComponents.DotNetBar.ButtonItem()
        Me.bRefreshMonitor = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMonitorChat = New DevComponents.DotNetBar.ButtonItem()
        Me.rbURL = New DevComponents.DotNetBar.RibbonBar()
        Me.bUrlWhitelist = New DevComponents.DotNetBar.ButtonItem()
        Me.icURLWhitelistContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.lblURLWhitelistDefault = New DevComponents.DotNetBar.LabelItem()
        Me.btnURLWhitelistDefault = New DevComponents.DotNetBar.ButtonItem()
        Me.lblURLWhitelistSetup = New DevComponents.DotNetBar.LabelItem()
        Me.icURLWhitelistSub = New DevComponents.DotNetBar.ItemContainer()
        Me.bFreeURLWhitelist = New DevComponents.DotNetBar.ButtonItem()
        Me.bMoreURLWhitelist = New DevComponents.DotNetBar.ButtonItem()
        Me.lblURLWhitelistList = New DevComponents.DotNetBar.LabelItem()
        Me.icURLFiltering = New DevComponents.DotNetBar.ItemContainer()
        Me.btnOpenURL = New DevComponents.DotNetBar.ButtonItem()
        Me.rbApplications = New DevComponents.DotNetBar.RibbonBar()
        Me.bAppBlocking = New DevComponents.DotNetBar.ButtonItem()
        Me.icAppBlockContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.lblAppBlockDefault = New DevComponents.DotNetBar.LabelItem()
        Me.btnAppBlockDefault = New DevComponents.DotNetBar.ButtonItem()
        Me.lblAppBlockSetup = New DevComponents.DotNetBar.LabelItem()
        Me.icAppBlockSub = New DevComponents.DotNetBar.ItemContainer()
        Me.bFreeAppBlock = New DevComponents.DotNetBar.ButtonItem()
        Me.bMoreAppBlock = New DevComponents.DotNetBar.ButtonItem()
        Me.lblAppBlockList = New DevComponents.DotNetBar.LabelItem()
        Me.icAppBlocking = New DevComponents.DotNetBar.ItemContainer()
        Me.btnManageApp = New DevComponents.DotNetBar.ButtonItem()
        Me.icManageAppContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.lblManageAppDefault = New DevComponents.DotNetBar.LabelItem()
        Me.btnOpenAppDefault = New DevComponents.DotNetBar.ButtonItem()
        Me.lblManageAppSetup = New DevComponents.DotNetBar.LabelItem()
        Me.btnManageOpenCloseAppList = New DevComponents.DotNetBar.ButtonItem()
        Me.lblOpenApplications = New DevComponents.DotNetBar.LabelItem()
        Me.btnMoreOpenApp = New DevComponents.DotNetBar.ButtonItem()
        Me.lblRecentApplications = New DevComponents.DotNetBar.LabelItem()
        Me.icOpenApplicationsSub = New DevComponents.DotNetBar.ItemContainer()
        Me.btnManageCloseApp = New DevComponents.DotNetBar.ButtonItem()
        Me.icManageCloseAppContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.lblManageCloseAppSetup = New DevComponents.DotNetBar.LabelItem()
        Me.btnManageCloseAppList = New DevComponents.DotNetBar.ButtonItem()
        Me.lblCloseApplications = New DevComponents.DotNetBar.LabelItem()
        Me.icCloseApplicationsSub = New DevComponents.DotNetBar.ItemContainer()
        Me.btnMoreCloseApp = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCloseAllApps = New DevComponents.DotNetBar.ButtonItem()
        Me.rbWorkstation = New DevComponents.DotNetBar.RibbonBar()
        Me.bAttention = New DevComponents.DotNetBar.ButtonItem()
        Me.icAttentionContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.lblAttentionDefault = New DevComponents.DotNetBar.LabelItem()
        Me.bApplyAttention = New DevComponents.DotNetBar.ButtonItem()
        Me.lblAttentionSetup = New DevComponents.DotNetBar.LabelItem()
        Me.bFreeAttention = New DevComponents.DotNetBar.ButtonItem()
        Me.bMoreAttention = New DevComponents.DotNetBar.ButtonItem()
        Me.btnReceiveFiles = New DevComponents.DotNetBar.ButtonItem()
        Me.bTransferFile = New DevComponents.DotNetBar.ButtonItem()
        Me.btnPollMonitor = New DevComponents.DotNetBar.ButtonItem()
        Me.btnShutDownWks = New DevComponents.DotNetBar.ButtonItem()
        Me.rbMonitor = New DevComponents.DotNetBar.RibbonBar()
        Me.bStartMCR = New DevComponents.DotNetBar.ButtonItem()
        Me.bStopMCR = New DevComponents.DotNetBar.ButtonItem()
        Me.rpView = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbOptions = New DevComponents.DotNetBar.RibbonBar()
        Me.mnuViewBy = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuViewUserName = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuViewFullName = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuDisplayMode = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuViewModObjs = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuViewPartObjs = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuViewBackObjs = New DevComponents.DotNetBar.ButtonItem()
        Me.btnNordeDorOptions = New DevComponents.DotNetBar.ButtonItem()
        Me.rbViewer = New DevComponents.DotNetBar.RibbonBar()
        Me.btnViewControls = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer13 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer11 = New DevComponents.DotNetBar.ItemContainer()
        Me.btnLeft = New DevComponents.DotNetBar.ButtonItem()
        Me.btnRight = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer16 = New DevComponents.DotNetBar.ItemContainer()
        Me.btnBottom = New DevComponents.DotNetBar.ButtonItem()
        Me.btnUnDockedControls = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuPrivateNotes = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuChat = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuDockAll = New DevComponents.DotNetBar.ButtonItem()
        Me.rbReview = New DevComponents.DotNetBar.RibbonBar()
        Me.mnuReplay = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuFindText = New DevComponents.DotNetBar.ButtonItem()
        Me.rbNavigation = New DevComponents.DotNetBar.RibbonBar()
        Me.mnuJumpToPanel = New DevComponents.DotNetBar.ButtonItem()
        Me.bPin = New DevComponents.DotNetBar.ButtonItem()
        Me.icNavigationVertical = New DevComponents.DotNetBar.ItemContainer()
        Me.lblSync = New DevComponents.DotNetBar.LabelItem()
        Me.SyncContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.rbScreen = New DevComponents.DotNetBar.RibbonBar()
        Me.bRefresh = New DevComponents.DotNetBar.ButtonItem()
        Me.icZoom = New DevComponents.DotNetBar.ItemContainer()
        Me.lblZoom = New DevComponents.DotNetBar.LabelItem()
        Me.cbZoom = New DevComponents.DotNetBar.ComboBoxItem()
        Me.ComboItem1 = New DevComponents.Editors.ComboItem()
        Me.ComboItem2 = New DevComponents.Editors.ComboItem()
        Me.ComboItem3 = New DevComponents.Editors.ComboItem()
        Me.ComboItem4 = New DevComponents.Editors.ComboItem()
        Me.ComboItem5 = New DevComponents.Editors.ComboItem()
        Me.ComboItem6 = New DevComponents.Editors.ComboItem()
        Me.ComboItem7 = New DevComponents.Editors.ComboItem()
        Me.bFullScreen = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuProjectorMode = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuStartPage = New DevComponents.DotNetBar.ButtonItem()
        Me.rpTextEditing = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbTextEditing = New DevComponents.DotNetBar.RibbonBar()
        Me.bLeftJustify = New DevComponents.DotNetBar.ButtonItem()
        Me.bCenterJustify = New DevComponents.DotNetBar.ButtonItem()
        Me.bRightJustify = New DevComponents.DotNetBar.ButtonItem()
        Me.bBold = New DevComponents.DotNetBar.ButtonItem()
        Me.bItalic = New DevComponents.DotNetBar.ButtonItem()
        Me.bUnderline = New DevComponents.DotNetBar.ButtonItem()
        Me.bFontFamily = New DevComponents.DotNetBar.ComboBoxItem()
        Me.bFontSize = New DevComponents.DotNetBar.ComboBoxItem()
        Me.ComboItem8 = New DevComponents.Editors.ComboItem()
        Me.ComboItem9 = New DevComponents.Editors.ComboItem()
        Me.ComboItem10 = New DevComponents.Editors.ComboItem()
        Me.ComboItem11 = New DevComponents.Editors.ComboItem()
        Me.ComboItem12 = New DevComponents.Editors.ComboItem()
        Me.ComboItem13 = New DevComponents.Editors.ComboItem()
        Me.ComboItem14 = New DevComponents.Editors.ComboItem()
        Me.ComboItem15 = New DevComponents.Editors.ComboItem()
        Me.ComboItem16 = New DevComponents.Editors.ComboItem()
        Me.ComboItem17 = New DevComponents.Editors.ComboItem()
        Me.ComboItem18 = New DevComponents.Editors.ComboItem()
        Me.ComboItem19 = New DevComponents.Editors.ComboItem()
        Me.ComboItem22 = New DevComponents.Editors.ComboItem()
        Me.ComboItem20 = New DevComponents.Editors.ComboItem()
        Me.ComboItem21 = New DevComponents.Editors.ComboItem()
        Me.bStdBullet = New DevComponents.DotNetBar.ButtonItem()
        Me.bNumberedList = New DevComponents.DotNetBar.ButtonItem()
        Me.bLineSpacing = New DevComponents.DotNetBar.ButtonItem()
        Me.bLine1 = New DevComponents.DotNetBar.ButtonItem()
        Me.bLine15 = New DevComponents.DotNetBar.ButtonItem()
        Me.bLine2 = New DevComponents.DotNetBar.ButtonItem()
        Me.bIndent = New DevComponents.DotNetBar.ButtonItem()
        Me.bOutdent = New DevComponents.DotNetBar.ButtonItem()
        Me.bColorTextEditing = New DevComponents.DotNetBar.ButtonItem()
        Me.lblUsertypeTextEditing = New DevComponents.DotNetBar.LabelItem()
        Me.btnUsertypeTextEditing = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuModeratorTextEditing = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuParticipantTextEditing = New DevComponents.DotNetBar.ButtonItem()
        Me.btnExitTextMode = New DevComponents.DotNetBar.ButtonItem()
        Me.rpEmbeddedPollEditing = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbEmbeddedPollEditing = New DevComponents.DotNetBar.RibbonBar()
        Me.btnEditEmbeddedPoll = New DevComponents.DotNetBar.ButtonItem()
        Me.btnPollFontSize = New DevComponents.DotNetBar.ComboBoxItem()
        Me.btnColorPoll = New DevComponents.DotNetBar.ButtonItem()
        Me.lblColorPollLabel = New DevComponents.DotNetBar.LabelItem()
        Me.rpBrowser = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbBrowser = New DevComponents.DotNetBar.RibbonBar()
        Me.bNewWebPage = New DevComponents.DotNetBar.ButtonItem()
        Me.bCaptureWebPage = New DevComponents.DotNetBar.ButtonItem()
        Me.bCommitWebPage = New DevComponents.DotNetBar.ButtonItem()
        Me.btnPartBrowsing = New DevComponents.DotNetBar.ButtonItem()
        Me.bBackWebPage = New DevComponents.DotNetBar.ButtonItem()
        Me.rpRTDS = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbRC = New DevComponents.DotNetBar.RibbonBar()
        Me.btnRC = New DevComponents.DotNetBar.ButtonItem()
        Me.rbRTDS = New DevComponents.DotNetBar.RibbonBar()
        Me.btnRSStop = New DevComponents.DotNetBar.ButtonItem()
        Me.btnRSCapture = New DevComponents.DotNetBar.ButtonItem()
        Me.rtabHome = New DevComponents.DotNetBar.RibbonTabItem()
        Me.rtabAuthoring1 = New DevComponents.DotNetBar.RibbonTabItem()
        Me.x = New DevComponents.DotNetBar.RibbonTabItem()
        Me.rTabAnimation = New DevComponents.DotNetBar.RibbonTabItem()
        Me.rtabVision1 = New DevComponents.DotNetBar.RibbonTabItem()
        Me.rtabVision2 = New DevComponents.DotNetBar.RibbonTabItem()
        Me.rtabMonitor = New DevComponents.DotNetBar.RibbonTabItem()
        Me.rtabView = New DevComponents.DotNetBar.RibbonTabItem()
        Me.rtabTextEditing = New DevComponents.DotNetBar.RibbonTabItem()
        Me.rtabGroupTextEditing = New DevComponents.DotNetBar.RibbonTabItemGroup()
        Me.rtabEmbeddedPollEditing = New DevComponents.DotNetBar.RibbonTabItem()
        Me.rtabGroupEmbeddedPoll = New DevComponents.DotNetBar.RibbonTabItemGroup()
        Me.rtabBrowser = New DevComponents.DotNetBar.RibbonTabItem()
        Me.rtabGroupBrowser = New DevComponents.DotNetBar.RibbonTabItemGroup()
        Me.rtabRTDS = New DevComponents.DotNetBar.RibbonTabItem()
        Me.rtabGroupRTS = New DevComponents.DotNetBar.RibbonTabItemGroup()
        Me.mnuContents = New DevComponents.DotNetBar.ButtonItem()
        Me.Office2007StartButton1 = New DevComponents.DotNetBar.Office2007StartButton()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer3 = New DevComponents.DotNetBar.ItemContainer()
        Me.bNewNotebook = New DevComponents.DotNetBar.ButtonItem()
        Me.bOpen = New DevComponents.DotNetBar.ButtonItem()
        Me.icOpen = New DevComponents.DotNetBar.ItemContainer()
        Me.lblOpen = New DevComponents.DotNetBar.LabelItem()
        Me.bOpen2 = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuOpenPreparedNotes = New DevComponents.DotNetBar.ButtonItem()
        Me.bSave = New DevComponents.DotNetBar.ButtonItem()
        Me.icSave = New DevComponents.DotNetBar.ItemContainer()
        Me.lblSave = New DevComponents.DotNetBar.LabelItem()
        Me.bSave2 = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuSaveAll = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuForceSave = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuSaveAs = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuCurrentNotebookMenu = New DevComponents.DotNetBar.ButtonItem()
        Me.icCurrentNotebookMenu = New DevComponents.DotNetBar.ItemContainer()
        Me.lblCurrentNotebookMenu = New DevComponents.DotNetBar.LabelItem()
        Me.mnuAppendNotebook = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuUseActiveAsPrepared = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuReturnPanelsActiveNotebook = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuSignOn = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuSignOff = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuPrint = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuCloseNotebook = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuCloseAllNotebooks = New DevComponents.DotNetBar.ButtonItem()
        Me.icRecentDocs = New DevComponents.DotNetBar.ItemContainer()
        Me.lblRecentNotebooks = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer5 = New DevComponents.DotNetBar.ItemContainer()
        Me.mnuNordeDorOptions = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuExit = New DevComponents.DotNetBar.ButtonItem()
        Me.bUndo = New DevComponents.DotNetBar.ButtonItem()
        Me.QatCustomizeItem1 = New DevComponents.DotNetBar.QatCustomizeItem()
        Me.RibbonTabItemGroup2 = New DevComponents.DotNetBar.RibbonTabItemGroup()
        Me.rbZoomAndRefresh = New DevComponents.DotNetBar.RibbonBar()
        Me.splitterControls = New System.Windows.Forms.Splitter()
        Me.StatusWindow = New NordeDor.ElviLio.Controls.NordeDorClassStatus2()
        Me.OnTaskWindow = New NordeDor.ElviLio.Controls.NordeDorOnTaskStatus()
        Me.WksStatusWindow = New NordeDor.ElviLio.Controls.NordeDorMonitorWksStatus()
        Me.ExpandableNordeDorControls1 = New NordeDor.UI.ExpandableNordeDorControls()
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.timPointDelay = New System.Windows.Forms.Timer(Me.components)
        Me.AutoSynchTimer = New System.Windows.Forms.Timer(Me.components)
        Me.statusImages = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuUserIdMonitor = New DevComponents.DotNetBar.ButtonItem()
        Me.mnuFullMonitor = New DevComponents.DotNetBar.ButtonItem()
        Me.icAppBlockHomeSub = New DevComponents.DotNetBar.ItemContainer()
        Me.bFreeAppBlockHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bMoreAppBlockHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bFreeURLWhitelistHome = New DevComponents.DotNetBar.ButtonItem()
        Me.bMoreURLWhitelistHome = New DevComponents.DotNetBar.ButtonItem()
        Me.btnRelaunchMediaParticipant = New DevComponents.DotNetBar.ButtonItem()
        Me.icTextResizeHelper = New DevComponents.DotNetBar.ItemContainer()
        Me.icScreenResizeHelper = New DevComponents.DotNetBar.ItemContainer()
        Me.icNavigationResizeHelper = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer7 = New DevComponents.DotNetBar.ItemContainer()
        Me.icViewControlsVert = New DevComponents.DotNetBar.ItemContainer()
        Me.mdiBottomDockSite.SuspendLayout()
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.barStatus.SuspendLayout()
        Me.RibbonControl1.SuspendLayout()
        Me.rpHome.SuspendLayout()
        Me.rpAuthoring1.SuspendLayout()
        Me.rpAuthoring2.SuspendLayout()
        Me.rpAnimation.SuspendLayout()
        Me.rpVision2.SuspendLayout()
        Me.rpMonitor.SuspendLayout()
        Me.rpView.SuspendLayout()
        Me.rpTextEditing.SuspendLayout()
        Me.rpEmbeddedPollEditing.SuspendLayout()
        Me.rpBrowser.SuspendLayout()
        Me.rpRTDS.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenDlg
        '
        resources.ApplyResources(Me.OpenDlg, "OpenDlg")
        '
        'tbNewImages
        '
        Me.tbNewImages.ImageStream = CType(resources.GetObject("tbNewImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.tbNewImages.TransparentColor = System.Drawing.Color.Transparent
        Me.tbNewImages.Images.SetKeyName(0, "new.ico")
        Me.tbNewImages.Images.SetKeyName(1, "open.ico")
        Me.tbNewImages.Images.SetKeyName(2, "save.ico")
        Me.tbNewImages.Images.SetKeyName(3, "panelmanagement.ico")
        Me.tbNewImages.Images.SetKeyName(4, "panelmanagement-active.ico")
        Me.tbNewImages.Images.SetKeyName(5, "multiplechoice.ico")
        Me.tbNewImages.Images.SetKeyName(6, "thickness.ico")
        Me.tbNewImages.Images.SetKeyName(7, "telepointer.ico")
        Me.tbNewImages.Images.SetKeyName(8, "pen.ico")
        Me.tbNewImages.Images.SetKeyName(9, "eraser.ico")
        Me.tbNewImages.Images.SetKeyName(10, "textbox.ico")
        Me.tbNewImages.Images.SetKeyName(11, "line.ico")
        Me.tbNewImages.Images.SetKeyName(12, "circle.ico")
        Me.tbNewImages.Images.SetKeyName(13, "rectangle.ico")
        Me.tbNewImages.Images.SetKeyName(14, "table.ico")
        Me.tbNewImages.Images.SetKeyName(15, "arrow.ico")
        Me.tbNewImages.Images.SetKeyName(16, "straightline.ico")
        Me.tbNewImages.Images.SetKeyName(17, "answerbox.ico")
        Me.tbNewImages.Images.SetKeyName(18, "thickness.ico")
        Me.tbNewImages.Images.SetKeyName(19, "synchronize.ico")
        Me.tbNewImages.Images.SetKeyName(20, "synchronize-not.ico")
        Me.tbNewImages.Images.SetKeyName(21, "palette.ico")
        Me.tbNewImages.Images.SetKeyName(22, "pin.ico")
        Me.tbNewImages.Images.SetKeyName(23, "pinned.ico")
        Me.tbNewImages.Images.SetKeyName(24, "aqua.ico")
        Me.tbNewImages.Images.SetKeyName(25, "black.ico")
        Me.tbNewImages.Images.SetKeyName(26, "blue.ico")
        Me.tbNewImages.Images.SetKeyName(27, "fuschia.ico")
        Me.tbNewImages.Images.SetKeyName(28, "gray.ico")
        Me.tbNewImages.Images.SetKeyName(29, "green.ico")
        Me.tbNewImages.Images.SetKeyName(30, "lime.ico")
        Me.tbNewImages.Images.SetKeyName(31, "maroon.ico")
        Me.tbNewImages.Images.SetKeyName(32, "navy.ico")
        Me.tbNewImages.Images.SetKeyName(33, "olive.ico")
        Me.tbNewImages.Images.SetKeyName(34, "purple.ico")
        Me.tbNewImages.Images.SetKeyName(35, "red.ico")
        Me.tbNewImages.Images.SetKeyName(36, "silver.ico")
        Me.tbNewImages.Images.SetKeyName(37, "teal.ico")
        Me.tbNewImages.Images.SetKeyName(38, "white.ico")
        Me.tbNewImages.Images.SetKeyName(39, "yellow.ico")
        Me.tbNewImages.Images.SetKeyName(40, "highlighter-cyan.ico")
        Me.tbNewImages.Images.SetKeyName(41, "highlighter-magenta.ico")
        Me.tbNewImages.Images.SetKeyName(42, "highlighter-green.ico")
        Me.tbNewImages.Images.SetKeyName(43, "highlighter-yellow.ico")
        Me.tbNewImages.Images.SetKeyName(44, "undo.ico")
        Me.tbNewImages.Images.SetKeyName(45, "privatenotes.ico")
        Me.tbNewImages.Images.SetKeyName(46, "participantcontrol.ico")
        Me.tbNewImages.Images.SetKeyName(47, "left.ico")
        Me.tbNewImages.Images.SetKeyName(48, "center.ico")
        Me.tbNewImages.Images.SetKeyName(49, "right.ico")
        Me.tbNewImages.Images.SetKeyName(50, "bold.ico")
        Me.tbNewImages.Images.SetKeyName(51, "italic.ico")
        Me.tbNewImages.Images.SetKeyName(52, "underline.ico")
        Me.tbNewImages.Images.SetKeyName(53, "capture.ico")
        Me.tbNewImages.Images.SetKeyName(54, "commit.ico")
        Me.tbNewImages.Images.SetKeyName(55, "back.ico")
        Me.tbNewImages.Images.SetKeyName(56, "copy.ico")
        Me.tbNewImages.Images.SetKeyName(57, "paste.ico")
        Me.tbNewImages.Images.SetKeyName(58, "rename.ico")
        Me.tbNewImages.Images.SetKeyName(59, "delete.ico")
        Me.tbNewImages.Images.SetKeyName(60, "start.ico")
        Me.tbNewImages.Images.SetKeyName(61, "join.ico")
        Me.tbNewImages.Images.SetKeyName(62, "end.ico")
        Me.tbNewImages.Images.SetKeyName(63, "users.ico")
        Me.tbNewImages.Images.SetKeyName(64, "users-blocked.ico")
        Me.tbNewImages.Images.SetKeyName(65, "signup.ico")
        Me.tbNewImages.Images.SetKeyName(66, "refresh.ico")
        Me.tbNewImages.Images.SetKeyName(67, "import.ico")
        Me.tbNewImages.Images.SetKeyName(68, "up.ico")
        Me.tbNewImages.Images.SetKeyName(69, "cut.ico")
        Me.tbNewImages.Images.SetKeyName(70, "lasso.ico")
        Me.tbNewImages.Images.SetKeyName(71, "append.ico")
        Me.tbNewImages.Images.SetKeyName(72, "append-prepared.ico")
        Me.tbNewImages.Images.SetKeyName(73, "firstpage.ico")
        Me.tbNewImages.Images.SetKeyName(74, "prevpage.ico")
        Me.tbNewImages.Images.SetKeyName(75, "nextpage.ico")
        Me.tbNewImages.Images.SetKeyName(76, "lastpage.ico")
        Me.tbNewImages.Images.SetKeyName(77, "attention.ico")
        Me.tbNewImages.Images.SetKeyName(78, "wwwblock.ico")
        Me.tbNewImages.Images.SetKeyName(79, "stopMCR.ico")
        Me.tbNewImages.Images.SetKeyName(80, "grouping.ico")
        Me.tbNewImages.Images.SetKeyName(81, "grouping-active.ico")
        Me.tbNewImages.Images.SetKeyName(82, "fullscreen.ico")
        Me.tbNewImages.Images.SetKeyName(83, "startMCR.ico")
        Me.tbNewImages.Images.SetKeyName(84, "demonstration.ico")
        Me.tbNewImages.Images.SetKeyName(85, "")
        Me.tbNewImages.Images.SetKeyName(86, "chat.ico")
        Me.tbNewImages.Images.SetKeyName(87, "filmstrip.ico")
        Me.tbNewImages.Images.SetKeyName(88, "chat_attention3.ico")
        Me.tbNewImages.Images.SetKeyName(89, "status.ico")
        Me.tbNewImages.Images.SetKeyName(90, "gold.ico")
        Me.tbNewImages.Images.SetKeyName(91, "orange.ico")
        Me.tbNewImages.Images.SetKeyName(92, "saddle brown.ico")
        Me.tbNewImages.Images.SetKeyName(93, "sea green.ico")
        Me.tbNewImages.Images.SetKeyName(94, "inkmode.ico")
        Me.tbNewImages.Images.SetKeyName(95, "textmode.ico")
        '
        'barBottomDockSite
        '
        resources.ApplyResources(Me.barBottomDockSite, "barBottomDockSite")
        Me.barBottomDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barBottomDockSite.Name = "barBottomDockSite"
        Me.barBottomDockSite.TabStop = False
        Me.ToolTip1.SetToolTip(Me.barBottomDockSite, resources.GetString("barBottomDockSite.ToolTip"))
        '
        'mdiBottomDockSite
        '
        resources.ApplyResources(Me.mdiBottomDockSite, "mdiBottomDockSite")
        Me.mdiBottomDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.mdiBottomDockSite.Controls.Add(Me.barStatus)
        Me.mdiBottomDockSite.Name = "mdiBottomDockSite"
        Me.mdiBottomDockSite.TabStop = False
        Me.ToolTip1.SetToolTip(Me.mdiBottomDockSite, resources.GetString("mdiBottomDockSite.ToolTip"))
        '
        'barStatus
        '
        resources.ApplyResources(Me.barStatus, "barStatus")
        Me.barStatus.Controls.Add(Me.statusvuMeter)
        Me.barStatus.DockSide = DevComponents.DotNetBar.eDockSide.Bottom
        Me.barStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.sbpMonitor, Me.sbpTool, Me.cbStatus, Me.vuMeterContainer, Me.spbTimer, Me.btnRecoverSub, Me.sbpSave, Me.sbpAutoSynch, Me.sbpAM, Me.sbpSharedControl, Me.sbpPageInfo, Me.sbpConnection, Me.GroupNum, Me.btnGroupNum})
        Me.barStatus.Name = "barStatus"
        Me.barStatus.Stretch = True
        Me.barStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.barStatus.TabStop = False
        Me.ToolTip1.SetToolTip(Me.barStatus, resources.GetString("barStatus.ToolTip"))
        '
        'statusvuMeter
        '
        resources.ApplyResources(Me.statusvuMeter, "statusvuMeter")
        Me.statusvuMeter.BackColor = System.Drawing.Color.Transparent
        Me.statusvuMeter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.statusvuMeter.Name = "statusvuMeter"
        Me.ToolTip1.SetToolTip(Me.statusvuMeter, resources.GetString("statusvuMeter.ToolTip"))
        '
        'sbpMonitor
        '
        Me.sbpMonitor.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.sbpMonitor.CanCustomize = False
        resources.ApplyResources(Me.sbpMonitor, "sbpMonitor")
        Me.sbpMonitor.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.sbpMonitor.Name = "sbpMonitor"
        Me.sbpMonitor.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.sbpMonitor.Visible = False
        '
        'sbpTool
        '
        Me.sbpTool.CanCustomize = False
        resources.ApplyResources(Me.sbpTool, "sbpTool")
        Me.sbpTool.Name = "sbpTool"
        Me.sbpTool.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(148, Byte), Integer))
        '
        'cbStatus
        '
        Me.cbStatus.AlwaysShowCaption = True
        Me.cbStatus.BeginGroup = True
        resources.ApplyResources(Me.cbStatus, "cbStatus")
        Me.cbStatus.ComboWidth = 160
        Me.cbStatus.DropDownHeight = 106
        Me.cbStatus.Enabled = False
        Me.cbStatus.GlobalName = "cbStatus"
        Me.cbStatus.ItemHeight = 14
        Me.cbStatus.KeyTips = "ST"
        Me.cbStatus.Name = "cbStatus"
        '
        'vuMeterContainer
        '
        Me.vuMeterContainer.AllowItemResize = False
        resources.ApplyResources(Me.vuMeterContainer, "vuMeterContainer")
        Me.vuMeterContainer.Control = Me.statusvuMeter
        Me.vuMeterContainer.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.vuMeterContainer.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.vuMeterContainer.Name = "vuMeterContainer"
        Me.vuMeterContainer.Visible = False
        '
        'spbTimer
        '
        Me.spbTimer.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        resources.ApplyResources(Me.spbTimer, "spbTimer")
        Me.spbTimer.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.spbTimer.Name = "spbTimer"
        Me.spbTimer.TextAlignment = System.Drawing.StringAlignment.Center
        Me.spbTimer.Visible = False
        '
        'btnRecoverSub
        '
        resources.ApplyResources(Me.btnRecoverSub, "btnRecoverSub")
        Me.btnRecoverSub.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.btnRecoverSub.Name = "btnRecoverSub"
        Me.btnRecoverSub.Visible = False
        '
        'sbpSave
        '
        Me.sbpSave.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.sbpSave.CanCustomize = False
        resources.ApplyResources(Me.sbpSave, "sbpSave")
        Me.sbpSave.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.sbpSave.Name = "sbpSave"
        Me.sbpSave.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(148, Byte), Integer))
        '
        'sbpAutoSynch
        '
        Me.sbpAutoSynch.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.sbpAutoSynch.CanCustomize = False
        resources.ApplyResources(Me.sbpAutoSynch, "sbpAutoSynch")
        Me.sbpAutoSynch.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.sbpAutoSynch.Name = "sbpAutoSynch"
        Me.sbpAutoSynch.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(148, Byte), Integer))
        '
        'sbpAM
        '
        Me.sbpAM.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.sbpAM.CanCustomize = False
        resources.ApplyResources(Me.sbpAM, "sbpAM")
        Me.sbpAM.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.sbpAM.Name = "sbpAM"
        Me.sbpAM.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(148, Byte), Integer))
        '
        'sbpSharedControl
        '
        Me.sbpSharedControl.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.sbpSharedControl.CanCustomize = False
        resources.ApplyResources(Me.sbpSharedControl, "sbpSharedControl")
        Me.sbpSharedControl.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.sbpSharedControl.Name = "sbpSharedControl"
        Me.sbpSharedControl.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(148, Byte), Integer))
        '
        'sbpPageInfo
        '
        Me.sbpPageInfo.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.sbpPageInfo.CanCustomize = False
        resources.ApplyResources(Me.sbpPageInfo, "sbpPageInfo")
        Me.sbpPageInfo.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.sbpPageInfo.Name = "sbpPageInfo"
        Me.sbpPageInfo.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(148, Byte), Integer))
        '
        'sbpConnection
        '
        Me.sbpConnection.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.sbpConnection.CanCustomize = False
        resources.ApplyResources(Me.sbpConnection, "sbpConnection")
        Me.sbpConnection.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.sbpConnection.Name = "sbpConnection"
        Me.sbpConnection.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(148, Byte), Integer))
        '
        'GroupNum
        '
        Me.GroupNum.CanCustomize = False
        resources.ApplyResources(Me.GroupNum, "GroupNum")
        Me.GroupNum.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.GroupNum.Name = "GroupNum"
        Me.GroupNum.ShowSubItems = False
        '
        'btnGroupNum
        '
        resources.ApplyResources(Me.btnGroupNum, "btnGroupNum")
        Me.btnGroupNum.AutoExpandOnClick = True
        Me.btnGroupNum.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.btnGroupNum.CanCustomize = False
        Me.btnGroupNum.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.btnGroupNum.Name = "btnGroupNum"
        Me.btnGroupNum.PopupSide = DevComponents.DotNetBar.ePopupSide.Top
        Me.btnGroupNum.ShowSubItems = False
        Me.btnGroupNum.SplitButton = True
        Me.btnGroupNum.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblGroupMembers})
        Me.btnGroupNum.Visible = False
        '
        'lblGroupMembers
        '
        resources.ApplyResources(Me.lblGroupMembers, "lblGroupMembers")
        Me.lblGroupMembers.Name = "lblGroupMembers"
        Me.lblGroupMembers.Width = 150
        '
        'mdiLeftDockSite
        '
        resources.ApplyResources(Me.mdiLeftDockSite, "mdiLeftDockSite")
        Me.mdiLeftDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.mdiLeftDockSite.Name = "mdiLeftDockSite"
        Me.mdiLeftDockSite.TabStop = False
        Me.ToolTip1.SetToolTip(Me.mdiLeftDockSite, resources.GetString("mdiLeftDockSite.ToolTip"))
        '
        'mdiRightDockSite
        '
        resources.ApplyResources(Me.mdiRightDockSite, "mdiRightDockSite")
        Me.mdiRightDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.mdiRightDockSite.Name = "mdiRightDockSite"
        Me.mdiRightDockSite.TabStop = False
        Me.ToolTip1.SetToolTip(Me.mdiRightDockSite, resources.GetString("mdiRightDockSite.ToolTip"))
        '
        'mdiTopDockSite
        '
        resources.ApplyResources(Me.mdiTopDockSite, "mdiTopDockSite")
        Me.mdiTopDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.mdiTopDockSite.Name = "mdiTopDockSite"
        Me.mdiTopDockSite.TabStop = False
        Me.ToolTip1.SetToolTip(Me.mdiTopDockSite, resources.GetString("mdiTopDockSite.ToolTip"))
        '
        'TabStrip1
        '
        resources.ApplyResources(Me.TabStrip1, "TabStrip1")
        Me.TabStrip1.AutoHideSystemBox = True
        Me.TabStrip1.AutoSelectAttachedControl = True
        Me.TabStrip1.CanReorderTabs = True
        Me.TabStrip1.CloseButtonOnTabsAlwaysDisplayed = False
        Me.TabStrip1.CloseButtonOnTabsVisible = True
        Me.TabStrip1.CloseButtonPosition = DevComponents.DotNetBar.eTabCloseButtonPosition.Right
        Me.TabStrip1.CloseButtonVisible = False
        Me.TabStrip1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabStrip1.MdiForm = Me
        Me.TabStrip1.MdiTabbedDocuments = True
        Me.TabStrip1.Name = "TabStrip1"
        Me.TabStrip1.SelectedTab = Nothing
        Me.TabStrip1.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabStrip1.Style = DevComponents.DotNetBar.eTabStripStyle.VS2005
        Me.TabStrip1.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Top
        Me.TabStrip1.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.ToolTip1.SetToolTip(Me.TabStrip1, resources.GetString("TabStrip1.ToolTip"))
        '
        'RibbonControl1
        '
        resources.ApplyResources(Me.RibbonControl1, "RibbonControl1")
        '
        '
        '
        Me.RibbonControl1.BackgroundStyle.Class = ""
        Me.RibbonControl1.CaptionVisible = True
        Me.RibbonControl1.CategorizeMode = DevComponents.DotNetBar.eCategorizeMode.Categories
        Me.RibbonControl1.Controls.Add(Me.rpHome)
        Me.RibbonControl1.Controls.Add(Me.rpAuthoring1)
        Me.RibbonControl1.Controls.Add(Me.rpAuthoring2)
        Me.RibbonControl1.Controls.Add(Me.rpAnimation)
        Me.RibbonControl1.Controls.Add(Me.rpVision1)
        Me.RibbonControl1.Controls.Add(Me.rpVision2)
        Me.RibbonControl1.Controls.Add(Me.rpMonitor)
        Me.RibbonControl1.Controls.Add(Me.rpView)
        Me.RibbonControl1.Controls.Add(Me.rpTextEditing)
        Me.RibbonControl1.Controls.Add(Me.rpEmbeddedPollEditing)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
        InitializeComponentPart6()
        InitializeComponentPart7()
        InitializeComponentPart8()
    End Sub

End Class
