' Collapses ribbon bars on the main MDI form into compact layouts and restores them, with widths
' tuned to the display scale and UI language. Each Shrink method moves a bar's buttons into one or
' more ItemContainer fields, converts them through ConvertLargeToSmallButton and sets the bar's
' Tag to True. The matching Grow method puts the buttons back on the bar, reverses the conversion
' and sets Tag to False. Each method checks IsShrunken first, so repeated calls do not rebuild
' containers, although several still reapply widths every time. Widths come either from a base
' value times ScaleFactor or from ChooseWidth's per-scale table.
Imports System.Threading.Thread
Imports DevComponents.DotNetBar
Imports NordeDor.Common
Imports System.Drawing

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "RibbonBar Growth/Shrink"

    Private Sub ShrinkShapesInsert()

        ' Without this guard a second call would wrap buttons that already sit in the helper
        ' containers.
        If Not IsShrunken(rbShapes) Then

            icShapesInsertResizeHelper = New ItemContainer
            icShapesInsertResizeHelper2 = New ItemContainer
            icShapesInsertResizeHelper3 = New ItemContainer

            ' The outer container is vertical, so these two containers stack as two rows of three
            ' small buttons each.
            icShapesInsertResizeHelper2.SubItems.AddRange(New BaseItem() {bLine, bRectangle, bStraightLine})
            icShapesInsertResizeHelper3.SubItems.AddRange(New BaseItem() {bArrow, bCircle, bTable})

            ' GlobalItem is switched off around the text change and then back on, so the new text
            ' applies to this item and is not carried to other items sharing its name.
            bStraightLine.GlobalItem = False
            bStraightLine.Text = ""
            bStraightLine.GlobalItem = True

            For Each btn As ButtonItem In icShapesInsertResizeHelper2.SubItems
                ConvertLargeToSmallButton(btn, False)
            Next

            For Each btn As ButtonItem In icShapesInsertResizeHelper3.SubItems
                ConvertLargeToSmallButton(btn, False)
            Next

            icShapesInsertResizeHelper.LayoutOrientation = eOrientation.Vertical
            icShapesInsertResizeHelper.VerticalItemAlignment = eVerticalItemsAlignment.Middle

            icShapesInsertResizeHelper.SubItems.Add(icShapesInsertResizeHelper2)
            icShapesInsertResizeHelper.SubItems.Add(icShapesInsertResizeHelper3)

            rbShapes.Items.Add(icShapesInsertResizeHelper)
            ' The product is converted to Integer on assignment; at a scale of 1.25 this gives
            ' 98.75, which rounds to 99.
            rbShapes.Width = 79 * ScaleFactor
            rbShapes.Tag = True

        End If
    End Sub

    Private Sub GrowShapesInsert()

        If IsShrunken(rbShapes) Then
            'Small view, so expand to larger view)
            rbShapes.Items.AddRange(New BaseItem() {bLine, bRectangle, bStraightLine, bTable, bArrow, bCircle})
            rbShapes.Items.Remove(icShapesInsertResizeHelper)

            bStraightLine.GlobalItem = False
            ' Restores the label that ShrinkShapesInsert blanked.
            bStraightLine.Text = My.Resources.eldemex.StraightLineHTML
            bStraightLine.GlobalItem = True

            ' After the container is gone, the direct children are the six restored buttons, and
            ' each of them is converted back.
            For Each obj As BaseItem In rbShapes.Items
                If TypeOf (obj) Is ButtonItem Then
                    UndoConvertLargeToSmallButton(obj)
                End If
            Next
            ' At a scale of 1.5 this gives 411.
            rbShapes.Width = 274 * ScaleFactor

            rbShapes.RecalcLayout()
            rbShapes.Tag = False
        End If
    End Sub

    Private Sub ShrinkShow()

        If Not IsShrunken(rbShow) Then
            ' Clears the fixed clock width that GrowShow sets at a scale of 1.5, so the clock fits
            ' the small layout.
            mnuClock.FixedSize = New Size(0, 0)
            icShowResizeHelper = New ItemContainer
            icShowResizeHelper.SubItems.AddRange(New BaseItem() {bDemonstration, bGPCircle, mnuClock})

            For Each btn As ButtonItem In icShowResizeHelper.SubItems
                ConvertLargeToSmallButton(btn, False)
            Next

            icShowResizeHelper.LayoutOrientation = eOrientation.Vertical
            icShowResizeHelper.VerticalItemAlignment = eVerticalItemsAlignment.Middle
            icShowResizeHelper.HorizontalItemAlignment = eHorizontalItemsAlignment.Center

            rbShow.Items.Add(icShowResizeHelper)

            ' This width is not proportional: it is 45 at a scale of 1 and 52 at any other scale.
            rbShow.Width = IIf(Me.ScaleFactor = 1, 45, 52)
            rbShow.Tag = True
        End If
    End Sub

    ''' <summary>
    ''' Matches ScaleFactor exactly against 1.25 and 1.5; any other factor, including 1.75 or 2,
    ''' returns normalDpi. For example, ChooseWidth(154, 175, 200) returns 200 at 1.5 and 154 at
    ''' 1.75.
    ''' </summary>
    Private Function ChooseWidth(ByVal normalDpi As Integer, ByVal mediumDpi As Integer, ByVal highDpi As Integer) As Integer
        If Me.ScaleFactor = 1.25 Then
            Return mediumDpi
        ElseIf Me.ScaleFactor = 1.5 Then
            Return highDpi
        End If
        Return normalDpi
    End Function

    Private Sub GrowShow()

        ' Clearing the bar also drops icShowResizeHelper, so the three items can be added back
        ' directly.
        If IsShrunken(rbShow) Then
            'Small view, so expand to larger view)
            rbShow.Items.Clear()
            rbShow.Items.AddRange(New BaseItem() {bDemonstration, bGPCircle, mnuClock})
            For Each obj As BaseItem In rbShow.Items
                If TypeOf (obj) Is ButtonItem Then
                    UndoConvertLargeToSmallButton(obj)
                End If
            Next

            rbShow.Tag = False
        End If

        ' The width is set on every call, even when the bar was already large, so a change of
        ' scale or culture is still reflected.
        If IsTurkey Then
            rbShow.Width = ChooseWidth(165, 170, 170)
        Else
            ' Only the non-Turkish layout at a scale of 1.5 gives the clock a fixed 55-pixel
            ' width.
            If ScaleFactor = 1.5 Then
                mnuClock.FixedSize = New System.Drawing.Size(55, 0)
            End If
            rbShow.Width = ChooseWidth(154, 175, 200)
        End If
    End Sub

    Private Sub ShrinkInteractionSession()

        If Not IsShrunken(rbInteractionVision) Then
            ' Clears the fixed width that GrowInteractionSession sets while in session at a scale
            ' of 1.5.
            bMCAnswersInteraction.FixedSize = New Size(0, 0)
            icInteractionSessionResizeHelper = New ItemContainer
            icInteractionSessionResizeHelper2 = New ItemContainer
            icInteractionSessionResizeHelper3 = New ItemContainer

            ' The outer container is horizontal, so these two vertical containers form two
            ' left-aligned columns of three buttons.
            icInteractionSessionResizeHelper2.LayoutOrientation = eOrientation.Vertical
            icInteractionSessionResizeHelper3.LayoutOrientation = eOrientation.Vertical

            icInteractionSessionResizeHelper3.HorizontalItemAlignment = eHorizontalItemsAlignment.Left
            icInteractionSessionResizeHelper2.HorizontalItemAlignment = eHorizontalItemsAlignment.Left

            icInteractionSessionResizeHelper2.SubItems.AddRange(New BaseItem() {btnFollowMe, bMCAnswersInteraction, bAnswerManagementVision})
            icInteractionSessionResizeHelper3.SubItems.AddRange(New BaseItem() {bPartControl, btnRequestStatus, bWorkgroup})

            For Each btn As ButtonItem In icInteractionSessionResizeHelper2.SubItems
                ConvertLargeToSmallButton(btn, False)
            Next

            For Each btn As ButtonItem In icInteractionSessionResizeHelper3.SubItems
                ConvertLargeToSmallButton(btn, False)
            Next

            icInteractionSessionResizeHelper.LayoutOrientation = eOrientation.Horizontal
            icInteractionSessionResizeHelper.SubItems.Add(icInteractionSessionResizeHelper2)
            icInteractionSessionResizeHelper.SubItems.Add(icInteractionSessionResizeHelper3)

            rbInteractionVision.Items.Add(icInteractionSessionResizeHelper)
            ' At a scale of 1.25, 68.75 rounds to 69.
            rbInteractionVision.Width = 55 * ScaleFactor
            rbInteractionVision.Tag = True

        End If
    End Sub

    Private ReadOnly Property IsTurkey() As Boolean
        Get
            ' Reads the calling thread's UI culture at each access, so the width tables chosen can
            ' change if that culture changes.
            Return CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "tr"
        End Get
    End Property
    Private Sub GrowInteractionSession()
        ' As in GrowShow, clearing the items discards the helper containers before the six buttons
        ' are re-added.
        If IsShrunken(rbInteractionVision) Then
            'Small view, so expand to larger view)
            rbInteractionVision.Items.Clear()
            rbInteractionVision.Items.AddRange(New BaseItem() {btnFollowMe, bMCAnswersInteraction, bAnswerManagementVision,
                                                    bPartControl, btnRequestStatus, bWorkgroup})
            For Each obj As BaseItem In rbInteractionVision.Items
                If TypeOf (obj) Is ButtonItem Then
                    UndoConvertLargeToSmallButton(obj)
                End If
            Next
            rbInteractionVision.Tag = False
        End If

        ' The answers button gets a fixed width of 95 only while in session at a scale of 1.5;
        ' otherwise 0 clears the fixed size.
        Dim width As Integer = 0
        If ServerCon.InSession Then
            width = ChooseWidth(0, 0, 95)
        End If
        bMCAnswersInteraction.FixedSize = New System.Drawing.Size(width, 0)
        ' Four width tables depend on session state and language; for example, non-Turkish in
        ' session at a scale of 1.25 gives 374.
        If ServerCon.InSession Then
            If IsTurkey Then
                rbInteractionVision.Width = ChooseWidth(316, 354, 354)
            Else
                rbInteractionVision.Width = ChooseWidth(306, 374, 425)
            End If
        ElseIf IsTurkey Then
            rbInteractionVision.Width = ChooseWidth(330, 334, 334)
        Else
            rbInteractionVision.Width = ChooseWidth(280, 334, 390)
        End If
        ' The layout is recalculated after the width and the fixed size change, so the items are
        ' placed for the new size.
        rbInteractionVision.RecalcLayout()
    End Sub

    Private Sub ShrinkAttendanceVision()

        If Not IsShrunken(rbAttendanceVision) Then
            ' Tag is set only after both conversions succeed; if one throws, the error is logged,
            ' the bar still reads as not shrunk, and the next call tries again.
            Try
                ConvertLargeToSmallButton(bSaveAttendanceVision, False)
                ConvertLargeToSmallButton(bPrintAttendanceVision, False)
                rbAttendanceVision.Tag = True
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If
        ' Applied on every call, including when the conversion failed or the bar was already
        ' shrunk.
        rbAttendanceVision.Width = ChooseWidth(98, 108, 125)
    End Sub

    Private Sub GrowAttendanceVision()

        If IsShrunken(rbAttendanceVision) Then
            Try
                ' No container is involved here; the same conversion is called with True in place,
                ' the flag that ShrinkMonitorView passes as ShowText.
                ConvertLargeToSmallButton(bSaveAttendanceVision, True)
                ConvertLargeToSmallButton(bPrintAttendanceVision, True)
                rbAttendanceVision.Tag = False
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If
        rbAttendanceVision.Width = ChooseWidth(182, 218, 250)
    End Sub

    Private Sub ShrinkAttendance()

        If Not IsShrunken(rbAttendance) Then
            Try
                ' Mirrors ShrinkAttendanceVision, with the same widths and the same rule of
                ' setting Tag only on success.
                ConvertLargeToSmallButton(bSaveAttendance, False)
                ConvertLargeToSmallButton(bPrintAttendance, False)
                rbAttendance.Tag = True
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If
        rbAttendance.Width = ChooseWidth(98, 108, 125)
    End Sub

    Private Sub GrowAttendance()

        If IsShrunken(rbAttendance) Then
            Try
                ' Mirrors GrowAttendanceVision for the plain attendance bar.
                ConvertLargeToSmallButton(bSaveAttendance, True)
                ConvertLargeToSmallButton(bPrintAttendance, True)
                rbAttendance.Tag = False
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If
        rbAttendance.Width = ChooseWidth(182, 218, 250)
    End Sub

    Private Sub ShrinkMonitorView(ByVal ShowText As Boolean)

        ' A bar with no items is left alone, and the code goes to the else branch instead.
        If Not IsShrunken(rbViewMonitor) AndAlso rbViewMonitor.Items.Count > 0 Then

            Try
                ' Tag is set before the container is built, inside the Try.
                rbViewMonitor.Tag = True
                'restore original text
                bRefreshMonitor.Text = My.Resources.eldemex.Refresh
                bRS.Text = My.Resources.eldemex.ViewScreen
                btnMonitorChat.Text = My.Resources.eldemex.MonitorChat
                icViewMonitorResizeHelper1 = New ItemContainer
                icViewMonitorResizeHelper1.LayoutOrientation = eOrientation.Vertical
                icViewMonitorResizeHelper1.HorizontalItemAlignment = eHorizontalItemsAlignment.Left
                icViewMonitorResizeHelper1.SubItems.AddRange(New BaseItem() {bRS, bRefreshMonitor, btnMonitorChat})
                For Each btn As ButtonItem In icViewMonitorResizeHelper1.SubItems
                    ConvertLargeToSmallButton(btn, ShowText)
                Next
                rbViewMonitor.Items.AddRange(New BaseItem() {icViewMonitorResizeHelper1})

            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        Else
            ' When the bar is already shrunk or empty, only the ShowText setting is reapplied to
            ' the existing container; the null check covers a bar that was never shrunk.
            Try
                If icViewMonitorResizeHelper1 IsNot Nothing Then
                    For Each btn As ButtonItem In icViewMonitorResizeHelper1.SubItems
                        ConvertLargeToSmallButton(btn, ShowText)
                    Next
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If
        ' Without text the bar gets 92 times the scale (138 at 1.5); with text it gets 156 times
        ' the scale (234 at 1.5).
        If Not ShowText Then
            rbViewMonitor.RecalcLayout()
            rbViewMonitor.Width = 92 * ScaleFactor
        Else
            rbViewMonitor.Width = 156 * ScaleFactor
        End If
    End Sub

    Private Sub GrowMonitorView()

        If IsShrunken(rbViewMonitor) AndAlso rbViewMonitor.Items.Count > 0 Then

            'Small view, so expand to larger view)
            Try
                ' Restores the HTML labels; the broadcast button's text is set only on this path.
                bRefreshMonitor.Text = My.Resources.eldemex.RefreshWithPaddingHTML
                btnMonitorChat.Text = My.Resources.eldemex.MonitorChatHTML
                bRS.Text = My.Resources.eldemex.ViewScreenHTML
                btnBroadcastMonitor.Text = My.Resources.eldemex.BroadcastScreen
                rbViewMonitor.Tag = False
                ' The buttons are converted back while they are still in the container, then
                ' detached from it before it is disposed, so they survive and can be re-added to
                ' the bar.
                For Each btn As ButtonItem In icViewMonitorResizeHelper1.SubItems
                    UndoConvertLargeToSmallButton(btn)
                Next
                rbViewMonitor.Items.Remove(icViewMonitorResizeHelper1)
                icViewMonitorResizeHelper1.SubItems.RemoveRange(New BaseItem() {bRS, bRefreshMonitor, btnMonitorChat})
                icViewMonitorResizeHelper1.Dispose()
                ' Clearing the field makes the next ShrinkMonitorView build a new container and
                ' keeps the null check in its else branch meaningful.
                icViewMonitorResizeHelper1 = Nothing
                rbViewMonitor.Items.AddRange(New BaseItem() {bRS, bRefreshMonitor, btnMonitorChat})
                rbViewMonitor.Width = 205 * ScaleFactor
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If
    End Sub

    Private Sub ShrinkMonitorApplications(ByVal FullText As Boolean)

        ' Unlike the monitor view, the buttons are explicitly removed from the bar before being
        ' placed in the container.
        If Not IsShrunken(rbApplications) AndAlso rbApplications.Items.Count > 0 Then
            Try
                rbApplications.Tag = True
                rbApplications.Items.RemoveRange(New BaseItem() {bAppBlocking, btnManageApp, btnManageCloseApp})
                icApplicationsResizeHelper = New ItemContainer
                icApplicationsResizeHelper.LayoutOrientation = eOrientation.Vertical
                icApplicationsResizeHelper.HorizontalItemAlignment = eHorizontalItemsAlignment.Left
                icApplicationsResizeHelper.SubItems.AddRange(New BaseItem() {bAppBlocking, btnManageApp, btnManageCloseApp})
                For Each btn As ButtonItem In icApplicationsResizeHelper.SubItems
                    ' Text is always kept here; FullText only chooses which wording the labels get
                    ' below.
                    ConvertLargeToSmallButton(btn, True)
                Next
                rbApplications.Items.Add(icApplicationsResizeHelper)
                rbApplications.RecalcLayout()
                ' This width is overwritten right away by the FullText branch below.
                rbApplications.Width = IIf(Me.ScaleFactor = 1, 140, 155)
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If

        ' Runs on every call, even if the bar was already shrunk or empty. Short labels give 81 at
        ' a scale of 1 and 175 otherwise.
        If FullText Then
            bAppBlocking.Text = My.Resources.eldemex.BlockApplications
            btnManageApp.Text = My.Resources.Resources.OpenApplications
            btnManageCloseApp.Text = My.Resources.Resources.CloseApplications
            rbApplications.Width = IIf(Me.ScaleFactor = 1, 140, 155)
        Else
            bAppBlocking.Text = My.Resources.eldemex.Block
            btnManageApp.Text = My.Resources.Resources.Open
            btnManageCloseApp.Text = My.Resources.Resources.Close
            rbApplications.Width = IIf(Me.ScaleFactor = 1, 81, 175)
        End If

    End Sub

    Private Sub GrowMonitorApplications()

        If IsShrunken(rbApplications) AndAlso rbApplications.Items.Count > 0 Then
            Try
                rbApplications.Tag = False
                ' Wraps the label in DotNetBar text markup: a centered div followed by an expand
                ' marker.
                btnManageApp.Text = String.Format("<div align=""center"">{0} <expand/></div>", My.Resources.eldemex.OpenApplications)
                btnManageCloseApp.Text = String.Format("<div align=""center"">{0} <expand/></div>", My.Resources.eldemex.CloseApplications)
                ' A line break is appended after the HTML label.
                bAppBlocking.Text = My.Resources.eldemex.BlockApplicationsHTML & vbCrLf
                For Each btn As ButtonItem In icApplicationsResizeHelper.SubItems
                    UndoConvertLargeToSmallButton(btn)
                Next
                rbApplications.Items.Remove(icApplicationsResizeHelper)
                ' As in GrowMonitorView, the buttons are detached before the container is
                ' disposed, and the field is cleared so a later shrink builds a new container.
                icApplicationsResizeHelper.SubItems.RemoveRange(New BaseItem() {bAppBlocking, btnManageApp, btnManageCloseApp})
                icApplicationsResizeHelper.Dispose()
                icApplicationsResizeHelper = Nothing
                rbApplications.Items.AddRange(New BaseItem() {bAppBlocking, btnManageApp, btnManageCloseApp})
                ' At a scale of 1.25, 303.75 rounds to 304.
                rbApplications.Width = 243 * ScaleFactor
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If
    End Sub

#End Region

End Class
