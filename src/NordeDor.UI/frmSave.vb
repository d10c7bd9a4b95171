' Lets the user save the current document or open a notebook, either on the local file system
' through ctrlLocalMachine or on the server through detailedClassView. On the server side, _view
' is an ActiveView when it lists classes and a NoteView when it lists the notebooks of one class.
' The panel most recently brought to the front decides which source is active, and btnSave_Click
' sends each press to OpenFromLocal, OpenFromServer, SaveToLocal or SaveToServer by _openType and
' that source. Success sets DialogResult to OK, after which callers read OpenedNotebook, ClassID,
' ClassName or FullNameAndPath. The shared fields _ClassID, _ClassName, _Moderator and
' _bLastWasServer outlive each instance, so the next dialog starts from the last class and source.
Imports System.Guid
Imports System.IO
Imports NordeDor.Common
Imports NordeDor.ElviLio.Controls
Imports IWshRuntimeLibrary

Public Class frmSave

#Region " Windows Form Designer generated code "

   ''' <summary>
   ''' Parameterless form: the mode is OPENTYPE, but unlike the typed constructors below it does not
   ''' relabel the controls for opening.
   ''' </summary>
   Public Sub New()
      MyBase.New()

      _openType = DLG_OPENTYPE.OPENTYPE
      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call

   End Sub

   ''' <summary>
   ''' Save constructor for an open document. _doc is what SetupServer, SaveToLocal and SaveToServer
   ''' read for the class, the title and the book, so the default name is built here from the window
   ''' title.
   ''' </summary>
   Public Sub New(ByRef TheDoc As frmDocument)
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      _openType = DLG_OPENTYPE.SAVETYPE
      _doc = TheDoc
      ' A live session's title carries the session marker, which is stripped from the title; a
      ' shared book starts with a blank name so the user must type one, and the result then loses
      ' characters NoteBook rejects.
      If _doc.Inboxes.dScroll.InSession Then
          FileName = String.Copy(_doc.Text).Replace(My.Resources.Resources.SessionWithParens, "")
      ElseIf _doc.Inboxes.dScroll.Book.IsShared Then
          FileName = ""
      Else
          FileName = _doc.Text
      End If
      FileName = NoteBook.TrimIllegalChars(FileName)
      ' Saving always starts with the current NordeDor format selected; Load later resets the
      ' filter to index 0 anyway.
      Filter = FilterTypes.NordeDorFiles

   End Sub

  
   ''' <summary>
   ''' For OPENTYPE the labels and the button read as an Open dialog, and btnSave stays disabled
   ''' until a file, folder or notebook is selected (see the selection and FileChanged handlers).
   ''' </summary>
   Public Sub New(ByVal oType As DLG_OPENTYPE)
      MyBase.New()

      _openType = oType
      'This call is required by the Windows Form Designer.
      InitializeComponent()
      If oType = DLG_OPENTYPE.OPENTYPE Then
         'Change things for Open
         Me.Text = My.Resources.Resources.Open
         lblFilters.Text = My.Resources.meltenex.FileTypes
         lblTop.Text = My.Resources.eldemex.LookIn
         btnSave.Text = My.Resources.Resources.Open
         btnSave.Enabled = False
      End If

   End Sub
   ''' <summary>
   ''' Open constructor that also seeds the shared class fields, which SetupServer reads through
   ''' ClassID and ClassName at Load to decide whether to list classes or that class's notebooks.
   ''' </summary>
   Public Sub New(ByVal oType As DLG_OPENTYPE, ByVal cid As Guid, ByVal cname As String)
      MyBase.New()

      _openType = oType
      'This call is required by the Windows Form Designer.
      InitializeComponent()
      If oType = DLG_OPENTYPE.OPENTYPE Then
         'Change things for Open
         Me.Text = My.Resources.Resources.Open
         lblFilters.Text = My.Resources.meltenex.FileTypes
         lblTop.Text = My.Resources.eldemex.LookIn
         btnSave.Text = My.Resources.Resources.Open
         btnSave.Enabled = False
         _ClassID = cid
         _ClassName = cname
         ' OpenFromServer acts only when detailedClassView has exactly one selected item;
         ' otherwise this call does nothing.
         OpenFromServer()
      End If

   End Sub

#End Region

   Private _openType As DLG_OPENTYPE
   Private _view As ViewClass
   ''' <summary>
   ''' Mouse button of the last press in the server list; DoubleClick reacts only when it was the
   ''' left one.
   ''' </summary>
   Private _LastClicked As MouseButtons
   ''' <summary>
   ''' Shared across dialogs; set by openClass from the class list and read by OpenPPTLocal.
   ''' </summary>
   Private Shared _Moderator As Boolean = False
   ''' <summary>
   ''' Shared and true by default, so the first dialog after sign-on opens on the server panel;
   ''' Closing records the source the dialog ended on.
   ''' </summary>
   Private Shared _bLastWasServer As Boolean = True
   Public Enum DLG_OPENTYPE
      SAVETYPE = 0
      OPENTYPE = 1
   End Enum

   ''' <summary>
   ''' Selected server class, shared across instances and written by openClass, SetSelectedFile,
   ''' SetupServer and the open-by-class constructor.
   ''' </summary>
   Private Shared _ClassID As Guid
   Private Shared _ClassName As String
   ''' <summary>
   ''' Attached as detailedClassView's ListViewItemSorter in SetupServer; column clicks change its
   ''' column, order and comparison type.
   ''' </summary>
   Public visSorter As New viewItemSorter
   Private _doc As frmDocument
   Private _nb As NordeDor.ElviLio.Controls.NoteBook
   ''' <summary>
   ''' True when the current local selection is a folder, drive or shortcut to navigate into rather
   ''' than a file; OpenFromLocal checks it first.
   ''' </summary>
   Private _folder As Boolean = False

