' Declares the state of the main ribbon MDI window: a shared slot for one instance of the form,
' shared prepared-notebook and demonstration settings, status-bar labels, four MDI dock sites, the
' ribbon tabs, bars and buttons, the file-menu containers, and the timers and flags kept on the
' instance. The WithEvents fields let Handles clauses elsewhere in the class follow whatever
' object is assigned to them. The five public events give other windows a hook for color,
' user-name, workgroup and window-closing changes. Two kinds of timer sit side by side: Windows
' Forms timers that tick on the UI thread, and a System.Threading.Timer whose callbacks run on
' thread-pool threads.
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Commands
Imports DevComponents.DotNetBar

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Security.SecuritySafeCritical> _
Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Private Shared, so every instance of the form and every thread see the same reference.
    ''' Whatever is stored here stays reachable until it is replaced or set to Nothing.
    ''' </summary>
    Private Shared mInstance As mdiNORDEDOR

    'Builder constants
    Public Shared boolPreparedNotes As Boolean
    ''' <summary>
    ''' Like boolPreparedNotes just above, this is Public Shared: any code in the program can read
    ''' or replace it, and a change made through one form instance is seen by all. It is Nothing
    ''' until a notebook is assigned.
    ''' </summary>
    Public Shared nbPreparedNotes As NoteBook

    'Demonstration controls
    Public Shared DemoControl As clsDemonstrationMode


    ''' <summary>
    ''' A public field rather than a property, so callers can swap the loader object at any time
    ''' without the form running any code.
    ''' </summary>
    Public Loader As NordeDor.ElviLio.Client.LoadClass
    'Shared Variables

    Private statusInfoIcon As System.Windows.Forms.NotifyIcon  'notification icon in system tray
    ''' <summary>
    ''' Boolean fields start as False, so a forced save is off until something sets this.
    ''' </summary>
    Private doForcedSave As Boolean

    ''' <summary>
    ''' The form has three separate notification objects: this DotNetBar BalloonTip, the DotNetBar
    ''' Balloon in _NotifyIcon, and the Windows Forms tray icon in statusInfoIcon.
    ''' </summary>
    Private bTip As DevComponents.DotNetBar.BalloonTip
    Private statusArray As List(Of StatusObject)
    ''' <summary>
    ''' First in, first out. Dequeue and Peek on an empty Queue throw InvalidOperationException, so
    ''' Count must be above zero before an item is taken.
    ''' </summary>
    Private qPointer As Queue(Of Pointer)
    Private bPanelPreview As Boolean

    ''' <summary>
    ''' WithEvents: assigning another WPFInbox moves every Handles-clause handler for StudentMargin
    ''' from the old object to the new one, and assigning Nothing detaches them.
    ''' </summary>
    Friend WithEvents StudentMargin As NordeDor.ElviLio.Controls.WPFInbox

    Public imageCache As imageCaching
    ''' <summary>
    ''' speedNumbers and speedColors are two independent lists; their types alone do not tie an
    ''' index in one to the same index in the other.
    ''' </summary>
    Friend speedNumbers As List(Of Integer)
    Friend speedColors As List(Of String)
    Friend audioController As audioManager

    ' Keep up with the panel used to push imports from Powerpoint slides
    Friend WithEvents panel As PushPanelClass

    ' Keep up with the old screen size in order to restore it when demonstration mode ends

    Private _OldScreenBounds As System.Drawing.Rectangle

    Private _bViewUserIDOnPanel As Boolean

    Private _bInReplay As Boolean

    Private _lastUsedTool As toolType

    Public MultiboardCallSetWin As Boolean

    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so any of the five events can be raised
    ''' before another window subscribes.
    ''' </summary>
    Public Event WindowsNeedClosing As WindowsNeedClosingEventHandler

    Public Event ColorChanged As ColorChangedEventHandler

    Public Event CloseSessionWindows As CloseSessionWindowsEventHandler

    Public Event UserNamePreferenceChanged As UserNamePreferenceChangedEventHandler

    Public multiboardStart As Boolean

    Public sessionIsClosingConfirm As Boolean

    ''' <summary>
    ''' Despite the name, this holds a DotNetBar Balloon, not a Windows Forms NotifyIcon; the tray
    ''' icon is statusInfoIcon.
    ''' </summary>
    Private _NotifyIcon As DevComponents.DotNetBar.Balloon

    ''' <summary>
    ''' System.Threading.Timer callbacks run on thread-pool threads, not the UI thread, so any work
    ''' they trigger that touches controls has to go through Invoke or BeginInvoke. The timer keeps
    ''' firing until it is disposed or its Change method stops it.
    ''' </summary>
    Private thrdTimAutoSave As System.Threading.Timer
    Private InAutoSave As Boolean
    ''' <summary>
    ''' A Const with no As clause: 3 * 60 * 1000 is the Integer constant 180000. Timer periods in
    ''' System.Threading are given in milliseconds, so in that unit this is three minutes.
    ''' </summary>
    Private Const AutoSaveTime = 3 * 60 * 1000

    ''' <summary>
    ''' A DateTime structure: until assigned it holds DateTime.MinValue, never Nothing.
    ''' </summary>
    Private tClosedTime As System.DateTime

    ''' <summary>
    ''' An Integer, so it reads 0 until a page number is stored.
    ''' </summary>
    Private m_lastPage As Integer

    Private dontFireComboClick As Boolean

    ''' <summary>
    ''' Declared but not created here, so it is Nothing until a List is assigned, and calling Add
    ''' before then throws NullReferenceException.
    ''' </summary>
    Private ColorButtons As List(Of DevComponents.DotNetBar.ButtonItem)

    Public Event WorkGroupsChanged As WorkGroupsChangedEventHandler

    ''' <summary>
    ''' A Single that starts at 0. Dividing by it while it is still 0 gives Infinity or NaN rather
    ''' than an exception, because floating-point division does not throw.
    ''' </summary>
    Private m_currentDPIX As Single

#Region "Workstation Pane Members"
#End Region

    Private m_LastPanelImported As Page

    Private components As System.ComponentModel.IContainer
    Friend WithEvents OpenDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tbNewImages As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
    Friend WithEvents barStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents barBottomDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents TabStrip1 As DevComponents.DotNetBar.TabStrip
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread through the message loop, so a tick never
    ''' runs in the middle of another UI handler. This is unlike thrdTimAutoSave above.
    ''' </summary>
    Friend WithEvents timPointDelay As System.Windows.Forms.Timer
    Friend WithEvents AutoSynchTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Eight LabelItem fields whose names begin with sbp: Tool, Monitor, Save, AutoSynch, AM,
    ''' SharedControl, PageInfo and Connection. Each is a separate item with its own text.
    ''' </summary>
    Friend WithEvents sbpTool As DevComponents.DotNetBar.LabelItem
    Friend WithEvents sbpMonitor As DevComponents.DotNetBar.LabelItem
    Friend WithEvents sbpSave As DevComponents.DotNetBar.LabelItem
    Friend WithEvents sbpAutoSynch As DevComponents.DotNetBar.LabelItem
    Friend WithEvents sbpAM As DevComponents.DotNetBar.LabelItem
    Friend WithEvents sbpSharedControl As DevComponents.DotNetBar.LabelItem
    Friend WithEvents sbpPageInfo As DevComponents.DotNetBar.LabelItem
    Friend WithEvents sbpConnection As DevComponents.DotNetBar.LabelItem
    ''' <summary>
    ''' Four DockSite fields, one each for left, right, top and bottom. They are distinct from
    ''' barBottomDockSite declared above.
    ''' </summary>
    Friend WithEvents mdiLeftDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents mdiRightDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents mdiTopDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents mdiBottomDockSite As DevComponents.DotNetBar.DockSite
#Region "Docking Controls"
    ''' <summary>
    ''' ObsoleteAttribute with no arguments: any use of dcNordeDorChat elsewhere is reported as a
    ''' warning, not an error. The same holds for each member below marked Obsolete.
    ''' </summary>
    <Obsolete()> _
    Friend WithEvents dcNordeDorChat As DevComponents.DotNetBar.DockContainerItem
#End Region

    ''' <summary>
    ''' Twenty-two ComboItem fields, numbered 1 through 22, with 22 declared before 20 and 21. The
    ''' order of field declarations alone does not decide where an item appears.
    ''' </summary>
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem4 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem5 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem6 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem7 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem8 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem9 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem10 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem11 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem12 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem13 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem14 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem15 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem16 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem17 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem18 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem19 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem22 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem20 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem21 As DevComponents.Editors.ComboItem
    Friend WithEvents GroupNum As DevComponents.DotNetBar.LabelItem
    ''' <summary>
    ''' GroupNum is a LabelItem and btnGroupNum a ButtonItem, so only the button raises click
    ''' events.
    ''' </summary>
    Friend WithEvents btnGroupNum As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonControl1 As DevComponents.DotNetBar.RibbonControl
    Friend WithEvents rpHome As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents rbBasicEditing As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents rtabHome As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents Office2007StartButton1 As DevComponents.DotNetBar.Office2007StartButton

#Region "Start Menu Button"
    ''' <summary>
    ''' Five ItemContainer fields, together with the width-holder label and the Quick Access Toolbar
    ''' customize item, make up the items grouped under the start menu button.
    ''' </summary>
    Friend WithEvents icRibbonFileMenuContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents icRibbonFileMenuContainerContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents icRibbonFileMenuButtons As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents icRecentDocs As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents lblRecentDocsWidthHolder As DevComponents.DotNetBar.LabelItem
    Friend WithEvents icRibbonFileMenuExternalButtons As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents QatCustomizeItem1 As DevComponents.DotNetBar.QatCustomizeItem
#End Region

#Region "Color ribbon bar"
    ''' <summary>
    ''' Eleven color buttons, bPurple through bTeal. Each is its own WithEvents field, so a Handles
    ''' clause can name any of them directly.
    ''' </summary>
    Friend WithEvents bPurple As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bBlack As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bBlue As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bRed As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bGreen As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bFuchsia As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bAqua As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bLime As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bYellow As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bNavy As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bTeal As DevComponents.DotNetBar.ButtonItem
#End Region

#Region "Basic Editing Ink options (Highlighter, Pen, Eraser, etc)"
#End Region

#Region "Basic Editing"
#End Region

#Region "Class controls"
#End Region

#Region "Monitor Ribbon"
#End Region

#Region "View Screen Ribbon controls (Including remotes)"
#End Region

#Region "TextMode Items"
#End Region

#Region "Notebook handling"
    Friend WithEvents mnuPrint As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuCloseNotebook As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' bUndo sits in the notebook-handling group beside the file menu items, although its name has
    ''' a b prefix rather than mnu.
    ''' </summary>
    Friend WithEvents bUndo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuOpenPreparedNotes As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuSaveAs As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuAppendNotebook As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuSignOn As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuSignOff As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuCloseAllNotebooks As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuExit As DevComponents.DotNetBar.ButtonItem
#End Region

#Region "Last Colors Used"
    ''' <summary>
    ''' Two RibbonBars, each with its own three speed buttons: speed1 to speed3 for one bar and
    ''' speed1Authoring to speed3Authoring for the other.
    ''' </summary>
    Friend WithEvents rbLastColorsUsed As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents rbLastColorsUsedAuthoring As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents speed1 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents speed2 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents speed3 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents speed1Authoring As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents speed2Authoring As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents speed3Authoring As DevComponents.DotNetBar.ButtonItem
#End Region

    <Obsolete()> _
    Friend WithEvents rtabGroupMyNordeDor As DevComponents.DotNetBar.RibbonTabItemGroup

#Region "Monitor Students"
    Friend WithEvents rbStudent As DevComponents.DotNetBar.RibbonBar
    ''' <summary>
    ''' A DotNetBar ComboBoxItem, hosted inside the rbStudent ribbon bar rather than being a
    ''' standalone control.
    ''' </summary>
    Friend WithEvents cbStatus As DevComponents.DotNetBar.ComboBoxItem
#End Region

#Region "Misc"
    Friend WithEvents mnuFindText As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnFindHome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuContents As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents icInsertPanel As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents mnuHighlighterSize As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' Three highlighter size choices, small, medium and large, sit beside the parent
    ''' mnuHighlighterSize item.
    ''' </summary>
    Friend WithEvents mnuSmallHighlighter As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuMediumHighlighter As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuLargeHighlighter As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuUsertype As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' mnuModerator and mnuParticipant are the two user-type choices declared under mnuUsertype.
    ''' </summary>
    Friend WithEvents mnuModerator As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuParticipant As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuReturnPanels As DevComponents.DotNetBar.ButtonItem
