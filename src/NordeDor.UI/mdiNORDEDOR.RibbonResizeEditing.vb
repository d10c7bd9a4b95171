' Collapses and restores groups (bars) on the main form's ribbon so they fit when the window is
' narrow or the display is scaled. Each Shrink routine repacks a bar's buttons into small-button
' form, usually inside ItemContainers it creates and stores in form fields, sets the bar's Width,
' and sets the bar's Tag to True. The matching Grow routine undoes this and sets Tag back to
' False. Every routine first checks IsShrunken on its bar, so repeated calls do nothing. Most Grow
' routines read the container fields that their Shrink routine filled, so on a given form a Shrink
' must run before its Grow.
Imports NordeDor.ElviLio
Imports NordeDor.Common4
Imports System.Runtime.InteropServices
Imports NordeDor.DeviceRecognitionService
Imports DevComponents.DotNetBar
Imports NordeDor.ElviLio.WebUtils
Imports Microsoft.Internal.ApplicationId
Imports iWshRuntimeLibrary
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports NordeDor.Communication
Imports NordeDor.ElviLio.Touch
Imports System.Windows.Forms.Integration
Imports WPFUtilities
Imports ModernUITools

Partial Public Class mdiNORDEDOR
    Inherits Office2007RibbonForm

#Region "DPI Resize methods"

    ''' <summary>
    ''' Restores rbStudent: each button inside icParticipantResizeHelper goes back to large form,
    ''' the replay and find buttons are put straight back onto the bar, and the helper container is
    ''' dropped. Does nothing unless IsShrunken reports the bar as shrunken.
    ''' </summary>
    Private Sub GrowStudent()

        If IsShrunken(Me.rbStudent) Then
            btnReplayHome.Text = My.Resources.eldemex.Replay

            For Each item As BaseItem In Me.icParticipantResizeHelper.SubItems
                If TypeOf item Is ButtonItem Then
                    Dim button As ButtonItem = CType(item, ButtonItem)
                    ' A button with no large Image gets the colorthickness_black32 resource before
                    ' it is converted back, so it has a large image to show.
                    If button.Image Is Nothing Then
                        button.Image = My.Resources.colorthickness_black32
                    End If
                    Me.UndoConvertLargeToSmallButton(button)
                End If
            Next
            ' The buttons are added back to the bar before the helper container is removed.
            Me.rbStudent.Items.AddRange(New BaseItem() {Me.btnReplayHome, Me.btnFindHome})

            Me.rbStudent.Items.Remove(Me.icParticipantResizeHelper)
            ' The bar is re-measured and laid out after its items change and before its width is
            ' fixed.
            Me.rbStudent.RecalcLayout()
            Me.rbStudent.PerformLayout()


            ' Width scales with DPI, and CInt rounds halves to even: at ScaleFactor 1.5, 131 * 1.5
            ' = 196.5, which becomes 196.
            Me.rbStudent.Width = CInt(131 * Me.ScaleFactor) 'rbstudentminimumwidth
            ' Tag is the flag the Shrink/Grow pairs switch: True after shrinking, False after
            ' growing.
            Me.rbStudent.Tag = False

        Else

        End If

    End Sub
    ''' <summary>
    ''' Turns Copy, Cut and Delete into small buttons with False as the second argument, the same
    ''' argument ShrinkScreenGroup passes as ShowText. Example width at ScaleFactor 1.25: 70 * 1.25
    ''' = 87.5, which CInt rounds to 88.
    ''' </summary>
    Private Sub ShrinkClipboard()

        If IsShrunken(Me.rbClipboard) = False Then
            Me.ConvertLargeToSmallButton(Me.bCopy, False)
            Me.ConvertLargeToSmallButton(Me.bCut, False)
            Me.ConvertLargeToSmallButton(Me.bDelete, False)
            Me.rbClipboard.Tag = True
            Me.rbClipboard.Width = CInt(70 * Me.ScaleFactor)

        End If
    End Sub

    ''' <summary>
    ''' Does not call UndoConvertLargeToSmallButton. It calls ConvertLargeToSmallButton again with
    ''' True, so the buttons stay small but show text, and the bar widens to 103 scaled.
    ''' </summary>
    Private Sub GrowClipboard()
        If IsShrunken(Me.rbClipboard) Then

            Me.ConvertLargeToSmallButton(Me.bCopy, True)
            Me.ConvertLargeToSmallButton(Me.bCut, True)
            Me.ConvertLargeToSmallButton(Me.bDelete, True)
            Me.rbClipboard.Tag = False
            Me.rbClipboard.Width = CInt(103 * Me.ScaleFactor)
        Else

        End If
    End Sub
    ''' <summary>
    ''' Same pattern as ShrinkClipboard, applied to the authoring copies of Copy, Cut and Delete.
    ''' The widths match rbClipboard.
    ''' </summary>
    Private Sub ShrinkClipboardAuthoring()

        If IsShrunken(Me.rbClipboardAuthoring) = False Then
            Me.ConvertLargeToSmallButton(Me.btnCopy, False)
            Me.ConvertLargeToSmallButton(Me.btnCut, False)
            Me.ConvertLargeToSmallButton(Me.btnDelete, False)
            Me.rbClipboardAuthoring.Tag = True
            Me.rbClipboardAuthoring.Width = CInt(70 * Me.ScaleFactor)

        Else

        End If
    End Sub

    Private Sub GrowClipboardAuthoring()
        If IsShrunken(Me.rbClipboardAuthoring) Then

            Me.ConvertLargeToSmallButton(Me.btnCopy, True)
            Me.ConvertLargeToSmallButton(Me.btnCut, True)
            Me.ConvertLargeToSmallButton(Me.btnDelete, True)
            Me.rbClipboardAuthoring.Tag = False
            Me.rbClipboardAuthoring.Width = CInt(103 * Me.ScaleFactor)

        Else

        End If
    End Sub

    ''' <summary>
    ''' Every sub-item of icReplayTools is cast to ButtonItem, so any other item type there would
    ''' throw InvalidCastException.
    ''' </summary>
    Private Sub ShrinkReplayTools()
        If Me.IsShrunken(Me.rbReplayTools) = False Then
            For Each b As ButtonItem In Me.icReplayTools.SubItems
                Me.ConvertLargeToSmallButton(b, False)
            Next

            ' These widths are fixed pixel values, not multiplied by ScaleFactor. Any factor above
            ' 1 gets 85, and a factor of 1 or less gets 40.
            If Me.ScaleFactor > 1 Then
                Me.rbReplayTools.Width = 85
            Else
                Me.rbReplayTools.Width = 40
            End If

            Me.rbReplayTools.Tag = True

        End If
    End Sub

    ''' <summary>
    ''' Mirror of ShrinkReplayTools. For example, ScaleFactor 1.0 gives 144, and any factor above 1,
    ''' even 2.0, gives 164.
    ''' </summary>
    Private Sub GrowReplayTools()
        If Me.IsShrunken(Me.rbReplayTools) Then
            For Each b As ButtonItem In Me.icReplayTools.SubItems
                Me.ConvertLargeToSmallButton(b, True)
            Next

            If Me.ScaleFactor > 1 Then
                Me.rbReplayTools.Width = 164
            Else
                Me.rbReplayTools.Width = 144
            End If

            Me.rbReplayTools.Tag = False

        End If
    End Sub

    ''' <summary>
    ''' Shrinks in two stages. The first call, when the bar is not yet shrunken, stacks full screen,
    ''' projector mode and start page vertically as small buttons. Later calls only switch those
    ''' buttons between image-only and image-and-text, based on ShowText.
    ''' </summary>
    Private Sub ShrinkScreenGroup(ShowText As Boolean)
        If Me.IsShrunken(Me.rbScreen) = False Then
            'add it into an itemcontainer
            Me.icScreenResizeHelper = New ItemContainer
            Me.icScreenResizeHelper.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.icScreenResizeHelper.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bFullScreen, mnuProjectorMode, mnuStartPage})
            'convert to small button so we can shrink it
            For Each button As ButtonItem In Me.icScreenResizeHelper.SubItems
                ' A missing small image is filled in and Icon is cleared, so the small button
                ' draws from ImageSmall.
                If button.ImageSmall Is Nothing Then button.ImageSmall = My.Resources.colorthickness_black16
                button.Icon = Nothing
                Me.ConvertLargeToSmallButton(button, ShowText)
            Next

            Me.rbScreen.Items.Add(Me.icScreenResizeHelper)
            Me.rbScreen.Width = CInt(220 * Me.ScaleFactor)
            Me.rbScreen.Tag = True
        Else
            ' Example: ShowText False sets the Default style at 135 scaled (135 at ScaleFactor 1).
            ' ShowText True sets ImageAndText back at 220 scaled. RecalcSize is called on each
            ' button so its new style is measured.
            If ShowText = False Then 'Then shrink the screen group into one panel only
                For Each btn As ButtonItem In Me.icScreenResizeHelper.SubItems
                    btn.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.Default
                    btn.RecalcSize()
                Next
                Me.rbScreen.Width = CInt(135 * Me.ScaleFactor)
            Else
                For Each btn As ButtonItem In Me.icScreenResizeHelper.SubItems
                    btn.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
                    btn.RecalcSize()
                Next
                Me.rbScreen.Width = CInt(220 * Me.ScaleFactor)
            End If

        End If
    End Sub


    ''' <summary>
    ''' Converts the three screen buttons back to large form and returns them to rbScreen directly.
    ''' The full width of 260 scaled is wider than either shrunken width.
    ''' </summary>
    Private Sub GrowScreenGroup()
        If Me.IsShrunken(Me.rbScreen) Then
            For Each btn As ButtonItem In Me.icScreenResizeHelper.SubItems
                If btn.Image Is Nothing Then btn.Image = My.Resources.colorthickness_black32
                Me.UndoConvertLargeToSmallButton(btn)
            Next

            Me.rbScreen.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bFullScreen, mnuProjectorMode, mnuStartPage})
            Me.rbScreen.Items.Remove(Me.icScreenResizeHelper)
            Me.rbScreen.Width = CInt(260 * Me.ScaleFactor)
            Me.rbScreen.Tag = False
        End If


    End Sub

    ''' <summary>
    ''' Stacks mnuViewBy and mnuDisplayMode vertically as text-less small buttons. The width of 65
    ''' is not scaled.
    ''' </summary>
    Private Sub ShrinkOptions()
        If Me.IsShrunken(Me.rbOptions) = False Then
            'this group is a super pain. add the display mode and view by into a new item container which conatins two horizontal item containiers  
            Me.icOptions = New ItemContainer
            Me.icOptions.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.icOptions.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
            Me.icOptions.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuViewBy, Me.mnuDisplayMode})
            For Each btn As ButtonItem In Me.icOptions.SubItems
                Me.ConvertLargeToSmallButton(btn, False)
            Next
            ' btnNordeDorOptions is removed and added again after the new container so that it
            ' stays last in the bar.
            Me.rbOptions.Items.Remove(Me.btnNordeDorOptions)
            Me.rbOptions.Items.Add(Me.icOptions)
            Me.rbOptions.Items.Add(btnNordeDorOptions)
            Me.rbOptions.Width = 65
            Me.rbOptions.Tag = True
        End If
    End Sub
    ''' <summary>
    ''' Same ordering rule as the shrink: the options button is taken out and appended after the two
    ''' menus, then the container is removed.
    ''' </summary>
    Private Sub GrowOptions()
        If Me.IsShrunken(Me.rbOptions) Then
            For Each btn As ButtonItem In Me.icOptions.SubItems
                Me.UndoConvertLargeToSmallButton(btn)
            Next
            Me.rbOptions.Items.Remove(Me.btnNordeDorOptions)
            Me.rbOptions.Items.AddRange(New BaseItem() {Me.mnuViewBy, Me.mnuDisplayMode, Me.btnNordeDorOptions})
            Me.rbOptions.Items.Remove(Me.icOptions)
            ' At ScaleFactor 1.5 the bar becomes 300 wide. The shrunken width of 65 is never
            ' scaled.
            Me.rbOptions.Width = CInt(200 * Me.ScaleFactor)
            Me.rbOptions.Tag = False
        End If
    End Sub
    ''' <summary>
    ''' Packs the bar only when there are sync pages. Both conditions are evaluated because And does
    ''' not short-circuit. If there are no sync items, GrowNavigation runs instead. If the bar is
    ''' already shrunken and sync items exist, the only effect is hiding lblSync.
    ''' </summary>
    Private Sub ShrinkNavigation()
        If Me.IsShrunken(Me.rbNavigation) = False And Me.SyncContainer.SubItems.Count > 0 Then
            ' we need to add sync pages to be displayed too
            Me.icNavigationVertical = New ItemContainer
            Me.icNavigationResizeHelper = New ItemContainer
            Me.icNavigationVertical.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.icNavigationResizeHelper.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mnuJumpToPanel, Me.bPin})
            For Each btn As ButtonItem In Me.icNavigationResizeHelper.SubItems
                If btn.ImageSmall Is Nothing Then btn.ImageSmall = My.Resources.colorthickness_black16
                btn.Icon = Nothing
                Me.ConvertLargeToSmallButton(btn, True)
            Next
            'also pack navigation items
            Me.icNavigationVertical.SubItems.Clear()
            ' The vertical stack holds the small jump and pin row on top, then SyncContainer and
            ' lblSync beneath it.
            Me.icNavigationVertical.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icNavigationResizeHelper, Me.SyncContainer, Me.lblSync})
            Me.rbNavigation.Items.Add(Me.icNavigationVertical)
            Me.rbNavigation.Width = CInt(161 * Me.ScaleFactor)
            Me.rbNavigation.Tag = True
            'undo all this junk, since there are no sync pages then turn back the width cause theres nothing to see
        ElseIf Me.SyncContainer.SubItems.Count = 0 Then
            Me.GrowNavigation()
        End If
        ' This runs on every path, so it also overrides the lblSync visibility that GrowNavigation
        ' has just set.
        Me.lblSync.Visible = False

    End Sub

    ''' <summary>
    ''' Takes the small jump and pin row out of icNavigationVertical but keeps that container, which
    ''' still holds SyncContainer and lblSync. It then rebuilds the bar with the two buttons in
    ''' front of it.
    ''' </summary>
    Private Sub GrowNavigation()
        If Me.IsShrunken(Me.rbNavigation) Then
            For Each btn As ButtonItem In Me.icNavigationResizeHelper.SubItems
                If btn.Image Is Nothing Then btn.Image = My.Resources.colorthickness_black32
                Me.UndoConvertLargeToSmallButton(btn)
            Next

            Me.icNavigationVertical.SubItems.Remove(Me.icNavigationResizeHelper)
            Me.icNavigationVertical.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
            ' Clearing the bar removes everything first, so the AddRange below leaves exactly
            ' three items.
            Me.rbNavigation.Items.Clear()

            Me.lblSync.Visible = Me.SyncContainer.Visible
            Me.rbNavigation.Items.AddRange(New BaseItem() {Me.mnuJumpToPanel, Me.bPin, Me.icNavigationVertical})
            Me.rbNavigation.Tag = False
        End If
        ' Runs on every call, even when not shrunken. Example: with SyncContainer visible at
        ' ScaleFactor 1.5, 208 * 1.5 = 312. With it hidden, 88 * 1.5 = 132.
        Me.rbNavigation.Width = CInt(Me.IIf(Of Integer)(Me.SyncContainer.Visible, 208, 88) * Me.ScaleFactor)
    End Sub

    ''' <summary>
    ''' Puts the six drawing tools into two vertical columns inside a horizontal container. Pen,
    ''' text and selection go on the left, and eraser, highlighter and color on the right. All of
    ''' them become text-less small buttons.
    ''' </summary>
    Private Sub ShrinkBasicEditingHome()
        Dim btn As ButtonItem
        If Me.IsShrunken(Me.rbBasicEditing) = False Then

            Me.icBasicEditingHomeResizeHelper = New ItemContainer
            Me.icBasicEditingHomeResizeHelper2 = New ItemContainer
            Me.icBasicEditingHomeResizeHelper3 = New ItemContainer
            Me.icBasicEditingHomeResizeHelper2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            Me.icBasicEditingHomeResizeHelper3.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical

            Me.icBasicEditingHomeResizeHelper3.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Left
            Me.icBasicEditingHomeResizeHelper2.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Left

            Me.icBasicEditingHomeResizeHelper2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bPen, Me.bTextMode, Me.bSelection})
            Me.icBasicEditingHomeResizeHelper3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bEraser, Me.bHighlighter, Me.bColor})


            ' GlobalItem is switched off around the caption change so that the blank text is not
            ' passed to same-named items elsewhere in the ribbon. It is switched back on
            ' afterwards.
            bColor.GlobalItem = False
            bColor.Text = ""
            bColor.GlobalItem = True

            For Each btn In Me.icBasicEditingHomeResizeHelper2.SubItems
                Me.ConvertLargeToSmallButton(btn, False)
            Next

            For Each btn In Me.icBasicEditingHomeResizeHelper3.SubItems
                Me.ConvertLargeToSmallButton(btn, False)
            Next


            Me.icBasicEditingHomeResizeHelper.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Horizontal

            Me.icBasicEditingHomeResizeHelper.SubItems.Add(Me.icBasicEditingHomeResizeHelper2)
            Me.icBasicEditingHomeResizeHelper.SubItems.Add(Me.icBasicEditingHomeResizeHelper3)
            Me.rbBasicEditing.Items.Add(Me.icBasicEditingHomeResizeHelper)
            Me.rbBasicEditing.Width = CInt(71 * Me.ScaleFactor)
            Me.rbBasicEditing.Tag = True
        Else

        End If
    End Sub

    ''' <summary>
    ''' Restores the color caption in the same GlobalItem-guarded way. It re-adds the six tools in
    ''' their full order (pen, eraser, color, highlighter, text, selection), removes the container,
    ''' and returns every ButtonItem in the bar to large form.
    ''' </summary>
    Private Sub GrowBasicEditingHome()
        If Me.IsShrunken(Me.rbBasicEditing) Then

            bColor.GlobalItem = False
            bColor.Text = My.Resources.eldemex.ColorThicknessHTML
            bColor.GlobalItem = True

            Me.rbBasicEditing.Items.AddRange(New BaseItem() {Me.bPen, Me.bEraser, Me.bColor, Me.bHighlighter, Me.bTextMode, Me.bSelection})

            Me.rbBasicEditing.Items.Remove(Me.icBasicEditingHomeResizeHelper)
            For Each cntl As BaseItem In Me.rbBasicEditing.Items
                If TypeOf cntl Is ButtonItem Then
                    Me.UndoConvertLargeToSmallButton(CType(cntl, ButtonItem))
                End If
            Next

            Me.rbBasicEditing.Tag = False
        End If
        ' Set on every call, shrunken or not. At ScaleFactor 1.25 this is 411.25, which becomes
        ' 411.
        Me.rbBasicEditing.Width = CInt(329 * Me.ScaleFactor)
    End Sub

    ''' <summary>
    ''' Authoring version of ShrinkBasicEditingHome. It skips an empty bar and removes the six tools
    ''' from the bar explicitly before regrouping them.
    ''' </summary>
    Private Sub ShrinkBasicEditingAuthoring()
        Dim btn As ButtonItem
        If Me.IsShrunken(Me.rbBasicEditingAuthoring) = False AndAlso Me.rbBasicEditingAuthoring.Items.Count > 0 Then
            Try

                Me.rbBasicEditingAuthoring.Items.RemoveRange(New DevComponents.DotNetBar.BaseItem() {Me.bPenAuthoring, Me.bEraserAuthoring, Me.bColorAuthoring, Me.bHighlighterAuthoring, Me.bTextModeAuthoring, Me.bSelectionAuthoring})

                Me.icBasicEditingAuthoringResizeHelper = New ItemContainer
                Me.icBasicEditingAuthoringResizeHelper2 = New ItemContainer
                Me.icBasicEditingAuthoringResizeHelper3 = New ItemContainer
                Me.icBasicEditingAuthoringResizeHelper2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
                Me.icBasicEditingAuthoringResizeHelper3.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical

                Me.icBasicEditingAuthoringResizeHelper3.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Left
                Me.icBasicEditingAuthoringResizeHelper2.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Left

                Me.icBasicEditingAuthoringResizeHelper2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bPenAuthoring, Me.bTextModeAuthoring, Me.bSelectionAuthoring})
                Me.icBasicEditingAuthoringResizeHelper3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bEraserAuthoring, Me.bHighlighterAuthoring, Me.bColorAuthoring})


                bColorAuthoring.GlobalItem = False
                bColorAuthoring.Text = ""
                bColorAuthoring.GlobalItem = True

                For Each btn In Me.icBasicEditingAuthoringResizeHelper2.SubItems
                    Me.ConvertLargeToSmallButton(btn, False)
                Next

                For Each btn In Me.icBasicEditingAuthoringResizeHelper3.SubItems
                    Me.ConvertLargeToSmallButton(btn, False)
                Next


                Me.icBasicEditingAuthoringResizeHelper.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Horizontal
                Me.icBasicEditingAuthoringResizeHelper.SubItems.Add(Me.icBasicEditingAuthoringResizeHelper2)
                Me.icBasicEditingAuthoringResizeHelper.SubItems.Add(Me.icBasicEditingAuthoringResizeHelper3)
                Me.rbBasicEditingAuthoring.Items.Add(Me.icBasicEditingAuthoringResizeHelper)
                Me.rbBasicEditingAuthoring.Width = CInt(71 * Me.ScaleFactor)
                Me.rbBasicEditingAuthoring.Tag = True

            Catch ex As Exception
                NordeDor.Common.Log.WriteException(ex)
            End Try


        End If

    End Sub

    ''' <summary>
    ''' Mirror of GrowBasicEditingHome for the authoring bar. Unlike the home version, it removes
    ''' the container before adding the buttons back.
    ''' </summary>
    Private Sub GrowBasicEditingAuthoring()
        If Me.IsShrunken(Me.rbBasicEditingAuthoring) AndAlso Me.rbBasicEditingAuthoring.Items.Count > 0 Then
            Try
                bColorAuthoring.GlobalItem = False
                bColorAuthoring.Text = My.Resources.eldemex.ColorThicknessHTML
                bColorAuthoring.GlobalItem = True
                Me.rbBasicEditingAuthoring.Items.Remove(Me.icBasicEditingAuthoringResizeHelper)
                Me.rbBasicEditingAuthoring.Items.AddRange(New BaseItem() {Me.bPenAuthoring, Me.bEraserAuthoring, Me.bColorAuthoring, Me.bHighlighterAuthoring, Me.bTextModeAuthoring, Me.bSelectionAuthoring})

                For Each cntl As BaseItem In Me.rbBasicEditingAuthoring.Items
                    If TypeOf cntl Is ButtonItem Then
                        Me.UndoConvertLargeToSmallButton(CType(cntl, ButtonItem))
                    End If
                Next

                Me.rbBasicEditingAuthoring.Tag = False

            Catch ex As Exception
                NordeDor.Common.Log.WriteException(ex)
            End Try



        End If
        ' Width is reset on every call, even when the restore was skipped or failed.
        Me.rbBasicEditingAuthoring.Width = CInt(329 * Me.ScaleFactor)
    End Sub

#End Region
End Class