#Region " LOADED NOTEBOOK "
   ''' <summary>
   ''' Set only by the open paths; stays Nothing after a save, a cancel or a failed open.
   ''' </summary>
   Public ReadOnly Property OpenedNotebook() As NordeDor.ElviLio.Controls.NoteBook
        Get
            Return _nb
        End Get
    End Property
#End Region

#Region " FILENAME "
   Public Property FileName() As String
      Get
         Return Me.txtFileName.Text
      End Get
      Set(ByVal Value As String)
         Me.txtFileName.Text = Value
      End Set
   End Property
#End Region

#Region " FILE PATH "
   Public Property FilePath() As String
      Get
         Return ctrlLocalMachine.FilePath
      End Get
      Set(ByVal Value As String)
         ctrlLocalMachine.FilePath = Value
      End Set
   End Property
#End Region

#Region " FULL FILE NAME AND FILE PATH "
   ''' <summary>
   ''' Local example: FilePath "C:\Notes" and name "Bio.dyz" give "C:\Notes\Bio.dyz"; on the server
   ''' only the bare name is returned. Unlike SaveToLocal, no extension is added here.
   ''' </summary>
   Public ReadOnly Property FullNameAndPath() As String
      Get
         If LocalMachine Then
            Return ctrlLocalMachine.FilePath & "\" & Me.txtFileName.Text
         Else
            Return Me.txtFileName.Text
         End If
      End Get
   End Property
#End Region

#Region " Filter "
   Public Property Filter() As FilterTypes
      Get
         Return ctrlLocalMachine.Filter
      End Get
      Set(ByVal Value As FilterTypes)
         ' The combo index is set to the enum value, so FilterTypes values must follow the item
         ' order that Load puts in cbFilters; cbFilters_SelectedIndexChanged maps the index back
         ' the same way.
         ctrlLocalMachine.Filter = Value
         cbFilters.SelectedIndex = Value
      End Set
   End Property

#End Region

#Region " LOCALMACHINE "
   Private ReadOnly Property LocalMachine() As Boolean
      Get
         ' BringToFront moves a control to index 0 of its parent's Controls, so the front panel
         ' has the lower index. Example: after pnlLocalMachine.BringToFront it is at 0 while the
         ' server panel sits higher, so this is True.
         Return Controls.IndexOf(pnlNordeDorServer) > Controls.IndexOf(pnlLocalMachine)
      End Get
   End Property
#End Region

#Region " CLASSID "
   Public ReadOnly Property ClassID() As Guid
      Get
         ' Local saves and opens carry no class, so callers get Guid.Empty here whatever the
         ' shared field holds.
         If LocalMachine Then
            Return Guid.Empty
         Else
            Return _ClassID
         End If
      End Get
   End Property
#End Region

#Region " CLASSNAME "
   Public ReadOnly Property ClassName() As String
      Get
         If LocalMachine Then
            Return String.Empty
         Else
            Return _ClassName
         End If
      End Get
   End Property
#End Region

#Region " LOADING "
    ''' <summary>
    ''' True until frmSave_Load finishes, so the filter combo changes made during loading do not
    ''' reach ctrlLocalMachine through cbFilters_SelectedIndexChanged.
    ''' </summary>
    Private _bLoading As Boolean = True
    Private WithEvents loadTimer As New System.Windows.Forms.Timer
   ''' <summary>
   ''' Builds the server view when signed on, then restores the source used last, fills the filter
   ''' list for the mode and checks that the special folders can be found.
   ''' </summary>
   Private Sub frmSave_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
      If ServerCon.SignedOn Then
         SetupServer()
         ' SetupServer hides the filters and may label the button Open for the class list, so
         ' returning to the local panel has to show the filters again and restore the mode's
         ' label.
         If Not _bLastWasServer Then
            pnlLocalMachine.BringToFront()
            lblFilters.Visible = True
            cbFilters.Visible = True
            btnSave.Text = If(_openType = DLG_OPENTYPE.SAVETYPE, My.Resources.Resources.Save, My.Resources.Resources.Open)
         End If
      Else
         DisableServer()
      End If


      btnSave.Select()
      ' Saving offers only the current and legacy NordeDor formats and the combo stays disabled
      ' here; opening offers all supported files, NordeDor only, or PowerPoint only.
      If _openType = DLG_OPENTYPE.SAVETYPE Then
         cbFilters.Items.Clear()
         cbFilters.Items.AddRange(New [Object]() {My.Resources.welleto.NordeDorFiles, My.Resources.welleto.NordeDorLegacyFiles})
         cbFilters.Enabled = False
      Else
         cbFilters.Items.Clear()
         cbFilters.Items.AddRange(New [Object]() {My.Resources.welleto.AllSupportedFiles, My.Resources.welleto.NordeDorFilesOnly, My.Resources.welleto.PowerpointOnlyFiles})
      End If

      ' Goes through the Filter property, so ctrlLocalMachine and the combo both move to index 0
      ' while _bLoading still blocks the change handler.
      filter = 0
      If cbFilters.Enabled Then cbFilters.SelectedIndex = 0
      txtFileName.Focus()
      txtFileName.SelectAll()
      ' The results are discarded; the calls only test whether the special folders can be
      ' resolved, and if one throws, the shortcut buttons for them are disabled.
      Try
         Dim t As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
         t = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
         t = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
      Catch ex As Exception
         Log.WriteException(ex)
         btnMyDocuments.Enabled = False
         btnDesktop.Enabled = False
      End Try
      _bLoading = False
   End Sub
#End Region

#Region " CLOSING "
   Private Sub frmSave_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Stored in a shared field so the next dialog's Load can reopen on the same source.
        _bLastWasServer = Not LocalMachine
        Cursor = Cursors.Default
        Owner = Nothing
    End Sub
#End Region

#Region " CANCEL BUTTON CLICK "
   Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
      Cursor = Cursors.WaitCursor
      ' Setting DialogResult on a modal form closes it with Cancel.
      DialogResult() = DialogResult.Cancel
   End Sub
#End Region

#Region " FILTERS INDEX CHANGED "
   Private Sub cbFilters_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbFilters.SelectedIndexChanged
      If Not _bLoading Then
         ' The combo index is used directly as the FilterTypes value, matching the Filter setter.
         ctrlLocalMachine.Filter = cbFilters.SelectedIndex
      End If
   End Sub
#End Region

#Region " LOCAL FILE DOUBLE CLICKED "
   Private Sub ctrlLocalMachine_FileDoubleClicked() Handles ctrlLocalMachine.FileDoubleClicked
      ' Double-clicking a local entry behaves exactly like pressing the Save/Open button.
      btnSave.PerformClick()
   End Sub
#End Region

#Region " SAVE/OPEN BUTTON CLICK "
   ''' <summary>
   ''' Sends the press by mode and source. In save mode with the local pseudo-location "My Computer"
   ''' shown, the press navigates into the selected drive instead of saving.
   ''' </summary>
   Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
      Cursor = Cursors.WaitCursor

      If _openType = DLG_OPENTYPE.OPENTYPE Then
         If LocalMachine Then
            OpenFromLocal()
         Else
            OpenFromServer()
         End If

      Else
         If LocalMachine Then
            If ctrlLocalMachine.FilePath = "My Computer" Then
               ctrlLocalMachine.OpenSelectedItem()
            Else
               SaveToLocal()
            End If
         Else
            SaveToServer()
         End If
      End If

      ' After any open or save, an open part-management window reloads its document list.
      If Not frmBasicPartPanelManagement.Instance Is Nothing Then
         frmBasicPartPanelManagement.Instance.ForceRefreshDocs()
      End If

      Cursor = Cursors.Default
   End Sub
#End Region

#Region " LIST SERVER "
   ''' <summary>
   ''' Shows the server panel at the top level: the class list, sorted by the first column as text.
   ''' If ActiveView reports an error the list is left as it was, but the panel still comes to the
   ''' front and the filters are hidden.
   ''' </summary>
   Private Sub btnNordeDorServer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNordeDorServer.Click
      Cursor = Cursors.WaitCursor
      pnlNordeDorServer.BringToFront()

      visSorter.ColumnIndex = 0
      visSorter.SortAs = SortType.StringType
      Dim errCode As Integer
      _view = New ActiveView(errCode)
      If errCode = 0 Then
         refreshItems()
         txtFolder.Text = My.Resources.eldemex.NordeDorServerCurrentClasses
         btnSave.Text = My.Resources.Resources.Open
         tbFolderUp.Enabled = False
      End If
      lblFilters.Visible = False
      cbFilters.Visible = False
      Cursor = Cursors.Default
   End Sub
