Imports System
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports System.Windows.Forms.AxHost
Imports DevComponents.DotNetBar
Imports NordeDor.ElviLio
Imports System.Windows.Forms.Integration
Imports NordeDor.UI.WPF
Imports NordeDor.Common
Imports NordeDor.Common.CT_Import

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Windows Form Designer generated code"

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart8()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiNORDEDOR))
        Me.ToolTip1.SetToolTip(Me.StatusWindow, resources.GetString("StatusWindow.ToolTip"))
        resources.ApplyResources(Me.OnTaskWindow, "OnTaskWindow")
        Me.OnTaskWindow.AllowUpdates = True
        Me.OnTaskWindow.BackColor = System.Drawing.Color.Transparent
        Me.OnTaskWindow.IsVertical = True
        Me.OnTaskWindow.LateJoinHandled = False
        Me.OnTaskWindow.Name = "OnTaskWindow"
        Me.OnTaskWindow.SupressLayoutChanges = False
        Me.ToolTip1.SetToolTip(Me.OnTaskWindow, resources.GetString("OnTaskWindow.ToolTip"))
        resources.ApplyResources(Me.WksStatusWindow, "WksStatusWindow")
        Me.WksStatusWindow.AllowUpdates = True
        Me.WksStatusWindow.ConnectionVisible = True
        Me.WksStatusWindow.IsVertical = True
        Me.WksStatusWindow.LayoutHasChange = False
        Me.WksStatusWindow.Name = "WksStatusWindow"
        Me.WksStatusWindow.ShowWorkstationName = False
        Me.WksStatusWindow.SupressLayoutChanges = False
        Me.ToolTip1.SetToolTip(Me.WksStatusWindow, resources.GetString("WksStatusWindow.ToolTip"))
        Me.WksStatusWindow.UseName = False
        resources.ApplyResources(Me.ExpandableNordeDorControls1, "ExpandableNordeDorControls1")
        Me.ExpandableNordeDorControls1.AnimationTimeline = Nothing
        Me.ExpandableNordeDorControls1.CanvasColor = System.Drawing.SystemColors.Control
        Me.ExpandableNordeDorControls1.Chat = Nothing
        Me.ExpandableNordeDorControls1.CollapseDirection = DevComponents.DotNetBar.eCollapseDirection.BottomToTop
        Me.ExpandableNordeDorControls1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ExpandableNordeDorControls1.Filmstrip = Nothing
        Me.ExpandableNordeDorControls1.Name = "ExpandableNordeDorControls1"
        Me.ExpandableNordeDorControls1.OnTask = Nothing
        Me.ExpandableNordeDorControls1.ParticipantList = Nothing
        Me.ExpandableNordeDorControls1.PreparedNotes = Nothing
        Me.ExpandableNordeDorControls1.PrivateNotes = Nothing
        Me.ExpandableNordeDorControls1.PrivateNotesText = My.Resources.Resources.PrivateNotes
        Me.ExpandableNordeDorControls1.ReplayBlockedFilmstrip = False
        Me.ExpandableNordeDorControls1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandableNordeDorControls1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandableNordeDorControls1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ExpandableNordeDorControls1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.ExpandableNordeDorControls1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableNordeDorControls1.Style.GradientAngle = 90
        Me.ExpandableNordeDorControls1.TitleStyle.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandableNordeDorControls1.TitleStyle.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandableNordeDorControls1.TitleStyle.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ExpandableNordeDorControls1.TitleStyle.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
        Me.ExpandableNordeDorControls1.TitleStyle.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableNordeDorControls1.TitleStyle.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ExpandableNordeDorControls1.TitleStyle.GradientAngle = 90
        Me.ToolTip1.SetToolTip(Me.ExpandableNordeDorControls1, resources.GetString("ExpandableNordeDorControls1.ToolTip"))
        Me.ExpandableNordeDorControls1.WorkstationList = Nothing
        '
        'DotNetBarManager1
        '
        Me.DotNetBarManager1.AllowUserBarCustomize = False
        Me.DotNetBarManager1.BottomDockSite = Me.barBottomDockSite
        Me.DotNetBarManager1.EnableFullSizeDock = False
        Me.DotNetBarManager1.LeftDockSite = Nothing
        Me.DotNetBarManager1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.DotNetBarManager1.MdiSystemItemVisible = False
        Me.DotNetBarManager1.ParentForm = Me
        Me.DotNetBarManager1.RightDockSite = Nothing
        Me.DotNetBarManager1.ShowCustomizeContextMenu = False
        Me.DotNetBarManager1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.DotNetBarManager1.ToolbarBottomDockSite = Me.mdiBottomDockSite
        Me.DotNetBarManager1.ToolbarLeftDockSite = Me.mdiLeftDockSite
        Me.DotNetBarManager1.ToolbarRightDockSite = Me.mdiRightDockSite
        Me.DotNetBarManager1.ToolbarTopDockSite = Me.mdiTopDockSite
        Me.DotNetBarManager1.TopDockSite = Nothing
        '
        'timPointDelay
        '
        Me.timPointDelay.Interval = 40
        Me.AutoSynchTimer.Interval = 200
        '
        'statusImages
        '
        Me.statusImages.ImageStream = CType(resources.GetObject("statusImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.statusImages.TransparentColor = System.Drawing.Color.Transparent
        Me.statusImages.Images.SetKeyName(0, "")
        Me.statusImages.Images.SetKeyName(1, "")
        Me.statusImages.Images.SetKeyName(2, "")
        Me.statusImages.Images.SetKeyName(3, "")
        Me.statusImages.Images.SetKeyName(4, "")
        Me.statusImages.Images.SetKeyName(5, "")
        Me.statusImages.Images.SetKeyName(6, "")
        Me.statusImages.Images.SetKeyName(7, "")
        Me.statusImages.Images.SetKeyName(8, "")
        Me.statusImages.Images.SetKeyName(9, "")
        Me.statusImages.Images.SetKeyName(10, "")
        Me.statusImages.Images.SetKeyName(11, "")
        Me.statusImages.Images.SetKeyName(12, "")
        Me.statusImages.Images.SetKeyName(13, "")
        Me.statusImages.Images.SetKeyName(14, "")
        Me.statusImages.Images.SetKeyName(15, "")
        '
        'mnuUserIdMonitor
        '
        resources.ApplyResources(Me.mnuUserIdMonitor, "mnuUserIdMonitor")
        Me.mnuUserIdMonitor.CanCustomize = False
        Me.mnuUserIdMonitor.Checked = True
        Me.mnuUserIdMonitor.GlobalName = "mnuViewUserName"
        Me.mnuUserIdMonitor.Name = "mnuUserIdMonitor"
        '
        'mnuFullMonitor
        '
        resources.ApplyResources(Me.mnuFullMonitor, "mnuFullMonitor")
        Me.mnuFullMonitor.CanCustomize = False
        Me.mnuFullMonitor.GlobalName = "mnuViewFullName"
        Me.mnuFullMonitor.Name = "mnuFullMonitor"
        '
        'icAppBlockHomeSub
        '
        Me.icAppBlockHomeSub.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icAppBlockHomeSub, "icAppBlockHomeSub")
        Me.icAppBlockHomeSub.Name = "icAppBlockHomeSub"
        '
        'bFreeAppBlockHome
        '
        resources.ApplyResources(Me.bFreeAppBlockHome, "bFreeAppBlockHome")
        Me.bFreeAppBlockHome.BeginGroup = True
        Me.bFreeAppBlockHome.CanCustomize = False
        Me.bFreeAppBlockHome.GlobalName = "bFreeAppBlock"
        Me.bFreeAppBlockHome.KeyTips = "F"
        Me.bFreeAppBlockHome.Name = "bFreeAppBlockHome"
        '
        'bMoreAppBlockHome
        '
        resources.ApplyResources(Me.bMoreAppBlockHome, "bMoreAppBlockHome")
        Me.bMoreAppBlockHome.CanCustomize = False
        Me.bMoreAppBlockHome.GlobalName = "bMoreAppBlock"
        Me.bMoreAppBlockHome.KeyTips = "M"
        Me.bMoreAppBlockHome.Name = "bMoreAppBlockHome"
        '
        'bFreeURLWhitelistHome
        '
        resources.ApplyResources(Me.bFreeURLWhitelistHome, "bFreeURLWhitelistHome")
        Me.bFreeURLWhitelistHome.BeginGroup = True
        Me.bFreeURLWhitelistHome.CanCustomize = False
        Me.bFreeURLWhitelistHome.GlobalName = "bFreeURLWhitelist"
        Me.bFreeURLWhitelistHome.KeyTips = "F"
        Me.bFreeURLWhitelistHome.Name = "bFreeURLWhitelistHome"
        '
        'bMoreURLWhitelistHome
        '
        resources.ApplyResources(Me.bMoreURLWhitelistHome, "bMoreURLWhitelistHome")
        Me.bMoreURLWhitelistHome.CanCustomize = False
        Me.bMoreURLWhitelistHome.GlobalName = "bMoreURLWhitelist"
        Me.bMoreURLWhitelistHome.KeyTips = "M"
        Me.bMoreURLWhitelistHome.Name = "bMoreURLWhitelistHome"
        '
        'btnRelaunchMediaParticipant
        '
        resources.ApplyResources(Me.btnRelaunchMediaParticipant, "btnRelaunchMediaParticipant")
        Me.btnRelaunchMediaParticipant.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnRelaunchMediaParticipant.Enabled = False
        Me.btnRelaunchMediaParticipant.GlobalName = "bRelaunchMedia"
        Me.btnRelaunchMediaParticipant.Image = CType(resources.GetObject("btnRelaunchMediaParticipant.Image"), System.Drawing.Image)
        Me.btnRelaunchMediaParticipant.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnRelaunchMediaParticipant.ImageSmall = CType(resources.GetObject("btnRelaunchMediaParticipant.ImageSmall"), System.Drawing.Image)
        Me.btnRelaunchMediaParticipant.KeyTips = "MD"
        Me.btnRelaunchMediaParticipant.Name = "btnRelaunchMediaParticipant"
        Me.btnRelaunchMediaParticipant.Visible = False
        '
        'icTextResizeHelper
        '
        Me.icTextResizeHelper.BackgroundStyle.Class = ""
        Me.icTextResizeHelper.CanCustomize = False
        resources.ApplyResources(Me.icTextResizeHelper, "icTextResizeHelper")
        Me.icTextResizeHelper.Name = "icTextResizeHelper"
        '
        'icScreenResizeHelper
        '
        Me.icScreenResizeHelper.BackgroundStyle.Class = ""
        Me.icScreenResizeHelper.CanCustomize = False
        resources.ApplyResources(Me.icScreenResizeHelper, "icScreenResizeHelper")
        Me.icScreenResizeHelper.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icScreenResizeHelper.Name = "icScreenResizeHelper"
        '
        'icNavigationResizeHelper
        '
        Me.icNavigationResizeHelper.BackgroundStyle.Class = ""
        Me.icNavigationResizeHelper.CanCustomize = False
        resources.ApplyResources(Me.icNavigationResizeHelper, "icNavigationResizeHelper")
        Me.icNavigationResizeHelper.Name = "icNavigationResizeHelper"
        '
        'ItemContainer7
        '
        Me.ItemContainer7.BackgroundStyle.Class = ""
        Me.ItemContainer7.CanCustomize = False
        resources.ApplyResources(Me.ItemContainer7, "ItemContainer7")
        Me.ItemContainer7.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer7.Name = "ItemContainer7"
        '
        'icViewControlsVert
        '
        Me.icViewControlsVert.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icViewControlsVert, "icViewControlsVert")
        Me.icViewControlsVert.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icViewControlsVert.Name = "icViewControlsVert"
        '
        'mdiNORDEDOR
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.Controls.Add(Me.mdiBottomDockSite)
        Me.Controls.Add(Me.TabStrip1)
        Me.Controls.Add(Me.barBottomDockSite)
        Me.Controls.Add(Me.splitterControls)
        Me.Controls.Add(Me.ExpandableNordeDorControls1)
        Me.Controls.Add(Me.RibbonControl1)
        Me.IsMdiContainer = True
        Me.Name = "mdiNORDEDOR"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.mdiBottomDockSite.ResumeLayout(False)
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.barStatus.ResumeLayout(False)
        Me.RibbonControl1.ResumeLayout(False)
        Me.RibbonControl1.PerformLayout()
        Me.rpHome.ResumeLayout(False)
        Me.rpAuthoring1.ResumeLayout(False)
        Me.rpAuthoring2.ResumeLayout(False)
        Me.rpAnimation.ResumeLayout(False)
        Me.rpVision2.ResumeLayout(False)
        Me.rpMonitor.ResumeLayout(False)
        Me.rpView.ResumeLayout(False)
        Me.rpTextEditing.ResumeLayout(False)
        Me.rpEmbeddedPollEditing.ResumeLayout(False)
        Me.rpBrowser.ResumeLayout(False)
        Me.rpRTDS.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