#End Region

#Region "Options"
    Friend WithEvents rbOptions As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents mnuDisplayMode As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' Three view toggles: moderator objects, participant objects and background objects.
    ''' </summary>
    Friend WithEvents mnuViewModObjs As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuViewPartObjs As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuViewBackObjs As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuStartPage As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuUseActiveAsPrepared As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mnuCurrentNotebookMenu As DevComponents.DotNetBar.ButtonItem
#End Region

    ''' <summary>
    ''' A standard Windows Forms ImageList, separate from tbNewImages above.
    ''' </summary>
    Friend WithEvents statusImages As ImageList
    Friend WithEvents btnPartBrowsing As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnMonitorChat As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' radDetails and radThumbs are CheckBoxItems; both are marked Obsolete.
    ''' </summary>
    <Obsolete()> _
    Friend WithEvents radDetails As DevComponents.DotNetBar.CheckBoxItem
    <Obsolete()> _
    Friend WithEvents radThumbs As DevComponents.DotNetBar.CheckBoxItem

#Region "More Management Stuff"

#Region "Notebook management"

#End Region

#End Region

#Region "MyNordeDor"
#End Region

#Region "Obsolete Attention Management items"

    ''' <summary>
    ''' A Bar, a PanelDockContainer and a DockContainerItem, all marked Obsolete, kept in the
    ''' obsolete attention management region.
    ''' </summary>
    <Obsolete()> _
    Friend WithEvents dwNavControls As DevComponents.DotNetBar.Bar
    <Obsolete()> _
    Friend WithEvents PanelDockContainer1 As DevComponents.DotNetBar.PanelDockContainer
    <Obsolete()> _
    Friend WithEvents DockContainerItem1 As DevComponents.DotNetBar.DockContainerItem


#End Region

#Region "Collaboration"

#Region "Ink"
#Region "New Draw ribbons"
#End Region
#End Region

#End Region

#Region "ViewControls"

#End Region

#Region "View Menu Items (For Demo Mode)"
#End Region
#Region "Participant Ribbon items"

#End Region

#Region "Attendance Management"
#End Region
#Region "Color Items"
#End Region

#Region "Text Editing items"

#End Region

#Region "New code for using last active as prepared"
#End Region

#Region "Draw Thickness Slider"

#End Region

#Region "Quick Access Toolbar Items"

#End Region


#Region "TextBox Navigation Control"


#End Region

#Region "Other Menu Items"


#End Region

#Region "Authoring ribbon tab"


#Region "Authoring tab tools"

#End Region

#Region "Ink tools for authoring tab"

#End Region

#Region "new Home Attention tools"

#End Region

#Region "Accessible Recent Notebooks List"

#End Region

#End Region


#Region "RS/RC Ribbon Tab Items"


#End Region

#Region "AppBlocking Ribbon"

#End Region


#Region "New attention home management items"

#End Region

#Region "Home Broadcast Audio"
#End Region

#Region "dropdown containers for status control"

#End Region

#Region "Poll Veiw/Manage for Home"
#End Region

#Region "Group and Ungroup Context Items"

#End Region


#Region "Home Tab Ribbon Controls (must come after context tabs because of validation with visability)"

#Region "AppBlocking Ribbon"
#End Region

#Region "App Blocking tab on Home"
#End Region


#End Region

#Region "Workgroup Management"
#End Region

#Region "Workstation"
#End Region

#Region "Applications"
#End Region


#Region "Attendance"
#End Region

#Region "Monitor view options"
#End Region

#Region "Applications"
#End Region

#Region "Embedded poll manage"
#End Region

End Class