#End Region

#Region " LIST MY COMPUTER "
   Private Sub btnMyComputer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMyComputer.Click
      Cursor = Cursors.WaitCursor
      ctrlLocalMachine.FilePath = My.Resources.rallevel.MyComputer
      pnlLocalMachine.BringToFront()
      lblFilters.Visible = True
      cbFilters.Visible = True
      Cursor = Cursors.Default
   End Sub
#End Region

#Region " LIST MY DOCUMENTS "
   Private Sub btnMyDocuments_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMyDocuments.Click
      Cursor = Cursors.WaitCursor
      Try
         ' If the folder lookup throws, the list falls back to the computer root instead of
         ' leaving the view unchanged.
         ctrlLocalMachine.FilePath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
      Catch ex As Exception
         Log.WriteException(ex)
         ctrlLocalMachine.FilePath = My.Resources.rallevel.MyComputer

      End Try
      pnlLocalMachine.BringToFront()
      lblFilters.Visible = True
      cbFilters.Visible = True
      Cursor = Cursors.Default
   End Sub
#End Region

#Region " LIST DESKTOP "
   Private Sub btnDesktop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDesktop.Click
      Cursor = Cursors.WaitCursor
      Try
         ' Same fallback as the My Documents button, written as a literal root name here.
         ctrlLocalMachine.FilePath = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
      Catch ex As Exception
         Log.WriteException(ex)
         ctrlLocalMachine.FilePath = "My Computer"
      End Try
      pnlLocalMachine.BringToFront()
      lblFilters.Visible = True
      cbFilters.Visible = True
      Cursor = Cursors.Default
   End Sub
#End Region

#Region " LIST MY NETWORK PLACES "
   Private Sub btnNetworkPlaces_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNetworkPlaces.Click
      Cursor = Cursors.WaitCursor
      ctrlLocalMachine.FilePath = My.Resources.rallevel.MyNetworkPlaces
      pnlLocalMachine.BringToFront()
      lblFilters.Visible = True
      cbFilters.Visible = True
      Cursor = Cursors.Default
   End Sub
#End Region

#Region " SERVER TOOLBAR BUTTONS CLICK "
   ''' <summary>
   ''' Only the folder-up button is handled; it leaves a class's notebook list and returns to the
   ''' class list, disabling itself since there is no level above.
   ''' </summary>
   Private Sub toolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles toolBar1.ButtonClick

      Cursor = Cursors.WaitCursor
      Dim errCode As Integer
      Dim pos As Integer = toolBar1.Buttons.IndexOf(e.Button)
      If pos = toolBar1.Buttons.IndexOf(tbFolderUp) Then

         ' go to top dir for notebook or dykclass
         visSorter.ColumnIndex = 0
         visSorter.SortAs = SortType.StringType
         _view = New ActiveView(errCode)
         If errCode = 0 Then
            refreshItems()
            txtFolder.Text = My.Resources.eldemex.NordeDorServerCurrentClasses
            btnSave.Text = My.Resources.Resources.Open
            tbFolderUp.Enabled = False
         End If


      End If
      Cursor = Cursors.Default
   End Sub
#End Region

#Region " DETAIL VIEW CLASS COLUMN CLICKED "
   ''' <summary>
   ''' Each click flips the order, even when the column changes, and picks the comparison from the
   ''' header text: the size column compares sizes, the date headers compare dates, and every other
   ''' column compares strings. Example: with Sorting at Ascending, a click on the creation-date
   ''' column sorts it by date, descending.
   ''' </summary>
   Private Sub detailedClassView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles detailedClassView.ColumnClick
      visSorter.ColumnIndex = e.Column
      If visSorter.Sorting = System.Windows.Forms.SortOrder.Ascending Then
         visSorter.Sorting = System.Windows.Forms.SortOrder.Descending
      Else
         visSorter.Sorting = System.Windows.Forms.SortOrder.Ascending
      End If

      If detailedClassView.Columns(e.Column).Text = My.Resources.eldemex.Size Then
         visSorter.SortAs = SortType.SizeType
      ElseIf detailedClassView.Columns(e.Column).Text = My.Resources.welleto.StartDate Or _
             detailedClassView.Columns(e.Column).Text = My.Resources.welleto.EndDate Or _
             detailedClassView.Columns(e.Column).Text = My.Resources.eldemex.CreationDate Or _
             detailedClassView.Columns(e.Column).Text = My.Resources.eldemex.LastModified Or _
             detailedClassView.Columns(e.Column).Text = My.Resources.welleto.LastLogin Then
         visSorter.SortAs = SortType.DateType
      Else
         visSorter.SortAs = SortType.StringType
      End If

      detailedClassView.Sort()

   End Sub
#End Region

