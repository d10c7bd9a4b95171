Partial Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiNORDEDOR))
        Me.bGrouping.Enabled = False
        Me.bGrouping.GlobalName = "bGrouping"
        Me.bGrouping.Image = CType(resources.GetObject("bGrouping.Image"), System.Drawing.Image)
        Me.bGrouping.KeyTips = "C"
        Me.bGrouping.Name = "bGrouping"
        '
        'rbClipboardAuthoring
        '
        resources.ApplyResources(Me.rbClipboardAuthoring, "rbClipboardAuthoring")
        '
        '
        '
        Me.rbClipboardAuthoring.AutoOverflowEnabled = False
        Me.rbClipboardAuthoring.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbClipboardAuthoring.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbClipboardAuthoring.BackgroundMouseOverStyle.Class = ""
        Me.rbClipboardAuthoring.BackgroundStyle.Class = ""
        Me.rbClipboardAuthoring.CanCustomize = False
        Me.rbClipboardAuthoring.ContainerControlProcessDialogKey = True
        Me.rbClipboardAuthoring.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnPaste, Me.icClipboard})
        Me.rbClipboardAuthoring.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbClipboardAuthoring.Name = "rbClipboardAuthoring"
        Me.rbClipboardAuthoring.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbClipboardAuthoring.TitleStyle.Class = ""
        Me.rbClipboardAuthoring.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbClipboardAuthoring, resources.GetString("rbClipboardAuthoring.ToolTip"))
        '
        'btnPaste
        '
        resources.ApplyResources(Me.btnPaste, "btnPaste")
        Me.btnPaste.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnPaste.Enabled = False
        Me.btnPaste.GlobalName = "bPaste"
        Me.btnPaste.Image = CType(resources.GetObject("btnPaste.Image"), System.Drawing.Image)
        Me.btnPaste.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnPaste.ImageSmall = CType(resources.GetObject("btnPaste.ImageSmall"), System.Drawing.Image)
        Me.btnPaste.KeyTips = "V"
        Me.btnPaste.Name = "btnPaste"
        Me.btnPaste.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlV)
        '
        'icClipboard
        '
        Me.icClipboard.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icClipboard, "icClipboard")
        Me.icClipboard.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icClipboard.Name = "icClipboard"
        Me.icClipboard.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnCut, Me.btnCopy, Me.btnDelete})
        '
        'btnCut
        '
        resources.ApplyResources(Me.btnCut, "btnCut")
        Me.btnCut.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnCut.Enabled = False
        Me.btnCut.GlobalName = "bCut"
        Me.btnCut.Image = CType(resources.GetObject("btnCut.Image"), System.Drawing.Image)
        Me.btnCut.KeyTips = "X"
        Me.btnCut.Name = "btnCut"
        Me.btnCut.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlX)
        '
        'btnCopy
        '
        resources.ApplyResources(Me.btnCopy, "btnCopy")
        Me.btnCopy.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnCopy.Enabled = False
        Me.btnCopy.GlobalName = "bCopy"
        Me.btnCopy.Image = CType(resources.GetObject("btnCopy.Image"), System.Drawing.Image)
        Me.btnCopy.ImageSmall = CType(resources.GetObject("btnCopy.ImageSmall"), System.Drawing.Image)
        Me.btnCopy.KeyTips = "C"
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlC)
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnDelete.Enabled = False
        Me.btnDelete.GlobalName = "bDelete"
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.KeyTips = "D"
        Me.btnDelete.Name = "btnDelete"
        '
        'rbPanelTools
        '
        resources.ApplyResources(Me.rbPanelTools, "rbPanelTools")
        '
        '
        '
        Me.rbPanelTools.AutoOverflowEnabled = True
        Me.rbPanelTools.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbPanelTools.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbPanelTools.BackgroundMouseOverStyle.Class = ""
        Me.rbPanelTools.BackgroundStyle.Class = ""
        Me.rbPanelTools.CanCustomize = False
        Me.rbPanelTools.ContainerControlProcessDialogKey = True
        Me.rbPanelTools.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer12, Me.mnuReturnPanels})
        Me.rbPanelTools.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbPanelTools.Name = "rbPanelTools"
        Me.rbPanelTools.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbPanelTools.TitleStyle.Class = ""
        Me.rbPanelTools.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbPanelTools, resources.GetString("rbPanelTools.ToolTip"))
        '
        'ItemContainer12
        '
        Me.ItemContainer12.BackgroundStyle.Class = ""
        Me.ItemContainer12.CanCustomize = False
        resources.ApplyResources(Me.ItemContainer12, "ItemContainer12")
        Me.ItemContainer12.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer12.Name = "ItemContainer12"
        Me.ItemContainer12.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuDeletePanel, Me.mnuSelectPanel, Me.mnuClearPanel})
        Me.ItemContainer12.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'mnuDeletePanel
        '
        resources.ApplyResources(Me.mnuDeletePanel, "mnuDeletePanel")
        Me.mnuDeletePanel.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuDeletePanel.Enabled = False
        Me.mnuDeletePanel.GlobalName = "mnuDeletePanel"
        Me.mnuDeletePanel.Image = CType(resources.GetObject("mnuDeletePanel.Image"), System.Drawing.Image)
        Me.mnuDeletePanel.ImageSmall = CType(resources.GetObject("mnuDeletePanel.ImageSmall"), System.Drawing.Image)
        Me.mnuDeletePanel.KeyTips = "PD"
        Me.mnuDeletePanel.Name = "mnuDeletePanel"
        Me.mnuDeletePanel.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftD)
        '
        'mnuSelectPanel
        '
        resources.ApplyResources(Me.mnuSelectPanel, "mnuSelectPanel")
        Me.mnuSelectPanel.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuSelectPanel.Enabled = False
        Me.mnuSelectPanel.GlobalName = "mnuSelectPanel"
        Me.mnuSelectPanel.Image = CType(resources.GetObject("mnuSelectPanel.Image"), System.Drawing.Image)
        Me.mnuSelectPanel.ImageSmall = CType(resources.GetObject("mnuSelectPanel.ImageSmall"), System.Drawing.Image)
        Me.mnuSelectPanel.KeyTips = "PS"
        Me.mnuSelectPanel.Name = "mnuSelectPanel"
        Me.mnuSelectPanel.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftA)
        '
        'mnuClearPanel
        '
        resources.ApplyResources(Me.mnuClearPanel, "mnuClearPanel")
        Me.mnuClearPanel.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuClearPanel.Enabled = False
        Me.mnuClearPanel.GlobalName = "mnuClearPanel"
        Me.mnuClearPanel.Image = CType(resources.GetObject("mnuClearPanel.Image"), System.Drawing.Image)
        Me.mnuClearPanel.ImageSmall = CType(resources.GetObject("mnuClearPanel.ImageSmall"), System.Drawing.Image)
        Me.mnuClearPanel.KeyTips = "PC"
        Me.mnuClearPanel.Name = "mnuClearPanel"
        '
        'mnuReturnPanels
        '
        resources.ApplyResources(Me.mnuReturnPanels, "mnuReturnPanels")
        Me.mnuReturnPanels.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuReturnPanels.Enabled = False
        Me.mnuReturnPanels.GlobalName = "mnuReturnPanels"
        Me.mnuReturnPanels.Image = CType(resources.GetObject("mnuReturnPanels.Image"), System.Drawing.Image)
        Me.mnuReturnPanels.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.mnuReturnPanels.ImageSmall = CType(resources.GetObject("mnuReturnPanels.ImageSmall"), System.Drawing.Image)
        Me.mnuReturnPanels.KeyTips = "RP"
        Me.mnuReturnPanels.Name = "mnuReturnPanels"
        '
        'rbBasicEditingAuthoring
        '
        resources.ApplyResources(Me.rbBasicEditingAuthoring, "rbBasicEditingAuthoring")
        '
        '
        '
        Me.rbBasicEditingAuthoring.AutoOverflowEnabled = False
        Me.rbBasicEditingAuthoring.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbBasicEditingAuthoring.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbBasicEditingAuthoring.BackgroundMouseOverStyle.Class = ""
        Me.rbBasicEditingAuthoring.BackgroundStyle.Class = ""
        Me.rbBasicEditingAuthoring.CanCustomize = False
        Me.rbBasicEditingAuthoring.ContainerControlProcessDialogKey = True
        Me.rbBasicEditingAuthoring.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bPenAuthoring, Me.bEraserAuthoring, Me.bColorAuthoring, Me.bHighlighterAuthoring, Me.bTextModeAuthoring, Me.bSelectionAuthoring})
        Me.rbBasicEditingAuthoring.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbBasicEditingAuthoring.Name = "rbBasicEditingAuthoring"
        Me.rbBasicEditingAuthoring.ResizeOrderIndex = 7
        Me.rbBasicEditingAuthoring.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbBasicEditingAuthoring.TitleStyle.Class = ""
        Me.rbBasicEditingAuthoring.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbBasicEditingAuthoring, resources.GetString("rbBasicEditingAuthoring.ToolTip"))
        Me.rbBasicEditingAuthoring.UseSpecKeyTipsPositioning = True
        '
        'bPenAuthoring
        '
        resources.ApplyResources(Me.bPenAuthoring, "bPenAuthoring")
        Me.bPenAuthoring.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bPenAuthoring.Enabled = False
        Me.bPenAuthoring.GlobalName = "bPen"
        Me.bPenAuthoring.Image = CType(resources.GetObject("bPenAuthoring.Image"), System.Drawing.Image)
        Me.bPenAuthoring.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bPenAuthoring.ImageSmall = CType(resources.GetObject("bPenAuthoring.ImageSmall"), System.Drawing.Image)
        Me.bPenAuthoring.KeyTips = "P"
        Me.bPenAuthoring.Name = "bPenAuthoring"
        Me.bPenAuthoring.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftQ)
        '
        'bEraserAuthoring
        '
        resources.ApplyResources(Me.bEraserAuthoring, "bEraserAuthoring")
        Me.bEraserAuthoring.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bEraserAuthoring.Enabled = False
        Me.bEraserAuthoring.GlobalName = "bEraser"
        Me.bEraserAuthoring.Image = CType(resources.GetObject("bEraserAuthoring.Image"), System.Drawing.Image)
        Me.bEraserAuthoring.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bEraserAuthoring.ImageSmall = CType(resources.GetObject("bEraserAuthoring.ImageSmall"), System.Drawing.Image)
        Me.bEraserAuthoring.KeyTips = "E"
        Me.bEraserAuthoring.Name = "bEraserAuthoring"
        Me.bEraserAuthoring.PulseSpeed = 16
        Me.bEraserAuthoring.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftE)
        Me.bEraserAuthoring.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bModeratorEraserAuthoring, Me.bParticipantEraserAuthoring})
        Me.bEraserAuthoring.SubItemsExpandWidth = 16
        '
        'bModeratorEraserAuthoring
        '
        resources.ApplyResources(Me.bModeratorEraserAuthoring, "bModeratorEraserAuthoring")
        Me.bModeratorEraserAuthoring.CanCustomize = False
        Me.bModeratorEraserAuthoring.GlobalName = "bModeratorEraser"
        Me.bModeratorEraserAuthoring.Name = "bModeratorEraserAuthoring"
        '
        'bParticipantEraserAuthoring
        '
        resources.ApplyResources(Me.bParticipantEraserAuthoring, "bParticipantEraserAuthoring")
        Me.bParticipantEraserAuthoring.CanCustomize = False
        Me.bParticipantEraserAuthoring.GlobalName = "bParticipantEraser"
        Me.bParticipantEraserAuthoring.Name = "bParticipantEraserAuthoring"
        '
        'bColorAuthoring
        '
        resources.ApplyResources(Me.bColorAuthoring, "bColorAuthoring")
        Me.bColorAuthoring.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bColorAuthoring.Enabled = False
        Me.bColorAuthoring.GlobalName = "bColor"
        Me.bColorAuthoring.Image = CType(resources.GetObject("bColorAuthoring.Image"), System.Drawing.Image)
        Me.bColorAuthoring.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bColorAuthoring.KeyTips = "FC"
        Me.bColorAuthoring.Name = "bColorAuthoring"
        Me.bColorAuthoring.SplitButton = True
        Me.bColorAuthoring.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem3, Me.mnuUsertypeAuthoring})
        '
        'LabelItem3
        '
        Me.LabelItem3.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.LabelItem3.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem3.CanCustomize = False
        resources.ApplyResources(Me.LabelItem3, "LabelItem3")
        Me.LabelItem3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.LabelItem3.Name = "LabelItem3"
        Me.LabelItem3.PaddingBottom = 1
        Me.LabelItem3.PaddingLeft = 10
        Me.LabelItem3.PaddingTop = 1
        Me.LabelItem3.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'mnuUsertypeAuthoring
        '
        resources.ApplyResources(Me.mnuUsertypeAuthoring, "mnuUsertypeAuthoring")
        Me.mnuUsertypeAuthoring.CanCustomize = False
        Me.mnuUsertypeAuthoring.GlobalName = "mnuUsertype"
        Me.mnuUsertypeAuthoring.Name = "mnuUsertypeAuthoring"
        Me.mnuUsertypeAuthoring.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuModeratorAuthoring, Me.mnuParticipantAuthoring})
        '
        'mnuModeratorAuthoring
        '
        resources.ApplyResources(Me.mnuModeratorAuthoring, "mnuModeratorAuthoring")
        Me.mnuModeratorAuthoring.CanCustomize = False
        Me.mnuModeratorAuthoring.GlobalName = "mnuModerator"
        Me.mnuModeratorAuthoring.Name = "mnuModeratorAuthoring"
        '
        'mnuParticipantAuthoring
        '
        resources.ApplyResources(Me.mnuParticipantAuthoring, "mnuParticipantAuthoring")
        Me.mnuParticipantAuthoring.CanCustomize = False
        Me.mnuParticipantAuthoring.GlobalName = "mnuParticipant"
        Me.mnuParticipantAuthoring.Name = "mnuParticipantAuthoring"
        '
        'bHighlighterAuthoring
        '
        resources.ApplyResources(Me.bHighlighterAuthoring, "bHighlighterAuthoring")
        Me.bHighlighterAuthoring.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bHighlighterAuthoring.Enabled = False
        Me.bHighlighterAuthoring.GlobalName = "bHighlighter"
        Me.bHighlighterAuthoring.Image = CType(resources.GetObject("bHighlighterAuthoring.Image"), System.Drawing.Image)
        Me.bHighlighterAuthoring.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bHighlighterAuthoring.ImageSmall = CType(resources.GetObject("bHighlighterAuthoring.ImageSmall"), System.Drawing.Image)
        Me.bHighlighterAuthoring.KeyTips = "H"
        Me.bHighlighterAuthoring.Name = "bHighlighterAuthoring"
        Me.bHighlighterAuthoring.PulseSpeed = 16
        Me.bHighlighterAuthoring.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftR)
        Me.bHighlighterAuthoring.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bYellowHighlightAuthoring, Me.bAquaHighlightAuthoring, Me.bLimeHighlightAuthoring, Me.bFuchsiaHighlightAuthoring, Me.mnuHighlighterSizeAuthoring})
        Me.bHighlighterAuthoring.SubItemsExpandWidth = 16
        '
        'bYellowHighlightAuthoring
        '
        resources.ApplyResources(Me.bYellowHighlightAuthoring, "bYellowHighlightAuthoring")
        Me.bYellowHighlightAuthoring.GlobalName = "bYellowHighlight"
        Me.bYellowHighlightAuthoring.Image = CType(resources.GetObject("bYellowHighlightAuthoring.Image"), System.Drawing.Image)
        Me.bYellowHighlightAuthoring.ImageSmall = CType(resources.GetObject("bYellowHighlightAuthoring.ImageSmall"), System.Drawing.Image)
        Me.bYellowHighlightAuthoring.Name = "bYellowHighlightAuthoring"
        '
        'bAquaHighlightAuthoring
        '
        resources.ApplyResources(Me.bAquaHighlightAuthoring, "bAquaHighlightAuthoring")
        Me.bAquaHighlightAuthoring.GlobalName = "bAquaHighlight"
        Me.bAquaHighlightAuthoring.Image = CType(resources.GetObject("bAquaHighlightAuthoring.Image"), System.Drawing.Image)
        Me.bAquaHighlightAuthoring.ImageSmall = CType(resources.GetObject("bAquaHighlightAuthoring.ImageSmall"), System.Drawing.Image)
        Me.bAquaHighlightAuthoring.Name = "bAquaHighlightAuthoring"
        '
        'bLimeHighlightAuthoring
        '
        resources.ApplyResources(Me.bLimeHighlightAuthoring, "bLimeHighlightAuthoring")
        Me.bLimeHighlightAuthoring.GlobalName = "bLimeHighlight"
        Me.bLimeHighlightAuthoring.Image = CType(resources.GetObject("bLimeHighlightAuthoring.Image"), System.Drawing.Image)
        Me.bLimeHighlightAuthoring.ImageSmall = CType(resources.GetObject("bLimeHighlightAuthoring.ImageSmall"), System.Drawing.Image)
        Me.bLimeHighlightAuthoring.Name = "bLimeHighlightAuthoring"
        '
        'bFuchsiaHighlightAuthoring
        '
        resources.ApplyResources(Me.bFuchsiaHighlightAuthoring, "bFuchsiaHighlightAuthoring")
        Me.bFuchsiaHighlightAuthoring.GlobalName = "bFuchsiaHighlight"
        Me.bFuchsiaHighlightAuthoring.Image = CType(resources.GetObject("bFuchsiaHighlightAuthoring.Image"), System.Drawing.Image)
        Me.bFuchsiaHighlightAuthoring.ImageSmall = CType(resources.GetObject("bFuchsiaHighlightAuthoring.ImageSmall"), System.Drawing.Image)
        Me.bFuchsiaHighlightAuthoring.Name = "bFuchsiaHighlightAuthoring"
        '
        'mnuHighlighterSizeAuthoring
        '
        resources.ApplyResources(Me.mnuHighlighterSizeAuthoring, "mnuHighlighterSizeAuthoring")
        Me.mnuHighlighterSizeAuthoring.AutoExpandOnClick = True
        Me.mnuHighlighterSizeAuthoring.BeginGroup = True
        Me.mnuHighlighterSizeAuthoring.CanCustomize = False
        Me.mnuHighlighterSizeAuthoring.GlobalName = "mnuHighlighterSize"
        Me.mnuHighlighterSizeAuthoring.Name = "mnuHighlighterSizeAuthoring"
        Me.mnuHighlighterSizeAuthoring.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuSmallHighlighterAuthoring, Me.mnuMediumHighlighterAuthoring, Me.mnuLargeHighlighterAuthoring})
        '
        'mnuSmallHighlighterAuthoring
        '
        resources.ApplyResources(Me.mnuSmallHighlighterAuthoring, "mnuSmallHighlighterAuthoring")
        Me.mnuSmallHighlighterAuthoring.CanCustomize = False
        Me.mnuSmallHighlighterAuthoring.GlobalName = "mnuSmallHighlighter"
        Me.mnuSmallHighlighterAuthoring.Name = "mnuSmallHighlighterAuthoring"
        '
        'mnuMediumHighlighterAuthoring
        '
        resources.ApplyResources(Me.mnuMediumHighlighterAuthoring, "mnuMediumHighlighterAuthoring")
        Me.mnuMediumHighlighterAuthoring.CanCustomize = False
        Me.mnuMediumHighlighterAuthoring.GlobalName = "mnuMediumHighlighter"
        Me.mnuMediumHighlighterAuthoring.Name = "mnuMediumHighlighterAuthoring"
        '
        'mnuLargeHighlighterAuthoring
        '
        resources.ApplyResources(Me.mnuLargeHighlighterAuthoring, "mnuLargeHighlighterAuthoring")
        Me.mnuLargeHighlighterAuthoring.CanCustomize = False
        Me.mnuLargeHighlighterAuthoring.GlobalName = "mnuLargeHighlighter"
        Me.mnuLargeHighlighterAuthoring.Name = "mnuLargeHighlighterAuthoring"
        '
        'bTextModeAuthoring
        '
        resources.ApplyResources(Me.bTextModeAuthoring, "bTextModeAuthoring")
        Me.bTextModeAuthoring.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bTextModeAuthoring.Enabled = False
        Me.bTextModeAuthoring.GlobalName = "bTextMode"
        Me.bTextModeAuthoring.Image = CType(resources.GetObject("bTextModeAuthoring.Image"), System.Drawing.Image)
        Me.bTextModeAuthoring.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bTextModeAuthoring.ImageSmall = CType(resources.GetObject("bTextModeAuthoring.ImageSmall"), System.Drawing.Image)
        Me.bTextModeAuthoring.KeyTips = "TF"
        Me.bTextModeAuthoring.Name = "bTextModeAuthoring"
        Me.bTextModeAuthoring.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftW)
        '
        'bSelectionAuthoring
        '
        resources.ApplyResources(Me.bSelectionAuthoring, "bSelectionAuthoring")
        Me.bSelectionAuthoring.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bSelectionAuthoring.Enabled = False
        Me.bSelectionAuthoring.GlobalName = "bSelection"
        Me.bSelectionAuthoring.Image = CType(resources.GetObject("bSelectionAuthoring.Image"), System.Drawing.Image)
        Me.bSelectionAuthoring.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bSelectionAuthoring.ImageSmall = CType(resources.GetObject("bSelectionAuthoring.ImageSmall"), System.Drawing.Image)
        Me.bSelectionAuthoring.KeyTips = "SE"
        Me.bSelectionAuthoring.Name = "bSelectionAuthoring"
        Me.bSelectionAuthoring.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bSelectionBoxAuthoring, Me.bSelectionLassoAuthoring})
        Me.bSelectionAuthoring.SubItemsExpandWidth = 16
        '
        'bSelectionBoxAuthoring
        '
        resources.ApplyResources(Me.bSelectionBoxAuthoring, "bSelectionBoxAuthoring")
        Me.bSelectionBoxAuthoring.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bSelectionBoxAuthoring.Image = CType(resources.GetObject("bSelectionBoxAuthoring.Image"), System.Drawing.Image)
        Me.bSelectionBoxAuthoring.ImageSmall = CType(resources.GetObject("bSelectionBoxAuthoring.ImageSmall"), System.Drawing.Image)
        Me.bSelectionBoxAuthoring.Name = "bSelectionBoxAuthoring"
        '
        'bSelectionLassoAuthoring
        '
        resources.ApplyResources(Me.bSelectionLassoAuthoring, "bSelectionLassoAuthoring")
        Me.bSelectionLassoAuthoring.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bSelectionLassoAuthoring.Image = CType(resources.GetObject("bSelectionLassoAuthoring.Image"), System.Drawing.Image)
        Me.bSelectionLassoAuthoring.ImageSmall = CType(resources.GetObject("bSelectionLassoAuthoring.ImageSmall"), System.Drawing.Image)
        Me.bSelectionLassoAuthoring.Name = "bSelectionLassoAuthoring"
        '
        'rbLastColorsUsedAuthoring
        '
        resources.ApplyResources(Me.rbLastColorsUsedAuthoring, "rbLastColorsUsedAuthoring")
        '
        '
        '
        Me.rbLastColorsUsedAuthoring.AutoOverflowEnabled = True
        Me.rbLastColorsUsedAuthoring.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbLastColorsUsedAuthoring.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbLastColorsUsedAuthoring.BackgroundMouseOverStyle.Class = ""
        Me.rbLastColorsUsedAuthoring.BackgroundStyle.Class = ""
        Me.rbLastColorsUsedAuthoring.CanCustomize = False
        Me.rbLastColorsUsedAuthoring.ContainerControlProcessDialogKey = True
        Me.rbLastColorsUsedAuthoring.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.speed1Authoring, Me.speed2Authoring, Me.speed3Authoring})
        Me.rbLastColorsUsedAuthoring.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbLastColorsUsedAuthoring.Name = "rbLastColorsUsedAuthoring"
        Me.rbLastColorsUsedAuthoring.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbLastColorsUsedAuthoring.TitleStyle.Class = ""
        Me.rbLastColorsUsedAuthoring.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbLastColorsUsedAuthoring, resources.GetString("rbLastColorsUsedAuthoring.ToolTip"))
        '
        'speed1Authoring
        '
        resources.ApplyResources(Me.speed1Authoring, "speed1Authoring")
        Me.speed1Authoring.Enabled = False
        Me.speed1Authoring.GlobalName = "speed1"
        Me.speed1Authoring.Image = My.Resources.Resources.black24
        Me.speed1Authoring.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.speed1Authoring.KeyTips = "1"
        Me.speed1Authoring.Name = "speed1Authoring"
        '
        'speed2Authoring
        '
        resources.ApplyResources(Me.speed2Authoring, "speed2Authoring")
        Me.speed2Authoring.Enabled = False
        Me.speed2Authoring.GlobalName = "speed2"
        Me.speed2Authoring.Image = My.Resources.Resources.blue24
        Me.speed2Authoring.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.speed2Authoring.KeyTips = "2"
        Me.speed2Authoring.Name = "speed2Authoring"
        '
        'speed3Authoring
        '
        resources.ApplyResources(Me.speed3Authoring, "speed3Authoring")
        Me.speed3Authoring.Enabled = False
        Me.speed3Authoring.GlobalName = "speed3"
        Me.speed3Authoring.Image = My.Resources.Resources.red24
        Me.speed3Authoring.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.speed3Authoring.KeyTips = "3"
        Me.speed3Authoring.Name = "speed3Authoring"
        '
        'rpAnimation
        '
        resources.ApplyResources(Me.rpAnimation, "rpAnimation")
        Me.rpAnimation.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpAnimation.Controls.Add(Me.rbAnimationPreview)
        Me.rpAnimation.Controls.Add(Me.rbAnimationTiming)
        Me.rpAnimation.Controls.Add(Me.rbAnimationStyles)
        Me.rpAnimation.Name = "rpAnimation"
        Me.rpAnimation.Style.Class = ""
        Me.rpAnimation.StyleMouseDown.Class = ""
        Me.rpAnimation.StyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rpAnimation, resources.GetString("rpAnimation.ToolTip"))
        '
        'rbAnimationPreview
        '
        resources.ApplyResources(Me.rbAnimationPreview, "rbAnimationPreview")
        '
        '
        '
        Me.rbAnimationPreview.AutoOverflowEnabled = True
        Me.rbAnimationPreview.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbAnimationPreview.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbAnimationPreview.BackgroundMouseOverStyle.Class = ""
        Me.rbAnimationPreview.BackgroundStyle.Class = ""
        Me.rbAnimationPreview.CanCustomize = False
        Me.rbAnimationPreview.ContainerControlProcessDialogKey = True
        Me.rbAnimationPreview.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnAnimationPreviewStart, Me.btnAnimationPreviewNext})
        Me.rbAnimationPreview.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbAnimationPreview.Name = "rbAnimationPreview"
        Me.rbAnimationPreview.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbAnimationPreview.TitleStyle.Class = ""
        Me.rbAnimationPreview.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbAnimationPreview, resources.GetString("rbAnimationPreview.ToolTip"))
        '
        'btnAnimationPreviewStart
        '
        resources.ApplyResources(Me.btnAnimationPreviewStart, "btnAnimationPreviewStart")
        Me.btnAnimationPreviewStart.Enabled = False
        Me.btnAnimationPreviewStart.Image = My.Resources.Resources.preview32
        Me.btnAnimationPreviewStart.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnAnimationPreviewStart.ImageSmall = My.Resources.Resources.preview16
        Me.btnAnimationPreviewStart.KeyTips = "P"
        Me.btnAnimationPreviewStart.Name = "btnAnimationPreviewStart"
        Me.btnAnimationPreviewStart.SubItemsExpandWidth = 14
        '
        'btnAnimationPreviewNext
        '
        resources.ApplyResources(Me.btnAnimationPreviewNext, "btnAnimationPreviewNext")
        Me.btnAnimationPreviewNext.Enabled = False
        Me.btnAnimationPreviewNext.Image = My.Resources.Resources.next32
        Me.btnAnimationPreviewNext.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnAnimationPreviewNext.ImageSmall = My.Resources.Resources.next16
        Me.btnAnimationPreviewNext.KeyTips = "NX"
        Me.btnAnimationPreviewNext.Name = "btnAnimationPreviewNext"
        Me.btnAnimationPreviewNext.SubItemsExpandWidth = 14
        '
        'rbAnimationTiming
        '
        resources.ApplyResources(Me.rbAnimationTiming, "rbAnimationTiming")
        '
        '
        '
        Me.rbAnimationTiming.AutoOverflowEnabled = True
        Me.rbAnimationTiming.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbAnimationTiming.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbAnimationTiming.BackgroundMouseOverStyle.Class = ""
        Me.rbAnimationTiming.BackgroundStyle.Class = ""
        Me.rbAnimationTiming.CanCustomize = False
        Me.rbAnimationTiming.ContainerControlProcessDialogKey = True
        Me.rbAnimationTiming.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnShowTimeline, Me.btnAnimationClearAll})
        Me.rbAnimationTiming.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbAnimationTiming.Name = "rbAnimationTiming"
        Me.rbAnimationTiming.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbAnimationTiming.TitleStyle.Class = ""
        Me.rbAnimationTiming.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbAnimationTiming, resources.GetString("rbAnimationTiming.ToolTip"))
        '
        'btnShowTimeline
        '
        resources.ApplyResources(Me.btnShowTimeline, "btnShowTimeline")
        Me.btnShowTimeline.Enabled = False
        Me.btnShowTimeline.Image = My.Resources.Resources.timeline32
        Me.btnShowTimeline.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnShowTimeline.ImageSmall = My.Resources.Resources.timeline16
        Me.btnShowTimeline.KeyTips = "S"
        Me.btnShowTimeline.Name = "btnShowTimeline"
        Me.btnShowTimeline.SubItemsExpandWidth = 14
        '
        'btnAnimationClearAll
        '
        resources.ApplyResources(Me.btnAnimationClearAll, "btnAnimationClearAll")
        Me.btnAnimationClearAll.Enabled = False
        Me.btnAnimationClearAll.Image = My.Resources.Resources.clear32
        Me.btnAnimationClearAll.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnAnimationClearAll.ImageSmall = My.Resources.Resources.clear16
        Me.btnAnimationClearAll.KeyTips = "C"
        Me.btnAnimationClearAll.Name = "btnAnimationClearAll"
        Me.btnAnimationClearAll.SubItemsExpandWidth = 14
        '
        'rbAnimationStyles
        '
        resources.ApplyResources(Me.rbAnimationStyles, "rbAnimationStyles")
        '
        '
        '
        Me.rbAnimationStyles.AutoOverflowEnabled = True
        Me.rbAnimationStyles.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbAnimationStyles.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbAnimationStyles.BackgroundMouseOverStyle.Class = ""
        Me.rbAnimationStyles.BackgroundStyle.Class = ""
        Me.rbAnimationStyles.CanCustomize = False
        Me.rbAnimationStyles.ContainerControlProcessDialogKey = True
        Me.rbAnimationStyles.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnAnimationNone, Me.btnAnimationAppearByObject, Me.btnAnimationAppearByParagraph})
        Me.rbAnimationStyles.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbAnimationStyles.Name = "rbAnimationStyles"
        Me.rbAnimationStyles.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbAnimationStyles.TitleStyle.Class = ""
        Me.rbAnimationStyles.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbAnimationStyles, resources.GetString("rbAnimationStyles.ToolTip"))
        '
        'btnAnimationNone
        '
        resources.ApplyResources(Me.btnAnimationNone, "btnAnimationNone")
        Me.btnAnimationNone.Enabled = False
        Me.btnAnimationNone.Image = My.Resources.Resources.noanimation32
        Me.btnAnimationNone.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnAnimationNone.ImageSmall = My.Resources.Resources.noanimation16
        Me.btnAnimationNone.KeyTips = "NO"
        Me.btnAnimationNone.Name = "btnAnimationNone"
        Me.btnAnimationNone.SubItemsExpandWidth = 14
        '
        'btnAnimationAppearByObject
        '
        resources.ApplyResources(Me.btnAnimationAppearByObject, "btnAnimationAppearByObject")
        Me.btnAnimationAppearByObject.Enabled = False
        Me.btnAnimationAppearByObject.Image = My.Resources.Resources.atonce32
        Me.btnAnimationAppearByObject.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnAnimationAppearByObject.ImageSmall = My.Resources.Resources.atonce16
        Me.btnAnimationAppearByObject.KeyTips = "AA"
        Me.btnAnimationAppearByObject.Name = "btnAnimationAppearByObject"
        Me.btnAnimationAppearByObject.SubItemsExpandWidth = 14
        '
        'btnAnimationAppearByParagraph
        '
        resources.ApplyResources(Me.btnAnimationAppearByParagraph, "btnAnimationAppearByParagraph")
        Me.btnAnimationAppearByParagraph.Enabled = False
        Me.btnAnimationAppearByParagraph.Image = My.Resources.Resources.paragraph32
        Me.btnAnimationAppearByParagraph.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnAnimationAppearByParagraph.ImageSmall = My.Resources.Resources.paragraph16
        Me.btnAnimationAppearByParagraph.KeyTips = "AP"
        Me.btnAnimationAppearByParagraph.Name = "btnAnimationAppearByParagraph"
        Me.btnAnimationAppearByParagraph.SubItemsExpandWidth = 14
        '
        'rpVision1
        '
        resources.ApplyResources(Me.rpVision1, "rpVision1")
        Me.rpVision1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpVision1.Name = "rpVision1"
        Me.rpVision1.Style.Class = ""
        Me.rpVision1.StyleMouseDown.Class = ""
        Me.rpVision1.StyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rpVision1, resources.GetString("rpVision1.ToolTip"))
        '
        'rpVision2
        '
        resources.ApplyResources(Me.rpVision2, "rpVision2")
        Me.rpVision2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpVision2.Controls.Add(Me.rbParticipantVision)
        Me.rpVision2.Controls.Add(Me.rbAttendanceVision)
        Me.rpVision2.Controls.Add(Me.rbInteractionVision)
        Me.rpVision2.Controls.Add(Me.rbShow)
        Me.rpVision2.Controls.Add(Me.rbBroadcastAudio)
        Me.rpVision2.Controls.Add(Me.rbAudio)
        Me.rpVision2.Controls.Add(Me.rbMyNordeDor)
        Me.rpVision2.DefaultLayout = True
        Me.rpVision2.Name = "rpVision2"
        Me.rpVision2.Style.Class = ""
        Me.rpVision2.StyleMouseDown.Class = ""
        Me.rpVision2.StyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rpVision2, resources.GetString("rpVision2.ToolTip"))
        '
        'rbParticipantVision
        '
        resources.ApplyResources(Me.rbParticipantVision, "rbParticipantVision")
        '
        '
        '
        Me.rbParticipantVision.AutoOverflowEnabled = False
        Me.rbParticipantVision.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbParticipantVision.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbParticipantVision.BackgroundMouseOverStyle.Class = ""
        Me.rbParticipantVision.BackgroundStyle.Class = ""
        Me.rbParticipantVision.CanCustomize = False
        Me.rbParticipantVision.ContainerControlProcessDialogKey = True
        Me.rbParticipantVision.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnSubmitPanelVision, Me.bGPCircleParticipant})
        Me.rbParticipantVision.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbParticipantVision.Name = "rbParticipantVision"
        Me.rbParticipantVision.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbParticipantVision.TitleStyle.Class = ""
        Me.rbParticipantVision.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbParticipantVision, resources.GetString("rbParticipantVision.ToolTip"))
        '
        'btnSubmitPanelVision
        '
        resources.ApplyResources(Me.btnSubmitPanelVision, "btnSubmitPanelVision")
        Me.btnSubmitPanelVision.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnSubmitPanelVision.Enabled = False
        Me.btnSubmitPanelVision.GlobalName = "bSubmitPanel"
        Me.btnSubmitPanelVision.Image = My.Resources.Resources.panelmanagement32
        Me.btnSubmitPanelVision.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnSubmitPanelVision.ImageSmall = My.Resources.Resources.panelmanagement16
        Me.btnSubmitPanelVision.KeyTips = "SP"
        Me.btnSubmitPanelVision.Name = "btnSubmitPanelVision"
        Me.btnSubmitPanelVision.SubItemsExpandWidth = 14
        '
        'bGPCircleParticipant
        '
        resources.ApplyResources(Me.bGPCircleParticipant, "bGPCircleParticipant")
        Me.bGPCircleParticipant.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bGPCircleParticipant.Enabled = False
        Me.bGPCircleParticipant.GlobalName = "bGPCircle"
        Me.bGPCircleParticipant.Image = CType(resources.GetObject("bGPCircleParticipant.Image"), System.Drawing.Image)
        Me.bGPCircleParticipant.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bGPCircleParticipant.ImageSmall = CType(resources.GetObject("bGPCircleParticipant.ImageSmall"), System.Drawing.Image)
        Me.bGPCircleParticipant.KeyTips = "TO"
        Me.bGPCircleParticipant.Name = "bGPCircleParticipant"
        '
        'rbAttendanceVision
        '
        resources.ApplyResources(Me.rbAttendanceVision, "rbAttendanceVision")
        '
        '
        '
        Me.rbAttendanceVision.AutoOverflowEnabled = False
        Me.rbAttendanceVision.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbAttendanceVision.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbAttendanceVision.BackgroundMouseOverStyle.Class = ""
        Me.rbAttendanceVision.BackgroundStyle.Class = ""
        Me.rbAttendanceVision.CanCustomize = False
        Me.rbAttendanceVision.ContainerControlProcessDialogKey = True
        Me.rbAttendanceVision.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuAttendanceVision, Me.ItemContainer21})
        Me.rbAttendanceVision.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbAttendanceVision.Name = "rbAttendanceVision"
        Me.rbAttendanceVision.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbAttendanceVision.TitleStyle.Class = ""
        Me.rbAttendanceVision.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbAttendanceVision, resources.GetString("rbAttendanceVision.ToolTip"))
        '
        'mnuAttendanceVision
        '
        resources.ApplyResources(Me.mnuAttendanceVision, "mnuAttendanceVision")
        Me.mnuAttendanceVision.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuAttendanceVision.Enabled = False
        Me.mnuAttendanceVision.GlobalName = "mnuAttendance"
        Me.mnuAttendanceVision.Image = CType(resources.GetObject("mnuAttendanceVision.Image"), System.Drawing.Image)
        Me.mnuAttendanceVision.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.mnuAttendanceVision.ImageSmall = CType(resources.GetObject("mnuAttendanceVision.ImageSmall"), System.Drawing.Image)
        Me.mnuAttendanceVision.KeyTips = "A"
        Me.mnuAttendanceVision.Name = "mnuAttendanceVision"
        '
        'ItemContainer21
        '
        Me.ItemContainer21.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer21, "ItemContainer21")
        Me.ItemContainer21.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer21.Name = "ItemContainer21"
        Me.ItemContainer21.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bSaveAttendanceVision, Me.bPrintAttendanceVision})
        Me.ItemContainer21.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'bSaveAttendanceVision
        '
        resources.ApplyResources(Me.bSaveAttendanceVision, "bSaveAttendanceVision")
        Me.bSaveAttendanceVision.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bSaveAttendanceVision.Enabled = False
        Me.bSaveAttendanceVision.GlobalName = "bSaveAttendance"
        Me.bSaveAttendanceVision.Image = CType(resources.GetObject("bSaveAttendanceVision.Image"), System.Drawing.Image)
        Me.bSaveAttendanceVision.KeyTips = "SA"
        Me.bSaveAttendanceVision.Name = "bSaveAttendanceVision"
        Me.bSaveAttendanceVision.SubItemsExpandWidth = 14
        '
        'bPrintAttendanceVision
        '
        resources.ApplyResources(Me.bPrintAttendanceVision, "bPrintAttendanceVision")
        Me.bPrintAttendanceVision.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bPrintAttendanceVision.Enabled = False
        Me.bPrintAttendanceVision.GlobalName = "bPrintAttendance"
        Me.bPrintAttendanceVision.Image = CType(resources.GetObject("bPrintAttendanceVision.Image"), System.Drawing.Image)
        Me.bPrintAttendanceVision.KeyTips = "P"
        Me.bPrintAttendanceVision.Name = "bPrintAttendanceVision"
        Me.bPrintAttendanceVision.SubItemsExpandWidth = 14
        '
        'rbInteractionVision
        '
        resources.ApplyResources(Me.rbInteractionVision, "rbInteractionVision")
        '
        '
        '
        Me.rbInteractionVision.AutoOverflowEnabled = False
        Me.rbInteractionVision.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbInteractionVision.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbInteractionVision.BackgroundMouseOverStyle.Class = ""
        Me.rbInteractionVision.BackgroundStyle.Class = ""
        Me.rbInteractionVision.CanCustomize = False
        Me.rbInteractionVision.ContainerControlProcessDialogKey = True
        Me.rbInteractionVision.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnFollowMe, Me.bMCAnswersInteraction, Me.bAnswerManagementVision, Me.bPartControl, Me.btnRequestStatus, Me.bWorkgroup})
        Me.rbInteractionVision.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbInteractionVision.Name = "rbInteractionVision"
        Me.rbInteractionVision.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbInteractionVision.TitleStyle.Class = ""
        Me.rbInteractionVision.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbInteractionVision, resources.GetString("rbInteractionVision.ToolTip"))
        '
        'btnFollowMe
        '
        resources.ApplyResources(Me.btnFollowMe, "btnFollowMe")
        Me.btnFollowMe.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnFollowMe.Enabled = False
        Me.btnFollowMe.GlobalName = "btnFollowMe"
        Me.btnFollowMe.Image = CType(resources.GetObject("btnFollowMe.Image"), System.Drawing.Image)
        Me.btnFollowMe.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnFollowMe.ImageSmall = CType(resources.GetObject("btnFollowMe.ImageSmall"), System.Drawing.Image)
        Me.btnFollowMe.KeyTips = "F"
        Me.btnFollowMe.Name = "btnFollowMe"
        Me.btnFollowMe.SplitButton = True
        Me.btnFollowMe.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bFollowMeLock})
        Me.btnFollowMe.SubItemsExpandWidth = 16
        '
        'bFollowMeLock
        '
        resources.ApplyResources(Me.bFollowMeLock, "bFollowMeLock")
        Me.bFollowMeLock.Enabled = False
        Me.bFollowMeLock.GlobalName = "bFollowMeLock"
        Me.bFollowMeLock.Name = "bFollowMeLock"
        '
        'bMCAnswersInteraction
        '
        resources.ApplyResources(Me.bMCAnswersInteraction, "bMCAnswersInteraction")
        Me.bMCAnswersInteraction.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bMCAnswersInteraction.Enabled = False
        Me.bMCAnswersInteraction.GlobalName = "bMCAnswers"
        Me.bMCAnswersInteraction.Image = CType(resources.GetObject("bMCAnswersInteraction.Image"), System.Drawing.Image)
        Me.bMCAnswersInteraction.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bMCAnswersInteraction.ImageSmall = CType(resources.GetObject("bMCAnswersInteraction.ImageSmall"), System.Drawing.Image)
        Me.bMCAnswersInteraction.KeyTips = "MC"
        Me.bMCAnswersInteraction.Name = "bMCAnswersInteraction"
        '
        'bAnswerManagementVision
        '
        resources.ApplyResources(Me.bAnswerManagementVision, "bAnswerManagementVision")
        Me.bAnswerManagementVision.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bAnswerManagementVision.Enabled = False
        Me.bAnswerManagementVision.GlobalName = "bAnswerManagement"
        Me.bAnswerManagementVision.Image = My.Resources.Resources.panelmanagement32
        Me.bAnswerManagementVision.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bAnswerManagementVision.ImageSmall = My.Resources.Resources.panelmanagement16
        Me.bAnswerManagementVision.KeyTips = "PM"
        Me.bAnswerManagementVision.Name = "bAnswerManagementVision"
        '
        'bPartControl
        '
        resources.ApplyResources(Me.bPartControl, "bPartControl")
        Me.bPartControl.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bPartControl.Enabled = False
        Me.bPartControl.GlobalName = "bPartControl"
        Me.bPartControl.Image = CType(resources.GetObject("bPartControl.Image"), System.Drawing.Image)
        Me.bPartControl.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bPartControl.ImageSmall = CType(resources.GetObject("bPartControl.ImageSmall"), System.Drawing.Image)
        Me.bPartControl.KeyTips = "PC"
        Me.bPartControl.Name = "bPartControl"
        '
        'btnRequestStatus
        '
        resources.ApplyResources(Me.btnRequestStatus, "btnRequestStatus")
        Me.btnRequestStatus.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnRequestStatus.Enabled = False
        Me.btnRequestStatus.GlobalName = "btnRequestStatus"
        Me.btnRequestStatus.Image = CType(resources.GetObject("btnRequestStatus.Image"), System.Drawing.Image)
        Me.btnRequestStatus.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
    End Sub

End Class
