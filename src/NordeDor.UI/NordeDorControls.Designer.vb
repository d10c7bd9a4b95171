<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NordeDorControls
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NordeDorControls))
        Me.pnlPrivateNotes = New DevComponents.DotNetBar.PanelEx()
        Me.pnlWorkstationList = New DevComponents.DotNetBar.PanelEx()
        Me.pnlPreparedNotes = New DevComponents.DotNetBar.PanelEx()
        Me.ipButtons = New DevComponents.DotNetBar.ItemPanel()
        Me.btnPrivateNotes = New DevComponents.DotNetBar.ButtonItem()
        Me.btnParticipantList = New DevComponents.DotNetBar.ButtonItem()
        Me.btnWorkstationList = New DevComponents.DotNetBar.ButtonItem()
        Me.btnChat = New DevComponents.DotNetBar.ButtonItem()
        Me.btnOnTask = New DevComponents.DotNetBar.ButtonItem()
        Me.btnPreparedNotes = New DevComponents.DotNetBar.ButtonItem()
        Me.btnFilmstrip = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAnimationTimeline = New DevComponents.DotNetBar.ButtonItem()
        Me.pnlParticipantList = New DevComponents.DotNetBar.PanelEx()
        Me.pnlChat = New DevComponents.DotNetBar.PanelEx()
        Me.pnlFilmstrip = New DevComponents.DotNetBar.PanelEx()
        Me.pnlNone = New DevComponents.DotNetBar.PanelEx()
        Me.tmrHoldOver = New System.Windows.Forms.Timer(Me.components)
        Me.pnlAnimationTimeline = New DevComponents.DotNetBar.PanelEx()
        Me.btnBottomScroll = New DevComponents.DotNetBar.ButtonX()
        Me.btnTopScroll = New DevComponents.DotNetBar.ButtonX()
        Me.btnRightScroll = New DevComponents.DotNetBar.ButtonX()
        Me.btnLeftScroll = New DevComponents.DotNetBar.ButtonX()
        Me.pnlOnTask = New DevComponents.DotNetBar.PanelEx()
        Me.SuspendLayout()
        '
        'pnlPrivateNotes
        '
        resources.ApplyResources(Me.pnlPrivateNotes, "pnlPrivateNotes")
        Me.pnlPrivateNotes.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlPrivateNotes.Name = "pnlPrivateNotes"
        Me.pnlPrivateNotes.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlPrivateNotes.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlPrivateNotes.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.pnlPrivateNotes.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlPrivateNotes.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlPrivateNotes.Style.GradientAngle = 90
        '
        'pnlWorkstationList
        '
        resources.ApplyResources(Me.pnlWorkstationList, "pnlWorkstationList")
        Me.pnlWorkstationList.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlWorkstationList.Name = "pnlWorkstationList"
        Me.pnlWorkstationList.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlWorkstationList.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlWorkstationList.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.pnlWorkstationList.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlWorkstationList.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlWorkstationList.Style.GradientAngle = 90
        '
        'pnlPreparedNotes
        '
        resources.ApplyResources(Me.pnlPreparedNotes, "pnlPreparedNotes")
        Me.pnlPreparedNotes.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlPreparedNotes.Name = "pnlPreparedNotes"
        Me.pnlPreparedNotes.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlPreparedNotes.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlPreparedNotes.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.pnlPreparedNotes.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlPreparedNotes.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlPreparedNotes.Style.GradientAngle = 90
        '
        'ipButtons
        '
        resources.ApplyResources(Me.ipButtons, "ipButtons")
        Me.ipButtons.BackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.ipButtons.BackgroundStyle.BackColorGradientAngle = 90
        Me.ipButtons.BackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ipButtons.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipButtons.BackgroundStyle.BorderBottomWidth = 1
        Me.ipButtons.BackgroundStyle.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ipButtons.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipButtons.BackgroundStyle.BorderLeftWidth = 1
        Me.ipButtons.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipButtons.BackgroundStyle.BorderRightWidth = 1
        Me.ipButtons.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ipButtons.BackgroundStyle.BorderTopWidth = 1
        Me.ipButtons.BackgroundStyle.Class = ""
        Me.ipButtons.ContainerControlProcessDialogKey = True
        Me.ipButtons.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnPrivateNotes, Me.btnParticipantList, Me.btnWorkstationList, Me.btnChat, Me.btnOnTask, Me.btnPreparedNotes, Me.btnFilmstrip, Me.btnAnimationTimeline})
        Me.ipButtons.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ipButtons.Name = "ipButtons"
        '
        'btnPrivateNotes
        '
        resources.ApplyResources(Me.btnPrivateNotes, "btnPrivateNotes")
        Me.btnPrivateNotes.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnPrivateNotes.Checked = True
        Me.btnPrivateNotes.Image = My.Resources.Resources.privatenotes24
        Me.btnPrivateNotes.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnPrivateNotes.Name = "btnPrivateNotes"
        Me.btnPrivateNotes.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F2)
        '
        'btnParticipantList
        '
        resources.ApplyResources(Me.btnParticipantList, "btnParticipantList")
        Me.btnParticipantList.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnParticipantList.Image = My.Resources.Resources.sessionlist24
        Me.btnParticipantList.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnParticipantList.Name = "btnParticipantList"
        Me.btnParticipantList.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlF7)
        '
        'btnWorkstationList
        '
        resources.ApplyResources(Me.btnWorkstationList, "btnWorkstationList")
        Me.btnWorkstationList.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnWorkstationList.Image = My.Resources.Resources.monitorlist24
        Me.btnWorkstationList.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnWorkstationList.Name = "btnWorkstationList"
        Me.btnWorkstationList.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlF8)
        '
        'btnChat
        '
        resources.ApplyResources(Me.btnChat, "btnChat")
        Me.btnChat.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnChat.Image = My.Resources.Resources.chat24
        Me.btnChat.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnChat.Name = "btnChat"
        Me.btnChat.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F3)
        '
        'btnOnTask
        '
        resources.ApplyResources(Me.btnOnTask, "btnOnTask")
        Me.btnOnTask.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnOnTask.Image = My.Resources.Resources.OTAM24
        Me.btnOnTask.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnOnTask.Name = "btnOnTask"
        '
        'btnPreparedNotes
        '
        resources.ApplyResources(Me.btnPreparedNotes, "btnPreparedNotes")
        Me.btnPreparedNotes.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnPreparedNotes.Image = My.Resources.Resources.preparednotes24
        Me.btnPreparedNotes.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnPreparedNotes.Name = "btnPreparedNotes"
        Me.btnPreparedNotes.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftF7)
        '
        'btnFilmstrip
        '
        resources.ApplyResources(Me.btnFilmstrip, "btnFilmstrip")
        Me.btnFilmstrip.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnFilmstrip.Image = My.Resources.Resources.filmstrip24
        Me.btnFilmstrip.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnFilmstrip.Name = "btnFilmstrip"
        Me.btnFilmstrip.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftF)
        '
        'btnAnimationTimeline
        '
        resources.ApplyResources(Me.btnAnimationTimeline, "btnAnimationTimeline")
        Me.btnAnimationTimeline.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnAnimationTimeline.Image = My.Resources.Resources.animation24
        Me.btnAnimationTimeline.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnAnimationTimeline.Name = "btnAnimationTimeline"
        '
        'pnlParticipantList
        '
        resources.ApplyResources(Me.pnlParticipantList, "pnlParticipantList")
        Me.pnlParticipantList.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlParticipantList.Name = "pnlParticipantList"
        Me.pnlParticipantList.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlParticipantList.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlParticipantList.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.pnlParticipantList.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlParticipantList.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlParticipantList.Style.GradientAngle = 90
        '
        'pnlChat
        '
        resources.ApplyResources(Me.pnlChat, "pnlChat")
        Me.pnlChat.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlChat.Name = "pnlChat"
        Me.pnlChat.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlChat.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlChat.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.pnlChat.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlChat.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlChat.Style.GradientAngle = 90
        '
        'pnlFilmstrip
        '
        resources.ApplyResources(Me.pnlFilmstrip, "pnlFilmstrip")
        Me.pnlFilmstrip.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlFilmstrip.Name = "pnlFilmstrip"
        Me.pnlFilmstrip.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlFilmstrip.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlFilmstrip.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.pnlFilmstrip.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlFilmstrip.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlFilmstrip.Style.GradientAngle = 90
        '
        'pnlNone
        '
        resources.ApplyResources(Me.pnlNone, "pnlNone")
        Me.pnlNone.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlNone.Name = "pnlNone"
        Me.pnlNone.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlNone.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlNone.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.pnlNone.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlNone.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlNone.Style.GradientAngle = 90
        '
        'tmrHoldOver
        '
        '
        'pnlAnimationTimeline
        '
        resources.ApplyResources(Me.pnlAnimationTimeline, "pnlAnimationTimeline")
        Me.pnlAnimationTimeline.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlAnimationTimeline.Name = "pnlAnimationTimeline"
        Me.pnlAnimationTimeline.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlAnimationTimeline.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.pnlAnimationTimeline.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(142, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.pnlAnimationTimeline.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlAnimationTimeline.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlAnimationTimeline.Style.GradientAngle = 90
        '
        'btnBottomScroll
        '
        resources.ApplyResources(Me.btnBottomScroll, "btnBottomScroll")
        Me.btnBottomScroll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnBottomScroll.Image = CType(resources.GetObject("btnBottomScroll.Image"), System.Drawing.Image)
        Me.btnBottomScroll.Name = "btnBottomScroll"
        '
        'btnTopScroll
        '
        resources.ApplyResources(Me.btnTopScroll, "btnTopScroll")
        Me.btnTopScroll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnTopScroll.Image = CType(resources.GetObject("btnTopScroll.Image"), System.Drawing.Image)
        Me.btnTopScroll.Name = "btnTopScroll"
        '
        'btnRightScroll
        '
        resources.ApplyResources(Me.btnRightScroll, "btnRightScroll")
        Me.btnRightScroll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnRightScroll.Image = CType(resources.GetObject("btnRightScroll.Image"), System.Drawing.Image)
        Me.btnRightScroll.Name = "btnRightScroll"
        '
        'btnLeftScroll
        '
        resources.ApplyResources(Me.btnLeftScroll, "btnLeftScroll")
        Me.btnLeftScroll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnLeftScroll.Image = CType(resources.GetObject("btnLeftScroll.Image"), System.Drawing.Image)
        Me.btnLeftScroll.Name = "btnLeftScroll"
        '
        'pnlOnTask
        '
        resources.ApplyResources(Me.pnlOnTask, "pnlOnTask")
        Me.pnlOnTask.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlOnTask.Name = "pnlOnTask"
        Me.pnlOnTask.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlOnTask.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlOnTask.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.pnlOnTask.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlOnTask.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlOnTask.Style.GradientAngle = 90
        '
        'NordeDorControls
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnlPrivateNotes)
        Me.Controls.Add(Me.btnBottomScroll)
        Me.Controls.Add(Me.btnTopScroll)
        Me.Controls.Add(Me.btnRightScroll)
        Me.Controls.Add(Me.btnLeftScroll)
        Me.Controls.Add(Me.pnlAnimationTimeline)
        Me.Controls.Add(Me.pnlWorkstationList)
        Me.Controls.Add(Me.pnlParticipantList)
        Me.Controls.Add(Me.pnlChat)
        Me.Controls.Add(Me.pnlFilmstrip)
        Me.Controls.Add(Me.pnlPreparedNotes)
        Me.Controls.Add(Me.pnlOnTask)
        Me.Controls.Add(Me.pnlNone)
        Me.Controls.Add(Me.ipButtons)
        Me.DoubleBuffered = True
        Me.Name = "NordeDorControls"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlPrivateNotes As DevComponents.DotNetBar.PanelEx
    Friend WithEvents pnlParticipantList As DevComponents.DotNetBar.PanelEx
    Friend WithEvents pnlChat As DevComponents.DotNetBar.PanelEx
    Friend WithEvents pnlFilmstrip As DevComponents.DotNetBar.PanelEx
    Friend WithEvents pnlPreparedNotes As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ipButtons As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents btnPrivateNotes As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnParticipantList As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnChat As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnFilmstrip As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnPreparedNotes As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnWorkstationList As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents pnlWorkstationList As DevComponents.DotNetBar.PanelEx
    Friend WithEvents pnlNone As DevComponents.DotNetBar.PanelEx
    Friend WithEvents btnRightScroll As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnLeftScroll As DevComponents.DotNetBar.ButtonX
    Friend WithEvents tmrHoldOver As System.Windows.Forms.Timer
    Friend WithEvents btnBottomScroll As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnTopScroll As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnAnimationTimeline As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents pnlAnimationTimeline As DevComponents.DotNetBar.PanelEx
    Friend WithEvents pnlOnTask As DevComponents.DotNetBar.PanelEx
    Friend WithEvents btnOnTask As DevComponents.DotNetBar.ButtonItem

End Class