#Region " DETAIL VIEW CLASS SELECTED "
   ''' <summary>
   ''' Open mode needs exactly one selected row and copies a notebook's name into the text box. Save
   ''' mode copies the name but leaves Save enabled in a notebook list, since a new name can be
   ''' typed; in the class list it needs a selection to enter.
   ''' </summary>
   Private Sub detailedClassView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles detailedClassView.SelectedIndexChanged
      If _openType = DLG_OPENTYPE.OPENTYPE Then
         If detailedClassView.SelectedIndices.Count = 1 Then
            If TypeOf _view Is NoteView Then txtFileName.Text = detailedClassView.SelectedItems.Item(0).Text
            btnSave.Enabled = True
         Else
            btnSave.Enabled = False

         End If
      Else
         If TypeOf _view Is NoteView Then
            If detailedClassView.SelectedIndices.Count = 1 Then
               txtFileName.Text = detailedClassView.SelectedItems.Item(0).Text
            End If
         End If
         If TypeOf _view Is ActiveView Then
            If detailedClassView.SelectedIndices.Count = 0 Then
               btnSave.Enabled = False
            Else
               btnSave.Enabled = True
            End If
         Else
            btnSave.Enabled = True
         End If
      End If
   End Sub
#End Region


#Region "Local File changed"
   ''' <summary>
   ''' An empty NewValue means no file is selected, only a folder or nothing. In save mode a .lnk is
   ''' treated as a place to navigate into, and any other file name becomes the save name. In open
   ''' mode the button is enabled for any file or for a folder.
   ''' </summary>
   Private Sub ctrlLocalMachine_FileChanged(ByVal NewValue As String, ByVal isFolder As Boolean) Handles ctrlLocalMachine.FileChanged
      If _openType = DLG_OPENTYPE.SAVETYPE Then
         If NewValue = String.Empty Then
            btnSave.Enabled = True
            If isFolder Then
               btnSave.Text = My.Resources.Resources.Open
               ToolTip1.SetToolTip(btnSave, My.Resources.eldemex.OpensSelectedFile)
            Else
               btnSave.Text = My.Resources.Resources.Save
               ToolTip1.SetToolTip(btnSave, My.Resources.eldemex.SaveNotebook)
            End If
         ElseIf NewValue.EndsWith(".lnk") Then
            _folder = True
            btnSave.Enabled = True
            btnSave.Text = My.Resources.Resources.Open
            ToolTip1.SetToolTip(btnSave, My.Resources.eldemex.OpenSelectedDriveorFolder)
         Else
            txtFileName.Text = NewValue
            btnSave.Enabled = True
            btnSave.Text = My.Resources.Resources.Save
            ToolTip1.SetToolTip(btnSave, My.Resources.eldemex.SaveNotebook)
         End If
      Else
         If NewValue = String.Empty Then
            txtFileName.Text = ""
            ' The button is enabled only when the current selection is a folder or drive.
            _folder = isFolder
            btnSave.Enabled = _folder
            If isFolder Then
               btnSave.Text = My.Resources.Resources.Open
               ToolTip1.SetToolTip(btnSave, My.Resources.eldemex.OpenSelectedDriveorFolder)
            End If
         Else
            _folder = False
            txtFileName.Text = NewValue
            btnSave.Enabled = True
            btnSave.Text = My.Resources.Resources.Open
            ToolTip1.SetToolTip(btnSave, My.Resources.eldemex.OpensSelectedFile)
         End If
      End If
      
   End Sub
#End Region

#Region " DETAIL VIEW CLASS DOUBLE CLICK "
   ''' <summary>
   ''' Acts only on a left-button double-click of a single row: in the class list it enters that
   ''' class, in a notebook list it opens or saves like the button.
   ''' </summary>
   Private Sub detailedClassView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles detailedClassView.DoubleClick
      If detailedClassView.SelectedIndices.Count = 1 Then
         If _LastClicked = MouseButtons.Left Then
            If TypeOf _view Is ActiveView Then
               openClass()
            ElseIf TypeOf _view Is NoteView Then
               btnSave.PerformClick()
            End If
         End If
      End If
   End Sub
#End Region

#Region " DETAIL VIEW MOUSE DOWN EVENT "
   Private Sub detailedClassView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles detailedClassView.MouseDown
      _LastClicked = e.Button
   End Sub
#End Region

#Region " EXTERNAL ROUTINES "
   ''' <summary>
   ''' Writes the shared class fields, so the choice also carries over into later dialogs, not just
   ''' this one.
   ''' </summary>
   Public Sub SetSelectedFile(ByVal gClassID As Guid, ByVal strClassName As String, ByVal strFilename As String)
      _ClassID = gClassID
      _ClassName = strClassName
      FileName = strFilename
   End Sub

#End Region

#Region " SETUP SERVER "
   ''' <summary>
   ''' Fills the server list for the mode and picks a default save name, then turns a server error
   ''' into a forced offline state or a message that disables the button.
   ''' </summary>
   Private Sub SetupServer()
      Dim errCode As Integer
      Try
         'set it up depending on where we are.
         If _openType = DLG_OPENTYPE.SAVETYPE Then
            ' A document without a class starts at the class list; one tied to a class opens that
            ' class's notebooks, and the class name is fetched from the server first if the
            ' document lacks it.
            If Me._doc.ClassID.Equals(Guid.Empty) Then
               _view = New ActiveView(errCode)
               txtFolder.Text = My.Resources.eldemex.NordeDorServerCurrentClasses
               btnSave.Text = My.Resources.Resources.Open
               tbFolderUp.Enabled = False
            Else
               _view = New NoteView(_doc.ClassID, errCode)
               If _doc.ClassName = Nothing Then
                  Dim ds As New DataSet
                  Dim err As Integer = ServerCon.Srv.GetClassInfo(ServerCon.User.gNodeID, Me._doc.ClassID, ds)
                  If err = 0 AndAlso ds.Tables("DEX").Rows.Count > 0 Then
                     _doc.ClassName = ds.Tables("DEX").Rows(0).Item("NAME").ToString
                  End If
               End If
               ' The document's class becomes the shared current class, so SaveToServer stores
               ' into it unless the user picks another.
               _ClassID = _doc.ClassID
               _ClassName = _doc.ClassName
               txtFolder.Text = If(_doc.ClassName, String.Empty).Trim
            End If
            _view.DisplayItems(detailedClassView)
            Dim myEnglishDateTimeFormatInfo As New System.Globalization.DateTimeFormatInfo
            myEnglishDateTimeFormatInfo.MonthDayPattern = "MMM d"

            ' Default save name: the book's own file name if it has one, otherwise a name derived
            ' from the window title, following the same session and shared rules as the save
            ' constructor.
            If TypeOf _view Is ActiveView Then
               If _doc.Inboxes.dScroll.Book.fileName = String.Empty Then
                  txtFileName.Text = NoteBook.TrimIllegalChars(_doc.Text)
               Else
                  txtFileName.Text = _doc.Inboxes.dScroll.Book.fileName
               End If
            Else
               If _doc.Inboxes.dScroll.Book.fileName = String.Empty Then
                  Dim dt As String = Now.ToString("m", myEnglishDateTimeFormatInfo) & " "
                  If _doc.Inboxes.dScroll.InSession Then
                     txtFileName.Text = NoteBook.TrimIllegalChars(String.Copy(_doc.Text).Replace(My.Resources.Resources.SessionWithParens, ""))
                  ElseIf _doc.Inboxes.dScroll.Book.IsShared Then
                     txtFileName.Text = ""
                  Else
                     txtFileName.Text = _doc.Text
                  End If
               Else
                  txtFileName.Text = _doc.Inboxes.dScroll.Book.fileName
               End If
            End If
         Else
            ' In open mode ClassID returns Guid.Empty whenever the local panel is in front, so the
            ' class list is shown in that case too.
            If ClassID.Equals(Guid.Empty) Then
               _view = New ActiveView(errCode)
               _view.DisplayItems(detailedClassView)
               txtFolder.Text = My.Resources.eldemex.NordeDorServerCurrentClasses
               btnSave.Text = My.Resources.Resources.Open
               tbFolderUp.Enabled = False
            Else
               _view = New NoteView(ClassID, errCode)
               _view.DisplayItems(detailedClassView)
               txtFolder.Text = ClassName
               tbFolderUp.Enabled = True
            End If
         End If
      Catch ex As Exception
         ' Any exception is logged and reported through the same error path as a failing server
         ' call.
         Log.WriteException(ex)
         errCode = Errors.ERR_UNKNOWN
      End Try
      ' A missing node forces the whole application offline rather than just showing a message.
      If errCode = Errors.ERR_NO_NODE Then
         mdiNORDEDOR.Instance.ForcedOffline(Errors.ERR_NO_NODE)
         btnSave.Enabled = False
      ElseIf errCode <> 0 Then
         MessageBox.Show(Me, Errors.getMessage(errCode), My.Resources.Resources.ErrorMsg)
         btnSave.Enabled = False
      End If

      ' The sorter is attached only after the first DisplayItems, and the filter controls are
      ' hidden because they apply only to local files.
      detailedClassView.ListViewItemSorter = visSorter
      lblFilters.Visible = False
      cbFilters.Visible = False

   End Sub


   ''' <summary>
   ''' Sending the server panel to the back makes LocalMachine true, and disabling it and its button
   ''' keeps the user on local files while signed off.
   ''' </summary>
   Private Sub DisableServer()
      pnlNordeDorServer.SendToBack()
      pnlNordeDorServer.Enabled = False
      btnNordeDorServer.Enabled = False
   End Sub
