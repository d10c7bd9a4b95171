' Adapts the form's ribbon tabs to the width they have, and also handles the Quick Access Toolbar
' menu, forced saves and the session title. Each Relayout method reads a ribbon panel's client
' width and picks one band with a Select Case, where the first matching Case wins. The band
' boundaries come from fixed pixel figures, ScaleFactor and ChooseWidth. For the band it picks, it
' calls a Shrink or Grow method for each group. The Shrink and Grow methods shown here record a
' RibbonBar's state in its Tag and check it through IsShrunken, so calling the same one again does
' not rebuild the bar twice.
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports DevComponents.Command
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.Command
Imports System.ComponentModel
Imports System.Windows.Forms.Integration
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Interop
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Models
Imports NordeDor.Common
Imports System.Windows.Threading
Imports System.Deployment.Application
Imports NordeDor.Audio
Imports System.Data.SqlClient

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Runs before the ribbon's customize menu opens. It acts only when the menu has the add-to-QAT
    ''' entry and the clicked object is a BaseItem. Ribbon_DominantItem resolves that object to the
    ''' item whose Name is checked against QuickToolbarItems. An item already on the toolbar gets
    ''' the entry disabled. Otherwise the entry is enabled only when the item's CanCustomize is set,
    ''' and left as it was when it is not.
    ''' </summary>
    Private Sub RibbonControl1_BeforeCustomizeMenuPopup(sender As Object, e As RibbonCustomizeEventArgs) Handles RibbonControl1.BeforeCustomizeMenuPopup
        ' The plain And evaluates both operands; this is harmless here because neither test
        ' depends on the other.
        If e.PopupMenu.SubItems.Contains(RibbonControl.SysQatAddToItemName) And TypeOf e.ContextObject Is BaseItem Then
            Dim bi As BaseItem = Ribbon_DominantItem(e.ContextObject)
            If Me.RibbonControl1.QuickToolbarItems.Contains(bi.Name) Then
                e.PopupMenu.SubItems.Item(RibbonControl.SysQatAddToItemName).Enabled = False
            Else
                If bi.CanCustomize Then e.PopupMenu.SubItems.Item(RibbonControl.SysQatAddToItemName).Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops any pending forced-save timer and clears doForcedSave before saving, so the same save
    ''' is not started a second time. UpdateCanChangeUserType runs only when there is a session
    ''' document and its ForceSave returns True; a failed save leaves that state untouched.
    ''' </summary>
    Friend Sub ForceSaveAction()
        If timForceSave.Enabled Then
            timForceSave.Stop()
        End If
        doForcedSave = False
        Dim curdoc As frmDocument = ServerCon.SessionDoc
        If curdoc IsNot Nothing AndAlso curdoc.ForceSave() Then
            UpdateCanChangeUserType(curdoc)
        End If

    End Sub

    ''' <summary>
    ''' Replaces the session window title with the default notebook name, but only while the
    ''' notebook's book has no file name. A book that already has a file keeps its current title.
    ''' </summary>
    Private Sub SetNotebookName(theNameObj As DefaultNotebookName)
        If ServerCon.SessionDoc.Inboxes.dScroll.Book.fileName = String.Empty Then
            ServerCon.SessionDoc.Text = String.Format(My.Resources.eldemex.SessionFileNameFormat, theNameObj.DefaultName)
        End If
    End Sub

