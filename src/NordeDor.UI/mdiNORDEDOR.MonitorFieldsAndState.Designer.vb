Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.FrontEndManagement
Imports NordeDor.ElviLio.FrontEndManagement.DisplayLogic
Imports NordeDor.ElviLio.LayoutManager
Imports NordeDor.ZalvaTro.PresentationTabs
Imports NordeDor.ZalvaTro.QuizControl
Imports NordeDor.ZalvaTro.SessionManagement
Imports NordeDor.TGUI.UI.Classes.Tests
Imports System.Threading

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    Friend WithEvents lblURLWhitelistSetup As DevComponents.DotNetBar.LabelItem
    Friend WithEvents icURLWhitelistSub As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents bFreeURLWhitelist As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bMoreURLWhitelist As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents lblURLWhitelistList As DevComponents.DotNetBar.LabelItem
    Friend WithEvents icURLFiltering As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents rbURL As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents bTransferFile As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnShutDownWks As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bRS As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbApplications As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents icApplicationsResizeHelper As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents btnPollMonitor As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnManageApp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents icManageAppContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents lblManageAppDefault As DevComponents.DotNetBar.LabelItem
    Friend WithEvents btnOpenAppDefault As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents lblManageAppSetup As DevComponents.DotNetBar.LabelItem
    Friend WithEvents btnManageOpenCloseAppList As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents lblOpenApplications As DevComponents.DotNetBar.LabelItem
    Friend WithEvents btnMoreOpenApp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents lblRecentApplications As DevComponents.DotNetBar.LabelItem
    Friend WithEvents icOpenApplicationsSub As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents rbAttendance As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents mnuAttendance As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer20 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents bSaveAttendance As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bPrintAttendance As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbViewMonitor As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents icViewMonitorResizeHelper1 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents icViewMonitorResizeHelper2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents bRefreshMonitor As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuUserIdMonitor As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuFullMonitor As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnManageCloseApp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents icManageCloseAppContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents lblManageCloseAppSetup As DevComponents.DotNetBar.LabelItem
    Friend WithEvents btnManageCloseAppList As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents lblCloseApplications As DevComponents.DotNetBar.LabelItem
    Friend WithEvents icCloseApplicationsSub As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents btnMoreCloseApp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCloseAllApps As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnOpenURL As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnEditEmbeddedPoll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnPollFontSize As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents btnInsertEmbeddedPoll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnReceiveFiles As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnBroadcastMonitor As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents icReplayTools As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents spbTimer As DevComponents.DotNetBar.LabelItem
    Friend WithEvents btnRecoverSub As DevComponents.DotNetBar.ButtonItem
    Public WithEvents bPen As DevComponents.DotNetBar.ButtonItem

    Private Shared currentSynchState As SynchState = SynchState.synchOff
#Region "Class Variables"
    ' I'm not sure if this value needs to be saved in a properties file.
    Private Shared mDocIndex As Integer = 0
    Private Shared mEraseModerator As Boolean = False
    Friend Shared mIntPreparedNotesIndex As Integer = 1

    Public Shared bSeenUserTypeWarn As Boolean = False
    Public Shared bSeenChatWarning As Boolean = False

    Private Shared mBalloonIconCount As Integer = 0
    Private Shared mTabColorIndex As Integer = 0
    Public Shared bMultModerator As Boolean = False
    Friend Shared bIsFullScreen As Boolean = False
    Friend Shared bProcessingForcedOffline As Boolean = False
    Private Shared bHasModClass As Boolean = False
    Friend Shared bCloseAllActiveSessions As Boolean = False

    Private WithEvents myFrmBasicpartPanelManagement As frmBasicPartPanelManagement
    Private WithEvents hideStatusNotice As System.Windows.Forms.Timer
    Public WithEvents statusBalloon As DevComponents.DotNetBar.Balloon
    Private WithEvents timForceSave As System.Windows.Forms.Timer

#End Region

End Class
