<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRCReceiver
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
        Finally
            Try
                MyBase.Dispose(disposing)
            Catch ex As Exception
                NordeDor.Common.Log.WriteException(ex)
            End Try
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRCReceiver))
        Me.theOnePic = New System.Windows.Forms.PictureBox()
        Me.pnlMsoftAutoScrollBug = New System.Windows.Forms.Panel()
        Me.pnlRSInitialize = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlRSTimeout = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rcpViewScreen = New DevComponents.DotNetBar.Ribbon.RibbonClientPanel()
        Me.rpViewScreen = New DevComponents.DotNetBar.RibbonPanel()
        Me.rpMonitor = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbMonitorInteraction = New DevComponents.DotNetBar.RibbonBar()
        Me.btnOpenURL = New DevComponents.DotNetBar.ButtonItem()
        Me.rbControlApplications = New DevComponents.DotNetBar.RibbonBar()
        Me.btnOpenApplicationsOneClick = New DevComponents.DotNetBar.ButtonItem()
        Me.icManageAppContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.lblManageAppDefault = New DevComponents.DotNetBar.LabelItem()
        Me.btnOpenAppDefault = New DevComponents.DotNetBar.ButtonItem()
        Me.lblManageAppSetup = New DevComponents.DotNetBar.LabelItem()
        Me.btnManageOpenCloseAppList = New DevComponents.DotNetBar.ButtonItem()
        Me.lblOpenApplications = New DevComponents.DotNetBar.LabelItem()
        Me.btnMoreOpenApp = New DevComponents.DotNetBar.ButtonItem()
        Me.lblRecentApplications = New DevComponents.DotNetBar.LabelItem()
        Me.icOpenApplicationsSub = New DevComponents.DotNetBar.ItemContainer()
        Me.btnCloseApplicationsOneClick = New DevComponents.DotNetBar.ButtonItem()
        Me.icManageCloseAppContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.lblManageCloseAppSetup = New DevComponents.DotNetBar.LabelItem()
        Me.btnManageCloseAppList = New DevComponents.DotNetBar.ButtonItem()
        Me.lblCloseApplications = New DevComponents.DotNetBar.LabelItem()
        Me.icCloseApplicationsSub = New DevComponents.DotNetBar.ItemContainer()
        Me.btnMoreCloseApp = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCloseAllApps = New DevComponents.DotNetBar.ButtonItem()
        Me.rbAdministrative = New DevComponents.DotNetBar.RibbonBar()
        Me.btnAttention = New DevComponents.DotNetBar.ButtonItem()
        Me.icAttentionDefault = New DevComponents.DotNetBar.ItemContainer()
        Me.lblAttentionApply = New DevComponents.DotNetBar.LabelItem()
        Me.btnAttentionApply = New DevComponents.DotNetBar.ButtonItem()
        Me.lblConfigurePlans = New DevComponents.DotNetBar.LabelItem()
        Me.icAttentionConfigure = New DevComponents.DotNetBar.ItemContainer()
        Me.btnAttentionFreeWks = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAttentionMorePlans = New DevComponents.DotNetBar.ButtonItem()
        Me.btnTransferFile = New DevComponents.DotNetBar.ButtonItem()
        Me.btnShutDownWks = New DevComponents.DotNetBar.ButtonItem()
        Me.rbViewScreen = New DevComponents.DotNetBar.RibbonBar()
        Me.btnCaptureSS = New DevComponents.DotNetBar.ButtonItem()
        Me.btnRemoteControl = New DevComponents.DotNetBar.ButtonItem()
        Me.btnStopViewScreen = New DevComponents.DotNetBar.ButtonItem()
        CType(Me.theOnePic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMsoftAutoScrollBug.SuspendLayout()
        Me.pnlRSInitialize.SuspendLayout()
        Me.pnlRSTimeout.SuspendLayout()
        Me.rcpViewScreen.SuspendLayout()
        Me.rpViewScreen.SuspendLayout()
        Me.rpMonitor.SuspendLayout()
        Me.SuspendLayout
        '
        'theOnePic
        '
        resources.ApplyResources(Me.theOnePic, "theOnePic")
        Me.theOnePic.Name = "theOnePic"
        Me.theOnePic.TabStop = false
        '
        'pnlMsoftAutoScrollBug
        '
        resources.ApplyResources(Me.pnlMsoftAutoScrollBug, "pnlMsoftAutoScrollBug")
        Me.pnlMsoftAutoScrollBug.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.pnlMsoftAutoScrollBug.Controls.Add(Me.pnlRSInitialize)
        Me.pnlMsoftAutoScrollBug.Controls.Add(Me.pnlRSTimeout)
        Me.pnlMsoftAutoScrollBug.Controls.Add(Me.theOnePic)
        Me.pnlMsoftAutoScrollBug.Name = "pnlMsoftAutoScrollBug"
        '
        'pnlRSInitialize
        '
        Me.pnlRSInitialize.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.pnlRSInitialize.Controls.Add(Me.Label3)
        Me.pnlRSInitialize.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.pnlRSInitialize, "pnlRSInitialize")
        Me.pnlRSInitialize.Name = "pnlRSInitialize"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'pnlRSTimeout
        '
        Me.pnlRSTimeout.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.pnlRSTimeout.Controls.Add(Me.Label2)
        Me.pnlRSTimeout.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.pnlRSTimeout, "pnlRSTimeout")
        Me.pnlRSTimeout.Name = "pnlRSTimeout"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'rcpViewScreen
        '
        Me.rcpViewScreen.CanvasColor = System.Drawing.SystemColors.Control
        Me.rcpViewScreen.Controls.Add(Me.rpViewScreen)
        resources.ApplyResources(Me.rcpViewScreen, "rcpViewScreen")
        Me.rcpViewScreen.Name = "rcpViewScreen"
        Me.rcpViewScreen.Style.Class = "RibbonClientPanel"
        Me.rcpViewScreen.StyleMouseDown.Class = ""
        Me.rcpViewScreen.StyleMouseOver.Class = ""
        '
        'rpViewScreen
        '
        resources.ApplyResources(Me.rpViewScreen, "rpViewScreen")
        Me.rpViewScreen.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpViewScreen.Controls.Add(Me.rpMonitor)
        Me.rpViewScreen.Name = "rpViewScreen"
        Me.rpViewScreen.Style.Class = ""
        Me.rpViewScreen.StyleMouseDown.Class = ""
        Me.rpViewScreen.StyleMouseOver.Class = ""
        '
        'rpMonitor
        '
        Me.rpMonitor.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpMonitor.Controls.Add(Me.rbMonitorInteraction)
        Me.rpMonitor.Controls.Add(Me.rbControlApplications)
        Me.rpMonitor.Controls.Add(Me.rbAdministrative)
        Me.rpMonitor.Controls.Add(Me.rbViewScreen)
        resources.ApplyResources(Me.rpMonitor, "rpMonitor")
        Me.rpMonitor.Name = "rpMonitor"
        Me.rpMonitor.Style.Class = ""
        Me.rpMonitor.StyleMouseDown.Class = ""
        Me.rpMonitor.StyleMouseOver.Class = ""
        '
        'rbMonitorInteraction
        '
        Me.rbMonitorInteraction.AutoOverflowEnabled = false
        Me.rbMonitorInteraction.BackgroundMouseOverStyle.Class = ""
        Me.rbMonitorInteraction.BackgroundStyle.Class = ""
        Me.rbMonitorInteraction.CanCustomize = false
        Me.rbMonitorInteraction.ContainerControlProcessDialogKey = true
        resources.ApplyResources(Me.rbMonitorInteraction, "rbMonitorInteraction")
        Me.rbMonitorInteraction.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.rbMonitorInteraction.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnOpenURL})
        Me.rbMonitorInteraction.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbMonitorInteraction.Name = "rbMonitorInteraction"
        Me.rbMonitorInteraction.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbMonitorInteraction.TitleStyle.Class = ""
        Me.rbMonitorInteraction.TitleStyleMouseOver.Class = ""
        '
        'btnOpenURL
        '
        Me.btnOpenURL.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnOpenURL.CanCustomize = false
        Me.btnOpenURL.Enabled = false
        Me.btnOpenURL.GlobalName = "btnOpenURL"
        Me.btnOpenURL.Image = My.Resources.Resources.openurl32
        Me.btnOpenURL.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnOpenURL.ImageSmall = My.Resources.Resources.openurl16
        Me.btnOpenURL.Name = "btnOpenURL"
        resources.ApplyResources(Me.btnOpenURL, "btnOpenURL")
        '
        'rbControlApplications
        '
        Me.rbControlApplications.AutoOverflowEnabled = false
        Me.rbControlApplications.BackgroundMouseOverStyle.Class = ""
        Me.rbControlApplications.BackgroundStyle.Class = ""
        Me.rbControlApplications.CanCustomize = false
        Me.rbControlApplications.ContainerControlProcessDialogKey = true
        resources.ApplyResources(Me.rbControlApplications, "rbControlApplications")
        Me.rbControlApplications.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.rbControlApplications.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnOpenApplicationsOneClick, Me.btnCloseApplicationsOneClick})
        Me.rbControlApplications.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbControlApplications.Name = "rbControlApplications"
        Me.rbControlApplications.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbControlApplications.TitleStyle.Class = ""
        Me.rbControlApplications.TitleStyleMouseOver.Class = ""
        '
        'btnOpenApplicationsOneClick
        '
        Me.btnOpenApplicationsOneClick.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnOpenApplicationsOneClick, "btnOpenApplicationsOneClick")
        Me.btnOpenApplicationsOneClick.Enabled = false
        Me.btnOpenApplicationsOneClick.GlobalName = "btnOpenApplicationsOneClick"
        Me.btnOpenApplicationsOneClick.Image = My.Resources.Resources.openapp32
        Me.btnOpenApplicationsOneClick.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnOpenApplicationsOneClick.ImageSmall = My.Resources.Resources.openapp16
        Me.btnOpenApplicationsOneClick.KeyTips = "VOA"
        Me.btnOpenApplicationsOneClick.Name = "btnOpenApplicationsOneClick"
        Me.btnOpenApplicationsOneClick.SplitButton = true
        Me.btnOpenApplicationsOneClick.Stretch = true
        Me.btnOpenApplicationsOneClick.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icManageAppContainer})
        '
        'icManageAppContainer
        '
        Me.icManageAppContainer.BackgroundStyle.Class = ""
        Me.icManageAppContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icManageAppContainer.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icManageAppContainer.Name = "icManageAppContainer"
        Me.icManageAppContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblManageAppDefault, Me.btnOpenAppDefault, Me.lblManageAppSetup, Me.btnManageOpenCloseAppList, Me.lblOpenApplications, Me.btnMoreOpenApp, Me.lblRecentApplications, Me.icOpenApplicationsSub})
        '
        'lblManageAppDefault
        '
        Me.lblManageAppDefault.BackColor = System.Drawing.Color.FromArgb(CType(CType(217,Byte),Integer), CType(CType(228,Byte),Integer), CType(CType(236,Byte),Integer))
        Me.lblManageAppDefault.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblManageAppDefault.CanCustomize = false
        Me.lblManageAppDefault.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(21,Byte),Integer), CType(CType(110,Byte),Integer))
        Me.lblManageAppDefault.Name = "lblManageAppDefault"
        Me.lblManageAppDefault.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer))
        resources.ApplyResources(Me.lblManageAppDefault, "lblManageAppDefault")
        '
        'btnOpenAppDefault
        '
        Me.btnOpenAppDefault.CanCustomize = false
        Me.btnOpenAppDefault.GlobalName = "btnOpenAppDefault"
        Me.btnOpenAppDefault.Name = "btnOpenAppDefault"
        resources.ApplyResources(Me.btnOpenAppDefault, "btnOpenAppDefault")
        Me.btnOpenAppDefault.Visible = false
        '
        'lblManageAppSetup
        '
        Me.lblManageAppSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(217,Byte),Integer), CType(CType(228,Byte),Integer), CType(CType(236,Byte),Integer))
        Me.lblManageAppSetup.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblManageAppSetup.CanCustomize = false
        Me.lblManageAppSetup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(21,Byte),Integer), CType(CType(110,Byte),Integer))
        Me.lblManageAppSetup.Name = "lblManageAppSetup"
        Me.lblManageAppSetup.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer))
        resources.ApplyResources(Me.lblManageAppSetup, "lblManageAppSetup")
        Me.lblManageAppSetup.Visible = false
        '
        'btnManageOpenCloseAppList
        '
        Me.btnManageOpenCloseAppList.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnManageOpenCloseAppList.CanCustomize = false
        Me.btnManageOpenCloseAppList.GlobalName = "btnManageOpenCloseAppList"
        Me.btnManageOpenCloseAppList.Image = My.Resources.Resources.manageapps16
        Me.btnManageOpenCloseAppList.KeyTips = "M"
        Me.btnManageOpenCloseAppList.Name = "btnManageOpenCloseAppList"
        resources.ApplyResources(Me.btnManageOpenCloseAppList, "btnManageOpenCloseAppList")
        Me.btnManageOpenCloseAppList.Visible = false
        '
        'lblOpenApplications
        '
        Me.lblOpenApplications.BackColor = System.Drawing.Color.FromArgb(CType(CType(217,Byte),Integer), CType(CType(228,Byte),Integer), CType(CType(236,Byte),Integer))
        Me.lblOpenApplications.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblOpenApplications.CanCustomize = false
        Me.lblOpenApplications.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(21,Byte),Integer), CType(CType(110,Byte),Integer))
        Me.lblOpenApplications.Name = "lblOpenApplications"
        Me.lblOpenApplications.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer))
        resources.ApplyResources(Me.lblOpenApplications, "lblOpenApplications")
        '
        'btnMoreOpenApp
        '
        Me.btnMoreOpenApp.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnMoreOpenApp.CanCustomize = false
        Me.btnMoreOpenApp.GlobalName = "btnMoreOpenApp"
        Me.btnMoreOpenApp.Image = My.Resources.Resources.openapp16
        Me.btnMoreOpenApp.KeyTips = "M"
        Me.btnMoreOpenApp.Name = "btnMoreOpenApp"
        resources.ApplyResources(Me.btnMoreOpenApp, "btnMoreOpenApp")
        '
        'lblRecentApplications
        '
        Me.lblRecentApplications.BackColor = System.Drawing.Color.FromArgb(CType(CType(217,Byte),Integer), CType(CType(228,Byte),Integer), CType(CType(236,Byte),Integer))
        Me.lblRecentApplications.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblRecentApplications.CanCustomize = false
        Me.lblRecentApplications.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(21,Byte),Integer), CType(CType(110,Byte),Integer))
        Me.lblRecentApplications.Name = "lblRecentApplications"
        Me.lblRecentApplications.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer))
        resources.ApplyResources(Me.lblRecentApplications, "lblRecentApplications")
        '
        'icOpenApplicationsSub
        '
        Me.icOpenApplicationsSub.BackgroundStyle.Class = ""
        Me.icOpenApplicationsSub.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icOpenApplicationsSub.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icOpenApplicationsSub.Name = "icOpenApplicationsSub"
        '
        'btnCloseApplicationsOneClick
        '
        Me.btnCloseApplicationsOneClick.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnCloseApplicationsOneClick, "btnCloseApplicationsOneClick")
        Me.btnCloseApplicationsOneClick.Enabled = false
        Me.btnCloseApplicationsOneClick.GlobalName = "btnCloseApplicationsOneClick"
        Me.btnCloseApplicationsOneClick.Image = My.Resources.Resources.closeapp32
        Me.btnCloseApplicationsOneClick.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnCloseApplicationsOneClick.ImageSmall = My.Resources.Resources.closeapp16
        Me.btnCloseApplicationsOneClick.KeyTips = "VCA"
        Me.btnCloseApplicationsOneClick.Name = "btnCloseApplicationsOneClick"
        Me.btnCloseApplicationsOneClick.SplitButton = true
        Me.btnCloseApplicationsOneClick.Stretch = true
        Me.btnCloseApplicationsOneClick.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icManageCloseAppContainer})
        '
        'icManageCloseAppContainer
        '
        Me.icManageCloseAppContainer.BackgroundStyle.Class = ""
        Me.icManageCloseAppContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icManageCloseAppContainer.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icManageCloseAppContainer.Name = "icManageCloseAppContainer"
        Me.icManageCloseAppContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblManageCloseAppSetup, Me.btnManageCloseAppList, Me.lblCloseApplications, Me.icCloseApplicationsSub})
        '
        'lblManageCloseAppSetup
        '
        Me.lblManageCloseAppSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(217,Byte),Integer), CType(CType(228,Byte),Integer), CType(CType(236,Byte),Integer))
        Me.lblManageCloseAppSetup.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblManageCloseAppSetup.CanCustomize = false
        Me.lblManageCloseAppSetup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(21,Byte),Integer), CType(CType(110,Byte),Integer))
        Me.lblManageCloseAppSetup.Name = "lblManageCloseAppSetup"
        Me.lblManageCloseAppSetup.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer))
        resources.ApplyResources(Me.lblManageCloseAppSetup, "lblManageCloseAppSetup")
        Me.lblManageCloseAppSetup.Visible = false
        '
        'btnManageCloseAppList
        '
        Me.btnManageCloseAppList.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnManageCloseAppList.CanCustomize = false
        Me.btnManageCloseAppList.GlobalName = "btnManageCloseAppList"
        Me.btnManageCloseAppList.Image = My.Resources.Resources.manageapps16
        Me.btnManageCloseAppList.KeyTips = "M"
        Me.btnManageCloseAppList.Name = "btnManageCloseAppList"
        resources.ApplyResources(Me.btnManageCloseAppList, "btnManageCloseAppList")
        Me.btnManageCloseAppList.Visible = false
        '
        'lblCloseApplications
        '
        Me.lblCloseApplications.BackColor = System.Drawing.Color.FromArgb(CType(CType(217,Byte),Integer), CType(CType(228,Byte),Integer), CType(CType(236,Byte),Integer))
        Me.lblCloseApplications.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblCloseApplications.CanCustomize = false
        Me.lblCloseApplications.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(21,Byte),Integer), CType(CType(110,Byte),Integer))
        Me.lblCloseApplications.Name = "lblCloseApplications"
        Me.lblCloseApplications.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer))
        resources.ApplyResources(Me.lblCloseApplications, "lblCloseApplications")
        '
        'icCloseApplicationsSub
        '
        Me.icCloseApplicationsSub.BackgroundStyle.Class = ""
        Me.icCloseApplicationsSub.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icCloseApplicationsSub.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icCloseApplicationsSub.Name = "icCloseApplicationsSub"
        Me.icCloseApplicationsSub.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnMoreCloseApp, Me.btnCloseAllApps})
        '
        'btnMoreCloseApp
        '
        Me.btnMoreCloseApp.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnMoreCloseApp.CanCustomize = false
        Me.btnMoreCloseApp.GlobalName = "btnMoreCloseApp"
        Me.btnMoreCloseApp.Image = My.Resources.Resources.closeapp16
        Me.btnMoreCloseApp.KeyTips = "M"
        Me.btnMoreCloseApp.Name = "btnMoreCloseApp"
        resources.ApplyResources(Me.btnMoreCloseApp, "btnMoreCloseApp")
        '
        'btnCloseAllApps
        '
        Me.btnCloseAllApps.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnCloseAllApps.CanCustomize = false
        Me.btnCloseAllApps.GlobalName = "btnCloseAllApps"
        Me.btnCloseAllApps.Image = My.Resources.Resources.closeallapps16
        Me.btnCloseAllApps.KeyTips = "M"
        Me.btnCloseAllApps.Name = "btnCloseAllApps"
        resources.ApplyResources(Me.btnCloseAllApps, "btnCloseAllApps")
        '
        'rbAdministrative
        '
        Me.rbAdministrative.AutoOverflowEnabled = false
        Me.rbAdministrative.BackgroundMouseOverStyle.Class = ""
        Me.rbAdministrative.BackgroundStyle.Class = ""
        Me.rbAdministrative.CanCustomize = false
        Me.rbAdministrative.ContainerControlProcessDialogKey = true
        resources.ApplyResources(Me.rbAdministrative, "rbAdministrative")
        Me.rbAdministrative.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnAttention, Me.btnTransferFile, Me.btnShutDownWks})
        Me.rbAdministrative.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbAdministrative.Name = "rbAdministrative"
        Me.rbAdministrative.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbAdministrative.TitleStyle.Class = ""
        Me.rbAdministrative.TitleStyleMouseOver.Class = ""
        '
        'btnAttention
        '
        Me.btnAttention.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnAttention, "btnAttention")
        Me.btnAttention.Enabled = false
        Me.btnAttention.Image = My.Resources.Resources.attention32
        Me.btnAttention.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnAttention.ImageSmall = My.Resources.Resources.attention16
        Me.btnAttention.Name = "btnAttention"
        Me.btnAttention.SplitButton = true
        Me.btnAttention.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icAttentionDefault})
        Me.btnAttention.SubItemsExpandWidth = 14
        '
        'icAttentionDefault
        '
        Me.icAttentionDefault.BackgroundStyle.Class = ""
        Me.icAttentionDefault.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icAttentionDefault.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icAttentionDefault.Name = "icAttentionDefault"
        Me.icAttentionDefault.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblAttentionApply, Me.btnAttentionApply, Me.lblConfigurePlans, Me.icAttentionConfigure})
        '
        'lblAttentionApply
        '
        Me.lblAttentionApply.BackColor = System.Drawing.Color.FromArgb(CType(CType(217,Byte),Integer), CType(CType(228,Byte),Integer), CType(CType(236,Byte),Integer))
        Me.lblAttentionApply.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblAttentionApply.CanCustomize = false
        Me.lblAttentionApply.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(21,Byte),Integer), CType(CType(110,Byte),Integer))
        Me.lblAttentionApply.Name = "lblAttentionApply"
        Me.lblAttentionApply.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer))
        resources.ApplyResources(Me.lblAttentionApply, "lblAttentionApply")
        '
        'btnAttentionApply
        '
        Me.btnAttentionApply.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnAttentionApply.CanCustomize = false
        Me.btnAttentionApply.GlobalName = "btnAttentionApply"
        Me.btnAttentionApply.KeyTips = "M"
        Me.btnAttentionApply.Name = "btnAttentionApply"
        resources.ApplyResources(Me.btnAttentionApply, "btnAttentionApply")
        '
        'lblConfigurePlans
        '
        Me.lblConfigurePlans.BackColor = System.Drawing.Color.FromArgb(CType(CType(217,Byte),Integer), CType(CType(228,Byte),Integer), CType(CType(236,Byte),Integer))
        Me.lblConfigurePlans.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblConfigurePlans.CanCustomize = false
        Me.lblConfigurePlans.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(21,Byte),Integer), CType(CType(110,Byte),Integer))
        Me.lblConfigurePlans.Name = "lblConfigurePlans"
        Me.lblConfigurePlans.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer), CType(CType(197,Byte),Integer))
        resources.ApplyResources(Me.lblConfigurePlans, "lblConfigurePlans")
        '
        'icAttentionConfigure
        '
        Me.icAttentionConfigure.BackgroundStyle.Class = ""
        Me.icAttentionConfigure.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icAttentionConfigure.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icAttentionConfigure.Name = "icAttentionConfigure"
        Me.icAttentionConfigure.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnAttentionFreeWks, Me.btnAttentionMorePlans})
        '
        'btnAttentionFreeWks
        '
        Me.btnAttentionFreeWks.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnAttentionFreeWks.CanCustomize = false
        Me.btnAttentionFreeWks.GlobalName = "btnAttentionFreeWks"
        Me.btnAttentionFreeWks.KeyTips = "M"
        Me.btnAttentionFreeWks.Name = "btnAttentionFreeWks"
        resources.ApplyResources(Me.btnAttentionFreeWks, "btnAttentionFreeWks")
        '
        'btnAttentionMorePlans
        '
        Me.btnAttentionMorePlans.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnAttentionMorePlans.CanCustomize = false
        Me.btnAttentionMorePlans.GlobalName = "btnAttentionMorePlans"
        Me.btnAttentionMorePlans.KeyTips = "M"
        Me.btnAttentionMorePlans.Name = "btnAttentionMorePlans"
        resources.ApplyResources(Me.btnAttentionMorePlans, "btnAttentionMorePlans")
        '
        'btnTransferFile
        '
        Me.btnTransferFile.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnTransferFile, "btnTransferFile")
        Me.btnTransferFile.Enabled = false
        Me.btnTransferFile.GlobalName = "btnTransferFile"
        Me.btnTransferFile.Image = CType(resources.GetObject("btnTransferFile.Image"),System.Drawing.Image)
        Me.btnTransferFile.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnTransferFile.ImageSmall = CType(resources.GetObject("btnTransferFile.ImageSmall"),System.Drawing.Image)
        Me.btnTransferFile.KeyTips = "T"
        Me.btnTransferFile.Name = "btnTransferFile"
        '
        'btnShutDownWks
        '
        resources.ApplyResources(Me.btnShutDownWks, "btnShutDownWks")
        Me.btnShutDownWks.Enabled = false
        Me.btnShutDownWks.GlobalName = "btnShutDownWks"
        Me.btnShutDownWks.Image = My.Resources.Resources.shutdown32
        Me.btnShutDownWks.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnShutDownWks.ImageSmall = My.Resources.Resources.shutdown16
        Me.btnShutDownWks.Name = "btnShutDownWks"
        Me.btnShutDownWks.SubItemsExpandWidth = 14
        '
        'rbViewScreen
        '
        Me.rbViewScreen.AutoOverflowEnabled = false
        Me.rbViewScreen.BackgroundMouseOverStyle.Class = ""
        Me.rbViewScreen.BackgroundStyle.Class = ""
        Me.rbViewScreen.CanCustomize = false
        Me.rbViewScreen.ContainerControlProcessDialogKey = true
        resources.ApplyResources(Me.rbViewScreen, "rbViewScreen")
        Me.rbViewScreen.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.rbViewScreen.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnCaptureSS, Me.btnRemoteControl, Me.btnStopViewScreen})
        Me.rbViewScreen.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbViewScreen.Name = "rbViewScreen"
        Me.rbViewScreen.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbViewScreen.TitleStyle.Class = ""
        Me.rbViewScreen.TitleStyleMouseOver.Class = ""
        '
        'btnCaptureSS
        '
        Me.btnCaptureSS.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnCaptureSS, "btnCaptureSS")
        Me.btnCaptureSS.Enabled = false
        Me.btnCaptureSS.GlobalName = "btnCaptureSS"
        Me.btnCaptureSS.Image = My.Resources.Resources.capturescreenshot32
        Me.btnCaptureSS.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnCaptureSS.ImageSmall = My.Resources.Resources.capturescreenshot16
        Me.btnCaptureSS.KeyTips = "CS"
        Me.btnCaptureSS.Name = "btnCaptureSS"
        Me.btnCaptureSS.Stretch = true
        Me.btnCaptureSS.SubItemsExpandWidth = 14
        '
        'btnRemoteControl
        '
        Me.btnRemoteControl.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnRemoteControl.CanCustomize = false
        Me.btnRemoteControl.Enabled = false
        Me.btnRemoteControl.GlobalName = "btnRemoteControl"
        Me.btnRemoteControl.Image = My.Resources.Resources.remotecontrol32
        Me.btnRemoteControl.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnRemoteControl.ImageSmall = My.Resources.Resources.remotecontrol16
        Me.btnRemoteControl.KeyTips = "RC"
        Me.btnRemoteControl.Name = "btnRemoteControl"
        Me.btnRemoteControl.Stretch = true
        resources.ApplyResources(Me.btnRemoteControl, "btnRemoteControl")
        '
        'btnStopViewScreen
        '
        Me.btnStopViewScreen.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnStopViewScreen.CanCustomize = false
        Me.btnStopViewScreen.GlobalName = "btnStopViewScreen"
        Me.btnStopViewScreen.Image = My.Resources.Resources.stopviewing32
        Me.btnStopViewScreen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnStopViewScreen.ImageSmall = My.Resources.Resources.stopviewing16
        Me.btnStopViewScreen.KeyTips = "SV"
        Me.btnStopViewScreen.Name = "btnStopViewScreen"
        Me.btnStopViewScreen.Stretch = true
        resources.ApplyResources(Me.btnStopViewScreen, "btnStopViewScreen")
        '
        'frmRCReceiver
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlMsoftAutoScrollBug)
        Me.Controls.Add(Me.rcpViewScreen)
        Me.Name = "frmRCReceiver"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.theOnePic, System.ComponentModel.ISupportInitialize).EndInit
        Me.pnlMsoftAutoScrollBug.ResumeLayout(false)
        Me.pnlRSInitialize.ResumeLayout(false)
        Me.pnlRSInitialize.PerformLayout
        Me.pnlRSTimeout.ResumeLayout(false)
        Me.pnlRSTimeout.PerformLayout
        Me.rcpViewScreen.ResumeLayout(false)
        Me.rcpViewScreen.PerformLayout
        Me.rpViewScreen.ResumeLayout(false)
        Me.rpMonitor.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Public WithEvents theOnePic As System.Windows.Forms.PictureBox
    Friend WithEvents pnlMsoftAutoScrollBug As System.Windows.Forms.Panel
    Friend WithEvents pnlRSTimeout As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlRSInitialize As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rcpViewScreen As DevComponents.DotNetBar.Ribbon.RibbonClientPanel
    Friend WithEvents rpViewScreen As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents rpMonitor As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents rbMonitorInteraction As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnOpenURL As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbControlApplications As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnOpenApplicationsOneClick As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents icManageAppContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents lblManageAppDefault As DevComponents.DotNetBar.LabelItem
    Friend WithEvents btnOpenAppDefault As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents lblManageAppSetup As DevComponents.DotNetBar.LabelItem
    Friend WithEvents btnManageOpenCloseAppList As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents lblOpenApplications As DevComponents.DotNetBar.LabelItem
    Friend WithEvents btnMoreOpenApp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents lblRecentApplications As DevComponents.DotNetBar.LabelItem
    Friend WithEvents icOpenApplicationsSub As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents btnCloseApplicationsOneClick As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents icManageCloseAppContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents lblManageCloseAppSetup As DevComponents.DotNetBar.LabelItem
    Friend WithEvents btnManageCloseAppList As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents lblCloseApplications As DevComponents.DotNetBar.LabelItem
    Friend WithEvents icCloseApplicationsSub As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents btnMoreCloseApp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCloseAllApps As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbAdministrative As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnTransferFile As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnShutDownWks As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbViewScreen As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnCaptureSS As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnRemoteControl As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnStopViewScreen As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnAttention As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents icAttentionDefault As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents lblAttentionApply As DevComponents.DotNetBar.LabelItem
    Friend WithEvents btnAttentionApply As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents lblConfigurePlans As DevComponents.DotNetBar.LabelItem
    Friend WithEvents icAttentionConfigure As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents btnAttentionFreeWks As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnAttentionMorePlans As DevComponents.DotNetBar.ButtonItem
End Class
