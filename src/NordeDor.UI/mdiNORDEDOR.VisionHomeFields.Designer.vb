Imports DevComponents.DotNetBar

Partial Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    Friend WithEvents bMoreAppBlockHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bFreeAppBlockHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bFreeURLWhitelistHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bMoreURLWhitelistHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LabelItem3 As DevComponents.DotNetBar.LabelItem

    Friend WithEvents rpVision1 As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents rtabVision1 As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents rpVision2 As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents rtabVision2 As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents rbParticipantVision As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnSubmitPanelVision As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bGPCircleParticipant As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnRelaunchMediaParticipant As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbInputBoxesHome As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents rbInputBoxesAuthoring As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents bAnswerBoxHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bRichTextHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bAnswerBoxAuthoring As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bRichTextAuthoring As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbShapesHome As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents bLineHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bRectangleHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bStraightLineHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bSolidHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bDashedHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bTableHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bArrowHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bCircleHome As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents ItemContainer7 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents lblZoom As DevComponents.DotNetBar.LabelItem
    Friend WithEvents rbViewer As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents icViewControlsVert As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents lblSync As DevComponents.DotNetBar.LabelItem
    Friend WithEvents icTextResizeHelper As ItemContainer
    Friend WithEvents ItemContainer9 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer10 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents btnRequestStatus As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnNordeDorOptions As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rpRTDS As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents rbRTDS As RibbonBar
    Friend WithEvents btnRSStop As ButtonItem
    Friend WithEvents btnRSCapture As ButtonItem
    Friend WithEvents rtabRTDS As RibbonTabItem
    Friend WithEvents rtabGroupRTS As DevComponents.DotNetBar.RibbonTabItemGroup
    Friend WithEvents RibbonTabItemGroup2 As DevComponents.DotNetBar.RibbonTabItemGroup
    Friend WithEvents rbRC As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnRC As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnRequestStatusHome As ButtonItem
    Friend WithEvents bStartSessionSub As ButtonItem
    Friend WithEvents bStartSessionHomeSub As ButtonItem
    Friend WithEvents btnFollowMe As ButtonItem
    Friend WithEvents bFollowMeLock As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bApplyAttentionHome As ButtonItem
    Friend WithEvents bFreeAttentionHome As ButtonItem
    Friend WithEvents btnTableDimensions As ButtonItem
    Friend WithEvents btnSetupTable As ButtonItem
    Friend WithEvents btnTableDimensionsHome As ButtonItem
    Friend WithEvents btnSetupTableHome As ButtonItem
    Friend WithEvents rbBroadcastAudio As RibbonBar
    Friend WithEvents btnGoToMonitorHome As ButtonItem
End Class
