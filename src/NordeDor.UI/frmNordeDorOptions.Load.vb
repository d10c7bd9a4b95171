' Fills the options dialog from the current connection settings, user preferences and main-window
' state when it loads, and publishes the form through a shared Instance property. Load copies
' connection values from ServerCon.Settings into both the communications parser and the text
' boxes. It then enables, disables or hides groups of controls according to sign-on state, session
' role, server features and whether a document is open. The values shown at load are also kept in
' the old* fields before the user can edit them. The two chat-default change handlers are attached
' only at the very end, after their selections have been set.
Option Strict Off
Option Explicit On
Imports System.Text
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports NordeDor.Common
Imports NordeDor.ElviLio.Enums
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Controls.MOT
Imports NordeDor.Communication
Imports System.Security.AccessControl

Partial Public Class frmNordeDorOptions
	Inherits System.Windows.Forms.Form

	Private Shared bDualChatWarning As Boolean = False

	''' <summary>
	''' Returns the form stored by the Load handler, so it reflects the most recently loaded options
	''' form.
	''' </summary>
	Friend Shared ReadOnly Property Instance As frmNordeDorOptions
		Get
			Return m_Instance
		End Get
	End Property

	''' <summary>
	''' Switches ribbon customization on or off for the bOpen2 and bSave2 items of the main window;
	''' Load passes False before the quick access panel loads its items.
	''' </summary>
	Private Sub ToggleCustomizeSpecialCases(ByVal Allow As Boolean)
		With mdiNORDEDOR.Instance
			.bOpen2.CanCustomize = Allow
			.bSave2.CanCustomize = Allow
		End With
	End Sub

	Private Sub frmNordeDorOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		m_Instance = Me
		' The parser gets the same server, short name, SSL flag and port as the text boxes below,
		' with the port converted to a string, so it can build the combined communication string.
		dykCommSettings = New NordeDorCommunicationsParser()
		dykCommSettings.Server = ServerCon.Settings.Server
		dykCommSettings.InstitutionName = ServerCon.Settings.ShortName
		dykCommSettings.SSL = ServerCon.Settings.SSL
		dykCommSettings.Port = CStr(ServerCon.Settings.Port)
		tbxServerName.Text = ServerCon.Settings.Server
		tbxServerID.Text = ServerCon.Settings.ShortName
		Dim asm As System.Reflection.Assembly
		Dim bMonitorAvailable, bVisionAvailable, bCommLocked, bCommTampered, bModerator, bDocumentOpen As Boolean
		Dim sbVersion As StringBuilder
		Dim bModeratorUser As Boolean
		Dim commString As String
		Dim alertLimit As Integer = 0
		Dim prefs As UserPreferences
		tbxPort.Text = ServerCon.Settings.Port.ToString()
		cbSSL.Checked = ServerCon.Settings.SSL
		tbxProxy.Text = ServerCon.Settings.ProxyAddress
		' Any ProxySetting other than 0 counts as using a proxy.
		cbUseProxy.Checked = Not (ServerCon.Settings.ProxySetting = 0)
		' Snapshot of the connection fields exactly as loaded, taken before any edit is possible.
		oldtxtHostName = tbxServerName.Text
		oldtxtInstituteName = tbxServerID.Text
		oldcbSSL = cbSSL.Checked
		oldtxtPort = tbxPort.Text
		oldcbUseProxy = cbUseProxy.Checked
		oldtxtProxy = tbxProxy.Text
		' A communication string is built only when a server is configured; if building fails, the
		' box keeps its existing text and the user sees a validation message.
		If Not String.IsNullOrEmpty(dykCommSettings.Server) Then
			commString = String.Empty
			If dykCommSettings.CreateCommunicationString(commString) Then
				tbxCommunicationString.Text = commString
			Else
				MessageBox.Show(My.Resources.CommunicationValidationError, My.Resources.NordeDor, MessageBoxButtons.OK)
			End If
		End If
		btnTest.Enabled = ServerCon.Settings.Valid()
		icipClassic.Visible = False
		bCommLocked = NordeDorSettings.CommLocked
		bCommTampered = NordeDorSettings.CommTampered
		' When signed on or locked, every control in the settings panel is disabled except
		' btnTest. That button stays enabled only when not signed on, which is the case where the
		' settings are locked while signed off.
		If ServerCon.SignedOn OrElse bCommLocked Then
			For Each ctrl As Control In ipCommSettings.Controls
				cbSSL.Enabled = False
				cbUseProxy.Enabled = False
				tbxCommunicationString.Enabled = False
				btnClassicView.Enabled = False
				If ctrl.Name <> btnTest.Name Then
					ctrl.Enabled = False
				Else
					ctrl.Enabled = Not ServerCon.SignedOn
				End If
			Next
			' A tampered lock takes precedence over a plain lock for the red header text. When
			' signed on but unlocked, the header gets the normal black text and its visibility is
			' left as it was.
			If bCommLocked Then
				If bCommTampered Then
					lblCommSettingsHeader.Text = My.Resources.ComTamperHeader
				Else
					lblCommSettingsHeader.Text = My.Resources.ComLockHeader
				End If
				lblCommSettingsHeader.ForeColor = Color.Red
				lblCommSettingsHeader.Visible = True
			Else
				lblCommSettingsHeader.Text = My.Resources.NordeDorCommunicationSettings
				lblCommSettingsHeader.ForeColor = Color.Black
			End If
		End If
		mnuChangePassword.Enabled = ServerCon.SignedOn AndAlso ServerCon.User.nAuthType = 0
		If mdiNORDEDOR.Instance.StudentMargin IsNot Nothing Then
			Dim bgGuid As Guid = mdiNORDEDOR.Instance.StudentMargin.dScroll.PrivateNotesBG
			' An empty GUID and the two listed GUIDs map to indexes 0, 1 and 2; any other GUID
			' leaves the selection unchanged.
			If bgGuid = Guid.Empty Then
				cbDefaultPrivateNotesBackground.SelectedIndex = 0
			ElseIf bgGuid = New Guid("22F0DACB-E74A-4F3E-AFA5-F580FC79EAD7") Then
				cbDefaultPrivateNotesBackground.SelectedIndex = 1
			ElseIf bgGuid = New Guid("5C9A4156-3F7F-417B-B37D-46E03E7EE188") Then
				cbDefaultPrivateNotesBackground.SelectedIndex = 2
			End If
		Else
			cbDefaultPrivateNotesBackground.SelectedIndex = 0
		End If
		' Missing preferences fall back to index 0, the same as StatusUseNames being False.
		If ServerCon.Preferences IsNot Nothing AndAlso ServerCon.Preferences.StatusUseNames Then
			cbViewUsersBy.SelectedIndex = 1
		Else
			cbViewUsersBy.SelectedIndex = 0
		End If
		' Only Left, Bottom and Right are accepted. Any other dock, such as Top or Fill, is logged
		' and the main window's controls are moved to the right before the combo shows Right.
		Select Case mdiNORDEDOR.Instance.ExpandableNordeDorControls1.Dock
			Case DockStyle.Left
				cbDocksite.SelectedItem = cbItemLeft
			Case DockStyle.Bottom
				cbDocksite.SelectedItem = cbItemBottom
			Case DockStyle.Right
				cbDocksite.SelectedItem = cbItemRight
			Case Else
				Log.WriteError("ExpandableNordeDorControls in unsupported docksite: Resetting docksite to Right")
				mdiNORDEDOR.Instance.SetControlsDockSide(DockStyle.Right)
				cbDocksite.SelectedItem = cbItemRight
		End Select
		mnuStatusBar.Visible = False
		mnuSmoothInk.Checked = WPFInbox.RealTimeSmoothing
		' The menu shows pressure as enabled, the inverse of the IgnorePressure flag.
		mnuPressure.Checked = Not WPFInbox.IgnorePressure
		mnuSpellCheck.Checked = WPFInbox.CheckSpelling
		mnuViewUserIDs.Checked = My.Forms.mdiNORDEDOR.ViewUserIDOnPanel
		mnuPreviewPanel.Checked = mdiNORDEDOR.PreviewPanelVisible
		' Participant-list options are editable only for a moderator in a session. alertLimit
		' starts at 0, is passed to getOptions, and its value afterwards becomes the count limit.
		If ServerCon.InSession AndAlso ServerCon.SessionDoc.ClassUserType = CUserType.Moderator Then
			cbAlertUser.Enabled = True
			nudAlertCountLimit.Enabled = True
			cbPartListStatus.Enabled = True
			cbPartListName.Enabled = True
			cbPartListSubmitted.Enabled = True
			cbPartListControl.Enabled = True
			cbPartListLetters.Enabled = True
			NordeDorClassStatus2.getOptions(cbPartListLetters.Checked, False, cbPartListStatus.Checked, cbPartListName.Checked, cbPartListSubmitted.Checked, cbPartListControl.Checked, cbAlertUser.Checked, alertLimit)
			nudAlertCountLimit.Value = alertLimit
		Else
			cbAlertUser.Enabled = False
			ccAlertCountLimit.Enabled = False
			cbPartListStatus.Enabled = False
			cbPartListName.Enabled = False
			cbPartListSubmitted.Enabled = False
			cbPartListControl.Enabled = False
			cbPartListLetters.Enabled = False
		End If
		' Unlike the check above, this one requires SessionX and SessionDoc to be present instead
		' of InSession.
		bModerator = ServerCon.SessionX IsNot Nothing AndAlso ServerCon.SessionDoc IsNot Nothing AndAlso ServerCon.SessionDoc.ClassUserType = CUserType.Moderator
		btnSession.Enabled = mdiNORDEDOR.HasModClass
		cbAllowPartBrowsing.Enabled = bModerator
		cbAllowAnonSub.Enabled = bModerator
		cbTransmitInk.Enabled = bModerator
		cbDisplayOnPrepared.Enabled = bModerator
		cbAllowPartViewNonSess.Enabled = bModerator
		btnAutoSynch.Enabled = bModerator
		btnManualSynch.Enabled = bModerator
		btnSelectNotes.Enabled = bModerator
		cbAutoSynch.Enabled = mdiNORDEDOR.HasModClass
		lblAutoSynch2.Enabled = bModerator
		lblAutoSynch3.Enabled = bModerator
		btnWorkGroups.Enabled = mdiNORDEDOR.HasModClass And Not ServerCon.InSession
		cbVisChat.SelectedIndex = ServerCon.Preferences.VisionChatDefault
		cbMonChat.SelectedIndex = ServerCon.Preferences.MonitorChatDefault
		' A server without Vision forces index 2 on the Vision chat default. A server without
		' Monitor or MonitorPlus, or at or below the version threshold, forces index 3 on the
		' Monitor one. With no server object, both stay at the preference value but are disabled.
		If ServerCon.Srv IsNot Nothing Then
			If ServerCon.Srv.bVision Then
				lblVisChat.Enabled = mdiNORDEDOR.HasModClass
				cbVisChat.Enabled = mdiNORDEDOR.HasModClass
			Else
				lblVisChat.Enabled = False
				cbVisChat.Enabled = False
				cbVisChat.SelectedIndex = 2
			End If
			If (ServerCon.Srv.bMonitor Or ServerCon.Srv.bMonitorPlus) AndAlso ServerCon.Srv.ServerVersionNumber > 5030000 Then
				lblMonChat.Enabled = mdiNORDEDOR.HasModClass
				cbMonChat.Enabled = mdiNORDEDOR.HasModClass
			Else
				lblMonChat.Enabled = False
				cbMonChat.Enabled = False
				cbMonChat.SelectedIndex = 3
			End If
		Else
			lblVisChat.Enabled = False
			cbVisChat.Enabled = False
			lblMonChat.Enabled = False
			cbMonChat.Enabled = False
		End If
		If mdiNORDEDOR.nbPreparedNotes IsNot Nothing Then
			lblPreparedName.Text = mdiNORDEDOR.nbPreparedNotes.fileName
		Else
			lblPreparedName.Text = My.Resources.NoPreparedNotes
		End If
		' The prepared notes name is set again in the moderator branch below, giving the same
		' result.
		cbAutoSynch.SelectedIndex = ServerCon.Preferences.ParticipantSynchronization
		If ServerCon.SessionX IsNot Nothing AndAlso ServerCon.SessionDoc IsNot Nothing AndAlso ServerCon.SessionDoc.ClassUserType = CUserType.Moderator Then
			cbAllowPartBrowsing.Checked = ServerCon.SessionX.bPartBrowse
			cbAllowAnonSub.Checked = ServerCon.Preferences.AllowAnonymousSubmission
			cbTransmitInk.Checked = Not ServerCon.SessionX.bFilterPI
			cbDisplayOnPrepared.Checked = ServerCon.Preferences.AllowPrivateInkImport
			cbAllowPartViewNonSess.Checked = ServerCon.SessionX.bCanViewNonSession
			If mdiNORDEDOR.nbPreparedNotes IsNot Nothing Then
				lblPreparedName.Text = mdiNORDEDOR.nbPreparedNotes.fileName
			Else
				lblPreparedName.Text = My.Resources.NoPreparedNotes
			End If
		End If
		ToggleCustomizeSpecialCases(False)
		QatCustomizePanel1.LoadItems(mdiNORDEDOR.Instance.RibbonControl1)
		' Duplicates and Home are always removed from the categories; the session dashboard and
		' Monitor categories are removed depending on features and role.
		QatCustomizePanel1.comboCategories.Items.Remove(My.Resources.Duplicates)
		QatCustomizePanel1.comboCategories.Items.Remove(My.Resources.Home)
		bModeratorUser = ServerCon.SignedOn AndAlso ServerCon.User.nDUserTypeID <> UserType.Student
		bVisionAvailable = ServerCon.SignedOn AndAlso ServerCon.Srv.bVision
		bMonitorAvailable = ServerCon.SignedOn AndAlso ServerCon.Srv.bMonitor AndAlso bModeratorUser
		' Without Vision, both dashboard categories go. A moderator class or a non-student user
		' keeps only the moderator one, and anyone else keeps only the participant one.
		If Not bVisionAvailable Then
			QatCustomizePanel1.comboCategories.Items.Remove(My.Resources.SessionDashModerator)
			QatCustomizePanel1.comboCategories.Items.Remove(My.Resources.SessionDashParticipant)
		ElseIf mdiNORDEDOR.HasModClass Or bModeratorUser Then
			QatCustomizePanel1.comboCategories.Items.Remove(My.Resources.SessionDashParticipant)
		Else
			QatCustomizePanel1.comboCategories.Items.Remove(My.Resources.SessionDashModerator)
		End If
		If Not bMonitorAvailable Then
			QatCustomizePanel1.comboCategories.Items.Remove(My.Resources.Monitor)
		End If
		' A document counts as open only when signed on and the active MDI child is a frmDocument;
		' the default tool combos below are editable only then.
		bDocumentOpen = ServerCon.SignedOn AndAlso mdiNORDEDOR.Instance.ActiveMdiChild IsNot Nothing AndAlso TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument
		cbDrawingColor.Enabled = bDocumentOpen
		cbDrawingThickness.Enabled = bDocumentOpen
		cbHighlighterColor.Enabled = bDocumentOpen
		cbHighlighterThickness.Enabled = bDocumentOpen
		cbTableDimensions.Enabled = bDocumentOpen
		cbFontFamily.Enabled = bDocumentOpen
		cbFontSize.Enabled = bDocumentOpen
		cbFontStyle.Enabled = bDocumentOpen
		cbSelectionTool.Enabled = bDocumentOpen
		If ServerCon.Preferences IsNot Nothing Then
			prefs = ServerCon.Preferences
			' IIf evaluates both branches before choosing, so the value side such as
			' DrawingThickness.ToString() runs even when its has* flag is False. The Object result
			' is appended to the designer text of each combo.
			cbDrawingColor.Text &= IIf(prefs.hasDrawingColor, prefs.DrawingColor, My.Resources.NotSet)
			cbDrawingThickness.Text &= IIf(prefs.hasDrawingThickness, prefs.DrawingThickness.ToString(), My.Resources.NotSet)
			cbHighlighterColor.Text &= IIf(prefs.hasHighlighterColor, prefs.HighlighterColor, My.Resources.NotSet)
			cbHighlighterThickness.Text &= IIf(prefs.hasHighlighterThickness, prefs.HighlighterThickness.ToString(), My.Resources.NotSet)
			' Both the rows and columns flags must be set. For example, 3 rows and 4 columns
			' appends "3x4".
			cbTableDimensions.Text &= IIf(prefs.hasTableRows And prefs.hasTableCols, prefs.TableRows.ToString() & "x" & prefs.TableCols.ToString(), My.Resources.NotSet)
			cbFontFamily.Text &= IIf(prefs.hasFontFamily, prefs.FontFamily, My.Resources.NotSet)
			cbFontSize.Text &= IIf(prefs.hasFontSize, prefs.FontSize.ToString(), My.Resources.NotSet)
			cbFontStyle.Text &= IIf(prefs.hasFontStyle, CType(prefs.FontStyle, FontStyle).ToString(), My.Resources.NotSet)
			' Without preferences, the selection tool still shows the box option rather than
			' NotSet.
			cbSelectionTool.Text &= IIf(prefs.SelectionBoxDefault, My.Resources.SelectionBox, My.Resources.SelectionLasso)
		Else
			cbDrawingColor.Text &= My.Resources.NotSet
			cbDrawingThickness.Text &= My.Resources.NotSet
			cbHighlighterColor.Text &= My.Resources.NotSet
			cbHighlighterThickness.Text &= My.Resources.NotSet
			cbTableDimensions.Text &= My.Resources.NotSet
			cbFontFamily.Text &= My.Resources.NotSet
			cbFontSize.Text &= My.Resources.NotSet
			cbFontStyle.Text &= My.Resources.NotSet
			cbSelectionTool.Text &= My.Resources.SelectionBox
		End If
		asm = System.Reflection.Assembly.GetExecutingAssembly()
		sbVersion = New StringBuilder()
		' Version text is the product name from the first AssemblyProductAttribute, then the
		' assembly version, then a line naming 32-bit when pointers are 4 bytes and 64-bit
		' otherwise.
		sbVersion.Append(asm.GetCustomAttributes(GetType(System.Reflection.AssemblyProductAttribute), False)(0).Product)
		sbVersion.Append(My.Resources.VersionWithColon & asm.GetName().Version.ToString())
		If IntPtr.Size = 4 Then
			sbVersion.AppendLine(My.Resources.ThirtyTwoBit)
		Else
			sbVersion.AppendLine(My.Resources.SixtyFourBit)
		End If
		lblVersion.Text = sbVersion.ToString()
		' The button offers the opposite of the current logging state, while the detail label is
		' appended with the current state.
		If ServerCon.Settings.Logging Then
			btnLogging.Text = My.Resources.Disable
			lblLoggingDetail.Text &= My.Resources.Enabled
		Else
			btnLogging.Text = My.Resources.Enable
			lblLoggingDetail.Text &= My.Resources.Disabled
		End If
		' The button is only ever disabled here; when a message exists, its designer state is left
		' alone.
		If Not frmMOD.bHaveMessage Then
			btnViewMoTD.Enabled = False
		End If
		' Opens the panel recorded in panelToShow.
		ShowOptionPanel(panelToShow)
		If Screen.PrimaryScreen IsNot Nothing Then
			' On a primary screen shorter than 481 pixels, the form shrinks to 400 high. If its
			' location is off that screen, it is moved to the screen's top-left corner.
			If Screen.PrimaryScreen.Bounds.Height < 481 Then
				Me.Height = 400
				If Not Screen.PrimaryScreen.Bounds.Contains(Location) Then
					Me.Location = Screen.PrimaryScreen.Bounds.Location
				End If
			End If
		End If
		' Above a scale factor of 1, the button gets its longer customize text and the explanation
		' label is made 70 pixels tall.
		If mdiNORDEDOR.Instance.ScaleFactor > 1.0F Then
			btnCustomize.Text = My.Resources.CustomizeQuickAccessBar
			lblExplanation.Height = 70
		End If
		' Handlers are attached after the chat combos' SelectedIndex values were set above, so
		' those programmatic changes do not raise them.
		AddHandler cbMonChat.SelectedIndexChanged, AddressOf cbMonChat_SelectionChanged
		AddHandler cbVisChat.SelectedIndexChanged, AddressOf cbVisChat_SelectionChanged
	End Sub
End Class
