Partial Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    Friend WithEvents icOpen As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents icSave As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents icCurrentNotebookMenu As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents mnuSaveAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents lblOpen As DevComponents.DotNetBar.LabelItem
    Friend WithEvents lblSave As DevComponents.DotNetBar.LabelItem
    Friend WithEvents lblCurrentNotebookMenu As DevComponents.DotNetBar.LabelItem
    Friend WithEvents rbInteractionVision As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents bMCAnswersInteraction As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bAnswerManagementVision As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents icMonitorView As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents mnuNordeDorOptions As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbMyNordeDor As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents bStartSession As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bStartSessionHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bEndSession As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bGPCircle As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents splitterControls As System.Windows.Forms.Splitter
    Friend WithEvents btnViewControls As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLeft As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnBottom As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnRight As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents StatusWindow As NordeDor.ElviLio.Controls.NordeDorClassStatus2

    Friend WithEvents OnTaskWindow As NordeDor.ElviLio.Controls.NordeDorOnTaskStatus

    Friend WithEvents WksStatusWindow As NordeDor.ElviLio.Controls.NordeDorMonitorWksStatus
    Friend WithEvents icChangeDockSiteLeftRight As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents icChangeDockSiteContainerContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents icChangeDockSiteBottom As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ExpandableNordeDorControls1 As ExpandableNordeDorControls
    Friend WithEvents bPin As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuViewBy As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuViewUserName As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuViewFullName As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents icNavigateContainerContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents icNavigateContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents SyncContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents bSubmitPanel As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbAudio As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents bStartAudio As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bMuteAudio As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents icAttendanceContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents rbAttendanceVision As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents mnuAttendanceVision As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents icAttendanceVisionContainer As DevComponents.DotNetBar.ItemContainer
End Class