#Region "Relayout"

    Private Sub SetCanCustomizeValues()
        Dim canModerateAuthoring = ServerCon.SignedOn AndAlso ServerCon.Srv.bVision
        Dim canModerateMonitor = ServerCon.SignedOn AndAlso ServerCon.Srv.bMonitor AndAlso ServerCon.User.nDUserTypeID <> 0
        Dim canModerateSession = ServerCon.SignedOn AndAlso ServerCon.SessionDoc IsNot Nothing AndAlso ServerCon.SessionDoc.ClassUserType = Enums.CUserType.Moderator
        Dim canCustomClassName = ServerCon.SignedOn AndAlso canModerateAuthoring AndAlso HasModClass AndAlso Not canModerateSession
    End Sub

    ''' <summary>
    ''' Fixed at 1 here. As a result, every IIf(ScaleFactor = 1, a, b) below yields a, and every n *
    ''' ScaleFactor yields n.
    ''' </summary>
    Public ReadOnly Property ScaleFactor As Single
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Works out the user's mode from the session permissions, then picks Home tab group sizes for
    ''' the current width. Any exception is logged and not passed on to the caller.
    ''' </summary>
    Private Sub RelayoutHome()
        Try
            Dim permittedVision = ServerCon.SignedOn AndAlso ServerCon.Srv.bVision
            Dim permittedMonitor = ServerCon.SignedOn AndAlso ServerCon.Srv.bMonitor AndAlso ServerCon.User.nDUserTypeID <> 0
            Dim permittedStudent = ServerCon.SignedOn AndAlso ServerCon.SessionDoc IsNot Nothing AndAlso ServerCon.SessionDoc.ClassUserType = Enums.CUserType.Moderator
            Dim canCustomClassName = ServerCon.SignedOn AndAlso permittedVision AndAlso HasModClass AndAlso Not permittedStudent
            ' The four mode flags feed canCustomize, which is True only when none of them holds.
            ' For example, when the user is not signed on, all four flags are False, so the first
            ' branch is taken. If permittedVision is True and both permittedMonitor and
            ' canCustomClassName are False, only monitorModeEnabled is True and the second branch
            ' runs.
            Dim moderatorModeEnabled = permittedVision And permittedMonitor And canCustomClassName
            Dim viewOnlyModeEnabled = permittedVision And Not permittedMonitor And canCustomClassName
            Dim studentModeEnabled = Not permittedVision And permittedMonitor          'no custom class name in student mode
            Dim monitorModeEnabled = permittedVision And Not canCustomClassName
            Dim canCustomize = Not (moderatorModeEnabled Or viewOnlyModeEnabled Or studentModeEnabled Or monitorModeEnabled)

            ' ***** Width/Height of the Widest Groups ******
            Dim width As Integer = rpHome.ClientRectangle.Width - 8
            ' When monitor permission is missing, monitorWidth is 0, so the canCustomClassName
            ' thresholds below add nothing for the monitor group.
            Dim monitorWidth = IIf(permittedMonitor, ChooseWidth(rbMonitorHome.Width + 4, 70, 75), 0)
            Dim monitoringToolsWidth = IIf(ScaleFactor = 1, 107, 119)
            Dim studentWidth = IIf(ScaleFactor = 1, 74, 76)
            Dim visionNotebookWidth = IIf(ScaleFactor = 1, 568, 587)

            'Home width for moderator mode
            If canCustomize Then
                Dim moderatorBasicEditingWidth = IIf(ScaleFactor = 1, 278, 303)
                Dim clipboardWidth = IIf(ScaleFactor = 1, 83, 100)
                Select Case width
                    Case Is <= ChooseWidth(visionNotebookWidth + studentWidth + clipboardWidth, 763, 763)
                        ShrinkBasicEditingHome()
                        ShrinkShapesHome()
                        ShrinkClipboard()
                    Case Is <= ChooseWidth(visionNotebookWidth + studentWidth + moderatorBasicEditingWidth, 997, 1114)
                        GrowBasicEditingHome()
                        ShrinkShapesHome()
                        ShrinkClipboard()
                    Case Is <= ChooseWidth(visionNotebookWidth + monitoringToolsWidth + moderatorBasicEditingWidth, 1039, 1168)
                        GrowBasicEditingHome()
                        GrowShapesHome()
                        ShrinkClipboard()
                    Case Is > ChooseWidth(visionNotebookWidth + monitoringToolsWidth + moderatorBasicEditingWidth, 1039, 1168)
                        GrowBasicEditingHome()
                        GrowClipboard()
                        GrowShapesHome()
                End Select
                'Home width for viewer mode
            ElseIf monitorModeEnabled Then
                Dim viewOnlyBasicEditingWidth = IIf(ScaleFactor = 1, 149, 153)
                Dim clipboardWidth = IIf(ScaleFactor = 1, 125, 129)
                ' At ScaleFactor 1, the first two bounds are plain sums: 568+74+125 = 767 and
                ' 568+74+149 = 791. The third passes 568+107+149 = 824 as the first argument to
                ' ChooseWidth. Every branch sets rbMonitorHome to 50 wide.
                Select Case width
                    Case Is <= visionNotebookWidth + studentWidth + clipboardWidth
                        ShrinkBasicEditingHome()
                        ShrinkStudent()
                        ShrinkClipboard()
                        rbMonitorHome.Width = 50 * ScaleFactor
                    Case Is <= visionNotebookWidth + studentWidth + viewOnlyBasicEditingWidth
                        GrowBasicEditingHome()
                        ShrinkStudent()
                        ShrinkClipboard()
                        rbMonitorHome.Width = 50 * ScaleFactor
                    Case Is <= ChooseWidth(visionNotebookWidth + monitoringToolsWidth + viewOnlyBasicEditingWidth, 882, 882)
                        GrowBasicEditingHome()
                        GrowStudent()
                        ShrinkClipboard()
                        rbMonitorHome.Width = 50 * ScaleFactor
                    Case Is > ChooseWidth(visionNotebookWidth + monitoringToolsWidth + viewOnlyBasicEditingWidth, 882, 882)
                        GrowBasicEditingHome()
                        rbMonitorHome.Width = 50 * ScaleFactor
                        GrowClipboard()
                        GrowStudent()
                End Select
                'Home width for student mode
            ElseIf canCustomClassName Then
                Dim studentBasicEditingWidth = IIf(ScaleFactor = 1, 270, 319)
                Dim clipboardWidth = IIf(ScaleFactor = 1, 163, 122)
                ' Each bound here is a ChooseWidth result plus monitorWidth. This means a visible
                ' monitor group raises every threshold by the same amount.
                Select Case width
                    Case Is <= ChooseWidth(727, 877, 877) + monitorWidth
                        ShrinkClipboard()
                        rbMonitorHome.Width = 50 * ScaleFactor
                        ShrinkBasicEditingHome()
                        ShrinkInteractionHome()
                    Case Is <= ChooseWidth(860, 974, 1099) + monitorWidth
                        GrowBasicEditingHome()
                        rbMonitorHome.Width = 50 * ScaleFactor
                        ShrinkClipboard()
                        ShrinkInteractionHome()
                    Case Is <= ChooseWidth(895, 1020, 1150) + monitorWidth
                        GrowBasicEditingHome()
                        ShrinkClipboard()
                        GrowInteractionHome()
                        rbMonitorHome.Width = 50 * ScaleFactor
                    Case Is > ChooseWidth(895, 1020, 1150) + monitorWidth
                        GrowBasicEditingHome()
                        rbMonitorHome.Width = 50 * ScaleFactor
                        GrowClipboard()
                        GrowShapesHome()
                        GrowStudent()
                        GrowInteractionHome()
                End Select
            ElseIf studentModeEnabled Then
                rbMonitorHome.RecalcLayout()
            Else
                ' Reached only when none of the four branch conditions holds.
                Log.WriteError("Error in RelayoutHome: Unexpected Home layout")
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes the session tab groups. Unlike the other Relayout methods, it has no Try, so any
    ''' exception reaches the caller.
    ''' </summary>
    Private Sub RelayoutSession()
        Dim useMedia = ServerCon.InSession AndAlso ServerCon.SessionX.UseMedia
        Dim teacherPresenter = ServerCon.InSession AndAlso ServerCon.SessionDoc.Moderator AndAlso ServerCon.User.bAllowMedia
        ' The broadcast audio bar's width is counted only when the session uses media, or when the
        ' user is the session moderator and is allowed media. Otherwise mediaWidth stays 0 and the
        ' thresholds below are the bare ChooseWidth values.
        Dim mediaWidth = IIf(useMedia Or teacherPresenter, rbBroadcastAudio.Width, 0)
        If mediaWidth > 0 Then
            mediaWidth = ChooseWidth(mediaWidth, mediaWidth, 204)
        End If
        Dim width As Integer = rpVision2.ClientRectangle.Width - 8
        'Home width for moderator mode
        Select Case width
            ' Widening order: first the interaction group grows, then the show group, then
            ' attendance once the width passes the top bound.
            Case Is <= ChooseWidth(512, 782, 782) + mediaWidth
                ShrinkInteractionSession()
                ShrinkShow()
                ShrinkAttendanceVision()
            Case Is <= ChooseWidth(775, 901, 1010) + mediaWidth
                GrowInteractionSession()
                ShrinkShow()
                ShrinkAttendanceVision()
            Case Is <= ChooseWidth(860, 1012, 1139) + mediaWidth
                GrowInteractionSession()
                GrowShow()
                ShrinkAttendanceVision()
            Case Is > ChooseWidth(860, 1012, 1139) + mediaWidth
                GrowInteractionSession()
                GrowShow()
                GrowAttendanceVision()
        End Select

        ' Set after the band is chosen, so these widths apply whatever the band. At ScaleFactor 1
        ' the participant bar is 97, and rbMyNordeDor is left unchanged.
        rbParticipantVision.Width = 97 * ScaleFactor
        If ScaleFactor > 1 Then
            rbMyNordeDor.Width = ChooseWidth(128, 128, 155)
        End If
    End Sub

    ''' <summary>
    ''' Sizes the monitor tab groups from the full client width, with no 8-pixel deduction. Any
    ''' exception is logged.
    ''' </summary>
    Private Sub RelayoutMonitor()
        Try
            Dim width As Integer = rpMonitor.ClientRectangle.Width
            Select Case width
                ' ChooseWidth(733, 0, 0) bounds the narrowest band. Above it, the workstation
                ' group grows before attendance, and attendance grows only in the widest band.
                Case Is <= ChooseWidth(733, 0, 0)
                    ShrinkWorkstation(False)
                    ShrinkAttendance()
                    ShrinkMonitorApplications(False)
                    ShrinkMonitorView(False)
                Case Is <= ChooseWidth(938, 1106, 1279)
                    ShrinkWorkstation(False)
                    ShrinkAttendance()
                    ShrinkMonitorApplications(True)
                    ShrinkMonitorView(True)
                Case Is <= ChooseWidth(1002, 1181, 1366)
                    ShrinkWorkstation(True)
                    ShrinkAttendance()
                    GrowMonitorApplications()
                    GrowMonitorView()
                Case Is <= ChooseWidth(1093, 1287, 1491)
                    GrowWorkstation()
                    ShrinkAttendance()
                    GrowMonitorApplications()
                    GrowMonitorView()
                Case Is > ChooseWidth(1093, 1287, 1491)
                    GrowWorkstation()
                    GrowMonitorApplications()
                    GrowAttendance()
                    GrowMonitorView()
            End Select
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub RelayoutAuthoring()
        Try
            'Calculate width that contains page group if visible
            Dim returnToPanelWidth As Integer = 0
            ' The return-to-panels menu needs extra room only while it is visible. Otherwise
            ' returnToPanelWidth is 0 and adds nothing to the bounds.
            If mnuReturnPanels.Visible Then
                returnToPanelWidth = ChooseWidth(42, 52, 60)
            End If
            Dim width As Integer = rpAuthoring2.ClientRectangle.Width
            ' At ScaleFactor 1 the first two bounds are 610 and 642 plus returnToPanelWidth.
            ' Replay tools grow first, then the clipboard, then basic editing.
            Select Case width
                Case Is <= IIf(ScaleFactor = 1, 610, 671) + returnToPanelWidth
                    ShrinkBasicEditingAuthoring()
                    ShrinkClipboardAuthoring()
                    ShrinkReplayTools()
                Case Is <= IIf(ScaleFactor = 1, 642, 710) + returnToPanelWidth
                    ShrinkClipboardAuthoring()
                    ShrinkBasicEditingAuthoring()
                    GrowReplayTools()
                Case Is <= ChooseWidth(882, 1022, 1148) + returnToPanelWidth
                    GrowClipboardAuthoring()
                    ShrinkBasicEditingAuthoring()
                    GrowReplayTools()
                Case Is > ChooseWidth(882, 1022, 1148) + returnToPanelWidth
                    GrowClipboardAuthoring()
                    GrowBasicEditingAuthoring()
                    GrowReplayTools()
            End Select
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Insert tab has just two bands: the shapes group is shrunk at or below the ChooseWidth
    ''' bound and grown above it.
    ''' </summary>
    Private Sub RelayoutInsert()
        Try
            Dim width As Integer = rpAuthoring1.ClientRectangle.Width
            Select Case width
                Case Is <= ChooseWidth(737, 901, 901)
                    ShrinkShapesInsert()
                Case Is > ChooseWidth(737, 901, 901)
                    GrowShapesInsert()
            End Select
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub RelayoutView()
        Try
            Dim zoomWidth = CInt(284 * ScaleFactor)
            Dim viewerWidth = CInt(234 * ScaleFactor)

            Dim moderatorManagementWidth = CInt(386 * ScaleFactor)
            Dim moderatorToolsWidth = CInt(308 * ScaleFactor)
            ' The participant group is sized for its contents. At ScaleFactor 1 it is (161+4) =
            ' 165 when SyncContainer has sub-items, and (95+4) = 99 when it is empty.
            Dim participantManagementWidth = CInt((IIf(SyncContainer.SubItems.Count > 0, 161, 95) + 4) * ScaleFactor)


            ' ***** View Tab Layouts *****

            Dim width As Integer = rpView.ClientRectangle.Width - 8
            'Home width for moderator mode
            Select Case width
                ' With sub-items, the first three bounds are 308+165+234 = 707, 386+165+234 = 785
                ' and 386+165+284 = 835. The fourth adds SyncContainer's current width to the
                ' third. rbViewer is set to 122 in every band.
                Case Is <= moderatorToolsWidth + participantManagementWidth + viewerWidth
                    ShrinkScreenGroup(False)
                    ShrinkNavigation()
                    ShrinkOptions()
                    rbViewer.Width = 122 * ScaleFactor
                Case Is <= moderatorManagementWidth + participantManagementWidth + viewerWidth
                    ShrinkScreenGroup(False)
                    ShrinkNavigation()
                    GrowOptions()
                    rbViewer.Width = 122 * ScaleFactor
                Case Is <= moderatorManagementWidth + participantManagementWidth + zoomWidth
                    ShrinkScreenGroup(True)
                    ShrinkNavigation()
                    GrowOptions()
                    rbViewer.Width = 122 * ScaleFactor
                Case Is <= moderatorManagementWidth + participantManagementWidth + SyncContainer.Size.Width + zoomWidth
                    GrowScreenGroup()
                    ShrinkNavigation()
                    GrowOptions()
                    rbViewer.Width = 122 * ScaleFactor
                Case Is > moderatorManagementWidth + participantManagementWidth + SyncContainer.Size.Width + zoomWidth
                    GrowScreenGroup()
                    GrowNavigation()
                    GrowOptions()
                    rbViewer.Width = 122 * ScaleFactor
            End Select
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the text-editing layout from one threshold, 873 * ScaleFactor, compared with the
    ''' client width minus 8.
    ''' </summary>
    Private Sub RelayoutTextEditing()
        Dim width As Integer = rpTextEditing.ClientRectangle.Width - 8
        Select Case width
            Case Is <= CInt(873 * ScaleFactor)
                ShrinkTextEditing()
            Case Is > CInt(873 * ScaleFactor)
                GrowTextEditing()
        End Select
    End Sub

    ''' <summary>
    ''' Undoes ShrinkTextEditing. The buttons in icTextResizeHelper2 get their large images back,
    ''' with a fallback image when none is set. The bar is then cleared and refilled with every
    ''' text-editing item in a fixed order, which removes the nested containers.
    ''' </summary>
    Private Sub GrowTextEditing()
        If IsShrunken(rbTextEditing) Then
            For Each btn As ButtonItem In Me.icTextResizeHelper2.SubItems
                If btn.Image Is Nothing Then
                    btn.Image = My.Resources.Resources.colorthickness_black32
                End If
                UndoConvertLargeToSmallButton(btn)
            Next
            Me.rbTextEditing.Items.Clear()
            Me.rbTextEditing.Items.AddRange(New BaseItem() {Me.bLeftJustify, Me.bCenterJustify, Me.bRightJustify, Me.bBold, Me.bItalic, Me.bUnderline, Me.bFontFamily, Me.bFontSize, Me.bStdBullet, Me.bNumberedList, Me.bLineSpacing, Me.bIndent, Me.bOutdent, Me.bColorTextEditing, Me.btnExitTextMode})
            ' The width and the Tag are set last, so IsShrunken reports False only after the flat
            ' layout is complete.
            rbTextEditing.Width = 863 * ScaleFactor
            rbTextEditing.Tag = False
        End If
    End Sub

    ''' <summary>
    ''' Nothing happens unless the bar is expanded and holds more than 6 items, so index 6 is a
    ''' valid insertion point. New containers are built on each shrink. Font family and size form
    ''' one row, and the list, spacing and indent buttons form a second row of small icons without
    ''' text. A vertical container stacks the two rows.
    ''' </summary>
    Private Sub ShrinkTextEditing()
        If Not IsShrunken(rbTextEditing) AndAlso rbTextEditing.Items.Count > 6 Then
            icTextResizeHelper1 = New ItemContainer()
            icTextResizeHelper2 = New ItemContainer()
            icTextResizeHelper3 = New ItemContainer()
            icTextResizeHelper3.LayoutOrientation = eOrientation.Vertical
            icTextResizeHelper1.SubItems.AddRange(New BaseItem() {bFontFamily, bFontSize})
            icTextResizeHelper2.SubItems.AddRange(New BaseItem() {bStdBullet, bNumberedList, bLineSpacing, bIndent, bOutdent})
            ' Each button gets a small fallback image when it has none. Its Icon is cleared before
            ' it is converted to a small button.
            For Each btn As ButtonItem In Me.icTextResizeHelper2.SubItems
                If btn.ImageSmall Is Nothing Then
                    btn.ImageSmall = My.Resources.Resources.colorthickness_black16
                End If
                btn.Icon = Nothing
                ConvertLargeToSmallButton(btn, False)
            Next
            icTextResizeHelper3.SubItems.AddRange(New BaseItem() {icTextResizeHelper1, icTextResizeHelper2})
            rbTextEditing.Items.Add(icTextResizeHelper3, 6)
            rbTextEditing.Tag = True
        End If
    End Sub

    ''' <summary>
    ''' Changes a button to a 16×16 small image on the left, with text only when ShowText is True.
    ''' The style changes are made while GlobalItem is False, and GlobalItem is set back to True
    ''' before RecalcSize refreshes the button's size.
    ''' </summary>
    Private Sub ConvertLargeToSmallButton(ByVal btn As ButtonItem, ByVal ShowText As Boolean)
        btn.GlobalItem = False
        If ShowText Then
            btn.ButtonStyle = eButtonStyle.ImageAndText
        Else
            btn.ButtonStyle = eButtonStyle.Default
        End If
        btn.ImageFixedSize = New Size(16, 16)
        btn.ImagePosition = eImagePosition.Left
        btn.UseSmallImage = True
        btn.GlobalItem = True
        btn.RecalcSize()
    End Sub

    ''' <summary>
    ''' Returns a button to the large layout: no fixed image size, image on top, with text. The
    ''' style is always set to ImageAndText, whatever it was before the shrink.
    ''' </summary>
    Private Sub UndoConvertLargeToSmallButton(btn As ButtonItem)
        btn.GlobalItem = False
        btn.UseSmallImage = False
        btn.ImageFixedSize = New Size(0, 0)
        btn.ImagePosition = eImagePosition.Top
        btn.ButtonStyle = eButtonStyle.ImageAndText
        btn.GlobalItem = True
        btn.RecalcSize()
    End Sub

    ''' <summary>
    ''' A bar counts as shrunken only when its Tag holds the Boolean True. A Tag that is Nothing,
    ''' False or of any other type reads as expanded, so a bar that was never tagged is treated as
    ''' full size.
    ''' </summary>
    Private Function IsShrunken(rb As RibbonBar) As Boolean
        If rb.Tag IsNot Nothing AndAlso TypeOf rb.Tag Is Boolean AndAlso CBool(rb.Tag) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Puts the six shape buttons into two rows of three small buttons. The straight-line button
    ''' loses its text, and the rows are stacked in a vertically centred container. At ScaleFactor 1
    ''' the bar becomes 79 wide.
    ''' </summary>
    Private Sub ShrinkShapesHome()
        If Not IsShrunken(rbShapesHome) Then
            icShapes1 = New ItemContainer()
            icShapes2 = New ItemContainer()
            icShapesContainersContainer = New ItemContainer()

            icShapes1.SubItems.AddRange(New BaseItem() {bLineHome, bRectangleHome, bStraightLineHome})
            icShapes2.SubItems.AddRange(New BaseItem() {bArrowHome, bCircleHome, bTableHome})

            bStraightLineHome.GlobalItem = False
            bStraightLineHome.Text = ""
            bStraightLineHome.GlobalItem = True

            For Each btn As ButtonItem In Me.icShapes1.SubItems
                ConvertLargeToSmallButton(btn, False)
            Next
            For Each btn As ButtonItem In Me.icShapes2.SubItems
                ConvertLargeToSmallButton(btn, False)
            Next

            icShapesContainersContainer.LayoutOrientation = eOrientation.Vertical
            icShapesContainersContainer.VerticalItemAlignment = eVerticalItemsAlignment.Middle
            icShapesContainersContainer.SubItems.Add(icShapes1)
            icShapesContainersContainer.SubItems.Add(icShapes2)

            rbShapesHome.Items.Add(icShapesContainersContainer)
            rbShapesHome.Width = 79 * ScaleFactor
            rbShapesHome.Tag = True
        End If
    End Sub

    ''' <summary>
    ''' Re-adds the six shape buttons in a fixed order and removes the stacked container. The
    ''' straight-line text is restored from resources, and every ButtonItem on the bar is returned
    ''' to its large layout. At ScaleFactor 1 the bar becomes 274 wide, and its layout is
    ''' recalculated before the Tag clears the shrunken flag.
    ''' </summary>
    Private Sub GrowShapesHome()
        If IsShrunken(rbShapesHome) Then
            Me.rbShapesHome.Items.AddRange(New BaseItem() {bLineHome, bRectangleHome, bStraightLineHome, bTableHome, bArrowHome, bCircleHome})

            Me.rbShapesHome.Items.Remove(icShapesContainersContainer)

            bStraightLineHome.GlobalItem = False
            bStraightLineHome.Text = My.Resources.eldemex.StraightLineHTML
            bStraightLineHome.GlobalItem = True

            For Each itm As BaseItem In rbShapesHome.Items
                If TypeOf itm Is ButtonItem Then
                    UndoConvertLargeToSmallButton(CType(itm, ButtonItem))
                End If
            Next

            rbShapesHome.Width = 274 * ScaleFactor
            rbShapesHome.RecalcLayout()
            rbShapesHome.Tag = False
        End If
    End Sub

    ''' <summary>
    ''' Stacks the replay and find buttons vertically as small buttons that keep their text. Replay
    ''' gets its label from resources, and each button gets a fallback small image when it has none.
    ''' The bar's layout is recalculated and performed before the Tag marks it shrunken.
    ''' </summary>
    Private Sub ShrinkStudent()
        If Not IsShrunken(rbStudent) Then
            btnReplayHome.Text = My.Resources.eldemex.Replay
            Me.icParticipantResizeHelper = New ItemContainer()
            Me.icParticipantResizeHelper.LayoutOrientation = eOrientation.Vertical
            Me.icParticipantResizeHelper.SubItems.Add(btnReplayHome)
            Me.icParticipantResizeHelper.SubItems.Add(btnFindHome)
            Me.icParticipantResizeHelper.RecalcSize()
            For Each itm As BaseItem In icParticipantResizeHelper.SubItems
                If TypeOf itm Is ButtonItem Then
                    Dim btn = CType(itm, ButtonItem)
                    If btn.ImageSmall Is Nothing Then
                        btn.ImageSmall = My.Resources.Resources.colorthickness_black16
                    End If
                    btn.Icon = Nothing
                    ConvertLargeToSmallButton(btn, True)
                End If
            Next
            rbStudent.Items.Add(icParticipantResizeHelper)
            rbStudent.RecalcLayout()
            rbStudent.PerformLayout()
            rbStudent.Tag = True
        End If
    End Sub


#End Region

End Class
