' Adds ribbon layout, notification, PowerPoint-import and autosave behaviour to the main MDI
' ribbon form. Ribbon groups switch between a full layout and a compact one that packs buttons
' into vertical item containers, with each group's Tag set to True on shrinking and False on
' growing. The PowerPoint path takes a temporary notebook held by Loader, passes it to a session
' or a new document, clears Loader's references and then disposes whatever is left. Autosaves live
' in one folder under TEMP, and recovery status is found by classifying each file name there and
' folding the classes into a single code.
#Region "Imports"

Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Util
Imports NordeDor.ElviLio.SecurityModule
Imports NordeDor.Cryptography
Imports DevComponents.DotNetBar
Imports DevComponents.Tree
Imports NordeDor.Common
Imports OsUtils
Imports NordeDor.ElviLio.Util.KeyboardHook
Imports NordeDor.ElviLio.Enums

#End Region

Partial Public Class mdiNORDEDOR
    Inherits Office2007RibbonForm

#Region "Methods"


    ''' <summary>
    ''' Reverses ShrinkWorkstation by restoring the three large buttons to the bar with their longer
    ''' captions and discarding the helper container. With ScaleFactor 1.25 the width becomes
    ''' CInt(245) = 245.
    ''' </summary>
    Private Sub GrowWorkstation()
        ' Grows only while rbWorkstation holds items.
        If IsShrunken(rbWorkstation) AndAlso rbWorkstation.Items.Count > 0 Then
            Try
                Dim bi As ButtonItem
                For Each bi In icWorkstationResizeHelper.SubItems
                    UndoConvertLargeToSmallButton(bi)
                Next

                btnPollMonitor.Text = My.Resources.eldemex.SendPollHTML
                btnShutDownWks.Text = My.Resources.eldemex.ShutDownMachines
                bTransferFile.Text = My.Resources.eldemex.SendFilesHTML

                rbWorkstation.Items.Remove(icWorkstationResizeHelper)
                rbWorkstation.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {bTransferFile, btnPollMonitor, btnShutDownWks})
                ' The container is disposed only after the buttons were put back on the bar, so
                ' the buttons outlive it; the field is cleared so the next shrink builds a fresh
                ' container.
                icWorkstationResizeHelper.Dispose()
                icWorkstationResizeHelper = Nothing

                rbWorkstation.Tag = False
                rbWorkstation.Width = CInt(196 * ScaleFactor)
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Has three outcomes: first shrink (rebuild into a vertical container), already shrunk and
    ''' text hidden (image-only width 86), or already shrunk and text shown (width 149). Both widths
    ''' are scaled, so with ScaleFactor 1.25 they become 186 and 108 (CInt rounds 107.5 to the even
    ''' 108).
    ''' </summary>
    Private Sub ShrinkWorkstation(ByVal ShowText As Boolean)
        If rbWorkstation.Items.Count = 0 Then Return
        If Not IsShrunken(rbWorkstation) Then
            Try
                ' The Tag is set before the items move; the grow/shrink methods treat it as the
                ' flag for which layout is current.
                rbWorkstation.Tag = True
                rbWorkstation.Items.RemoveRange(New DevComponents.DotNetBar.BaseItem() {bTransferFile, btnPollMonitor, btnShutDownWks})
                btnPollMonitor.Text = My.Resources.eldemex.SendPoll
                btnShutDownWks.Text = My.Resources.eldemex.ShutDown
                bTransferFile.Text = My.Resources.eldemex.SendFiles
                icWorkstationResizeHelper = New DevComponents.DotNetBar.ItemContainer
                icWorkstationResizeHelper.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
                icWorkstationResizeHelper.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Left
                icWorkstationResizeHelper.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
                icWorkstationResizeHelper.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {bTransferFile, btnPollMonitor, btnShutDownWks})

                For Each item As DevComponents.DotNetBar.ButtonItem In icWorkstationResizeHelper.SubItems
                    ConvertLargeToSmallButton(item, ShowText)
                Next
                rbWorkstation.Items.Add(icWorkstationResizeHelper)
                rbWorkstation.Width = CInt(IIf(ShowText, 149, 86) * ScaleFactor)
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        ElseIf Not ShowText Then
            Try
                For Each item As DevComponents.DotNetBar.ButtonItem In icWorkstationResizeHelper.SubItems
                    item.ButtonStyle = eButtonStyle.Default
                    item.RecalcSize()
                Next
                rbWorkstation.RecalcLayout()
                rbWorkstation.Width = CInt(86 * ScaleFactor)
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        Else
            Try
                For Each item As DevComponents.DotNetBar.ButtonItem In icWorkstationResizeHelper.SubItems
                    item.ButtonStyle = eButtonStyle.ImageAndText
                    item.RecalcSize()
                Next
                rbWorkstation.Width = CInt(149 * ScaleFactor)
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Puts the answer and part-control buttons into two vertical containers of two small text-less
    ''' buttons each and narrows the bar to 163 scaled units; it does nothing if the bar is already
    ''' marked shrunk.
    ''' </summary>
    Private Sub ShrinkInteractionHome()
        If Not IsShrunken(rbInteraction) Then
            icInteractionHomeResizeHelper2 = New DevComponents.DotNetBar.ItemContainer
            icInteractionHomeResizeHelper3 = New DevComponents.DotNetBar.ItemContainer
            icInteractionHomeResizeHelper2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            icInteractionHomeResizeHelper3.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
            icInteractionHomeResizeHelper3.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Left
            icInteractionHomeResizeHelper2.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Left
            icInteractionHomeResizeHelper2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {bMCAnswers, bAnswerManagement})
            icInteractionHomeResizeHelper3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {bPartControlHome, btnRequestStatusHome})

            For Each item As DevComponents.DotNetBar.ButtonItem In icInteractionHomeResizeHelper2.SubItems
                ConvertLargeToSmallButton(item, False)
            Next

            For Each item As DevComponents.DotNetBar.ButtonItem In icInteractionHomeResizeHelper3.SubItems
                ConvertLargeToSmallButton(item, False)
            Next

            rbInteraction.Items.Add(icInteractionHomeResizeHelper2)
            rbInteraction.Items.Add(icInteractionHomeResizeHelper3)
            ' A zero fixed size is set here, while GrowInteractionHome sets the width from the
            ' session state.
            bMCAnswers.FixedSize = New Size(0, 0)

            rbInteraction.Width = CInt(163 * ScaleFactor)
            rbInteraction.Tag = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the full item list in a fixed order and undoes the small-button conversion, then
    ''' drops the start-session button while a session runs. The width logic after the If runs on
    ''' every call, so the answer button's width follows the session state even when nothing was
    ''' shrunk.
    ''' </summary>
    Private Sub GrowInteractionHome()
        If IsShrunken(rbInteraction) Then
            rbInteraction.Items.Clear()
            rbInteraction.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {bStartSessionHome, btnGoToSessionHome, bMCAnswers, bAnswerManagement, bPartControlHome, btnRequestStatusHome})
            For Each item As DevComponents.DotNetBar.BaseItem In rbInteraction.Items
                If TypeOf item Is ButtonItem Then
                    UndoConvertLargeToSmallButton(CType(item, ButtonItem))
                End If
            Next

            If ServerCon.InSession Then
                rbInteraction.Items.Remove(bStartSessionHome)
            End If

            rbInteraction.Tag = False
        End If
        Dim ItemWidth As Integer = 0
        If ServerCon.InSession Then
            ' In a session the answer button gets the width ChooseWidth returns; outside one it
            ' gets 0.
            ItemWidth = ChooseWidth(0, 0, 95)
        End If
        bMCAnswers.FixedSize = New Size(ItemWidth, 0)
        rbInteraction.Width = CInt(270 * ScaleFactor)
    End Sub

    ''' <summary>
    ''' Places the home-tab ribbon bars left to right according to the mode flags below. Other is
    ''' True only when none of the four modes applies. For example, signed on with vision and part
    ''' control but no monitor gives MI, so the monitor bar follows rbInteraction.
    ''' </summary>
    Private Sub ReorderHomeRibbonbars()
        rpHome.SuspendLayout()
        Dim bVision As Boolean = ServerCon.SignedOn AndAlso ServerCon.Srv.bVision
        ' Monitoring also requires a user type other than 0.
        Dim bMonitor As Boolean = ServerCon.SignedOn AndAlso ServerCon.Srv.bMonitor AndAlso ServerCon.User.nDUserTypeID <> 0
        Dim isStudentClass As Boolean = ServerCon.SignedOn AndAlso ServerCon.SessionDoc IsNot Nothing AndAlso ServerCon.SessionDoc.ClassUserType = 0
        Dim bPartControl As Boolean = ServerCon.SignedOn AndAlso bVision AndAlso HasModClass AndAlso Not isStudentClass
        Dim MTI As Boolean = bVision And bMonitor And bPartControl
        Dim MI = bVision And Not bMonitor And bPartControl
        Dim MTMode = Not bVision And bMonitor
        Dim MT As Boolean = bVision And Not bPartControl
        Dim Other = Not (MTI Or MI Or MTMode Or MT)

        rbLastColorsUsed.Left = 3
        rbBasicEditing.Left = rbLastColorsUsed.Right + 2
        rbInputBoxesHome.Left = rbBasicEditing.Right
        rbShapesHome.Left = rbInputBoxesHome.Right + 2
        ' Only in the Other mode does the clipboard bar follow the shapes bar; in every other mode
        ' it follows the input-box bar.
        rbClipboard.Left = IIf(Other, rbShapesHome.Right, rbInputBoxesHome.Right) + 4
        rbInteraction.Left = rbClipboard.Right + 2
        rbStudent.Left = rbClipboard.Right + 2

        If MTMode Then
            rbMonitorHome.Left = 3
        Else
            rbMonitorHome.Left = IIf(MI, rbInteraction.Right, rbStudent.Right) + 2
        End If
        ' ResumeLayout(False) restores layout without forcing an immediate layout pass over the
        ' positions set above.
        rpHome.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Shows a transient alert balloon in the bottom-right corner of the working area of the screen
    ''' that holds this form. AutoResize runs before the location is computed so the balloon's real
    ''' size is used. mBalloonIconCount counts open alerts and is decremented by
    ''' NotifyIconFormCloseHandler.
    ''' </summary>
    Public Sub ShowNotifyIcon(<Localizable(True)> ByVal message As String)
        Try
            Dim icon As New DevComponents.DotNetBar.Balloon
            Dim rect As Rectangle = Screen.GetWorkingArea(Me)
            icon.Style = eBallonStyle.Alert
            icon.Text = message
            icon.CaptionText = My.Resources.Resources.NordeDor
            icon.AutoResize()
            icon.Location = New Point(rect.Right - icon.Width, rect.Bottom - icon.Height)
            icon.AutoClose = True
            icon.AutoCloseTimeOut = 10
            icon.AlertAnimation = eAlertAnimation.BottomToTop
            icon.AlertAnimationDuration = 300
            icon.Icon = Instance.Icon
            icon.Show(False)
            mBalloonIconCount += 1
            AddHandler icon.FormClosed, AddressOf NotifyIconFormCloseHandler
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches itself from the closed balloon and decrements the open-alert count; the decrement
    ''' sits outside the Try so the count still drops if detaching throws.
    ''' </summary>
    Private Sub NotifyIconFormCloseHandler(sender As Object, e As FormClosedEventArgs)
        Try
            RemoveHandler CType(sender, Balloon).FormClosed, AddressOf NotifyIconFormCloseHandler
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        mBalloonIconCount -= 1
    End Sub

    ''' <summary>
    ''' Shows a balloon anchored to the given ribbon item. Unlike ShowNotifyIcon it is not counted
    ''' in mBalloonIconCount and is given a fixed width of 300.
    ''' </summary>
    Public Sub ShowNotifyBalloon(ByVal message As String, ByVal control As BaseItem)
        Try
            Dim icon As New DevComponents.DotNetBar.Balloon
            Dim rect As Rectangle = Screen.GetWorkingArea(Me)
            icon.Style = eBallonStyle.Balloon
            icon.Text = message
            icon.CaptionText = My.Resources.Resources.NordeDor
            icon.Location = New Point(rect.Right - icon.Width, rect.Bottom - icon.Height)
            icon.AutoClose = True
            icon.AutoCloseTimeOut = 10
            icon.AlertAnimation = eAlertAnimation.BottomToTop
            icon.AlertAnimationDuration = 300
            icon.Icon = Instance.Icon
            icon.Width = 300
            icon.Show(control, False)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Renumbers the keytips of the quick-access items that remain, skipping the item being
    ''' removed, the start button and the customize item. i advances only when SetQATKeytip assigned
    ''' a tip, so the numbers stay contiguous.
    ''' </summary>
    Private Sub RibbonControl1_BeforeRemoveItemFromQuickAccessToolbar(ByVal sender As System.Object, ByVal e As DevComponents.DotNetBar.RibbonCustomizeEventArgs) Handles RibbonControl1.BeforeRemoveItemFromQuickAccessToolbar
        Dim i As Integer = 1
        For Each bi As DevComponents.DotNetBar.BaseItem In RibbonControl1.QuickToolbarItems
            If bi IsNot e.ContextObject AndAlso bi IsNot Office2007StartButton1 AndAlso bi IsNot QatCustomizeItem1 AndAlso SetQATKeytip(bi, i) Then
                i += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps a 1-based position to a keytip: 1 to 9 give "1" to "9", 10 to 18 give "09" down to "01"
    ''' (10 → "09", 18 → "01"), and 19 or more give "0" plus a letter (19 → ChrW(65) = "A", 20 →
    ''' "B"). It returns False, and assigns nothing, for Nothing or the start button.
    ''' </summary>
    Private Function SetQATKeytip(ByVal bi As BaseItem, ByVal count As Integer) As Boolean
        If bi IsNot Nothing AndAlso Not (bi Is Office2007StartButton1) Then
            Dim kt As String = ""
            If count < 10 Then
                kt = count.ToString
            ElseIf count < 19 Then
                kt = "0" & (19 - count).ToString
            Else
                kt = "0" & ChrW(count + 46)
            End If
            bi.KeyTips = kt
            Return True
        End If
        Return False
    End Function

    Private Sub SetTableDimensionsButtonText()
        ' The resource format string receives rows as {0} and columns as {1}.
        btnTableDimensions.Text =
            String.Format(My.Resources.eldemex.TableDimensions,
                          clsDrawingTool.TableRows.ToString,
                          clsDrawingTool.TableCols.ToString)
    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Detaches the WPF child from each document's host (and from the student-margin controls) when
    ''' the window handle goes away; mdiNORDEDOR_HandleCreated reattaches the same content if the
    ''' handle is created again.
    ''' </summary>
    Private Sub mdiNORDEDOR_HandleDestroyed(sender As Object, e As System.EventArgs) Handles Me.HandleDestroyed
        For Each Frm As Form In MdiChildren
            If TypeOf Frm Is frmDocument Then
                Dim display As frmDocument = DirectCast(Frm, frmDocument)
                display.wpfHost.Child = Nothing
            End If
        Next
        If StudentMargin IsNot Nothing AndAlso ExpandableNordeDorControls1 IsNot Nothing Then
            ExpandableNordeDorControls1.ToggleElementHostChild(False)
        End If
    End Sub

    Private Sub mdiNORDEDOR_HandleCreated(sender As Object, e As System.EventArgs) Handles Me.HandleCreated
        For Each Frm As Form In MdiChildren
            If TypeOf Frm Is frmDocument Then
                Dim display As frmDocument = DirectCast(Frm, frmDocument)
                ' Reattaches each document's Inboxes element as the host's child.
                display.wpfHost.Child = display.Inboxes
            End If
        Next
        If StudentMargin IsNot Nothing AndAlso ExpandableNordeDorControls1 IsNot Nothing Then
            ExpandableNordeDorControls1.ToggleElementHostChild(True)
        End If
    End Sub

