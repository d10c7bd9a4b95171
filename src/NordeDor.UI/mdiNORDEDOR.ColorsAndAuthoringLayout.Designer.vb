Partial Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiNORDEDOR))
        '
        'icColorHorizontalContainers
        '
        Me.icColorHorizontalContainers.Name = "icColorHorizontalContainers"
        Me.icColorHorizontalContainers.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icColors1, Me.icColors2, Me.icColors3, Me.icColors4, Me.ItemContainer32, Me.ItemContainer33, Me.ItemContainer34})
        '
        'icColors1
        '
        Me.icColors1.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icColors1, "icColors1")
        Me.icColors1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icColors1.Name = "icColors1"
        Me.icColors1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bBlack, Me.bLime, Me.bFuchsia})
        '
        'bBlack
        '
        resources.ApplyResources(Me.bBlack, "bBlack")
        Me.bBlack.BeginGroup = True
        Me.bBlack.GlobalName = "bBlack"
        Me.bBlack.Image = My.Resources.Resources.black24
        Me.bBlack.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bBlack.KeyTips = "BA"
        Me.bBlack.Name = "bBlack"
        '
        'bLime
        '
        resources.ApplyResources(Me.bLime, "bLime")
        Me.bLime.GlobalName = "bLime"
        Me.bLime.Image = My.Resources.Resources.lime24
        Me.bLime.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bLime.KeyTips = "L"
        Me.bLime.Name = "bLime"
        '
        'bFuchsia
        '
        resources.ApplyResources(Me.bFuchsia, "bFuchsia")
        Me.bFuchsia.GlobalName = "bFuchsia"
        Me.bFuchsia.Image = My.Resources.Resources.fuchsia24
        Me.bFuchsia.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bFuchsia.KeyTips = "F"
        Me.bFuchsia.Name = "bFuchsia"
        '
        'icColors2
        '
        Me.icColors2.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icColors2, "icColors2")
        Me.icColors2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icColors2.Name = "icColors2"
        Me.icColors2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bNavy, Me.bSaddleBrown, Me.bWhite})
        '
        'bNavy
        '
        resources.ApplyResources(Me.bNavy, "bNavy")
        Me.bNavy.GlobalName = "bNavy"
        Me.bNavy.Image = My.Resources.Resources.navy24
        Me.bNavy.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bNavy.KeyTips = "N"
        Me.bNavy.Name = "bNavy"
        '
        'bSaddleBrown
        '
        resources.ApplyResources(Me.bSaddleBrown, "bSaddleBrown")
        Me.bSaddleBrown.GlobalName = "bSaddleBrown"
        Me.bSaddleBrown.Image = My.Resources.Resources.brown24
        Me.bSaddleBrown.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bSaddleBrown.KeyTips = "BR"
        Me.bSaddleBrown.Name = "bSaddleBrown"
        '
        'bWhite
        '
        resources.ApplyResources(Me.bWhite, "bWhite")
        Me.bWhite.GlobalName = "bWhite"
        Me.bWhite.Image = My.Resources.Resources.white24
        Me.bWhite.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bWhite.KeyTips = "W"
        Me.bWhite.Name = "bWhite"
        '
        'icColors3
        '
        Me.icColors3.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icColors3, "icColors3")
        Me.icColors3.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icColors3.Name = "icColors3"
        Me.icColors3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bGreen, Me.bRed, Me.bAqua})
        '
        'bGreen
        '
        resources.ApplyResources(Me.bGreen, "bGreen")
        Me.bGreen.GlobalName = "bGreen"
        Me.bGreen.Image = My.Resources.Resources.green24
        Me.bGreen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bGreen.KeyTips = "GR"
        Me.bGreen.Name = "bGreen"
        '
        'bRed
        '
        resources.ApplyResources(Me.bRed, "bRed")
        Me.bRed.GlobalName = "bRed"
        Me.bRed.Image = My.Resources.Resources.red24
        Me.bRed.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bRed.KeyTips = "R"
        Me.bRed.Name = "bRed"
        '
        'bAqua
        '
        resources.ApplyResources(Me.bAqua, "bAqua")
        Me.bAqua.GlobalName = "bAqua"
        Me.bAqua.Image = My.Resources.Resources.aqua24
        Me.bAqua.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bAqua.KeyTips = "A"
        Me.bAqua.Name = "bAqua"
        '
        'icColors4
        '
        Me.icColors4.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icColors4, "icColors4")
        Me.icColors4.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icColors4.Name = "icColors4"
        Me.icColors4.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bSeaGreen, Me.bSilver, Me.bYellow})
        '
        'bSeaGreen
        '
        resources.ApplyResources(Me.bSeaGreen, "bSeaGreen")
        Me.bSeaGreen.GlobalName = "bSeaGreen"
        Me.bSeaGreen.Image = My.Resources.Resources.seagreen24
        Me.bSeaGreen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bSeaGreen.KeyTips = "SG"
        Me.bSeaGreen.Name = "bSeaGreen"
        '
        'bSilver
        '
        resources.ApplyResources(Me.bSilver, "bSilver")
        Me.bSilver.GlobalName = "bSilver"
        Me.bSilver.Image = My.Resources.Resources.silver24
        Me.bSilver.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bSilver.KeyTips = "SV"
        Me.bSilver.Name = "bSilver"
        '
        'bYellow
        '
        resources.ApplyResources(Me.bYellow, "bYellow")
        Me.bYellow.GlobalName = "bYellow"
        Me.bYellow.Image = My.Resources.Resources.yellow24
        Me.bYellow.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bYellow.KeyTips = "Y"
        Me.bYellow.Name = "bYellow"
        '
        'ItemContainer32
        '
        Me.ItemContainer32.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer32, "ItemContainer32")
        Me.ItemContainer32.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer32.Name = "ItemContainer32"
        Me.ItemContainer32.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bMaroon, Me.bTeal, Me.bGold})
        '
        'bMaroon
        '
        resources.ApplyResources(Me.bMaroon, "bMaroon")
        Me.bMaroon.GlobalName = "bMaroon"
        Me.bMaroon.Image = My.Resources.Resources.maroon24
        Me.bMaroon.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bMaroon.KeyTips = "M"
        Me.bMaroon.Name = "bMaroon"
        '
        'bTeal
        '
        resources.ApplyResources(Me.bTeal, "bTeal")
        Me.bTeal.GlobalName = "bTeal"
        Me.bTeal.Image = My.Resources.Resources.teal24
        Me.bTeal.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bTeal.KeyTips = "T"
        Me.bTeal.Name = "bTeal"
        '
        'bGold
        '
        resources.ApplyResources(Me.bGold, "bGold")
        Me.bGold.GlobalName = "bGold"
        Me.bGold.Image = My.Resources.Resources.gold24
        Me.bGold.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bGold.KeyTips = "GO"
        Me.bGold.Name = "bGold"
        '
        'ItemContainer33
        '
        Me.ItemContainer33.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer33, "ItemContainer33")
        Me.ItemContainer33.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer33.Name = "ItemContainer33"
        Me.ItemContainer33.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bGray, Me.bOlive, Me.bPurple})
        '
        'bGray
        '
        resources.ApplyResources(Me.bGray, "bGray")
        Me.bGray.GlobalName = "bGray"
        Me.bGray.Image = My.Resources.Resources.gray24
        Me.bGray.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bGray.KeyTips = "GY"
        Me.bGray.Name = "bGray"
        '
        'bOlive
        '
        resources.ApplyResources(Me.bOlive, "bOlive")
        Me.bOlive.GlobalName = "bOlive"
        Me.bOlive.Image = My.Resources.Resources.olive24
        Me.bOlive.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bOlive.KeyTips = "OL"
        Me.bOlive.Name = "bOlive"
        '
        'bPurple
        '
        resources.ApplyResources(Me.bPurple, "bPurple")
        Me.bPurple.GlobalName = "bPurple"
        Me.bPurple.Image = My.Resources.Resources.purple24
        Me.bPurple.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bPurple.KeyTips = "P"
        Me.bPurple.Name = "bPurple"
        '
        'ItemContainer34
        '
        Me.ItemContainer34.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer34, "ItemContainer34")
        Me.ItemContainer34.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer34.Name = "ItemContainer34"
        Me.ItemContainer34.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bBlue, Me.bOrange})
        '
        'bBlue
        '
        resources.ApplyResources(Me.bBlue, "bBlue")
        Me.bBlue.GlobalName = "bBlue"
        Me.bBlue.Image = My.Resources.Resources.blue24
        Me.bBlue.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bBlue.KeyTips = "BU"
        Me.bBlue.Name = "bBlue"
        '
        'bOrange
        '
        resources.ApplyResources(Me.bOrange, "bOrange")
        Me.bOrange.GlobalName = "bOrange"
        Me.bOrange.Image = My.Resources.Resources.orange24
        Me.bOrange.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bOrange.KeyTips = "OR"
        Me.bOrange.Name = "bOrange"
        '
        'lblDrawingThickness
        '
        Me.lblDrawingThickness.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblDrawingThickness.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblDrawingThickness.CanCustomize = False
        resources.ApplyResources(Me.lblDrawingThickness, "lblDrawingThickness")
        Me.lblDrawingThickness.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblDrawingThickness.Name = "lblDrawingThickness"
        Me.lblDrawingThickness.PaddingBottom = 1
        Me.lblDrawingThickness.PaddingLeft = 10
        Me.lblDrawingThickness.PaddingTop = 1
        Me.lblDrawingThickness.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'sliderThickness
        '
        Me.sliderThickness.CanCustomize = False
        resources.ApplyResources(Me.sliderThickness, "sliderThickness")
        Me.sliderThickness.GlobalName = "sliderThickness"
        Me.sliderThickness.LabelPosition = DevComponents.DotNetBar.eSliderLabelPosition.Right
        Me.sliderThickness.Maximum = 31
        Me.sliderThickness.Minimum = 1
        Me.sliderThickness.Name = "sliderThickness"
        Me.sliderThickness.Value = 4
        '
        'LblUsertype
        '
        Me.LblUsertype.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.LblUsertype.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LblUsertype.CanCustomize = False
        resources.ApplyResources(Me.LblUsertype, "LblUsertype")
        Me.LblUsertype.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.LblUsertype.Name = "LblUsertype"
        Me.LblUsertype.PaddingBottom = 1
        Me.LblUsertype.PaddingLeft = 10
        Me.LblUsertype.PaddingTop = 1
        Me.LblUsertype.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'mnuUsertype
        '
        resources.ApplyResources(Me.mnuUsertype, "mnuUsertype")
        Me.mnuUsertype.CanCustomize = False
        Me.mnuUsertype.GlobalName = "mnuUsertype"
        Me.mnuUsertype.Name = "mnuUsertype"
        Me.mnuUsertype.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuModerator, Me.mnuParticipant})
        '
        'mnuModerator
        '
        resources.ApplyResources(Me.mnuModerator, "mnuModerator")
        Me.mnuModerator.CanCustomize = False
        Me.mnuModerator.GlobalName = "mnuModerator"
        Me.mnuModerator.Name = "mnuModerator"
        '
        'mnuParticipant
        '
        resources.ApplyResources(Me.mnuParticipant, "mnuParticipant")
        Me.mnuParticipant.CanCustomize = False
        Me.mnuParticipant.GlobalName = "mnuParticipant"
        Me.mnuParticipant.Name = "mnuParticipant"
        '
        'bHighlighter
        '
        resources.ApplyResources(Me.bHighlighter, "bHighlighter")
        Me.bHighlighter.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bHighlighter.Enabled = False
        Me.bHighlighter.GlobalName = "bHighlighter"
        Me.bHighlighter.Image = CType(resources.GetObject("bHighlighter.Image"), System.Drawing.Image)
        Me.bHighlighter.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bHighlighter.ImageSmall = CType(resources.GetObject("bHighlighter.ImageSmall"), System.Drawing.Image)
        Me.bHighlighter.KeyTips = "H"
        Me.bHighlighter.Name = "bHighlighter"
        Me.bHighlighter.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftR)
        Me.bHighlighter.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bYellowHighlight, Me.bAquaHighlight, Me.bLimeHighlight, Me.bFuchsiaHighlight, Me.mnuHighlighterSize})
        Me.bHighlighter.SubItemsExpandWidth = 16
        '
        'bYellowHighlight
        '
        resources.ApplyResources(Me.bYellowHighlight, "bYellowHighlight")
        Me.bYellowHighlight.GlobalName = "bYellowHighlight"
        Me.bYellowHighlight.Image = CType(resources.GetObject("bYellowHighlight.Image"), System.Drawing.Image)
        Me.bYellowHighlight.ImageSmall = CType(resources.GetObject("bYellowHighlight.ImageSmall"), System.Drawing.Image)
        Me.bYellowHighlight.Name = "bYellowHighlight"
        '
        'bAquaHighlight
        '
        resources.ApplyResources(Me.bAquaHighlight, "bAquaHighlight")
        Me.bAquaHighlight.GlobalName = "bAquaHighlight"
        Me.bAquaHighlight.Image = CType(resources.GetObject("bAquaHighlight.Image"), System.Drawing.Image)
        Me.bAquaHighlight.ImageSmall = CType(resources.GetObject("bAquaHighlight.ImageSmall"), System.Drawing.Image)
        Me.bAquaHighlight.Name = "bAquaHighlight"
        '
        'bLimeHighlight
        '
        resources.ApplyResources(Me.bLimeHighlight, "bLimeHighlight")
        Me.bLimeHighlight.GlobalName = "bLimeHighlight"
        Me.bLimeHighlight.Image = CType(resources.GetObject("bLimeHighlight.Image"), System.Drawing.Image)
        Me.bLimeHighlight.ImageSmall = CType(resources.GetObject("bLimeHighlight.ImageSmall"), System.Drawing.Image)
        Me.bLimeHighlight.Name = "bLimeHighlight"
        '
        'bFuchsiaHighlight
        '
        resources.ApplyResources(Me.bFuchsiaHighlight, "bFuchsiaHighlight")
        Me.bFuchsiaHighlight.GlobalName = "bFuchsiaHighlight"
        Me.bFuchsiaHighlight.Image = CType(resources.GetObject("bFuchsiaHighlight.Image"), System.Drawing.Image)
        Me.bFuchsiaHighlight.ImageSmall = CType(resources.GetObject("bFuchsiaHighlight.ImageSmall"), System.Drawing.Image)
        Me.bFuchsiaHighlight.Name = "bFuchsiaHighlight"
        '
        'mnuHighlighterSize
        '
        resources.ApplyResources(Me.mnuHighlighterSize, "mnuHighlighterSize")
        Me.mnuHighlighterSize.BeginGroup = True
        Me.mnuHighlighterSize.CanCustomize = False
        Me.mnuHighlighterSize.GlobalName = "mnuHighlighterSize"
        Me.mnuHighlighterSize.Name = "mnuHighlighterSize"
        Me.mnuHighlighterSize.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuSmallHighlighter, Me.mnuMediumHighlighter, Me.mnuLargeHighlighter})
        '
        'mnuSmallHighlighter
        '
        resources.ApplyResources(Me.mnuSmallHighlighter, "mnuSmallHighlighter")
        Me.mnuSmallHighlighter.CanCustomize = False
        Me.mnuSmallHighlighter.GlobalName = "mnuSmallHighlighter"
        Me.mnuSmallHighlighter.Name = "mnuSmallHighlighter"
        '
        'mnuMediumHighlighter
        '
        resources.ApplyResources(Me.mnuMediumHighlighter, "mnuMediumHighlighter")
        Me.mnuMediumHighlighter.CanCustomize = False
        Me.mnuMediumHighlighter.GlobalName = "mnuMediumHighlighter"
        Me.mnuMediumHighlighter.Name = "mnuMediumHighlighter"
        '
        'mnuLargeHighlighter
        '
        resources.ApplyResources(Me.mnuLargeHighlighter, "mnuLargeHighlighter")
        Me.mnuLargeHighlighter.CanCustomize = False
        Me.mnuLargeHighlighter.GlobalName = "mnuLargeHighlighter"
        Me.mnuLargeHighlighter.Name = "mnuLargeHighlighter"
        '
        'bTextMode
        '
        resources.ApplyResources(Me.bTextMode, "bTextMode")
        Me.bTextMode.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bTextMode.Enabled = False
        Me.bTextMode.GlobalName = "bTextMode"
        Me.bTextMode.Image = CType(resources.GetObject("bTextMode.Image"), System.Drawing.Image)
        Me.bTextMode.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bTextMode.ImageSmall = CType(resources.GetObject("bTextMode.ImageSmall"), System.Drawing.Image)
        Me.bTextMode.KeyTips = "TF"
        Me.bTextMode.Name = "bTextMode"
        Me.bTextMode.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftW)
        '
        'bSelection
        '
        resources.ApplyResources(Me.bSelection, "bSelection")
        Me.bSelection.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bSelection.Enabled = False
        Me.bSelection.GlobalName = "bSelection"
        Me.bSelection.Image = CType(resources.GetObject("bSelection.Image"), System.Drawing.Image)
        Me.bSelection.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bSelection.ImageSmall = CType(resources.GetObject("bSelection.ImageSmall"), System.Drawing.Image)
        Me.bSelection.KeyTips = "SE"
        Me.bSelection.Name = "bSelection"
        Me.bSelection.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bSelectionBox, Me.bSelectionLasso})
        Me.bSelection.SubItemsExpandWidth = 16
        '
        'bSelectionBox
        '
        resources.ApplyResources(Me.bSelectionBox, "bSelectionBox")
        Me.bSelectionBox.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bSelectionBox.Checked = True
        Me.bSelectionBox.Image = CType(resources.GetObject("bSelectionBox.Image"), System.Drawing.Image)
        Me.bSelectionBox.ImageSmall = CType(resources.GetObject("bSelectionBox.ImageSmall"), System.Drawing.Image)
        Me.bSelectionBox.Name = "bSelectionBox"
        '
        'bSelectionLasso
        '
        resources.ApplyResources(Me.bSelectionLasso, "bSelectionLasso")
        Me.bSelectionLasso.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bSelectionLasso.Image = CType(resources.GetObject("bSelectionLasso.Image"), System.Drawing.Image)
        Me.bSelectionLasso.ImageSmall = CType(resources.GetObject("bSelectionLasso.ImageSmall"), System.Drawing.Image)
        Me.bSelectionLasso.Name = "bSelectionLasso"
        '
        'rbLastColorsUsed
        '
        resources.ApplyResources(Me.rbLastColorsUsed, "rbLastColorsUsed")
        Me.rbLastColorsUsed.AutoOverflowEnabled = False
        Me.rbLastColorsUsed.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbLastColorsUsed.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbLastColorsUsed.BackgroundMouseOverStyle.Class = ""
        Me.rbLastColorsUsed.BackgroundStyle.Class = ""
        Me.rbLastColorsUsed.CanCustomize = False
        Me.rbLastColorsUsed.ContainerControlProcessDialogKey = True
        Me.rbLastColorsUsed.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.speed1, Me.speed2, Me.speed3})
        Me.rbLastColorsUsed.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbLastColorsUsed.Name = "rbLastColorsUsed"
        Me.rbLastColorsUsed.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbLastColorsUsed.TitleStyle.Class = ""
        Me.rbLastColorsUsed.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbLastColorsUsed, resources.GetString("rbLastColorsUsed.ToolTip"))
        '
        'speed1
        '
        resources.ApplyResources(Me.speed1, "speed1")
        Me.speed1.Enabled = False
        Me.speed1.GlobalName = "speed1"
        Me.speed1.Image = My.Resources.Resources.black24
        Me.speed1.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.speed1.KeyTips = "1"
        Me.speed1.Name = "speed1"
        '
        'speed2
        '
        resources.ApplyResources(Me.speed2, "speed2")
        Me.speed2.Enabled = False
        Me.speed2.GlobalName = "speed2"
        Me.speed2.Image = My.Resources.Resources.blue24
        Me.speed2.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.speed2.KeyTips = "2"
        Me.speed2.Name = "speed2"
        '
        'speed3
        '
        resources.ApplyResources(Me.speed3, "speed3")
        Me.speed3.Enabled = False
        Me.speed3.GlobalName = "speed3"
        Me.speed3.Image = My.Resources.Resources.red24
        Me.speed3.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.speed3.KeyTips = "3"
        Me.speed3.Name = "speed3"
        '
        'rpAuthoring1
        '
        resources.ApplyResources(Me.rpAuthoring1, "rpAuthoring1")
        Me.rpAuthoring1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpAuthoring1.Controls.Add(Me.rbShapes)
        Me.rpAuthoring1.Controls.Add(Me.rbInputBoxes)
        Me.rpAuthoring1.Controls.Add(Me.rbInsert)
        Me.rpAuthoring1.Controls.Add(Me.rbNewPanel)
        Me.rpAuthoring1.Name = "rpAuthoring1"
        Me.rpAuthoring1.Style.Class = ""
        Me.rpAuthoring1.StyleMouseDown.Class = ""
        Me.rpAuthoring1.StyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rpAuthoring1, resources.GetString("rpAuthoring1.ToolTip"))
        '
        'rbShapes
        '
        resources.ApplyResources(Me.rbShapes, "rbShapes")
        Me.rbShapes.AutoOverflowEnabled = False
        Me.rbShapes.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbShapes.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbShapes.BackgroundMouseOverStyle.Class = ""
        Me.rbShapes.BackgroundStyle.Class = ""
        Me.rbShapes.CanCustomize = False
        Me.rbShapes.ContainerControlProcessDialogKey = True
        Me.rbShapes.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bLine, Me.bRectangle, Me.bStraightLine, Me.bTable, Me.bArrow, Me.bCircle})
        Me.rbShapes.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbShapes.Name = "rbShapes"
        Me.rbShapes.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbShapes.TitleStyle.Class = ""
        Me.rbShapes.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbShapes, resources.GetString("rbShapes.ToolTip"))
        '
        'bLine
        '
        resources.ApplyResources(Me.bLine, "bLine")
        Me.bLine.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bLine.Enabled = False
        Me.bLine.GlobalName = "bLine"
        Me.bLine.Image = CType(resources.GetObject("bLine.Image"), System.Drawing.Image)
        Me.bLine.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bLine.ImageSmall = CType(resources.GetObject("bLine.ImageSmall"), System.Drawing.Image)
        Me.bLine.KeyTips = "LN"
        Me.bLine.Name = "bLine"
        '
        'bRectangle
        '
        resources.ApplyResources(Me.bRectangle, "bRectangle")
        Me.bRectangle.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bRectangle.Enabled = False
        Me.bRectangle.GlobalName = "bRectangle"
        Me.bRectangle.Image = CType(resources.GetObject("bRectangle.Image"), System.Drawing.Image)
        Me.bRectangle.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bRectangle.ImageSmall = CType(resources.GetObject("bRectangle.ImageSmall"), System.Drawing.Image)
        Me.bRectangle.KeyTips = "R"
        Me.bRectangle.Name = "bRectangle"
        '
        'bStraightLine
        '
        resources.ApplyResources(Me.bStraightLine, "bStraightLine")
        Me.bStraightLine.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bStraightLine.Enabled = False
        Me.bStraightLine.GlobalName = "bStraightLine"
        Me.bStraightLine.Image = CType(resources.GetObject("bStraightLine.Image"), System.Drawing.Image)
        Me.bStraightLine.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bStraightLine.ImageSmall = CType(resources.GetObject("bStraightLine.ImageSmall"), System.Drawing.Image)
        Me.bStraightLine.KeyTips = "LS"
        Me.bStraightLine.Name = "bStraightLine"
        Me.bStraightLine.SplitButton = True
        Me.bStraightLine.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bSolid, Me.bDashed})
        '
        'bSolid
        '
        resources.ApplyResources(Me.bSolid, "bSolid")
        Me.bSolid.CanCustomize = False
        Me.bSolid.Checked = True
        Me.bSolid.GlobalName = "bSolid"
        Me.bSolid.Name = "bSolid"
        '
        'bDashed
        '
        resources.ApplyResources(Me.bDashed, "bDashed")
        Me.bDashed.CanCustomize = False
        Me.bDashed.GlobalName = "bDashed"
        Me.bDashed.Name = "bDashed"
        '
        'bTable
        '
        resources.ApplyResources(Me.bTable, "bTable")
        Me.bTable.AutoExpandOnClick = True
        Me.bTable.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bTable.Enabled = False
        Me.bTable.GlobalName = "bTable"
        Me.bTable.Image = CType(resources.GetObject("bTable.Image"), System.Drawing.Image)
        Me.bTable.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bTable.ImageSmall = CType(resources.GetObject("bTable.ImageSmall"), System.Drawing.Image)
        Me.bTable.KeyTips = "LT"
        Me.bTable.Name = "bTable"
        Me.bTable.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnTableDimensions, Me.btnSetupTable})
        '
        'btnTableDimensions
        '
        resources.ApplyResources(Me.btnTableDimensions, "btnTableDimensions")
        Me.btnTableDimensions.CanCustomize = False
        Me.btnTableDimensions.GlobalName = "btnTableDimensions"
        Me.btnTableDimensions.KeyTips = "T"
        Me.btnTableDimensions.Name = "btnTableDimensions"
        '
        'btnSetupTable
        '
        resources.ApplyResources(Me.btnSetupTable, "btnSetupTable")
        Me.btnSetupTable.BeginGroup = True
        Me.btnSetupTable.CanCustomize = False
        Me.btnSetupTable.GlobalName = "btnSetupTable"
        Me.btnSetupTable.KeyTips = "S"
        Me.btnSetupTable.Name = "btnSetupTable"
        '
        'bArrow
        '
        resources.ApplyResources(Me.bArrow, "bArrow")
        Me.bArrow.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bArrow.Enabled = False
        Me.bArrow.GlobalName = "bArrow"
        Me.bArrow.Image = CType(resources.GetObject("bArrow.Image"), System.Drawing.Image)
        Me.bArrow.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bArrow.ImageSmall = CType(resources.GetObject("bArrow.ImageSmall"), System.Drawing.Image)
        Me.bArrow.KeyTips = "AR"
        Me.bArrow.Name = "bArrow"
        '
        'bCircle
        '
        resources.ApplyResources(Me.bCircle, "bCircle")
        Me.bCircle.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bCircle.Enabled = False
        Me.bCircle.GlobalName = "bCircle"
        Me.bCircle.Image = CType(resources.GetObject("bCircle.Image"), System.Drawing.Image)
        Me.bCircle.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bCircle.ImageSmall = CType(resources.GetObject("bCircle.ImageSmall"), System.Drawing.Image)
        Me.bCircle.KeyTips = "C"
        Me.bCircle.Name = "bCircle"
        '
        'rbInputBoxes
        '
        resources.ApplyResources(Me.rbInputBoxes, "rbInputBoxes")
        Me.rbInputBoxes.AutoOverflowEnabled = False
        Me.rbInputBoxes.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbInputBoxes.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbInputBoxes.BackgroundMouseOverStyle.Class = ""
        Me.rbInputBoxes.BackgroundStyle.Class = ""
        Me.rbInputBoxes.CanCustomize = False
        Me.rbInputBoxes.ContainerControlProcessDialogKey = True
        Me.rbInputBoxes.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bAnswerBox, Me.bRichText})
        Me.rbInputBoxes.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbInputBoxes.Name = "rbInputBoxes"
        Me.rbInputBoxes.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbInputBoxes.TitleStyle.Class = ""
        Me.rbInputBoxes.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbInputBoxes, resources.GetString("rbInputBoxes.ToolTip"))
        '
        'bAnswerBox
        '
        resources.ApplyResources(Me.bAnswerBox, "bAnswerBox")
        Me.bAnswerBox.Enabled = False
        Me.bAnswerBox.GlobalName = "bAnswerBox"
        Me.bAnswerBox.Image = CType(resources.GetObject("bAnswerBox.Image"), System.Drawing.Image)
        Me.bAnswerBox.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bAnswerBox.ImageSmall = CType(resources.GetObject("bAnswerBox.ImageSmall"), System.Drawing.Image)
        Me.bAnswerBox.KeyTips = "AB"
        Me.bAnswerBox.Name = "bAnswerBox"
        '
        'bRichText
        '
        resources.ApplyResources(Me.bRichText, "bRichText")
        Me.bRichText.Enabled = False
        Me.bRichText.GlobalName = "bRichText"
        Me.bRichText.Image = CType(resources.GetObject("bRichText.Image"), System.Drawing.Image)
        Me.bRichText.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bRichText.ImageSmall = CType(resources.GetObject("bRichText.ImageSmall"), System.Drawing.Image)
        Me.bRichText.KeyTips = "TB"
        Me.bRichText.Name = "bRichText"
        '
        'rbInsert
        '
        resources.ApplyResources(Me.rbInsert, "rbInsert")
        Me.rbInsert.AutoOverflowEnabled = True
        Me.rbInsert.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbInsert.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbInsert.BackgroundMouseOverStyle.Class = ""
        Me.rbInsert.BackgroundStyle.Class = ""
        Me.rbInsert.CanCustomize = False
        Me.rbInsert.ContainerControlProcessDialogKey = True
        Me.rbInsert.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuInsertScreenGrab, Me.btnInsertEmbeddedPoll, Me.ItemContainer9, Me.ItemContainer10})
        Me.rbInsert.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbInsert.Name = "rbInsert"
        Me.rbInsert.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbInsert.TitleStyle.Class = ""
        Me.rbInsert.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbInsert, resources.GetString("rbInsert.ToolTip"))
        Me.rbInsert.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'mnuInsertScreenGrab
        '
        resources.ApplyResources(Me.mnuInsertScreenGrab, "mnuInsertScreenGrab")
        Me.mnuInsertScreenGrab.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuInsertScreenGrab.Enabled = False
        Me.mnuInsertScreenGrab.GlobalName = "mnuInsertScreenGrab"
        Me.mnuInsertScreenGrab.Image = CType(resources.GetObject("mnuInsertScreenGrab.Image"), System.Drawing.Image)
        Me.mnuInsertScreenGrab.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.mnuInsertScreenGrab.KeyTips = "S"
        Me.mnuInsertScreenGrab.Name = "mnuInsertScreenGrab"
        '
        'btnInsertEmbeddedPoll
        '
        resources.ApplyResources(Me.btnInsertEmbeddedPoll, "btnInsertEmbeddedPoll")
        Me.btnInsertEmbeddedPoll.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnInsertEmbeddedPoll.Enabled = False
        Me.btnInsertEmbeddedPoll.GlobalName = "mnuInsertEmbeddedPoll"
        Me.btnInsertEmbeddedPoll.Image = CType(resources.GetObject("btnInsertEmbeddedPoll.Image"), System.Drawing.Image)
        Me.btnInsertEmbeddedPoll.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnInsertEmbeddedPoll.KeyTips = "PO"
        Me.btnInsertEmbeddedPoll.Name = "btnInsertEmbeddedPoll"
        '
        'ItemContainer9
        '
        Me.ItemContainer9.BackgroundStyle.Class = ""
        Me.ItemContainer9.CanCustomize = False
        resources.ApplyResources(Me.ItemContainer9, "ItemContainer9")
        Me.ItemContainer9.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer9.Name = "ItemContainer9"
        Me.ItemContainer9.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuInsertImage, Me.mnuInsertLink})
        Me.ItemContainer9.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'mnuInsertImage
        '
        resources.ApplyResources(Me.mnuInsertImage, "mnuInsertImage")
        Me.mnuInsertImage.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuInsertImage.Enabled = False
        Me.mnuInsertImage.GlobalName = "mnuInsertImage"
        Me.mnuInsertImage.Image = CType(resources.GetObject("mnuInsertImage.Image"), System.Drawing.Image)
        Me.mnuInsertImage.KeyTips = "I"
        Me.mnuInsertImage.Name = "mnuInsertImage"
        '
        'mnuInsertLink
        '
        resources.ApplyResources(Me.mnuInsertLink, "mnuInsertLink")
        Me.mnuInsertLink.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuInsertLink.Enabled = False
        Me.mnuInsertLink.GlobalName = "mnuInsertLink"
        Me.mnuInsertLink.Image = CType(resources.GetObject("mnuInsertLink.Image"), System.Drawing.Image)
        Me.mnuInsertLink.KeyTips = "LK"
        Me.mnuInsertLink.Name = "mnuInsertLink"
        '
        'ItemContainer10
        '
        Me.ItemContainer10.BackgroundStyle.Class = ""
        Me.ItemContainer10.CanCustomize = False
        resources.ApplyResources(Me.ItemContainer10, "ItemContainer10")
        Me.ItemContainer10.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer10.Name = "ItemContainer10"
        Me.ItemContainer10.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuEmbeddedWebPage, Me.mnuInsertBackground, Me.bPalette})
        Me.ItemContainer10.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'mnuEmbeddedWebPage
        '
        resources.ApplyResources(Me.mnuEmbeddedWebPage, "mnuEmbeddedWebPage")
        Me.mnuEmbeddedWebPage.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuEmbeddedWebPage.Enabled = False
        Me.mnuEmbeddedWebPage.GlobalName = "mnuEmbeddedWebPage"
        Me.mnuEmbeddedWebPage.Image = CType(resources.GetObject("mnuEmbeddedWebPage.Image"), System.Drawing.Image)
        Me.mnuEmbeddedWebPage.ImageSmall = CType(resources.GetObject("mnuEmbeddedWebPage.ImageSmall"), System.Drawing.Image)
        Me.mnuEmbeddedWebPage.KeyTips = "W"
        Me.mnuEmbeddedWebPage.Name = "mnuEmbeddedWebPage"
        '
        'mnuInsertBackground
        '
        resources.ApplyResources(Me.mnuInsertBackground, "mnuInsertBackground")
        Me.mnuInsertBackground.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuInsertBackground.Enabled = False
        Me.mnuInsertBackground.GlobalName = "mnuInsertBackground"
        Me.mnuInsertBackground.Image = CType(resources.GetObject("mnuInsertBackground.Image"), System.Drawing.Image)
        Me.mnuInsertBackground.ImageSmall = CType(resources.GetObject("mnuInsertBackground.ImageSmall"), System.Drawing.Image)
        Me.mnuInsertBackground.KeyTips = "B"
        Me.mnuInsertBackground.Name = "mnuInsertBackground"
        '
        'bPalette
        '
        resources.ApplyResources(Me.bPalette, "bPalette")
        Me.bPalette.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bPalette.Enabled = False
        Me.bPalette.GlobalName = "bPalette"
        Me.bPalette.Image = CType(resources.GetObject("bPalette.Image"), System.Drawing.Image)
        Me.bPalette.ImageSmall = CType(resources.GetObject("bPalette.ImageSmall"), System.Drawing.Image)
        Me.bPalette.KeyTips = "PA"
        Me.bPalette.Name = "bPalette"
        '
        'rbNewPanel
        '
        resources.ApplyResources(Me.rbNewPanel, "rbNewPanel")
        Me.rbNewPanel.AutoOverflowEnabled = True
        Me.rbNewPanel.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbNewPanel.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbNewPanel.BackgroundMouseOverStyle.Class = ""
        Me.rbNewPanel.BackgroundStyle.Class = ""
        Me.rbNewPanel.CanCustomize = False
        Me.rbNewPanel.ContainerControlProcessDialogKey = True
        Me.rbNewPanel.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer19})
        Me.rbNewPanel.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbNewPanel.Name = "rbNewPanel"
        Me.rbNewPanel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbNewPanel.TitleStyle.Class = ""
        Me.rbNewPanel.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbNewPanel, resources.GetString("rbNewPanel.ToolTip"))
        '
        'ItemContainer19
        '
        Me.ItemContainer19.BackgroundStyle.Class = ""
        Me.ItemContainer19.CanCustomize = False
        resources.ApplyResources(Me.ItemContainer19, "ItemContainer19")
        Me.ItemContainer19.ItemSpacing = 3
        Me.ItemContainer19.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer19.Name = "ItemContainer19"
        Me.ItemContainer19.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuInsertNewPanelBefore, Me.mnuInsertNewPanelAfter})
        Me.ItemContainer19.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'mnuInsertNewPanelBefore
        '
        resources.ApplyResources(Me.mnuInsertNewPanelBefore, "mnuInsertNewPanelBefore")
        Me.mnuInsertNewPanelBefore.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuInsertNewPanelBefore.Enabled = False
        Me.mnuInsertNewPanelBefore.GlobalName = "mnuInsertNewPanelBefore"
        Me.mnuInsertNewPanelBefore.Image = CType(resources.GetObject("mnuInsertNewPanelBefore.Image"), System.Drawing.Image)
        Me.mnuInsertNewPanelBefore.ImageSmall = CType(resources.GetObject("mnuInsertNewPanelBefore.ImageSmall"), System.Drawing.Image)
        Me.mnuInsertNewPanelBefore.KeyTips = "NB"
        Me.mnuInsertNewPanelBefore.Name = "mnuInsertNewPanelBefore"
        '
        'mnuInsertNewPanelAfter
        '
        resources.ApplyResources(Me.mnuInsertNewPanelAfter, "mnuInsertNewPanelAfter")
        Me.mnuInsertNewPanelAfter.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuInsertNewPanelAfter.Enabled = False
        Me.mnuInsertNewPanelAfter.GlobalName = "mnuInsertNewPanelAfter"
        Me.mnuInsertNewPanelAfter.Image = CType(resources.GetObject("mnuInsertNewPanelAfter.Image"), System.Drawing.Image)
        Me.mnuInsertNewPanelAfter.ImageSmall = CType(resources.GetObject("mnuInsertNewPanelAfter.ImageSmall"), System.Drawing.Image)
        Me.mnuInsertNewPanelAfter.KeyTips = "NA"
        Me.mnuInsertNewPanelAfter.Name = "mnuInsertNewPanelAfter"
        '
        'rpAuthoring2
        '
        resources.ApplyResources(Me.rpAuthoring2, "rpAuthoring2")
        Me.rpAuthoring2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpAuthoring2.Controls.Add(Me.rbInputBoxesAuthoring)
        Me.rpAuthoring2.Controls.Add(Me.rbReplayTools)
        Me.rpAuthoring2.Controls.Add(Me.rbClipboardAuthoring)
        Me.rpAuthoring2.Controls.Add(Me.rbPanelTools)
        Me.rpAuthoring2.Controls.Add(Me.rbBasicEditingAuthoring)
        Me.rpAuthoring2.Controls.Add(Me.rbLastColorsUsedAuthoring)
        Me.rpAuthoring2.Name = "rpAuthoring2"
        Me.rpAuthoring2.Style.Class = ""
        Me.rpAuthoring2.StyleMouseDown.Class = ""
        Me.rpAuthoring2.StyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rpAuthoring2, resources.GetString("rpAuthoring2.ToolTip"))
        '
        'rbInputBoxesAuthoring
        '
        resources.ApplyResources(Me.rbInputBoxesAuthoring, "rbInputBoxesAuthoring")
        Me.rbInputBoxesAuthoring.AutoOverflowEnabled = False
        Me.rbInputBoxesAuthoring.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbInputBoxesAuthoring.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbInputBoxesAuthoring.BackgroundMouseOverStyle.Class = ""
        Me.rbInputBoxesAuthoring.BackgroundStyle.Class = ""
        Me.rbInputBoxesAuthoring.CanCustomize = False
        Me.rbInputBoxesAuthoring.ContainerControlProcessDialogKey = True
        Me.rbInputBoxesAuthoring.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bAnswerBoxAuthoring, Me.bRichTextAuthoring})
        Me.rbInputBoxesAuthoring.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbInputBoxesAuthoring.Name = "rbInputBoxesAuthoring"
        Me.rbInputBoxesAuthoring.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbInputBoxesAuthoring.TitleStyle.Class = ""
        Me.rbInputBoxesAuthoring.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbInputBoxesAuthoring, resources.GetString("rbInputBoxesAuthoring.ToolTip"))
        '
        'bAnswerBoxAuthoring
        '
        resources.ApplyResources(Me.bAnswerBoxAuthoring, "bAnswerBoxAuthoring")
        Me.bAnswerBoxAuthoring.Enabled = False
        Me.bAnswerBoxAuthoring.GlobalName = "bAnswerBox"
        Me.bAnswerBoxAuthoring.Image = CType(resources.GetObject("bAnswerBoxAuthoring.Image"), System.Drawing.Image)
        Me.bAnswerBoxAuthoring.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bAnswerBoxAuthoring.KeyTips = "AB"
        Me.bAnswerBoxAuthoring.Name = "bAnswerBoxAuthoring"
        '
        'bRichTextAuthoring
        '
        resources.ApplyResources(Me.bRichTextAuthoring, "bRichTextAuthoring")
        Me.bRichTextAuthoring.Enabled = False
        Me.bRichTextAuthoring.GlobalName = "bRichText"
        Me.bRichTextAuthoring.Image = CType(resources.GetObject("bRichTextAuthoring.Image"), System.Drawing.Image)
        Me.bRichTextAuthoring.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bRichTextAuthoring.KeyTips = "TB"
        Me.bRichTextAuthoring.Name = "bRichTextAuthoring"
        '
        'rbReplayTools
        '
        resources.ApplyResources(Me.rbReplayTools, "rbReplayTools")
        Me.rbReplayTools.AutoOverflowEnabled = False
        Me.rbReplayTools.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbReplayTools.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbReplayTools.BackgroundMouseOverStyle.Class = ""
        Me.rbReplayTools.BackgroundStyle.Class = ""
        Me.rbReplayTools.CanCustomize = False
        Me.rbReplayTools.ContainerControlProcessDialogKey = True
        Me.rbReplayTools.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icReplayTools})
        Me.rbReplayTools.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbReplayTools.Name = "rbReplayTools"
        Me.rbReplayTools.ResizeOrderIndex = 7
        Me.rbReplayTools.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbReplayTools.TitleStyle.Class = ""
        Me.rbReplayTools.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbReplayTools, resources.GetString("rbReplayTools.ToolTip"))
        Me.rbReplayTools.UseSpecKeyTipsPositioning = True
        '
        'icReplayTools
        '
        Me.icReplayTools.BackgroundStyle.Class = ""
        Me.icReplayTools.CanCustomize = False
        resources.ApplyResources(Me.icReplayTools, "icReplayTools")
        Me.icReplayTools.ItemSpacing = 0
        Me.icReplayTools.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icReplayTools.Name = "icReplayTools"
        Me.icReplayTools.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuClearPanelHistory, Me.bGrouping})
        Me.icReplayTools.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'mnuClearPanelHistory
        '
        resources.ApplyResources(Me.mnuClearPanelHistory, "mnuClearPanelHistory")
        Me.mnuClearPanelHistory.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuClearPanelHistory.Enabled = False
        Me.mnuClearPanelHistory.GlobalName = "mnuClearPanelHistory"
        Me.mnuClearPanelHistory.Image = CType(resources.GetObject("mnuClearPanelHistory.Image"), System.Drawing.Image)
        Me.mnuClearPanelHistory.KeyTips = "RH"
        Me.mnuClearPanelHistory.Name = "mnuClearPanelHistory"
        '
        'bGrouping
        '
        resources.ApplyResources(Me.bGrouping, "bGrouping")
        Me.bGrouping.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
    End Sub

End Class
