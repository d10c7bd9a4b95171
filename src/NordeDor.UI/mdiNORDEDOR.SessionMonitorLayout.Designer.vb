Partial Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiNORDEDOR))
        'btnRequestStatus
        '
        Me.btnRequestStatus.ImageSmall = CType(resources.GetObject("btnRequestStatus.ImageSmall"), System.Drawing.Image)
        Me.btnRequestStatus.KeyTips = "Q"
        Me.btnRequestStatus.Name = "btnRequestStatus"
        Me.btnRequestStatus.SubItemsExpandWidth = 14
        '
        'bWorkgroup
        '
        resources.ApplyResources(Me.bWorkgroup, "bWorkgroup")
        Me.bWorkgroup.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bWorkgroup.Enabled = False
        Me.bWorkgroup.GlobalName = "bWorkGroup"
        Me.bWorkgroup.Image = CType(resources.GetObject("bWorkgroup.Image"), System.Drawing.Image)
        Me.bWorkgroup.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bWorkgroup.ImageSmall = CType(resources.GetObject("bWorkgroup.ImageSmall"), System.Drawing.Image)
        Me.bWorkgroup.KeyTips = "G"
        Me.bWorkgroup.Name = "bWorkgroup"
        '
        'rbShow
        '
        resources.ApplyResources(Me.rbShow, "rbShow")
        Me.rbShow.AutoOverflowEnabled = False
        Me.rbShow.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbShow.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbShow.BackgroundMouseOverStyle.Class = ""
        Me.rbShow.BackgroundStyle.Class = ""
        Me.rbShow.CanCustomize = False
        Me.rbShow.ContainerControlProcessDialogKey = True
        Me.rbShow.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bDemonstration, Me.bGPCircle, Me.mnuClock})
        Me.rbShow.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbShow.Name = "rbShow"
        Me.rbShow.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbShow.TitleStyle.Class = ""
        Me.rbShow.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbShow, resources.GetString("rbShow.ToolTip"))
        '
        'bDemonstration
        '
        resources.ApplyResources(Me.bDemonstration, "bDemonstration")
        Me.bDemonstration.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bDemonstration.Enabled = False
        Me.bDemonstration.GlobalName = "bDemonstration"
        Me.bDemonstration.Image = CType(resources.GetObject("bDemonstration.Image"), System.Drawing.Image)
        Me.bDemonstration.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bDemonstration.ImageSmall = CType(resources.GetObject("bDemonstration.ImageSmall"), System.Drawing.Image)
        Me.bDemonstration.KeyTips = "D"
        Me.bDemonstration.Name = "bDemonstration"
        '
        'bGPCircle
        '
        resources.ApplyResources(Me.bGPCircle, "bGPCircle")
        Me.bGPCircle.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bGPCircle.Enabled = False
        Me.bGPCircle.GlobalName = "bGPCircle"
        Me.bGPCircle.Image = CType(resources.GetObject("bGPCircle.Image"), System.Drawing.Image)
        Me.bGPCircle.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bGPCircle.ImageSmall = CType(resources.GetObject("bGPCircle.ImageSmall"), System.Drawing.Image)
        Me.bGPCircle.KeyTips = "PT"
        Me.bGPCircle.Name = "bGPCircle"
        '
        'mnuClock
        '
        resources.ApplyResources(Me.mnuClock, "mnuClock")
        Me.mnuClock.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuClock.Enabled = False
        Me.mnuClock.GlobalName = "mnuClock"
        Me.mnuClock.Image = CType(resources.GetObject("mnuClock.Image"), System.Drawing.Image)
        Me.mnuClock.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.mnuClock.ImageSmall = CType(resources.GetObject("mnuClock.ImageSmall"), System.Drawing.Image)
        Me.mnuClock.KeyTips = "T"
        Me.mnuClock.Name = "mnuClock"
        '
        'rbBroadcastAudio
        '
        resources.ApplyResources(Me.rbBroadcastAudio, "rbBroadcastAudio")
        Me.rbBroadcastAudio.AutoOverflowEnabled = True
        Me.rbBroadcastAudio.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbBroadcastAudio.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbBroadcastAudio.BackgroundMouseOverStyle.Class = ""
        Me.rbBroadcastAudio.BackgroundStyle.Class = ""
        Me.rbBroadcastAudio.ContainerControlProcessDialogKey = True
        Me.rbBroadcastAudio.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Right
        Me.rbBroadcastAudio.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bRelaunchMedia})
        Me.rbBroadcastAudio.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbBroadcastAudio.Name = "rbBroadcastAudio"
        Me.rbBroadcastAudio.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbBroadcastAudio.TitleStyle.Class = ""
        Me.rbBroadcastAudio.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbBroadcastAudio, resources.GetString("rbBroadcastAudio.ToolTip"))
        '
        'bRelaunchMedia
        '
        resources.ApplyResources(Me.bRelaunchMedia, "bRelaunchMedia")
        Me.bRelaunchMedia.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bRelaunchMedia.Enabled = False
        Me.bRelaunchMedia.GlobalName = "bRelaunchMedia"
        Me.bRelaunchMedia.Image = CType(resources.GetObject("bRelaunchMedia.Image"), System.Drawing.Image)
        Me.bRelaunchMedia.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bRelaunchMedia.ImageSmall = CType(resources.GetObject("bRelaunchMedia.ImageSmall"), System.Drawing.Image)
        Me.bRelaunchMedia.KeyTips = "M"
        Me.bRelaunchMedia.Name = "bRelaunchMedia"
        '
        'rbAudio
        '
        resources.ApplyResources(Me.rbAudio, "rbAudio")
        Me.rbAudio.AutoOverflowEnabled = True
        Me.rbAudio.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbAudio.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbAudio.BackgroundMouseOverStyle.Class = ""
        Me.rbAudio.BackgroundStyle.Class = ""
        Me.rbAudio.CanCustomize = False
        Me.rbAudio.ContainerControlProcessDialogKey = True
        Me.rbAudio.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Right
        Me.rbAudio.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bStartAudio, Me.bMuteAudio})
        Me.rbAudio.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbAudio.Name = "rbAudio"
        Me.rbAudio.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbAudio.TitleStyle.Class = ""
        Me.rbAudio.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbAudio, resources.GetString("rbAudio.ToolTip"))
        '
        'bStartAudio
        '
        resources.ApplyResources(Me.bStartAudio, "bStartAudio")
        Me.bStartAudio.GlobalName = "bStartAudio"
        Me.bStartAudio.Image = CType(resources.GetObject("bStartAudio.Image"), System.Drawing.Image)
        Me.bStartAudio.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bStartAudio.ImageSmall = CType(resources.GetObject("bStartAudio.ImageSmall"), System.Drawing.Image)
        Me.bStartAudio.KeyTips = "RS"
        Me.bStartAudio.Name = "bStartAudio"
        Me.bStartAudio.SubItemsExpandWidth = 14
        '
        'bMuteAudio
        '
        resources.ApplyResources(Me.bMuteAudio, "bMuteAudio")
        Me.bMuteAudio.Enabled = False
        Me.bMuteAudio.GlobalName = "bMuteAudio"
        Me.bMuteAudio.Image = CType(resources.GetObject("bMuteAudio.Image"), System.Drawing.Image)
        Me.bMuteAudio.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bMuteAudio.ImageSmall = CType(resources.GetObject("bMuteAudio.ImageSmall"), System.Drawing.Image)
        Me.bMuteAudio.KeyTips = "RM"
        Me.bMuteAudio.Name = "bMuteAudio"
        Me.bMuteAudio.SubItemsExpandWidth = 14
        Me.bMuteAudio.Visible = False
        '
        'rbMyNordeDor
        '
        resources.ApplyResources(Me.rbMyNordeDor, "rbMyNordeDor")
        Me.rbMyNordeDor.AutoOverflowEnabled = False
        Me.rbMyNordeDor.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbMyNordeDor.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbMyNordeDor.BackgroundMouseOverStyle.Class = ""
        Me.rbMyNordeDor.BackgroundStyle.Class = ""
        Me.rbMyNordeDor.CanCustomize = False
        Me.rbMyNordeDor.ContainerControlProcessDialogKey = True
        Me.rbMyNordeDor.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bStartSession, Me.bEndSession})
        Me.rbMyNordeDor.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbMyNordeDor.Name = "rbMyNordeDor"
        Me.rbMyNordeDor.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbMyNordeDor.TitleStyle.Class = ""
        Me.rbMyNordeDor.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbMyNordeDor, resources.GetString("rbMyNordeDor.ToolTip"))
        '
        'bStartSession
        '
        resources.ApplyResources(Me.bStartSession, "bStartSession")
        Me.bStartSession.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bStartSession.GlobalName = "bStartSession"
        Me.bStartSession.Image = My.Resources.Resources.startsession32
        Me.bStartSession.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bStartSession.ImageSmall = My.Resources.Resources.startsession16
        Me.bStartSession.KeyTips = "SS"
        Me.bStartSession.Name = "bStartSession"
        Me.bStartSession.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F7)
        Me.bStartSession.SplitButton = True
        Me.bStartSession.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bStartSessionSub, Me.mnuStartSessionUsingActive})
        '
        'bStartSessionSub
        '
        resources.ApplyResources(Me.bStartSessionSub, "bStartSessionSub")
        Me.bStartSessionSub.CanCustomize = False
        Me.bStartSessionSub.Image = CType(resources.GetObject("bStartSessionSub.Image"), System.Drawing.Image)
        Me.bStartSessionSub.ImageSmall = CType(resources.GetObject("bStartSessionSub.ImageSmall"), System.Drawing.Image)
        Me.bStartSessionSub.KeyTips = "S"
        Me.bStartSessionSub.Name = "bStartSessionSub"
        '
        'mnuStartSessionUsingActive
        '
        resources.ApplyResources(Me.mnuStartSessionUsingActive, "mnuStartSessionUsingActive")
        Me.mnuStartSessionUsingActive.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuStartSessionUsingActive.Enabled = False
        Me.mnuStartSessionUsingActive.GlobalName = "mnuStartSessionUsingActive"
        Me.mnuStartSessionUsingActive.Image = CType(resources.GetObject("mnuStartSessionUsingActive.Image"), System.Drawing.Image)
        Me.mnuStartSessionUsingActive.ImageSmall = CType(resources.GetObject("mnuStartSessionUsingActive.ImageSmall"), System.Drawing.Image)
        Me.mnuStartSessionUsingActive.KeyTips = "A"
        Me.mnuStartSessionUsingActive.Name = "mnuStartSessionUsingActive"
        '
        'bEndSession
        '
        resources.ApplyResources(Me.bEndSession, "bEndSession")
        Me.bEndSession.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bEndSession.GlobalName = "bEndSession"
        Me.bEndSession.Image = CType(resources.GetObject("bEndSession.Image"), System.Drawing.Image)
        Me.bEndSession.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bEndSession.ImageSmall = CType(resources.GetObject("bEndSession.ImageSmall"), System.Drawing.Image)
        Me.bEndSession.KeyTips = "E"
        Me.bEndSession.Name = "bEndSession"
        '
        'rpMonitor
        '
        resources.ApplyResources(Me.rpMonitor, "rpMonitor")
        Me.rpMonitor.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpMonitor.Controls.Add(Me.rbAttendance)
        Me.rpMonitor.Controls.Add(Me.rbViewMonitor)
        Me.rpMonitor.Controls.Add(Me.rbURL)
        Me.rpMonitor.Controls.Add(Me.rbApplications)
        Me.rpMonitor.Controls.Add(Me.rbWorkstation)
        Me.rpMonitor.Controls.Add(Me.rbMonitor)
        Me.rpMonitor.Name = "rpMonitor"
        Me.rpMonitor.Style.Class = ""
        Me.rpMonitor.StyleMouseDown.Class = ""
        Me.rpMonitor.StyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rpMonitor, resources.GetString("rpMonitor.ToolTip"))
        '
        'rbAttendance
        '
        resources.ApplyResources(Me.rbAttendance, "rbAttendance")
        Me.rbAttendance.AutoOverflowEnabled = False
        Me.rbAttendance.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbAttendance.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbAttendance.BackgroundMouseOverStyle.Class = ""
        Me.rbAttendance.BackgroundStyle.Class = ""
        Me.rbAttendance.CanCustomize = False
        Me.rbAttendance.ContainerControlProcessDialogKey = True
        Me.rbAttendance.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuAttendance, Me.ItemContainer20})
        Me.rbAttendance.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbAttendance.Name = "rbAttendance"
        Me.rbAttendance.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbAttendance.TitleStyle.Class = ""
        Me.rbAttendance.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbAttendance, resources.GetString("rbAttendance.ToolTip"))
        '
        'mnuAttendance
        '
        resources.ApplyResources(Me.mnuAttendance, "mnuAttendance")
        Me.mnuAttendance.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuAttendance.Enabled = False
        Me.mnuAttendance.GlobalName = "mnuAttendance"
        Me.mnuAttendance.Image = CType(resources.GetObject("mnuAttendance.Image"), System.Drawing.Image)
        Me.mnuAttendance.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.mnuAttendance.ImageSmall = CType(resources.GetObject("mnuAttendance.ImageSmall"), System.Drawing.Image)
        Me.mnuAttendance.KeyTips = "AD"
        Me.mnuAttendance.Name = "mnuAttendance"
        '
        'ItemContainer20
        '
        Me.ItemContainer20.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer20, "ItemContainer20")
        Me.ItemContainer20.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer20.Name = "ItemContainer20"
        Me.ItemContainer20.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bSaveAttendance, Me.bPrintAttendance})
        Me.ItemContainer20.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'bSaveAttendance
        '
        resources.ApplyResources(Me.bSaveAttendance, "bSaveAttendance")
        Me.bSaveAttendance.Enabled = False
        Me.bSaveAttendance.GlobalName = "bSaveAttendanceMon"
        Me.bSaveAttendance.Image = CType(resources.GetObject("bSaveAttendance.Image"), System.Drawing.Image)
        Me.bSaveAttendance.ImageSmall = CType(resources.GetObject("bSaveAttendance.ImageSmall"), System.Drawing.Image)
        Me.bSaveAttendance.KeyTips = "SA"
        Me.bSaveAttendance.Name = "bSaveAttendance"
        Me.bSaveAttendance.SubItemsExpandWidth = 14
        '
        'bPrintAttendance
        '
        resources.ApplyResources(Me.bPrintAttendance, "bPrintAttendance")
        Me.bPrintAttendance.Enabled = False
        Me.bPrintAttendance.GlobalName = "bPrintAttendanceMon"
        Me.bPrintAttendance.Image = CType(resources.GetObject("bPrintAttendance.Image"), System.Drawing.Image)
        Me.bPrintAttendance.ImageSmall = CType(resources.GetObject("bPrintAttendance.ImageSmall"), System.Drawing.Image)
        Me.bPrintAttendance.KeyTips = "PA"
        Me.bPrintAttendance.Name = "bPrintAttendance"
        Me.bPrintAttendance.SubItemsExpandWidth = 14
        '
        'rbViewMonitor
        '
        resources.ApplyResources(Me.rbViewMonitor, "rbViewMonitor")
        Me.rbViewMonitor.AutoOverflowEnabled = False
        Me.rbViewMonitor.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbViewMonitor.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbViewMonitor.BackgroundMouseOverStyle.Class = ""
        Me.rbViewMonitor.BackgroundStyle.Class = ""
        Me.rbViewMonitor.CanCustomize = False
        Me.rbViewMonitor.ContainerControlProcessDialogKey = True
        Me.rbViewMonitor.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnBroadcastMonitor, Me.bRS, Me.bRefreshMonitor, Me.btnMonitorChat})
        Me.rbViewMonitor.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbViewMonitor.Name = "rbViewMonitor"
        Me.rbViewMonitor.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbViewMonitor.TitleStyle.Class = ""
        Me.rbViewMonitor.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbViewMonitor, resources.GetString("rbViewMonitor.ToolTip"))
        '
        'btnBroadcastMonitor
        '
        resources.ApplyResources(Me.btnBroadcastMonitor, "btnBroadcastMonitor")
        Me.btnBroadcastMonitor.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnBroadcastMonitor.Enabled = False
        Me.btnBroadcastMonitor.GlobalName = "btnBroadcastMonitor"
        Me.btnBroadcastMonitor.Image = CType(resources.GetObject("btnBroadcastMonitor.Image"), System.Drawing.Image)
        Me.btnBroadcastMonitor.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnBroadcastMonitor.ImageSmall = CType(resources.GetObject("btnBroadcastMonitor.ImageSmall"), System.Drawing.Image)
        Me.btnBroadcastMonitor.Name = "btnBroadcastMonitor"
        Me.btnBroadcastMonitor.SubItemsExpandWidth = 14
        '
        'bRS
        '
        resources.ApplyResources(Me.bRS, "bRS")
        Me.bRS.Enabled = False
        Me.bRS.GlobalName = "bRS"
        Me.bRS.Image = My.Resources.Resources.viewscreen32
        Me.bRS.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bRS.ImageSmall = My.Resources.Resources.viewscreen16
        Me.bRS.KeyTips = "V"
        Me.bRS.Name = "bRS"
        Me.bRS.SubItemsExpandWidth = 14
        '
        'bRefreshMonitor
        '
        resources.ApplyResources(Me.bRefreshMonitor, "bRefreshMonitor")
        Me.bRefreshMonitor.Enabled = False
        Me.bRefreshMonitor.GlobalName = "bRefresh"
        Me.bRefreshMonitor.Image = CType(resources.GetObject("bRefreshMonitor.Image"), System.Drawing.Image)
        Me.bRefreshMonitor.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bRefreshMonitor.ImageSmall = CType(resources.GetObject("bRefreshMonitor.ImageSmall"), System.Drawing.Image)
        Me.bRefreshMonitor.KeyTips = "R"
        Me.bRefreshMonitor.Name = "bRefreshMonitor"
        '
        'btnMonitorChat
        '
        resources.ApplyResources(Me.btnMonitorChat, "btnMonitorChat")
        Me.btnMonitorChat.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnMonitorChat.Enabled = False
        Me.btnMonitorChat.GlobalName = "btnMonitorChat"
        Me.btnMonitorChat.Image = My.Resources.Resources.monitorchat32
        Me.btnMonitorChat.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnMonitorChat.ImageSmall = My.Resources.Resources.monitorchat16
        Me.btnMonitorChat.Name = "btnMonitorChat"
        '
        'rbURL
        '
        resources.ApplyResources(Me.rbURL, "rbURL")
        Me.rbURL.AutoOverflowEnabled = False
        Me.rbURL.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbURL.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbURL.BackgroundMouseOverStyle.Class = ""
        Me.rbURL.BackgroundStyle.Class = ""
        Me.rbURL.CanCustomize = False
        Me.rbURL.ContainerControlProcessDialogKey = True
        Me.rbURL.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bUrlWhitelist, Me.btnOpenURL})
        Me.rbURL.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbURL.Name = "rbURL"
        Me.rbURL.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbURL.TitleStyle.Class = ""
        Me.rbURL.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbURL, resources.GetString("rbURL.ToolTip"))
        '
        'bUrlWhitelist
        '
        resources.ApplyResources(Me.bUrlWhitelist, "bUrlWhitelist")
        Me.bUrlWhitelist.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bUrlWhitelist.Enabled = False
        Me.bUrlWhitelist.GlobalName = "bUrlWhitelist"
        Me.bUrlWhitelist.Image = CType(resources.GetObject("bUrlWhitelist.Image"), System.Drawing.Image)
        Me.bUrlWhitelist.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bUrlWhitelist.ImageSmall = CType(resources.GetObject("bUrlWhitelist.ImageSmall"), System.Drawing.Image)
        Me.bUrlWhitelist.KeyTips = "U"
        Me.bUrlWhitelist.Name = "bUrlWhitelist"
        Me.bUrlWhitelist.SplitButton = True
        Me.bUrlWhitelist.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icURLWhitelistContainer})
        '
        'icURLWhitelistContainer
        '
        Me.icURLWhitelistContainer.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icURLWhitelistContainer, "icURLWhitelistContainer")
        Me.icURLWhitelistContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icURLWhitelistContainer.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icURLWhitelistContainer.Name = "icURLWhitelistContainer"
        Me.icURLWhitelistContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblURLWhitelistDefault, Me.btnURLWhitelistDefault, Me.lblURLWhitelistSetup, Me.icURLWhitelistSub, Me.lblURLWhitelistList, Me.icURLFiltering})
        '
        'lblURLWhitelistDefault
        '
        Me.lblURLWhitelistDefault.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblURLWhitelistDefault.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblURLWhitelistDefault.CanCustomize = False
        resources.ApplyResources(Me.lblURLWhitelistDefault, "lblURLWhitelistDefault")
        Me.lblURLWhitelistDefault.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblURLWhitelistDefault.Name = "lblURLWhitelistDefault"
        Me.lblURLWhitelistDefault.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'btnURLWhitelistDefault
        '
        resources.ApplyResources(Me.btnURLWhitelistDefault, "btnURLWhitelistDefault")
        Me.btnURLWhitelistDefault.CanCustomize = False
        Me.btnURLWhitelistDefault.GlobalName = "btnURLWhitelistDefault"
        Me.btnURLWhitelistDefault.Name = "btnURLWhitelistDefault"
        '
        'lblURLWhitelistSetup
        '
        Me.lblURLWhitelistSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblURLWhitelistSetup.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblURLWhitelistSetup.CanCustomize = False
        resources.ApplyResources(Me.lblURLWhitelistSetup, "lblURLWhitelistSetup")
        Me.lblURLWhitelistSetup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblURLWhitelistSetup.Name = "lblURLWhitelistSetup"
        Me.lblURLWhitelistSetup.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'icURLWhitelistSub
        '
        Me.icURLWhitelistSub.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icURLWhitelistSub, "icURLWhitelistSub")
        Me.icURLWhitelistSub.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icURLWhitelistSub.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icURLWhitelistSub.Name = "icURLWhitelistSub"
        Me.icURLWhitelistSub.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bFreeURLWhitelist, Me.bMoreURLWhitelist})
        '
        'bFreeURLWhitelist
        '
        resources.ApplyResources(Me.bFreeURLWhitelist, "bFreeURLWhitelist")
        Me.bFreeURLWhitelist.CanCustomize = False
        Me.bFreeURLWhitelist.GlobalName = "bFreeURLWhitelist"
        Me.bFreeURLWhitelist.KeyTips = "F"
        Me.bFreeURLWhitelist.Name = "bFreeURLWhitelist"
        '
        'bMoreURLWhitelist
        '
        resources.ApplyResources(Me.bMoreURLWhitelist, "bMoreURLWhitelist")
        Me.bMoreURLWhitelist.CanCustomize = False
        Me.bMoreURLWhitelist.GlobalName = "bMoreURLWhitelist"
        Me.bMoreURLWhitelist.KeyTips = "M"
        Me.bMoreURLWhitelist.Name = "bMoreURLWhitelist"
        '
        'lblURLWhitelistList
        '
        Me.lblURLWhitelistList.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblURLWhitelistList.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblURLWhitelistList.CanCustomize = False
        resources.ApplyResources(Me.lblURLWhitelistList, "lblURLWhitelistList")
        Me.lblURLWhitelistList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblURLWhitelistList.Name = "lblURLWhitelistList"
        Me.lblURLWhitelistList.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'icURLFiltering
        '
        Me.icURLFiltering.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icURLFiltering, "icURLFiltering")
        Me.icURLFiltering.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icURLFiltering.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icURLFiltering.Name = "icURLFiltering"
        '
        'btnOpenURL
        '
        resources.ApplyResources(Me.btnOpenURL, "btnOpenURL")
        Me.btnOpenURL.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnOpenURL.Enabled = False
        Me.btnOpenURL.GlobalName = "btnOpenURL"
        Me.btnOpenURL.Image = My.Resources.Resources.openurl32
        Me.btnOpenURL.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnOpenURL.ImageSmall = My.Resources.Resources.openurl16
        Me.btnOpenURL.KeyTips = "OU"
        Me.btnOpenURL.Name = "btnOpenURL"
        '
        'rbApplications
        '
        resources.ApplyResources(Me.rbApplications, "rbApplications")
        Me.rbApplications.AutoOverflowEnabled = False
        Me.rbApplications.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbApplications.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbApplications.BackgroundMouseOverStyle.Class = ""
        Me.rbApplications.BackgroundStyle.Class = ""
        Me.rbApplications.CanCustomize = False
        Me.rbApplications.ContainerControlProcessDialogKey = True
        Me.rbApplications.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Right
        Me.rbApplications.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bAppBlocking, Me.btnManageApp, Me.btnManageCloseApp})
        Me.rbApplications.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbApplications.Name = "rbApplications"
        Me.rbApplications.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbApplications.TitleStyle.Class = ""
        Me.rbApplications.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbApplications, resources.GetString("rbApplications.ToolTip"))
        '
        'bAppBlocking
        '
        resources.ApplyResources(Me.bAppBlocking, "bAppBlocking")
        Me.bAppBlocking.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bAppBlocking.Enabled = False
        Me.bAppBlocking.GlobalName = "bAppBlocking"
        Me.bAppBlocking.Image = CType(resources.GetObject("bAppBlocking.Image"), System.Drawing.Image)
        Me.bAppBlocking.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bAppBlocking.ImageSmall = CType(resources.GetObject("bAppBlocking.ImageSmall"), System.Drawing.Image)
        Me.bAppBlocking.KeyTips = "B"
        Me.bAppBlocking.Name = "bAppBlocking"
        Me.bAppBlocking.SplitButton = True
        Me.bAppBlocking.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icAppBlockContainer})
        '
        'icAppBlockContainer
        '
        Me.icAppBlockContainer.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icAppBlockContainer, "icAppBlockContainer")
        Me.icAppBlockContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icAppBlockContainer.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icAppBlockContainer.Name = "icAppBlockContainer"
        Me.icAppBlockContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblAppBlockDefault, Me.btnAppBlockDefault, Me.lblAppBlockSetup, Me.icAppBlockSub, Me.lblAppBlockList, Me.icAppBlocking})
        '
        'lblAppBlockDefault
        '
        Me.lblAppBlockDefault.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblAppBlockDefault.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblAppBlockDefault.CanCustomize = False
        resources.ApplyResources(Me.lblAppBlockDefault, "lblAppBlockDefault")
        Me.lblAppBlockDefault.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblAppBlockDefault.Name = "lblAppBlockDefault"
        Me.lblAppBlockDefault.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'btnAppBlockDefault
        '
        resources.ApplyResources(Me.btnAppBlockDefault, "btnAppBlockDefault")
        Me.btnAppBlockDefault.CanCustomize = False
        Me.btnAppBlockDefault.GlobalName = "btnAppBlockDefault"
        Me.btnAppBlockDefault.Name = "btnAppBlockDefault"
        '
        'lblAppBlockSetup
        '
        Me.lblAppBlockSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblAppBlockSetup.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblAppBlockSetup.CanCustomize = False
        resources.ApplyResources(Me.lblAppBlockSetup, "lblAppBlockSetup")
        Me.lblAppBlockSetup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblAppBlockSetup.Name = "lblAppBlockSetup"
        Me.lblAppBlockSetup.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'icAppBlockSub
        '
        Me.icAppBlockSub.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icAppBlockSub, "icAppBlockSub")
        Me.icAppBlockSub.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icAppBlockSub.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icAppBlockSub.Name = "icAppBlockSub"
        Me.icAppBlockSub.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bFreeAppBlock, Me.bMoreAppBlock})
        '
        'bFreeAppBlock
        '
        resources.ApplyResources(Me.bFreeAppBlock, "bFreeAppBlock")
        Me.bFreeAppBlock.CanCustomize = False
        Me.bFreeAppBlock.GlobalName = "bFreeAppBlock"
        Me.bFreeAppBlock.KeyTips = "F"
        Me.bFreeAppBlock.Name = "bFreeAppBlock"
        '
        'bMoreAppBlock
        '
        resources.ApplyResources(Me.bMoreAppBlock, "bMoreAppBlock")
        Me.bMoreAppBlock.CanCustomize = False
        Me.bMoreAppBlock.GlobalName = "bMoreAppBlock"
        Me.bMoreAppBlock.KeyTips = "M"
        Me.bMoreAppBlock.Name = "bMoreAppBlock"
        '
        'lblAppBlockList
        '
        Me.lblAppBlockList.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblAppBlockList.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblAppBlockList.CanCustomize = False
        resources.ApplyResources(Me.lblAppBlockList, "lblAppBlockList")
        Me.lblAppBlockList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblAppBlockList.Name = "lblAppBlockList"
        Me.lblAppBlockList.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'icAppBlocking
        '
        Me.icAppBlocking.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icAppBlocking, "icAppBlocking")
        Me.icAppBlocking.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icAppBlocking.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icAppBlocking.Name = "icAppBlocking"
        '
        'btnManageApp
        '
        resources.ApplyResources(Me.btnManageApp, "btnManageApp")
        Me.btnManageApp.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnManageApp.Enabled = False
        Me.btnManageApp.GlobalName = "btnManageApp"
        Me.btnManageApp.Image = My.Resources.Resources.openapp32
        Me.btnManageApp.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnManageApp.ImageSmall = My.Resources.Resources.openapp16
        Me.btnManageApp.KeyTips = "OA"
        Me.btnManageApp.Name = "btnManageApp"
        Me.btnManageApp.SplitButton = True
        Me.btnManageApp.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icManageAppContainer})
        '
        'icManageAppContainer
        '
        Me.icManageAppContainer.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icManageAppContainer, "icManageAppContainer")
        Me.icManageAppContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icManageAppContainer.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icManageAppContainer.Name = "icManageAppContainer"
        Me.icManageAppContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblManageAppDefault, Me.btnOpenAppDefault, Me.lblManageAppSetup, Me.btnManageOpenCloseAppList, Me.lblOpenApplications, Me.btnMoreOpenApp, Me.lblRecentApplications, Me.icOpenApplicationsSub})
        '
        'lblManageAppDefault
        '
        Me.lblManageAppDefault.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblManageAppDefault.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblManageAppDefault.CanCustomize = False
        resources.ApplyResources(Me.lblManageAppDefault, "lblManageAppDefault")
        Me.lblManageAppDefault.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblManageAppDefault.Name = "lblManageAppDefault"
        Me.lblManageAppDefault.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'btnOpenAppDefault
        '
        resources.ApplyResources(Me.btnOpenAppDefault, "btnOpenAppDefault")
        Me.btnOpenAppDefault.CanCustomize = False
        Me.btnOpenAppDefault.GlobalName = "btnOpenAppDefault"
        Me.btnOpenAppDefault.Name = "btnOpenAppDefault"
        Me.btnOpenAppDefault.Visible = False
        '
        'lblManageAppSetup
        '
        Me.lblManageAppSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblManageAppSetup.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblManageAppSetup.CanCustomize = False
        resources.ApplyResources(Me.lblManageAppSetup, "lblManageAppSetup")
        Me.lblManageAppSetup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblManageAppSetup.Name = "lblManageAppSetup"
        Me.lblManageAppSetup.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.lblManageAppSetup.Visible = False
        '
        'btnManageOpenCloseAppList
        '
        resources.ApplyResources(Me.btnManageOpenCloseAppList, "btnManageOpenCloseAppList")
        Me.btnManageOpenCloseAppList.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnManageOpenCloseAppList.CanCustomize = False
        Me.btnManageOpenCloseAppList.GlobalName = "btnManageOpenCloseAppList"
        Me.btnManageOpenCloseAppList.Image = My.Resources.Resources.manageapps16
        Me.btnManageOpenCloseAppList.KeyTips = "M"
        Me.btnManageOpenCloseAppList.Name = "btnManageOpenCloseAppList"
        Me.btnManageOpenCloseAppList.Visible = False
        '
        'lblOpenApplications
        '
        Me.lblOpenApplications.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblOpenApplications.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblOpenApplications.CanCustomize = False
        resources.ApplyResources(Me.lblOpenApplications, "lblOpenApplications")
        Me.lblOpenApplications.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblOpenApplications.Name = "lblOpenApplications"
        Me.lblOpenApplications.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'btnMoreOpenApp
        '
        resources.ApplyResources(Me.btnMoreOpenApp, "btnMoreOpenApp")
        Me.btnMoreOpenApp.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnMoreOpenApp.CanCustomize = False
        Me.btnMoreOpenApp.GlobalName = "btnMoreOpenApp"
        Me.btnMoreOpenApp.Image = My.Resources.Resources.openapp16
        Me.btnMoreOpenApp.KeyTips = "M"
        Me.btnMoreOpenApp.Name = "btnMoreOpenApp"
        '
        'lblRecentApplications
        '
        Me.lblRecentApplications.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblRecentApplications.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblRecentApplications.CanCustomize = False
        resources.ApplyResources(Me.lblRecentApplications, "lblRecentApplications")
        Me.lblRecentApplications.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblRecentApplications.Name = "lblRecentApplications"
        Me.lblRecentApplications.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'icOpenApplicationsSub
        '
        Me.icOpenApplicationsSub.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icOpenApplicationsSub, "icOpenApplicationsSub")
        Me.icOpenApplicationsSub.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icOpenApplicationsSub.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icOpenApplicationsSub.Name = "icOpenApplicationsSub"
        '
        'btnManageCloseApp
        '
        resources.ApplyResources(Me.btnManageCloseApp, "btnManageCloseApp")
        Me.btnManageCloseApp.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnManageCloseApp.Enabled = False
        Me.btnManageCloseApp.GlobalName = "btnManageCloseApp"
        Me.btnManageCloseApp.Image = My.Resources.Resources.closeapp32
        Me.btnManageCloseApp.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnManageCloseApp.ImageSmall = My.Resources.Resources.closeapp16
        Me.btnManageCloseApp.KeyTips = "CA"
        Me.btnManageCloseApp.Name = "btnManageCloseApp"
        Me.btnManageCloseApp.SplitButton = True
        Me.btnManageCloseApp.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icManageCloseAppContainer})
        '
        'icManageCloseAppContainer
        '
        Me.icManageCloseAppContainer.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icManageCloseAppContainer, "icManageCloseAppContainer")
        Me.icManageCloseAppContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icManageCloseAppContainer.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icManageCloseAppContainer.Name = "icManageCloseAppContainer"
        Me.icManageCloseAppContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblManageCloseAppSetup, Me.btnManageCloseAppList, Me.lblCloseApplications, Me.icCloseApplicationsSub})
        '
        'lblManageCloseAppSetup
        '
        Me.lblManageCloseAppSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblManageCloseAppSetup.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblManageCloseAppSetup.CanCustomize = False
        resources.ApplyResources(Me.lblManageCloseAppSetup, "lblManageCloseAppSetup")
        Me.lblManageCloseAppSetup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblManageCloseAppSetup.Name = "lblManageCloseAppSetup"
        Me.lblManageCloseAppSetup.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.lblManageCloseAppSetup.Visible = False
        '
        'btnManageCloseAppList
        '
        resources.ApplyResources(Me.btnManageCloseAppList, "btnManageCloseAppList")
        Me.btnManageCloseAppList.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnManageCloseAppList.CanCustomize = False
        Me.btnManageCloseAppList.GlobalName = "btnManageCloseAppList"
        Me.btnManageCloseAppList.Image = My.Resources.Resources.manageapps16
        Me.btnManageCloseAppList.KeyTips = "M"
        Me.btnManageCloseAppList.Name = "btnManageCloseAppList"
        Me.btnManageCloseAppList.Visible = False
        '
        'lblCloseApplications
        '
        Me.lblCloseApplications.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblCloseApplications.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblCloseApplications.CanCustomize = False
        resources.ApplyResources(Me.lblCloseApplications, "lblCloseApplications")
        Me.lblCloseApplications.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblCloseApplications.Name = "lblCloseApplications"
        Me.lblCloseApplications.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'icCloseApplicationsSub
        '
        Me.icCloseApplicationsSub.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icCloseApplicationsSub, "icCloseApplicationsSub")
        Me.icCloseApplicationsSub.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icCloseApplicationsSub.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icCloseApplicationsSub.Name = "icCloseApplicationsSub"
        Me.icCloseApplicationsSub.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnMoreCloseApp, Me.btnCloseAllApps})
        '
        'btnMoreCloseApp
        '
        resources.ApplyResources(Me.btnMoreCloseApp, "btnMoreCloseApp")
        Me.btnMoreCloseApp.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnMoreCloseApp.CanCustomize = False
        Me.btnMoreCloseApp.GlobalName = "btnMoreCloseApp"
        Me.btnMoreCloseApp.Image = My.Resources.Resources.closeapp16
        Me.btnMoreCloseApp.KeyTips = "M"
        Me.btnMoreCloseApp.Name = "btnMoreCloseApp"
        '
        'btnCloseAllApps
        '
        resources.ApplyResources(Me.btnCloseAllApps, "btnCloseAllApps")
        Me.btnCloseAllApps.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnCloseAllApps.CanCustomize = False
        Me.btnCloseAllApps.GlobalName = "btnCloseAllApps"
        Me.btnCloseAllApps.Image = My.Resources.Resources.closeallapps16
        Me.btnCloseAllApps.KeyTips = "M"
        Me.btnCloseAllApps.Name = "btnCloseAllApps"
        '
        'rbWorkstation
        '
        resources.ApplyResources(Me.rbWorkstation, "rbWorkstation")
        Me.rbWorkstation.AutoOverflowEnabled = False
        Me.rbWorkstation.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbWorkstation.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbWorkstation.BackgroundMouseOverStyle.Class = ""
        Me.rbWorkstation.BackgroundStyle.Class = ""
        Me.rbWorkstation.CanCustomize = False
        Me.rbWorkstation.ContainerControlProcessDialogKey = True
        Me.rbWorkstation.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bAttention, Me.btnReceiveFiles, Me.bTransferFile, Me.btnPollMonitor, Me.btnShutDownWks})
        Me.rbWorkstation.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbWorkstation.Name = "rbWorkstation"
        Me.rbWorkstation.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbWorkstation.TitleStyle.Class = ""
        Me.rbWorkstation.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbWorkstation, resources.GetString("rbWorkstation.ToolTip"))
        '
        'bAttention
        '
        resources.ApplyResources(Me.bAttention, "bAttention")
        Me.bAttention.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bAttention.Enabled = False
        Me.bAttention.GlobalName = "bAttention"
        Me.bAttention.Image = CType(resources.GetObject("bAttention.Image"), System.Drawing.Image)
        Me.bAttention.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bAttention.ImageSmall = CType(resources.GetObject("bAttention.ImageSmall"), System.Drawing.Image)
        Me.bAttention.KeyTips = "AT"
        Me.bAttention.Name = "bAttention"
        Me.bAttention.SplitButton = True
        Me.bAttention.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icAttentionContainer})
        '
        'icAttentionContainer
        '
        Me.icAttentionContainer.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icAttentionContainer, "icAttentionContainer")
        Me.icAttentionContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icAttentionContainer.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icAttentionContainer.Name = "icAttentionContainer"
        Me.icAttentionContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblAttentionDefault, Me.bApplyAttention, Me.lblAttentionSetup, Me.bFreeAttention, Me.bMoreAttention})
        '
        'lblAttentionDefault
        '
        Me.lblAttentionDefault.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblAttentionDefault.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblAttentionDefault.CanCustomize = False
        resources.ApplyResources(Me.lblAttentionDefault, "lblAttentionDefault")
        Me.lblAttentionDefault.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblAttentionDefault.Name = "lblAttentionDefault"
        Me.lblAttentionDefault.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'bApplyAttention
        '
        resources.ApplyResources(Me.bApplyAttention, "bApplyAttention")
        Me.bApplyAttention.CanCustomize = False
        Me.bApplyAttention.GlobalName = "bApplyAttention"
        Me.bApplyAttention.KeyTips = "A"
        Me.bApplyAttention.Name = "bApplyAttention"
        '
        'lblAttentionSetup
        '
        Me.lblAttentionSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblAttentionSetup.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine

    End Sub

End Class
