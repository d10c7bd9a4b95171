' Sends drawn objects and commands from this notebook to the live session, and keeps the main
' window's shared panels in step with whichever notebook is active. transmitObjs and transmitCmd
' start delegates with BeginInvoke so the caller does not wait. DoRealWorkObjs and DoRealWorkCmd
' decide whether a payload is sent, and to whom, from moderator status, user type, group number
' and page limits. Failures are logged, not raised. Activation points the margin panel, control
' panel and animation timeline at this notebook, and deactivation disables its menu items again.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Imports Statements"

Imports System.Collections.Generic
Imports NordeDor.Common
Imports System.Windows.Forms
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports NordeDor.ElviLio.Enums
Imports NordeDor.ElviLio.Events
Imports NordeDor.ElviLio.Graphics
Imports NordeDor.ElviLio.PPTLoader
Imports NordeDor.ElviLio.Util
Imports NordeDor.ZalvaTro
Imports Microsoft.Win32
Imports System.Diagnostics.CodeAnalysis
Imports NordeDor.ElviLio.SessionDataInfo
Imports System.Windows.Ink
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows
Imports NordeDor.ElviLio.Util.OneNoteImport

#End Region

Partial Public Class frmDocument
   Inherits System.Windows.Forms.Form

#Region "Properties"


   'The Next two delegates are used to heavy work that can be ran in the background. Ex. Send, transmitting, etc.

#End Region