#End Region

#Region " OPEN FROM LOCAL MACHINE "
    ''' <summary>
    ''' Opens what the local selection names: folders are navigated, .dyn/.dyz and .ppt/.pptx files
    ''' become notebooks, and shortcuts are resolved through the script host and handled by their
    ''' target. The dialog closes with OK only when a notebook was produced.
    ''' </summary>
    Private Sub OpenFromLocal()

        Dim wshell As IWshRuntimeLibrary.IWshShell_Class = Nothing
        Dim shortCut As IWshRuntimeLibrary.IWshShortcut_Class = Nothing
        Try
            wshell = New IWshRuntimeLibrary.IWshShell_ClassClass
            ' Checked before the extension, so a selected folder or shortcut entry always
            ' navigates and then waits for a new selection.
            If _folder Then
                ctrlLocalMachine.OpenSelectedItem()
                btnSave.Enabled = False
                Return
            ElseIf txtFileName.Text.ToLower.EndsWith(".dyn") Or txtFileName.Text.ToLower.EndsWith(".dyz") Then
                _nb = OpenNordeDorLocal(ctrlLocalMachine.FilePath & "\" & txtFileName.Text, Guid.Empty, String.Empty)
            ElseIf txtFileName.Text.ToLower.EndsWith(".ppt") Or txtFileName.Text.ToLower.EndsWith(".pptx") Then
                _nb = OpenPPTLocal(ctrlLocalMachine.FilePath & "\" & txtFileName.Text, Guid.Empty, String.Empty)
            ElseIf txtFileName.Text.ToLower.EndsWith(".lnk") Then
                ' The extension checks on the target are case-sensitive, unlike the lowercased
                ' checks on the text box, so a target ending in ".DYZ" is treated as a possible
                ' folder below.
                shortCut = CType(wshell.CreateShortcut(ctrlLocalMachine.FilePath & "\" & txtFileName.Text), IWshRuntimeLibrary.IWshShortcut_Class)
                If shortCut.TargetPath.EndsWith(".dyn") Or shortCut.TargetPath.EndsWith(".dyz") Then
                    ' Shortcut targets are opened with the shared class ID and name rather than
                    ' none. The file manager then moves to the target's folder: "D:\Work\Bio.dyz"
                    ' gives FilePath "D:\Work" and name "Bio.dyz".
                    _nb = OpenNordeDorLocal(shortCut.TargetPath, _ClassID, _ClassName)
                    'updating the file manager to the right folder path when called by the drop cast star bar
                    ctrlLocalMachine.FilePath = shortCut.TargetPath.ToString.Substring(0, shortCut.TargetPath.LastIndexOf("\"))
                    txtFileName.Text = shortCut.TargetPath.Substring(shortCut.TargetPath.LastIndexOf("\") + 1)
                ElseIf shortCut.TargetPath.EndsWith(".ppt") Or shortCut.TargetPath.EndsWith(".pptx") Then
                    _nb = OpenPPTLocal(shortCut.TargetPath, _ClassID, _ClassName)
                Else
                    Try
                        Dim dirInfo As FileInfo = New FileInfo(shortCut.TargetPath)
                        ' A shortcut to a directory navigates; if the target cannot be examined, a
                        ' warning is shown and nothing is opened.
                        If (dirInfo.Attributes And FileAttributes.Directory) = FileAttributes.Directory Then
                            ctrlLocalMachine.OpenSelectedItem()
                        End If
                    Catch fex As Exception
                        Log.WriteException(fex)
                        Windows.Forms.MessageBox.Show(Me, My.Resources.eldemex.CannotFollowShortcut, My.Resources.Resources.Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                        _nb = Nothing
                    End Try
                End If
            End If

            ' A Nothing result means the helper already reported the problem or the user
            ' cancelled, so the dialog stays open.
            If Not _nb Is Nothing Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If

        Catch ex As Exception
            Log.WriteException(ex)
            ' Any other failure closes the dialog with Cancel before the error message is shown.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            MessageBox.Show(Me, My.Resources.eldemex.UnableToLoadFileSpecified, My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The script host shell and shortcut are released on every exit path when they are COM
            ' objects.
            If Not wshell Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(wshell) Then
                Runtime.InteropServices.Marshal.ReleaseComObject(wshell)
            End If

            If Not shortCut Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(shortCut) Then
                Runtime.InteropServices.Marshal.ReleaseComObject(shortCut)
            End If
        End Try

    End Sub
#End Region

#Region " OPEN FROM SERVER "
   ''' <summary>
   ''' With a notebook list, opens the single selected notebook through NoteBook using the shared
   ''' class; with the class list, enters the selected class instead. Load errors show a message and
   ''' keep the dialog open, except unknown codes, which end the session.
   ''' </summary>
   Private Sub OpenFromServer()
      'Pick up the file and attempt to open it.

      If detailedClassView.SelectedItems.Count = 1 Then
         If TypeOf _view Is NoteView Then
            If _openType = DLG_OPENTYPE.OPENTYPE Then
               Dim openFileName As String = txtFileName.Text
               Dim issharedOwnedByMe = False
               ' Each notebook row's Tag holds its sharing helper, which tells whether the book is
               ' shared and who owns it.
               Dim notebookHelper As NotebookSharedHelper = detailedClassView.SelectedItems(0).Tag
               ' Shared books are listed with the shared suffix, which is cut off by its length
               ' before loading. Example: a row named "Lab" followed by the suffix loads as "Lab"
               ' plus whatever separator came before the suffix.
               If notebookHelper.sharedNB AndAlso openFileName.EndsWith(My.Resources.rallevel.SharedNotebook, StringComparison.OrdinalIgnoreCase) Then
                  openFileName = openFileName.Substring(0, openFileName.Length - My.Resources.rallevel.SharedNotebook.Length)
               End If
               ' The last argument is true only for a shared book owned by another user.
               _nb = New NordeDor.ElviLio.Controls.NoteBook(False, False, openFileName, Application.ProductVersion, _ClassID, notebookHelper.sharedNB AndAlso notebookHelper.owner <> ServerCon.User.strUserID)
               If _nb Is Nothing Then Exit Sub ' must have canceled out
               If _nb.RetCode = Errors.WARN_NOTEBOOK_INCOMPATIBLE Then
                  MessageBox.Show(Me, Errors.getMessage(_nb.RetCode), My.Resources.Resources.Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                  Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                  Exit Sub
               ElseIf _nb.RetCode = Errors.ERR_NORDEDOR_LOAD_OUT_OF_MEMORY Then
                  MessageBox.Show(Me, Errors.getMessage(_nb.RetCode), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                  Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                  Exit Sub
               ElseIf _nb.RetCode = Errors.ERR_NO_NOTEBOOK51 Then
                  MessageBox.Show(Me, String.Format(My.Resources.welleto.UnableToOpenSelectedNB, Errors.getMessage(_nb.RetCode)), My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
                  Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                  Exit Sub
               ElseIf _nb.RetCode <> 0 Then
                  MessageBox.Show(Me, My.Resources.eldemex.NordeDorOpenNBFailureCritical & Environment.NewLine & Errors.getMessage(_nb.RetCode), My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
                  mdiNORDEDOR.Instance.Session_SignOff()
                  Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                  Exit Sub
               ElseIf notebookHelper.sharedNB AndAlso notebookHelper.owner <> ServerCon.User.strUserID Then
                  _nb.fileName = ""
                  _nb.isModified = True
                  ' for when they open a shared NB.  If they modify it and save as it will proc the 
                  ' notebook save as dialog.  Setting filename "" forces this.
                  _nb.hasBeenSaved = False
               Else
                  If notebookHelper.sharedNB AndAlso notebookHelper.owner = ServerCon.User.strUserID Then
                     ' if user selects as nb to open we need to remove extension as we are not actually
                     ' opening a shared notebook but instead opening one of the collabortion notebooks
                     ' that are also owned by the user but have a autogenerated name
                     txtFileName.Text = txtFileName.Text.Replace(My.Resources.rallevel.SharedNotebook, String.Empty)
                  End If
               End If

               ' Recorded in the recently-used list with the server connection, class and sharing
               ' flag so it can be reopened from there.
               RecentlyUsedManager.Instance.RegisterNewServerFile(txtFileName.Text, CommunicationStringManager.GetCommunicationString, _ClassID.ToString, _ClassName, ServerCon.User.strUserID, notebookHelper.sharedNB)
               Me.DialogResult() = DialogResult.OK
            End If
         Else
            openClass()
         End If
      End If
   End Sub
#End Region

#Region " SAVE TO LOCAL MACHINE "
   ''' <summary>
   ''' Saves the document as a .dyz file, or as .dyn when the legacy filter is chosen, into the
   ''' current local folder. Unless the button reads Save, the press only navigates into the
   ''' selected item.
   ''' </summary>
   Private Sub SaveToLocal()
      Try
         If btnSave.Text.Equals(My.Resources.Resources.Save, StringComparison.OrdinalIgnoreCase) Then
            If txtFileName.Text = String.Empty Then
               Exit Sub ' Nothing to save!
            ElseIf txtFileName.Text.EndsWith(".lnk") Then
               ctrlLocalMachine.OpenSelectedItem()
            ElseIf Not NoteBook.ValidateFilename(txtFileName.Text) Then
               MessageBox.Show(Me, String.Format(My.Resources.velravex.FileNameHasInvalidCharacters, txtFileName.Text), My.Resources.Resources.Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
               Exit Sub
            ElseIf txtFileName.Text.Trim.EndsWith(My.Resources.rallevel.SharedNotebook, StringComparison.OrdinalIgnoreCase) Then
               MessageBox.Show(Me, My.Resources.rallevel.SharedNoCopy2, My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
               Exit Sub
            Else
               ' Extension rule: "Bio" becomes "Bio.dyz" and "Bio.dyn" becomes "Bio.dyz"; the
               ' legacy filter then replaces the last four characters, so both end as "Bio.dyn".
               Dim SaveFile As String = ctrlLocalMachine.FilePath & "\" & txtFileName.Text
               If SaveFile.ToLower.EndsWith(".dyn") Then
                  SaveFile = SaveFile.Substring(0, SaveFile.Length - 4) & ".dyz"
               ElseIf SaveFile.ToLower.EndsWith(".dyn") = False And SaveFile.ToLower.EndsWith(".dyz") = False Then
                  SaveFile &= ".dyz"
               End If
               If Filter = FilterTypes.NordeDorLegacyFiles Then SaveFile = SaveFile.Substring(0, SaveFile.Length - 4) & ".dyn"
               ' Answering No to the overwrite prompt leaves the dialog open without saving.
               If IO.File.Exists(SaveFile) Then
                  If MessageBox.Show(Me, My.Resources.eldemex.FileAlreadyExists, _
                                     My.Resources.Resources.Warning, MessageBoxButtons.YesNo) = DialogResult.No Then
                     Exit Sub
                  End If
               End If
               If _doc.SaveFile(SaveFile) Then
                  ' A failure of the recently-used list is logged but does not stop the save from
                  ' closing the dialog with OK.
                  Try
                     RecentlyUsedManager.Instance.RegisterNewFile(SaveFile)
                  Catch ex As Exception
                     Log.WriteError("Recently Used Manager threw exception")
                     Log.WriteException(ex)
                  End Try
                  Me.DialogResult() = DialogResult.OK
               Else
                  Me.DialogResult() = DialogResult.Cancel
               End If
            End If
         Else
            ctrlLocalMachine.OpenSelectedItem()
         End If
      Catch ex As Exception
         Log.WriteException(ex)
      End Try

   End Sub
#End Region

#Region " SAVE TO SERVER "
   ''' <summary>
   ''' In a notebook list, checks the name and saves the document into the current class; in the
   ''' class list, enters the selected class instead. Rejected names show a message and keep the
   ''' dialog open.
   ''' </summary>
   Private Sub SaveToServer()
      'Save the current notebook to server.

      If TypeOf _view Is NoteView Then
         If txtFileName.Text = String.Empty Then Exit Sub ' Nothing to save!
         If Not NoteBook.ValidateFilename(txtFileName.Text) Then
            MessageBox.Show(Me, String.Format(My.Resources.velravex.FileNameHasInvalidCharacters, txtFileName.Text), My.Resources.Resources.Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
         End If
         ' Rejects any character below code 32 or above 255, then moves the text box selection to
         ' the offending character for the user to see.
         Dim icp As Integer = FilenameCharValidator(txtFileName.Text)
         If icp <> -1 Then
            Try
               txtFileName.Focus()
               txtFileName.SelectionStart = mdiNORDEDOR.IllegalCharPosition(txtFileName.Text)
               txtFileName.SelectionLength = 1
            Catch ex As Exception
               Log.WriteException(ex)
               txtFileName.SelectionLength = 0
            End Try
            MessageBox.Show(Me, My.Resources.rallevel.SharedNoCopy, My.Resources.rallevel.IllegalCharacters)
            Exit Sub
         End If

         ' Names ending in the shared suffix are reserved for shared copies and cannot be saved
         ' under.
         If txtFileName.Text.ToLower.Trim.EndsWith(My.Resources.rallevel.SharedNotebook.ToLower) Then
            MessageBox.Show(Me, My.Resources.rallevel.SharedNoCopy2, My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
            Exit Sub
         End If
         Dim Overwrite As Boolean
         ' Overwrite comes back true when a notebook of that name already exists in the class;
         ' answering No leaves the dialog open.
         Dim ret As Integer = ServerCon.Srv.DoesNotebookExist(ServerCon.User.gNodeID, _ClassID, txtFileName.Text, Overwrite)
         If ret = 0 Then
            If Overwrite Then
               Dim result As DialogResult = MessageBox.Show(Me, My.Resources.rallevel.OverwriteNotebookWarn, My.Resources.Resources.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
               If result = DialogResult.Yes Then
                  ' Shared books keep their name with the shared suffix in PreparedNotesFileName.
                  ' Example: "Bio" becomes "Bio" plus a space plus the suffix; a name already
                  ' ending in the suffix is kept as it is.
                  _doc.Inboxes.dScroll.Book.fileName = txtFileName.Text
                  If _doc.Inboxes.dScroll.Book.IsShared Then
                     If txtFileName.Text.Trim.EndsWith(My.Resources.rallevel.SharedNotebook, StringComparison.OrdinalIgnoreCase) Then
                        _doc.Inboxes.dScroll.Book.PreparedNotesFileName = txtFileName.Text
                     Else
                        _doc.Inboxes.dScroll.Book.PreparedNotesFileName = txtFileName.Text & " " & My.Resources.rallevel.SharedNotebook
                     End If
                  Else
                     _doc.Inboxes.dScroll.Book.PreparedNotesFileName = txtFileName.Text
                  End If
                  _doc.Inboxes.dScroll.Book.ClassID = _ClassID
                  If _doc.SaveNBtoDB() Then
                     RecentlyUsedManager.Instance.RegisterNewServerFile(txtFileName.Text, CommunicationStringManager.GetCommunicationString, _ClassID.ToString, _ClassName, ServerCon.User.strUserID, _doc.Inboxes.dScroll.Book.IsShared)
                     Me.DialogResult() = DialogResult.OK
                  Else
                     Me.DialogResult() = DialogResult.Cancel
                  End If

               End If
            Else
               _doc.Inboxes.dScroll.Book.fileName = txtFileName.Text
               If _doc.Inboxes.dScroll.Book.IsShared Then
                  If txtFileName.Text.Trim.EndsWith(My.Resources.rallevel.SharedNotebook, StringComparison.OrdinalIgnoreCase) Then
                     _doc.Inboxes.dScroll.Book.PreparedNotesFileName = txtFileName.Text
                  Else
                     _doc.Inboxes.dScroll.Book.PreparedNotesFileName = txtFileName.Text & " " & My.Resources.rallevel.SharedNotebook
                  End If
               Else
                  _doc.Inboxes.dScroll.Book.PreparedNotesFileName = txtFileName.Text
               End If
               _doc.Inboxes.dScroll.Book.ClassID = _ClassID
               If _doc.SaveNBtoDB Then
                  RecentlyUsedManager.Instance.RegisterNewServerFile(txtFileName.Text, CommunicationStringManager.GetCommunicationString, _ClassID.ToString, _ClassName, ServerCon.User.strUserID, _doc.Inboxes.dScroll.Book.IsShared)

                  mdiNORDEDOR.Instance.SetMenusAndToolbarState()
                  Me.DialogResult() = DialogResult.OK
               Else
                  Me.DialogResult() = DialogResult.Cancel
               End If
            End If
         ElseIf ret = Errors.ERR_NO_NODE Then
            mdiNORDEDOR.Instance.ForcedOffline(Errors.ERR_NO_NODE)
            btnCancel.PerformClick()
         Else
            MessageBox.Show(Me, Errors.getMessage(ret), My.Resources.Resources.ErrorMsg)
         End If
      Else
         openClass()
      End If
   End Sub
#End Region

#Region " OPEN CLASS ON SERVER "
   ''' <summary>
   ''' Leaves the class list for the notebook list of the selected class, unless the user is blocked
   ''' from it. Each row's Tag holds the class ID and its Text the name, both stored in the shared
   ''' fields.
   ''' </summary>
   Private Sub openClass()
      Try

         If detailedClassView.SelectedItems.Count = 1 Then
            If _view.UserBlocked(detailedClassView.SelectedItems.Item(0).Tag.ToString) Then
               MessageBox.Show(Me, My.Resources.welleto.ClassAccessBlocked, My.Resources.Resources.NordeDor)
               Windows.Forms.Cursor.Current = Cursors.WaitCursor
               Exit Sub
            End If
            _ClassID = detailedClassView.SelectedItems.Item(0).Tag
            _ClassName = detailedClassView.SelectedItems.Item(0).Text
            _Moderator = _view.ModeratorPrivelages(detailedClassView.SelectedItems.Item(0).Tag)
            ' The active and session state is read from the class view before _view is replaced,
            ' then copied onto the new NoteView.
            Dim isActive As Boolean = _view.IsClassActive()
            Dim isInSession As Boolean = _view.GetClassSession(detailedClassView.SelectedItems.Item(0).Tag)
            visSorter.ColumnIndex = 0
            visSorter.SortAs = SortType.StringType
            Dim errCode As Integer
            _view = New NoteView(_ClassID, errCode)
            If errCode = 0 Then
               _view.IsClassActive = isActive
               _view.IsClassInSession = isInSession
               refreshItems()
               txtFolder.Text = _ClassName
            End If
            ' In save mode a name can be typed at once, so Save is enabled; in open mode a
            ' notebook must be selected first.
            If _openType = DLG_OPENTYPE.SAVETYPE Then
               btnSave.Text = My.Resources.Resources.Save
               btnSave.Enabled = True
            Else
               btnSave.Text = My.Resources.Resources.Open
               btnSave.Enabled = False
            End If
            tbFolderUp.Enabled = True
         End If
      Catch ex As Exception
         MessageBox.Show(My.Resources.welleto.ErrorOpeningClass, My.Resources.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try
   End Sub

#End Region

#Region " NOTEBOOK HELPERS "
   ''' <summary>
   ''' The file goes into the recently-used list before loading, so a failed open is still listed.
   ''' An incompatible or too large notebook shows a message and returns Nothing, and any other
   ''' error code also ends the server session.
   ''' </summary>
   Private Function OpenNordeDorLocal(ByVal FileName As String, ByVal ClassID As Guid, ByVal classname As String) As NoteBook

      RecentlyUsedManager.Instance.RegisterNewFile(FileName)
      Dim NB As New NoteBook(True, False, FileName, Application.ProductVersion, ClassID, False)
      If NB Is Nothing Then
         Return NB
      ElseIf NB.RetCode = Errors.WARN_NOTEBOOK_INCOMPATIBLE Then
         MessageBox.Show(Me, Errors.getMessage(NB.RetCode), My.Resources.Resources.Warning)
         Return Nothing
      ElseIf NB.RetCode = Errors.ERR_NORDEDOR_LOAD_OUT_OF_MEMORY Then
         MessageBox.Show(Me, Errors.getMessage(NB.RetCode), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
         Return Nothing
      ElseIf NB.RetCode <> 0 Then
         MessageBox.Show(Me, My.Resources.welleto.UnableToOpenSignedOff & Environment.NewLine & Errors.getMessage(NB.RetCode), My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
         mdiNORDEDOR.Instance.Session_SignOff()
         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
         Return Nothing
      End If

      Return NB

   End Function

   ''' <summary>
   ''' Shows the PowerPoint import dialog owned by the main window. On OK its new notebook is named
   ''' after the trimmed file name, with the shared suffix rule used elsewhere; on any other result
   ''' Nothing is returned and the open dialog stays up.
   ''' </summary>
   Private Function OpenPPTLocal(ByVal fileName As String, ByVal Classid As Guid, ByVal classname As String) As NoteBook

      Dim dlg As frmAdvPowerPoint
      If _Moderator Then
         dlg = New frmAdvPowerPoint(fileName, Classid)
      Else
         dlg = New frmAdvPowerPoint(fileName, Classid)
      End If
      dlg.Owner = DirectCast(mdiNORDEDOR.Instance, System.Windows.Forms.Form)
      If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
         Dim tmp As String = NoteBook.TrimFileName(dlg.Filename)
         dlg.NewNoteBook.fileName = tmp
         If dlg.NewNoteBook.IsShared Then
            If tmp.Trim.EndsWith(My.Resources.rallevel.SharedNotebook, StringComparison.OrdinalIgnoreCase) Then
               dlg.NewNoteBook.PreparedNotesFileName = tmp
            Else
               dlg.NewNoteBook.PreparedNotesFileName = tmp & " " & My.Resources.rallevel.SharedNotebook
            End If
         Else
            dlg.NewNoteBook.PreparedNotesFileName = tmp
         End If

         Return dlg.NewNoteBook
      End If
      Return Nothing


   End Function

#End Region

#Region " REFRESH ITEMS "
   ''' <summary>
   ''' The list is redrawn only when the reload succeeds; otherwise the error code is dropped and
   ''' the old rows stay.
   ''' </summary>
   Private Sub refreshItems()

      Dim errCode As Integer
      errCode = _view.ReloadItems
      If errCode = 0 Then _view.DisplayItems(detailedClassView)
   End Sub
#End Region

#Region " FilenameCharValidator "

   ''' <summary>
   ''' Returns the index of the first character with a code below 32 or above 255, or -1 when none
   ''' is found. Examples: "Bio" followed by a tab gives 3, since the tab is code 9 at index 3;
   ''' "Café" gives -1 because é is 233; an empty string gives -1.
   ''' </summary>
   Private Function FilenameCharValidator(ByVal str As String) As Integer
      Dim asc_Char As Integer
      Const SPACE As Integer = 32
      Const VALID_ERROR_RANGE_into_UNICODE_after_BACKSLASH As Integer = 255

      For i = 0 To str.Length - 1
         asc_Char = Microsoft.VisualBasic.AscW(str.Substring(i, 1))
         If asc_Char < SPACE Or asc_Char > VALID_ERROR_RANGE_into_UNICODE_after_BACKSLASH Then
            Return i
         End If
      Next

      Return -1

   End Function
#End Region

#Region " SELECT BUTTON FOR LOCAL FILE MANAGER "
   Private Sub SelectLocalButton()

   End Sub

#End Region

#Region " ConversionStatusEvent "
   ''' <summary>
   ''' Writes the given message into the main window's sbpSave status text.
   ''' </summary>
   Public Sub ConversionStatusEvent(ByVal msg As String)
      mdiNORDEDOR.Instance.sbpSave.Text = msg
   End Sub
#End Region

End Class