#End Region

#Region "Presentation Methods"

    ''' <summary>
    ''' Finishes a PowerPoint import. With HasModClass the open session-start dialogs are closed and
    ''' a session starts from Loader's temporary notebook; otherwise the notebook opens as a
    ''' document. The Finally always resets Loader, so on every path Loader is left without a
    ''' pending import.
    ''' </summary>
    Public Sub StartPPtSession()
        Try
            If HasModClass Then
                If frmSessionAdvanced2.Instance IsNot Nothing Then frmSessionAdvanced2.Instance.Close()
                If frmVisionMonitorStart2.Instance IsNot Nothing Then frmVisionMonitorStart2.Instance.Close()
                StartSession(Loader.TmpBook, Loader.TmpName)
                ' Clearing these before CleanUpPPtInLoader runs in the Finally keeps the notebook
                ' now handed to the session from being disposed.
                Loader.TmpBook = Nothing
                Loader.TmpName = Nothing
            Else
                OpenPPtNotebook()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(My.Resources.welleto.ErrorStartSessionFromPPT, My.Resources.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The pending-import status text is cleared only if it still shows that message, so
            ' other status text is left alone.
            If sbpSave.Text = My.Resources.welleto.PendingPPTImport Then sbpSave.Text = String.Empty
        Finally
            CleanUpPPtInLoader()
        End Try
    End Sub

    ''' <summary>
    ''' Requires Loader.TmpBook to be set. It is marked modified and given an empty file path, so
    ''' the imported content counts as unsaved. It opens as a student document when in a session
    ''' without being the moderator, otherwise as stand-alone.
    ''' </summary>
    Public Sub OpenPPtNotebook()
        Loader.TmpBook.isModified = True
        If ServerCon.InSession AndAlso Not ServerCon.SessionDoc.Moderator Then
            Dim newFrmDocument = New frmDocument(NoteBook.TrimFileName(Loader.strFileOpen), Loader.gClassID, String.Empty, CUserType.ctStudent, Loader.TmpBook)
            newFrmDocument.FilePath = String.Empty
        Else
            Dim newFrmDocument = New frmDocument(NoteBook.TrimFileName(Loader.strFileOpen), Loader.gClassID, String.Empty, CUserType.ctStandAlone, Loader.TmpBook)
            newFrmDocument.FilePath = String.Empty
        End If
        ' Loader's references are cleared before cleanup so the notebook now owned by the new
        ' document is not disposed.
        Loader.TmpBook = Nothing
        Loader.TmpName = Nothing
        If sbpSave.Text = My.Resources.welleto.PendingPPTImport Then sbpSave.Text = String.Empty
        CleanUpPPtInLoader()
        Activate()
    End Sub


    ''' <summary>
    ''' Disposes any temporary notebook Loader still holds and resets the import flags. Each step
    ''' checks for Nothing, so repeated calls, as in StartPPtSession → OpenPPtNotebook, do no harm.
    ''' </summary>
    Protected Sub CleanUpPPtInLoader()
        If Loader IsNot Nothing Then
            If Loader.TmpBook IsNot Nothing Then
                Loader.TmpBook.Dispose()
                Loader.TmpBook = Nothing
            End If
            Loader.TmpName = Nothing
            Loader.PowerPointStartSession = False
            Loader.FromPowerPoint = False
        End If
    End Sub

#End Region

#Region "Auto Save Methods"

    ''' <summary>
    ''' Collects the received pages of every pushed item into one new notebook and saves it to
    ''' filePath. Each page gets a fresh GUID, and its animations can be dropped. countNewPushed
    ''' falls by one per pushed item, and an empty list still saves an empty notebook. Any exception
    ''' is logged and the save does not happen.
    ''' </summary>
    Public Shared Sub SaveUnhandledSumissions(filePath As String, keepPrivateObjects As Boolean, removeAnimations As Boolean)
        Dim pushedItemsList As List(Of ElviLio.Commands.AManagement) = frmBasicPartPanelManagement.PushedItems
        Dim notebook As New NoteBook
        Try
            For Each pushedItem As ElviLio.Commands.AManagement In pushedItemsList
                frmBasicPartPanelManagement.countNewPushed -= 1
                Dim pageList = pushedItem.ReceivedPages
                For Each page In pageList
                    page.UniqueID = Guid.NewGuid()
                    If removeAnimations Then
                        page.AnimationList.Clear()
                    End If
                    Instance.RemoveUnwantedObjectsFromPage(page, keepPrivateObjects)
                    notebook.AddPage(page)
                Next
            Next
            notebook.Save(filePath)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' With no name or an empty id this returns the autosave folder itself; otherwise it returns a
    ''' file path inside it, with the name and GUID joined without a separator, e.g.
    ''' "…\autosaved\Lesson" &amp; guid &amp; ".dyz".
    ''' </summary>
    Public Shared Function GetAutoSaveLocation(ByVal name As String, ByVal docId As Guid) As String
        If String.IsNullOrEmpty(name) OrElse docId = Guid.Empty Then
            Return Environment.GetEnvironmentVariable("TEMP") & "\NordeDor\autosaved"
        End If
        Return Environment.GetEnvironmentVariable("TEMP") & "\NordeDor\autosaved\" & name & docId.ToString() & ".dyz"
    End Function

    ''' <summary>
    ''' Deletes only files ending in ".dyz" in the autosave folder and creates the folder if it is
    ''' missing.
    ''' </summary>
    Public Sub ClearAutoSaves()
        Try
            Dim folder = GetAutoSaveLocation(String.Empty, Guid.Empty)
            If Directory.Exists(folder) Then
                For Each filePath As String In Directory.GetFiles(folder)
                    If filePath.EndsWith(".dyz") Then
                        File.Delete(filePath)
                    End If
                Next
            Else
                Directory.CreateDirectory(folder)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Classifies an autosave path: 1 if it contains "Retrieved" (checked first, so a retrieved
    ''' .dyz file is 1), 2 if it contains ".dyz", else 0.
    ''' </summary>
    Private Function fileMap(myFile As String) As Integer
        If myFile.Contains("Retrieved") Then
            Return 1
        End If
        If myFile.Contains(".dyz") Then
            Return 2
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Folds the file classes: a running 0 takes the next class, equal classes keep it, and any
    ''' mismatch (including a later 0) gives 3. For example [2, 1] → 3, [0, 2] → 2, [2, 0] → 3, and
    ''' 3 against anything but 3 stays 3.
    ''' </summary>
    Private Function fileReduce(autoSaveStateToThisPoint As Integer, nextAutoSaveCondition As Integer) As Integer
        If autoSaveStateToThisPoint = 0 Then
            Return nextAutoSaveCondition
        End If
        If autoSaveStateToThisPoint = nextAutoSaveCondition Then
            Return autoSaveStateToThisPoint
        Else
            Return 3
        End If
    End Function


    ''' <summary>
    ''' Returns 0 when the folder is empty, missing (it is then created and the function falls
    ''' through to the Integer default 0) or unreadable. Otherwise it returns the fold of the file
    ''' classes: 1 all retrieved, 2 all plain autosaves, 3 mixed.
    ''' </summary>
    Public Function HasRecoverableAutoSaves() As Integer
        Try
            Dim folder = GetAutoSaveLocation(String.Empty, Guid.Empty)
            If Directory.Exists(folder) Then
                Dim fileList As String() = Directory.GetFiles(folder)
                If (fileList.Length > 0) Then
                    ' Aggregate without a seed starts from the first file's class, and this is why
                    ' an empty list is ruled out first.
                    Return fileList.Select(AddressOf fileMap).Aggregate(AddressOf fileReduce)
                End If
                Return 0
            Else
                Directory.CreateDirectory(folder)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Function

#End Region

End Class