#Region "Functions"

   ''' <summary>
   ''' For non-moderators with toLimit set, only pages inside lowerGroupLimit..upperGroupLimit
   ''' (inclusive) are sent. With limits 3 and 5, page 5 passes but page 6 returns before anything
   ''' is built.
   ''' </summary>
   Public Sub DoRealWorkObjs(ByVal arl As List(Of GraphicsObject), ByVal pNum As Integer)
      If Not Moderator AndAlso toLimit = True Then
         If pNum < lowerGroupLimit Or pNum > upperGroupLimit Then
            Exit Sub
         End If
      End If

      ' The mask always starts with USE_PNUMBER so the receiver uses PageNumber. The group flag is
      ' ORed on top only for a grouped user.
      Dim args As New SessionDataArgs
      args.dwMask = SessionDataInfo.USE_PNUMBER
      args.PageNumber = pNum
      Try

         If Inboxes.GroupNumber <> 0 Then
            args.dwMask = args.dwMask Or SessionDataInfo.USE_GROUPTYPE
            args.ToGroupID = Inboxes.GroupNumber
         End If


         ' An ungrouped student sends nothing, even in session. Only a teacher (by class or object
         ' user type) or a member of a group transmits objects.
         If Inboxes.dScroll.InSession AndAlso (ClassUserType = CUserType.Teacher Or ObjectUserType = ObjectUserType.Teacher Or Not Inboxes.GroupNumber = 0) Then

            Dim sdb As New SessionDataInfo(ServerCon.User.strUserID, arl, args)
            ServerCon.SessionX.Transmit(sdb)

         End If
      Catch ex As Exception
         ' The exception is logged and swallowed, so a background caller never sees the failure.
         Log.WriteException(ex)

      End Try
   End Sub


   Public Sub transmitObjs(ByVal arl As List(Of GraphicsObject), ByVal pNum As Integer)
      ' Returns at once. No completion callback or state object is given.
      ASynchDelegateObjs.BeginInvoke(arl, pNum, Nothing, Nothing)
   End Sub

   ''' <summary>
   ''' Moderators send every command unchanged. For other users, only the command types tested below
   ''' go out, and any other type is silently dropped.
   ''' </summary>
   Public Sub DoRealWorkCmd(ByVal cmd As CommandsObject)

      Try

         If Inboxes.dScroll.InSession Then
            If Moderator Then
               ServerCon.SessionX.Transmit(New SessionDataInfo(ServerCon.User.strUserID, cmd))
            Else
               ' These three command types are broadcast with no addressing arguments.
               If cmd.MyType = NordeDorType.DESTINATIONBOX Or cmd.MyType = NordeDorType.REQUESTSAVE Or cmd.MyType = NordeDorType.RECORDACTION Then
                  ServerCon.SessionX.Transmit(New SessionDataInfo(ServerCon.User.strUserID, cmd))

               ElseIf cmd.MyType = NordeDorType.STATUSUPDATE Then
                  ' JOINLATE and GENERIC status updates go to everyone. Any other status update is
                  ' addressed only to teachers through nToUserType.
                  If CType(cmd, StatusUpdate).UpType = UpdateType.JOINLATE Or CType(cmd, StatusUpdate).UpType = UpdateType.GENERIC Then
                     ServerCon.SessionX.Transmit(New SessionDataInfo(ServerCon.User.strUserID, cmd))
                  Else

                     Dim sdi As New SessionDataInfo(ServerCon.User.strUserID, cmd)

                     sdi.nToUserType = UserType.Teacher
                     ServerCon.SessionX.Transmit(sdi)
                  End If
               Else

                  ' A manipulative is sent by grouped users and teachers. When the user is
                  ' grouped, the group ID rides along in the arguments.
                  If cmd.MyType = NordeDorType.MANIPULATIVE And (Not Inboxes.GroupNumber = 0 Or ClassUserType = CUserType.Teacher Or ObjectUserType = ObjectUserType.Teacher) Then

                     Dim cmdArgs As New SessionDataInfo.SessionDataArgs
                     Try
                        If Inboxes.GroupNumber <> 0 Then
                           cmdArgs.dwMask = cmdArgs.dwMask Or SessionDataInfo.USE_GROUPTYPE
                           cmdArgs.ToGroupID = Inboxes.GroupNumber
                        End If

                        ServerCon.SessionX.Transmit(New SessionDataInfo(ServerCon.User.strUserID, cmd, cmdArgs))
                     Catch ex As Exception
                        Log.WriteException(ex)
                     End Try
                  Else

                     ' Because And binds tighter than Or, this reads: (ClassGroup control from an
                     ' object-teacher) Or (grouped user And (no limit Or active page in range)).
                     ' Example: a grouped student with toLimit set and limits 2..4 sends on page 3
                     ' but not on page 5.
                     If cmd.MyType = NordeDorType.SHAREDCNTRL AndAlso (CType(cmd, SharedControl).GroupType = GroupType.ClassGroup And ObjectUserType = ObjectUserType.Teacher Or Not Inboxes.GroupNumber = 0 And (Not toLimit Or (Inboxes.ActivePage >= lowerGroupLimit And Inboxes.ActivePage <= upperGroupLimit))) Then
                        Dim cmdArgs As New SessionDataInfo.SessionDataArgs
                        If Inboxes.GroupNumber <> 0 Then
                           cmdArgs.dwMask = cmdArgs.dwMask Or SessionDataInfo.USE_GROUPTYPE
                           cmdArgs.ToGroupID = Inboxes.GroupNumber
                        End If

                        ServerCon.SessionX.Transmit(New SessionDataInfo(ServerCon.User.strUserID, cmd, cmdArgs))
                     End If

                  End If
               End If
            End If
         End If
      Catch ex As Exception
         Log.WriteException(ex)
      End Try
   End Sub

   Public Sub transmitCmd(ByVal cmd As CommandsObject)
      ASynchDelegateCmd.BeginInvoke(cmd, Nothing, Nothing)
   End Sub
   ''' <summary>
   ''' Re-points the main window's shared margin, tools and panels at this notebook each time it
   ''' comes to the front.
   ''' </summary>
   Private Sub frmDocument_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated


      Try
         Log.WriteFormatted("Notebook Activated", Me.Text)
         EnableDocumentItems()
         ' A non-moderator in a session cannot stay in projector mode, so that window is closed.
         If mdiNORDEDOR.Instance.isProjectorMode AndAlso (Not Moderator And ServerCon.InSession) Then
            frmProjectorMode.Instance.CloseMe()
         End If
         mdiNORDEDOR.Instance.StudentMargin.IsEnabled = True
         ' If the active page has no margin, the panel gets a new Margin built on the
         ' private-notes background. That new margin is not stored on the page.
         If Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).margin Is Nothing Then
            mdiNORDEDOR.Instance.StudentMargin.dScroll.Margin = New Margin(mdiNORDEDOR.Instance.StudentMargin.dScroll.PrivateNotesBG)
         Else
            mdiNORDEDOR.Instance.StudentMargin.dScroll.Margin = Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).margin
         End If
         mdiNORDEDOR.Instance.StudentMargin.userType = Inboxes.userType
         mdiNORDEDOR.Instance.StudentMargin.eraserUserType = Inboxes.eraserUserType
         If mdiNORDEDOR.Instance.ExpandableNordeDorControls1 IsNot Nothing Then
            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.UpdateButtonsAndText()
         End If
         ' The monitor tab is not left selected. Focus moves to the first visible tab instead.
         If mdiNORDEDOR.Instance.RibbonControl1.SelectedRibbonTabItem Is mdiNORDEDOR.Instance.rtabMonitor Then
            mdiNORDEDOR.Instance.RibbonControl1.SelectFirstVisibleRibbonTab()
         End If
         ' In session, a moderator looking at the workstation list is switched to the participant
         ' list.
         If Moderator AndAlso Inboxes.dScroll.InSession And mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ActiveControl = NordeDorControlType.WorkstationList Then
            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.ParticipantList)
         End If

         ' The timeline must be assigned before UpdateAnimationTimeline, which does nothing while
         ' AnimationTimeline is Nothing.
         mdiNORDEDOR.Instance.ExpandableNordeDorControls1.AnimationTimeline = aniTimeline

         UpdateAnimationTimeline()
      Catch ex As Exception
         Log.WriteException(ex)

      End Try
   End Sub

   ''' <summary>
   ''' Refreshes the timeline only when the main form, its control panel and a timeline all exist.
   ''' Otherwise it is a no-op.
   ''' </summary>
   Public Sub UpdateAnimationTimeline()
      If mdiNORDEDOR.Instance IsNot Nothing AndAlso mdiNORDEDOR.Instance.ExpandableNordeDorControls1 IsNot Nothing AndAlso mdiNORDEDOR.Instance.ExpandableNordeDorControls1.AnimationTimeline IsNot Nothing Then

         Dim aniList As List(Of List(Of String)) = Inboxes.getAnimationListForUI()

         mdiNORDEDOR.Instance.ExpandableNordeDorControls1.AnimationTimeline.SetAnimationList(aniList)

      End If

   End Sub

   ''' <summary>
   ''' Returns True when the caller should cancel. If syncing in session, it warns and returns True.
   ''' If the book has audio, Yes clears the audio and returns False, and No returns True. With
   ''' neither condition it returns False.
   ''' </summary>
   Public Function CancelFromExistingAudio() As Boolean
      If Inboxes.dScroll.InSession And Inboxes.dScroll.currentlySyncingObjects Then
         Windows.Forms.MessageBox.Show(Me, My.Resources.welleto.PasteWhileRecordingWarn, My.Resources.Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
         Return True
      ElseIf Inboxes.dScroll.Book.HasAudio Then
         ' Button2 makes No the default, so pressing Enter keeps the audio and cancels.
         If Windows.Forms.MessageBox.Show(Me, My.Resources.welleto.MustRemoveAudio, My.Resources.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
            Return True
         Else
            Inboxes.dScroll.Book.ClearAudio()
         End If
      End If
      Return False
   End Function

   ''' <summary>
   ''' Counterpart to Activated: the document items it enabled are disabled when the form loses
   ''' focus.
   ''' </summary>
   Private Sub frmDocument_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
      DisableDocumentItems()
   End Sub

   ''' <summary>
   ''' Copies the slider value to its label and to the pen thickness of this notebook, of the margin
   ''' panel when present, and of the projector window when projector mode is on.
   ''' </summary>
   Private Sub sliderThickness_valueChanged(ByVal sender As Object, ByVal e As EventArgs)
      Try
         'add this for changing ink pen thickness
         Dim tempNum As Integer = mdiNORDEDOR.Instance.sliderThickness.Value
         mdiNORDEDOR.Instance.sliderThickness.Text = tempNum.ToString

         Me.Inboxes.localTool.PixelThickness = tempNum
         If mdiNORDEDOR.Instance.StudentMargin IsNot Nothing Then
            mdiNORDEDOR.Instance.StudentMargin.localTool.PixelThickness = tempNum
         End If
         If My.Forms.mdiNORDEDOR.isProjectorMode Then
            frmProjectorMode.Instance.Inboxes.localTool.PixelThickness = tempNum
         End If

      Catch ex As Exception
         Log.WriteException(ex)
      End Try
   End Sub

#End Region


End Class
