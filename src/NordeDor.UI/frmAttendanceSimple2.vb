' Shows, edits, saves and prints the attendance roster for one class in a Windows form. The class
' comes from the open session, from the open monitor window, or from a class picker panel.
' SetDeterminer, or the mix of session and monitor, chooses presentSet; GetDatabaseData then loads
' server rows into _attendanceData, and RefreshListView copies that list into lvStudents with two
' embedded check boxes per row. The check box handlers keep each row's present, tardy and detail
' bit flags in step. saveData turns detail into XML for the server, and printData renders it as an
' HTML page. Row i of lvStudents must always match _attendanceData(i), because the check box Tags
' and printData both depend on that order.
Imports NordeDor.Common
Imports System.IO
Imports System.Xml
Imports System.Text
Imports NordeDor.ElviLio.Controls
Imports System.ComponentModel

Public Class frmAttendanceSimple2

#Region "Variable"
    Dim attendanceStart As Date
    Dim attendanceInfo As ArrayList
    ''' <summary>
    ''' Class whose roster is loaded, saved and printed. It is set from the session, the monitor or
    ''' the picker before any server call, and stays Guid.Empty until a class is chosen.
    ''' </summary>
    Dim gClassID As Guid
    ''' <summary>
    ''' Running count of rows marked present. RefreshListView recounts it from zero, and the present
    ''' check box handler moves it by one per user change.
    ''' </summary>
    Dim total As Integer
    Dim students As Integer
    ''' <summary>
    ''' Rule that turns the vision and monitor values into a present flag. DeterminePresent,
    ''' statusToString and chkPresent_CheckedChanged all read it, so it must be set before
    ''' GetDatabaseData runs.
    ''' </summary>
    Dim presentSet As PresenceDeterminer
    ''' <summary>
    ''' Placeholder first entry of the class combo. cboClasses_SelectedValueChanged compares against
    ''' this exact object to keep Select disabled until a real class is chosen.
    ''' </summary>
    Dim sSelectClass As ListItem = New ListItem(My.Resources.SelectClass, Guid.Empty)

    ''' <summary>
    ''' Set in the Load handler and cleared on Closing, so it is non-null only while a loaded form
    ''' exists. QuickSave and QuickPrint use it to decide whether they must load the data
    ''' themselves.
    ''' </summary>
    Private Shared m_Instance As frmAttendanceSimple2 = Nothing
    Friend Shared ReadOnly Property instance() As frmAttendanceSimple2
        Get
            Return m_Instance
        End Get
    End Property

    Private WithEvents chkPresent As System.Windows.Forms.CheckBox
    Private WithEvents chkTardy As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Column of the previous header click, -1 before any sort. GetDatabaseData sets it to 2
    ''' because it delivers rows already sorted by last name ascending.
    ''' </summary>
    Private _lastColHeadClicked As Integer = -1
    Private _lastSortOrder As SortOrder = SortOrder.None


    ''' <summary>
    ''' Row model for the roster, kept in the same order as the lvStudents items. GetDatabaseData
    ''' creates it on first use, and SortForm reorders it in place.
    ''' </summary>
    Private _attendanceData As List(Of AttendanceData)

#End Region

#Region "Methods"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Serialises every row's user ID and detail flags into an ATTENDANCE XML string and sends it
    ''' with the notes and presentSet. The third argument to SaveAttendanceDataSimple is 0 on the
    ''' first try; it becomes 1 only after the user confirms the overwrite twice.
    ''' </summary>
    Private Sub saveData()
        Try
            Dim sb As New System.Text.StringBuilder
            ' The XML writer writes into sb through the StringWriter, so the text is read from sb
            ' once the root element is closed. WriteStartDocument is never called, so the string
            ' has no XML declaration.
            Dim sw As New System.IO.StringWriter(sb)
            Dim xmlDoc As New System.Xml.XmlTextWriter(sw)
            xmlDoc.WriteStartElement("ATTENDANCE")

            For Each attendanceDatum As AttendanceData In Me._attendanceData
                xmlDoc.WriteStartElement("DETAIL")
                xmlDoc.WriteAttributeString("DUSERID", attendanceDatum.userID)
                ' detail is an Integer and is written as its decimal text; for example, a row with
                ' detail 17 gives STATUS="17".
                xmlDoc.WriteAttributeString("STATUS", attendanceDatum.detail)
                xmlDoc.WriteEndElement()
            Next
            xmlDoc.WriteEndElement()
            Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
            Dim retStr As String
            retStr = sb.ToString
            ' A zero result counts as saved. WARN_ATTENDANCE_SIMPLE_EXISTS leads to the overwrite
            ' prompts, and any other code is turned into an exception.
            Dim ret As Integer = ServerCon.Srv.SaveAttendanceDataSimple(ServerCon.User.gNodeID, gClassID, 0, _
                                                                      txtNotes.Text, retStr, _
                                                                      presentSet)
            ' On plain success only the status label appears; the confirmation message box is
            ' shown only on the overwrite path.
            If ret = 0 Then
                lblStatus.Visible = True
            ElseIf (ret = Errors.WARN_ATTENDANCE_SIMPLE_EXISTS) Then
                ' Two confirmations are needed. The second one defaults to its No button
                ' (Button2), so pressing Enter there does not overwrite.
                Dim dr As DialogResult = MessageBox.Show(My.Resources.eldemex.AttendanceExistsDoYouWishToOverwrite, My.Resources.Resources.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If (dr = Windows.Forms.DialogResult.Yes) Then
                    dr = MessageBox.Show(My.Resources.eldemex.AttendanceOverwriteAreYouSureCannotbeUndone, My.Resources.Resources.NordeDor, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    If (dr = Windows.Forms.DialogResult.Yes) Then
                        ' Same call as above with 1 in place of 0. It is the only call in this
                        ' method that passes 1.
                        ret = ServerCon.Srv.SaveAttendanceDataSimple(ServerCon.User.gNodeID, gClassID, 1, _
                                                                      txtNotes.Text, retStr, _
                                                                      presentSet)
                    Else
                        ' Declining either prompt returns without saving and without the notify
                        ' icon.
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
                If ret = 0 Then
                    lblStatus.Visible = True
                    MessageBox.Show(My.Resources.InfoWasSaved, My.Resources.Resources.RecordSaved, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' Exceptions thrown here and below are caught at the end of this method,
                    ' logged and shown, so callers never receive them.
                    Throw New Exception(NordeDor.Common.Errors.getMessage(ret))
                End If
            Else
                Throw New Exception(NordeDor.Common.Errors.getMessage(ret))
            End If
            ' Reached only after a zero result on either path, because every other branch exits or
            ' throws.
            mdiNORDEDOR.Instance.ShowNotifyIcon(My.Resources.AttendanceSavedSuccessfully)
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(ex.Message, My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Finds a class name by fetching all active classes again and scanning them. Each failure
    ''' (server error, exception or no match) shows its own message box and returns an empty string,
    ''' which printData treats as failure.
    ''' </summary>
    Private Function GetClassName(ByVal ClassID As Guid) As String
        Dim dsClassList As New DataSet
        Try
            Dim ret As Integer = ServerCon.Srv.GetCVActiveClasses(ServerCon.User.gNodeID, dsClassList)
            If ret <> 0 Then
                MessageBox.Show(Me, Errors.getMessage(ret), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Log.WriteError(ret, Errors.getMessage(ret))
                Return ""
            End If
            ' These checks guard against an empty DataSet or table. When no row matches, the loop
            ' falls through to the not-found message after the Try.
            If Not dsClassList.Tables.Count <= 0 Then
                If Not dsClassList.Tables(0).Rows.Count <= 0 Then
                    Dim stcClassTable As DataTable = dsClassList.Tables(0)
                    For Each dr As DataRow In stcClassTable.Rows
                        ' Only rows of user type 1 count, the same filter FillClasses applies, so
                        ' the picker and this lookup see the same set of classes.
                        If dr("dclassusertypeid") = 1 And dr("dclassid") = ClassID.ToString Then
                            Return dr("name")
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(Me, My.Resources.Resources.SeeClientLogs, My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try
        ' Reached when the query succeeded but no row matched, including when the result had no
        ' rows.
        MessageBox.Show(Me, My.Resources.ClassNotFound, My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Log.WriteError(My.Resources.Resources.ErrorMsg & ": " & My.Resources.Resources.ClassNotFound)
        Return ""
    End Function

    ''' <summary>
    ''' Fills the class picker with the placeholder followed by one entry per active class of user
    ''' type 1. With exactly one class it preselects that class; otherwise it selects the
    ''' placeholder, which keeps Select disabled.
    ''' </summary>
    Private Function FillClasses() As Boolean
        Dim dsClassList As New DataSet
        Try
            Dim ret As Integer = ServerCon.Srv.GetCVActiveClasses(ServerCon.User.gNodeID, dsClassList)
            ' On a server error the combo is left without even the placeholder and False is
            ' returned. The Load handler does not check the result.
            If ret <> 0 Then
                Return False
            End If

            ' Added before any class so that index 0 is always the placeholder.
            cboClasses.Items.Add(sSelectClass)
            If Not dsClassList.Tables.Count <= 0 Then
                If Not dsClassList.Tables(0).Rows.Count <= 0 Then
                    Dim stcClassTable As DataTable = dsClassList.Tables(0)

                    For Each dr As DataRow In stcClassTable.Rows
                        If dr("dclassusertypeid") = 1 Then
                            Dim sName As String = dr("name")
                            ' dclassid is read as text and parsed. A malformed value throws and is
                            ' only logged, which leaves the classes added before it in the combo.
                            Dim sID As Guid = New Guid(dr("dclassid").ToString)
                            Dim li As New ListItem(sName, sID)
                            cboClasses.Items.Add(li)
                        End If
                    Next
                End If
            End If
            ' A count of 2 means the placeholder plus one class. For example, one matching row
            ' gives [placeholder, class] with index 1 selected, and the SelectedIndexChanged
            ' handler then enables Select.
            If cboClasses.Items.Count = 2 Then
                cboClasses.SelectedIndex = 1
            Else
                cboClasses.SelectedIndex = 0
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        ' Also returns True after a caught exception, so only a nonzero server result produces
        ' False.
        Return True
    End Function


    ''' <summary>
    ''' Turns one row's detail flags into a single HTML table cell for printData. Values 0, 3, 5 and
    ''' 7 give a blank cell, 16 to 23 give T, and 1, 2, 4 and 6 give a WingDings glyph cell unless
    ''' presentSet says that single value does not count. Any other value gives an empty string, so
    ''' that row has no status cell.
    ''' </summary>
    Private Function statusToString(ByVal status As Integer) As String
        Dim statusString As String = String.Empty
        Select Case status
            Case 0, 3, 5, 7     ' Not Present
                statusString = "<td style=""font-family: Arial; font-size:8pt; font-weight:normal; color:Black"" align=""center"">&nbsp;</td>"
            Case 1, 2, 4, 6
                ' For example, with presentSet monitor, status 2 prints blank while 1, 4 and 6
                ' print the glyph. With monitorAndVision, 2 and 4 both print blank, and only 1 and
                ' 6 print the glyph.
                If (presentSet = PresenceDeterminer.monitor And status = 2) Or _
                    (presentSet = PresenceDeterminer.vision And status = 4) Or _
                    (presentSet = PresenceDeterminer.monitorAndVision And (status = 2 Or status = 4)) Then
                    statusString = "<td style=""font-family: Arial; font-size:8pt; font-weight:normal; color:Black"" align=""center"">&nbsp;</td>"
                Else
                    statusString = "<td style=""font-family: WingDings; font-size:8pt; font-weight:normal; color:Black"" align=""center"">&#252;</td>"
                End If
            Case 16 To 23
                statusString = "<td style=""font-family: Arial; font-size:8pt; font-weight:normal; color:Black"" align=""center"">T</td>"
        End Select
        Return statusString
    End Function

    ''' <summary>
    ''' Reads the stored determiner, ticks the matching radio button, then adjusts presentSet to the
    ''' live session and monitor state and loads the roster. gClassID must already be set, because
    ''' SetDeterminer and GetDatabaseData both send it to the server.
    ''' </summary>
    Private Sub setupForm()
        ' Is there a session or monitor?
        ' Get the value of the determiner.

        SetDeterminer()
        ' The radio buttons show the stored value even when a branch below replaces presentSet, so
        ' the panel shows what was saved rather than the rule in force.
        Select Case presentSet
            Case PresenceDeterminer.none
                radNone.Checked = True
            Case PresenceDeterminer.vision
                radVisOnly.Checked = True
            Case PresenceDeterminer.monitor
                radMonOnly.Checked = True
            Case PresenceDeterminer.monitorAndVision
                radVisAndMon.Checked = True
            Case PresenceDeterminer.monitorOrVision
                radVisOrMon.Checked = True
        End Select
        ' A monitor counts as open whenever frmMonitor2 has a live instance.
        Dim bSession As Boolean = ServerCon.InSession
        Dim bMonitor As Boolean = False
        If Not frmMonitor2.Instance Is Nothing Then
            bMonitor = True
        End If
        ' Session only forces vision, and monitor only forces monitor; both hide the determiner
        ' panel and button because there is no choice to make. With both open, the stored
        ' determiner stays in force and the button remains available. With neither open, nothing
        ' is loaded.
        If bSession And Not bMonitor Then
            pnlDeterminator.Visible = False
            presentSet = PresenceDeterminer.vision
            setDelimiterMessage()
            btnDeterminer.Visible = False
            ' The two steps are called directly rather than through refreshData, so an exception
            ' from GetDatabaseData here reaches the caller instead of the refresh error dialog.
            GetDatabaseData()
            RefreshListView()
        ElseIf Not bSession And bMonitor Then
            pnlDeterminator.Visible = False
            presentSet = PresenceDeterminer.monitor
            setDelimiterMessage()
            btnDeterminer.Visible = False
            refreshData()
        ElseIf bSession And bMonitor Then
            pnlDeterminator.Visible = False
            pnlDeterminator.SendToBack()
            setDelimiterMessage()
            refreshData()
        End If
    End Sub

    ''' <summary>
    ''' Fetches the roster for gClassID, passing the open monitor's MCRID or Guid.Empty when there
    ''' is no monitor. It rebuilds _attendanceData from the DEX table sorted by last name: present
    ''' comes from DeterminePresent, tardy starts False, and detail is the bitwise Or of the VISION
    ''' and MONITOR values.
    ''' </summary>
    Private Sub GetDatabaseData()
        Try
            ' Created on first use, so RefreshListView and the handlers find a list after any load
            ' attempt.
            If _attendanceData Is Nothing Then _attendanceData = New List(Of AttendanceData)

            Dim dsAttendanceData As New DataSet
            Dim retData As Integer = 0
            Dim mcrID As Guid = Guid.Empty
            If Not frmMonitor2.Instance Is Nothing Then
                ' MCRID is rebuilt from its text form, so whatever type it has must produce GUID
                ' text from ToString.
                mcrID = New Guid(frmMonitor2.Instance.MCRID.ToString())
            End If
            retData = ServerCon.Srv.GetAttendanceDataSimple(ServerCon.User.gNodeID, gClassID, mcrID, dsAttendanceData)
            If retData <> 0 Then
                Throw New Exception(Errors.getMessage(retData))
            End If
            '----- Parse the XML and get the details.
            If dsAttendanceData.Tables.Count > 0 AndAlso dsAttendanceData.Tables.Contains("DEX") AndAlso _
                dsAttendanceData.Tables("DEX").Rows.Count > 0 Then
                Dim tblAttData As New DataTable
                tblAttData = dsAttendanceData.Tables("DEX")
                ' Records that the data arrives sorted by column 2 ascending, so the first click
                ' on the last name header reverses it.
                _lastColHeadClicked = 2
                _lastSortOrder = SortOrder.Ascending
                Dim dView As DataView = tblAttData.DefaultView
                dView.Sort = "LastName ASC"
                Try
                    ' The list is cleared only after rows have arrived. A failure partway through
                    ' the loop is logged but not rethrown, which can leave only part of the roster
                    ' in the list.
                    If Me._attendanceData.Count > 0 Then Me._attendanceData.Clear()
                    For Each row As DataRowView In dView
                        Dim attDat As New AttendanceData
                        With attDat
                            .userID = row("DUSERID")
                            .lastName = row("LASTNAME")
                            .firstName = row("FIRSTNAME")
                            ' For example, VISION 0 and MONITOR 2 give present True and detail 2
                            ' under monitorOrVision. Under monitorAndVision they give present
                            ' False, while detail is still 2.
                            .present = DeterminePresent(Convert.ToInt32(row("VISION")), Convert.ToInt32(row("MONITOR")))
                            .tardy = False
                            .detail = Convert.ToInt32(row("VISION")) Or Convert.ToInt32(row("MONITOR"))
                        End With
                        Me._attendanceData.Add(attDat)
                    Next
                Catch ex As Exception
                    Log.WriteException(ex)
                End Try
                Exit Try
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            ' Rethrown so that refreshData can show its own message and LoadAttendanceData can
            ' return False.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Makes lvStudents hold exactly one row per _attendanceData entry, reusing existing rows and
    ''' their embedded check boxes. It then writes the names, user ID and check states and recounts
    ''' total. Rows are only removed from or added at the end, so row i always shows
    ''' _attendanceData(i).
    ''' </summary>
    Private Sub RefreshListView()
        Me.total = 0
        Try
            '----------------------------------------------------------
            ' Determine if we are getting fewer or greater students.  Either add or remove items as necessary
            ' to match the number of users in our datasource.
            '----------------------------------------------------------
            Me.lvStudents.SuspendLayout()            ' flick suppression.
            'Remove Items
            Dim difference As Integer = Me.lvStudents.Items.Count - Me._attendanceData.Count
            If difference > 0 Then
                For i As Integer = 0 To difference - 1
                    ' Always removes the last row; for example, 12 rows and 9 records remove the
                    ' rows at indexes 11, 10 and 9.
                    Me.lvStudents.Items.RemoveAt(Me.lvStudents.Items.Count - 1)
                Next
                'Add Items
            ElseIf difference < 0 Then
                difference *= -1
                For i As Integer = 0 To difference - 1
                    Dim chkPresent As New CheckBox
                    ' The Tag holds the index the new row will get, which the handlers parse to
                    ' find the matching _attendanceData entry. It is set before Add, while
                    ' Items.Count still equals that index.
                    chkPresent.Tag = Me.lvStudents.Items.Count
                    Dim chkTardy As New CheckBox
                    chkTardy.Tag = Me.lvStudents.Items.Count
                    ' Seven empty subitems, so SubItems(2) to (4) exist before any text is written
                    ' to them.
                    Dim lvi As ListViewItem = New ListViewItem(New String(6) {})
                    Me.lvStudents.Items.Add(lvi)
                    ' The present box sits in column 0 and the tardy box in column 1;
                    ' GetEmbeddedControl reads them back by the same column numbers.
                    Me.lvStudents.AddEmbeddedControl(chkPresent, 0, lvi.Index)
                    Me.lvStudents.AddEmbeddedControl(chkTardy, 1, lvi.Index)
                    AddHandler chkPresent.CheckedChanged, AddressOf chkPresent_CheckedChanged
                    AddHandler chkTardy.CheckedChanged, AddressOf chkTardy_CheckedChanged
                Next
            End If

            'Set Values
            For row As Integer = 0 To Me._attendanceData.Count - 1
                Dim lvi As ListViewItem = Me.lvStudents.Items(row)

                lvi.SubItems(2).Text = Me._attendanceData(row).lastName
                lvi.SubItems(3).Text = Me._attendanceData(row).firstName
                lvi.SubItems(4).Text = Me._attendanceData(row).userID

                Dim present As CheckBox = Me.lvStudents.GetEmbeddedControl(0, row)
                Dim tardy As CheckBox = Me.lvStudents.GetEmbeddedControl(1, row)

                ' Setup handlers.
                RemoveHandler present.CheckedChanged, AddressOf chkPresent_CheckedChanged
                RemoveHandler tardy.CheckedChanged, AddressOf chkTardy_CheckedChanged

                present.Checked = Me._attendanceData(row).present
                tardy.Checked = Me._attendanceData(row).tardy

                AddHandler present.CheckedChanged, AddressOf chkPresent_CheckedChanged
                AddHandler tardy.CheckedChanged, AddressOf chkTardy_CheckedChanged
                ' total is rebuilt from the data here, replacing whatever the handlers had counted
                ' before.
                If Me._attendanceData(row).present Then Me.total += 1
            Next
            ' The format arguments are the present count and then the list size; for example, 18
            ' and 25.
            lblStudents.Text = String.Format(My.Resources.ParticipantsArePresent, Me.total, Me._attendanceData.Count)
        Catch ex As Exception
            log.WriteException(ex)
            MessageBox.Show(String.Format("{0}{1}{2}{3}{4}", My.Resources.ErrorBindingRosterData, Environment.MachineName, My.Resources.ClosingMayResolveIssue, Environment.NewLine, My.Resources.IfProblemPersists), My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.None)
        Finally
            ' In Finally, so layout resumes even after the binding error message.
            Me.lvStudents.ResumeLayout()            ' resume flick suppression.
        End Try

    End Sub

    ''' <summary>
    ''' Reads the stored vision and monitor determiners for gClassID. A positive vision value wins,
    ''' then a positive monitor value, and with neither presentSet falls back to vision.
    ''' </summary>
    Private Sub SetDeterminer()
        '----- get attendance determiner from the database
        Dim ret As Integer = 0
        Dim visionDet As Integer = 0
        Dim monitorDet As Integer = 0
        ret = ServerCon.Srv.GetAttendanceDeterminer(ServerCon.User.gNodeID, gClassID, visionDet, monitorDet)
        ' A server error is shown and logged, but the zero-initialised outputs still lead to the
        ' vision fallback below.
        If ret <> 0 Then
            MessageBox.Show(Errors.getMessage(ret))
            Log.WriteError(Errors.getMessage(ret))
        End If
        If (visionDet > 0) Then
            ' The integer is stored in presentSet as it is, so it must equal a PresenceDeterminer
            ' value for the Select Case blocks elsewhere to recognise it.
            presentSet = visionDet
        ElseIf (monitorDet > 0) Then
            presentSet = monitorDet
        Else
            presentSet = PresenceDeterminer.vision
        End If
    End Sub

    ''' <summary>
    ''' Reloads from the server and redraws the list with form layout suspended. ResumeLayout is
    ''' called on both paths, and any exception from either step becomes one error message.
    ''' </summary>
    Private Sub refreshData()
        Try
            Me.SuspendLayout()
            GetDatabaseData()
            RefreshListView()
            Me.ResumeLayout()
        Catch ex As Exception
            log.WriteException(ex)
            Me.ResumeLayout()
            MessageBox.Show(String.Format("{0}{1}{2}", My.Resources.ErrorSettingAttendance, Environment.NewLine, My.Resources.IfProblemPersists), My.Resources.ErrorMsg, MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Shows in lblDeterminer which rule currently counts presence. A value outside the enum leaves
    ''' the label as it was.
    ''' </summary>
    Private Sub setDelimiterMessage()
        Select Case Me.presentSet
            Case PresenceDeterminer.none
                lblDeterminer.Text = My.Resources.NoAttendanceAutoCriteria
            Case PresenceDeterminer.monitor
                lblDeterminer.Text = My.Resources.ParticipantsInMonitor
            Case PresenceDeterminer.vision
                lblDeterminer.Text = My.Resources.ParticipantsInSession
            Case PresenceDeterminer.monitorAndVision
                lblDeterminer.Text = My.Resources.ParticipantsInSessionAndMonitor
            Case PresenceDeterminer.monitorOrVision
                lblDeterminer.Text = My.Resources.ParticipantsInSessionOrMonitor
        End Select
    End Sub

    Private Sub setDeterminationEnum(ByVal value As Integer)
        Me.presentSet = CType(value, PresenceDeterminer)
    End Sub

    ''' <summary>
    ''' Applies presentSet to one row's values, treating any nonzero value as a hit. vision and
    ''' monitor each test one value, monitorAndVision needs both, and monitorOrVision needs either.
    ''' </summary>
    Private Function DeterminePresent(ByVal visIn As Integer, ByVal monIn As Integer) As Boolean
        Try
            Dim present As Boolean = False
            Select Case Me.presentSet
                ' For none, or a value outside the enum, no Return runs, so the function yields
                ' False, the default Boolean value.
                Case PresenceDeterminer.none
                Case PresenceDeterminer.vision
                    If visIn <> 0 Then Return True Else Return False
                Case PresenceDeterminer.monitor
                    If monIn <> 0 Then Return True Else Return False
                Case PresenceDeterminer.monitorAndVision
                    If visIn <> 0 And monIn <> 0 Then Return True Else Return False
                Case PresenceDeterminer.monitorOrVision
                    If visIn <> 0 Or monIn <> 0 Then Return True Else Return False
            End Select
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Function

    ' function that loads the data from the attendance determiner information on the database.
    Public Function LoadAttendanceData() As Boolean
        ' Prepares gClassID, presentSet and _attendanceData for QuickSave and QuickPrint without
        ' touching the list view. It returns False when there is nothing to load or when loading
        ' throws.
        Try
            ' get session and monitor values for determination of what to display.
            Dim bSession As Boolean = ServerCon.InSession
            Dim bMonitor As Boolean = Not (frmMonitor2.Instance Is Nothing)

            '  quick chart if you will:
            '  session	monitor		determination
            '  -------	-------		-------------
            '  0		0			don't LoadAttendanceData - message that there is no session.
            '  1		0			vision
            '  0		1			monitor
            '  1		1			vision and monitor
            '  -------	-------		-------------


            If (bSession And (Not bMonitor)) Then
                presentSet = PresenceDeterminer.vision
                gClassID = ServerCon.SessionX.ClassID
            ElseIf (Not bSession And bMonitor) Then
                presentSet = PresenceDeterminer.monitor
                gClassID = frmMonitor2.Instance.DCLASSID
                ' need to see if there is a class.  
                If gClassID.Equals(Guid.Empty) Then
                    ' A monitor without a class shows the form, so its Load handler opens the
                    ' class picker, and False stops the quick action.
                    Me.Show()
                    Return False
                End If
            ElseIf (bSession And bMonitor) Then
                gClassID = ServerCon.SessionX.ClassID
                ' With both a session and a monitor open, the stored determiner decides, unlike
                ' the single-source cases which force one rule.
                SetDeterminer()
            Else
                ' Neither a session nor a monitor is open, so there is nothing to load.
                Return False
            End If
            ' Only a session or a monitor reaches this point, and each has set gClassID.
            GetDatabaseData()
        Catch ex As Exception
            Log.WriteException(ex)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' An open form is saved with the data and notes it currently holds. Otherwise the data is
    ''' loaded first, and the notes box is saved as InitializeComponent left it. saveData reports
    ''' its own errors, so True only means the save was attempted.
    ''' </summary>
    Public Function QuickSave() As Boolean
        Dim loadSuccess As Boolean = True
        ' try set up the data.
        If (m_Instance Is Nothing) Then
            loadSuccess = LoadAttendanceData()
            If Not loadSuccess Then Return loadSuccess
        End If

        ' Runs for an open form and after a successful load alike; no list view is needed because
        ' saveData reads _attendanceData directly.
        saveData()
        Return True
    End Function

    ''' <summary>
    ''' printData reads lvStudents, so a form that was never opened must load the data and build the
    ''' list rows first. An open form prints what it currently shows.
    ''' </summary>
    Public Function QuickPrint() As Boolean
        Dim loadSuccess As Boolean = True
        ' try set up the data.
        If (m_Instance Is Nothing) Then
            'intended to insure a minimal part of the display is present in order to save / print.  Minimal controls must be set up.
            loadSuccess = LoadAttendanceData()
            If Not loadSuccess Then Return loadSuccess

            ' The list view is built here only if it does not exist yet. The Load handler makes
            ' the same check, so whichever runs first creates it.
            If Me.lvStudents Is Nothing Then
                Me.InitializeListView()
            End If
            Me.RefreshListView()

        End If

        printData()
        Return True
    End Function

    ''' <summary>
    ''' Creates the SessionListView in code with the five designer column headers in the order
    ''' present, tardy, last name, first name, user ID. That order matches the column indexes used
    ''' by SortForm, RefreshListView and printData. Only the Load handler adds the list to
    ''' pnlAttendance.
    ''' </summary>
    Private Sub InitializeListView()
        Me.lvStudents = New SessionListView
        Me.lvStudents.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom
        Me.lvStudents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.presentCol, _
                                                                                Me.tardyCol, _
                                                                                Me.lNameCol, _
                                                                                Me.fNameCol, _
                                                                                Me.userIdCol})
        Me.lvStudents.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvStudents.FullRowSelect = True
        Me.lvStudents.HideSelection = False
        Me.lvStudents.Location = New System.Drawing.Point(0, 0)
        Me.lvStudents.Name = "lvStudents"
        ' The height is fitted to end 5 pixels above lblDeterminer; for example, with
        ' lblDeterminer.Top at 400 the list is 504 by 395.
        Me.lvStudents.Size = New System.Drawing.Size(504, Me.lblDeterminer.Top - 5)
        Me.lvStudents.TabIndex = 0
        Me.lvStudents.View = System.Windows.Forms.View.Details
    End Sub

    ''' <summary>
    ''' Registers the instance, then picks the class. In a session it uses the session's class; with
    ''' only a monitor it uses the monitor's class, or opens the class picker when that class is
    ''' empty. With neither open the form stays empty.
    ''' </summary>
    Private Sub frmAttendanceSimple2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This is the inital instance of a list view, and it can be overwritten by the quick save.
        'This call will initialize the list view
        If Me.lvStudents Is Nothing Then Me.InitializeListView()
        ' Added here rather than in InitializeListView, so a list built earlier by QuickPrint is
        ' also placed on the panel when the form loads.
        Me.pnlAttendance.Controls.Add(Me.lvStudents)
        ' Set before loading, so from here on QuickSave and QuickPrint treat the form as loaded,
        ' even if the loading below fails.
        m_Instance = Me

        '----- initialize the window and load data.
        Try
            If Not ServerCon.InSession Then
                If Not frmMonitor2.Instance Is Nothing Then
                    gClassID = frmMonitor2.Instance.DCLASSID
                    If gClassID.Equals(Guid.Empty) Then
                        ShowClassPanel()
                        FillClasses()
                    Else
                        setupForm()
                    End If
                Else
                    ' there is no session and there is no monitor
                End If
            Else
                gClassID = ServerCon.SessionX.ClassID
                setupForm()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A second click on the same header switches between ascending and descending, and a click on
    ''' a new header starts ascending. For example, after a load (recorded as column 2 ascending),
    ''' clicking last name sorts descending, and clicking it again sorts ascending.
    ''' </summary>
    Private Sub lvStudents_ColumnClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvStudents.ColumnClick
        If e.Column = Me._lastColHeadClicked Then
            Select Case Me._lastSortOrder
                Case SortOrder.Ascending
                    Me.SortForm(SortOrder.Descending, e.Column)
                    Me._lastSortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    Me.SortForm(SortOrder.Ascending, e.Column)
                    Me._lastSortOrder = SortOrder.Ascending
                Case SortOrder.None
                    Me.SortForm(SortOrder.Ascending, e.Column)
                    Me._lastSortOrder = SortOrder.None
                Case Else
                    ' do nothing.
            End Select
        Else
            Me.SortForm(SortOrder.Ascending, e.Column)
            Me._lastSortOrder = SortOrder.Ascending
        End If

        ' Stored after sorting so that the next click compares against this header.
        Me._lastColHeadClicked = e.Column
    End Sub

    ''' <summary>
    ''' Sorts the student listing in the grid according to the column header that was clicked.
    ''' </summary>
    ''' <param name="sOrder">The desired sort order</param>
    ''' <param name="col">The column that has been clicked</param>
    ''' <remarks></remarks>
    Private Sub SortForm(ByVal sOrder As SortOrder, ByVal col As Integer)
        Me.Cursor = Cursors.WaitCursor
        '------------------------
        ' sorts the listing of attendance.
        '  Possible values: 0 = present, 1 = tardy, 2 = last name, 3 = first name, 4 = user id
        '  Note: APPARENT BUG.  This function does not seem to sort the DESCENDING order correctly when the 
        '   check boxes are selected.  The value of the LastSortOrder property is correct, and the underlying values
        '   are sorted correctly, but the visible number of check boxes and on/off value is incorrect.  For example, if
        '   the list is sorted in ascending order on the present value by clicking the appropriate column head once,
        '   and then clicking it again to reverse the sort, then clicking it for a third time, the displayed order should 
        '   be reversed from the original sort order.  That is, the check boxes marked "O" value are at the top of the list
        '   when this occurs, as it should be.  However, when one clicks the header again, the list displays the marked
        '   check boxes at the bottom of the list with the unmarked "O" value check boxes at the top of the display.  The
        '   actual check box order beneath the control difference remains correct.  A second click will produce the correct
        '   sort order and the correct display in all cases.

        '    sort accompishes by turning rows upside down.  The following is correct order:
        '    row: 0   1  2  3  4
        '    val: 5  20  4  3  1
        '    The incorrect order is as follows.
        '    row: 4  3  2  1  0
        '    val: 5 20 4  3  1
        '    With the apparent bug, the sort order is also incorrect, however, the index order is correct.  
        '    That is, row 4, which has the value of "5" will not be correct even though the underlying row's value,
        '    attData(4), in the data source will contain the correct information about the user.
        '    BELIEVED BUG MITIGATED BY FORCING A RELOAD UPON CHANGE OF COLUMN SORT. 
        '---------------------------
        Dim first As Integer = 0
        ' last shrinks by one after each forward pass. first never moves, so the backward passes
        ' always run down to index 1.
        Dim last As Integer = Me._attendanceData.Count - 1
        ' The loop stops once a forward and a backward pass make no swap. For example, ascending
        ' on last names C, A, B: the forward pass gives A, B, C, the backward pass swaps nothing,
        ' and the next round ends the loop.
        Dim flipping As Boolean = True ' causes the code to continue to loop.

        ' Column indexes follow the header order set in InitializeListView. Any other index leaves
        ' the data unchanged but still redraws the list.
        Select Case col
            ' Cases 0 and 1 compare the Boolean present and tardy flags. Cases 2 to 4 compare
            ' strings.
            Case 0
                While flipping
                    flipping = False

                    For i As Integer = first To last - 1
                        If sOrder = SortOrder.Ascending Then
                            Dim basicStudent As AttendanceData = Me._attendanceData.Item(i)
                            Dim nextStudent As AttendanceData = Me._attendanceData.Item(i + 1)
                            If (nextStudent.present And Not basicStudent.present) Then
                                Me._attendanceData.Item(i) = nextStudent
                                Me._attendanceData.Item(i + 1) = basicStudent
                                flipping = True
                            End If
                        Else
                            Dim basicStudent As AttendanceData = Me._attendanceData.Item(i)
                            Dim nextStudent As AttendanceData = Me._attendanceData.Item(i + 1)
                            If (basicStudent.present And Not nextStudent.present) Then
                                Me._attendanceData.Item(i) = nextStudent
                                Me._attendanceData.Item(i + 1) = basicStudent
                                flipping = True
                            End If
                        End If
                    Next
                    last -= 1
                    For j As Integer = last To first + 1 Step -1
                        If sOrder = SortOrder.Ascending Then
                            Dim currStudent As AttendanceData = Me._attendanceData.Item(j)
                            Dim prevStudent As AttendanceData = Me._attendanceData.Item(j - 1)
                            If (prevStudent.present And Not currStudent.present) Then
                                Me._attendanceData.Item(j) = prevStudent
                                Me._attendanceData.Item(j - 1) = currStudent
                                flipping = True
                            End If
                        Else
                            Dim currStudent As AttendanceData = Me._attendanceData.Item(j)
                            Dim prevStudent As AttendanceData = Me._attendanceData.Item(j - 1)
                            If (currStudent.present And Not prevStudent.present) Then
                                Me._attendanceData.Item(j) = prevStudent
                                Me._attendanceData.Item(j - 1) = currStudent
                                flipping = True
                            End If
                        End If
                    Next

                End While

            Case 1
                While flipping
                    flipping = False

                    For i As Integer = first To last - 1
                        If sOrder = SortOrder.Ascending Then
                            Dim basicStudent As AttendanceData = Me._attendanceData.Item(i)
                            Dim nextStudent As AttendanceData = Me._attendanceData.Item(i + 1)
                            If (nextStudent.tardy And Not basicStudent.tardy) Then
                                Me._attendanceData.Item(i) = nextStudent
                                Me._attendanceData.Item(i + 1) = basicStudent
                                flipping = True
                            End If
                        Else
                            Dim basicStudent As AttendanceData = Me._attendanceData.Item(i)
                            Dim nextStudent As AttendanceData = Me._attendanceData.Item(i + 1)
                            If (basicStudent.tardy And Not nextStudent.tardy) Then
                                Me._attendanceData.Item(i) = nextStudent
                                Me._attendanceData.Item(i + 1) = basicStudent
                                flipping = True
                            End If
                        End If
                    Next
                    last -= 1
                    For j As Integer = last To first + 1 Step -1
                        If sOrder = SortOrder.Ascending Then
                            Dim currStudent As AttendanceData = Me._attendanceData.Item(j)
                            Dim prevStudent As AttendanceData = Me._attendanceData.Item(j - 1)
                            If (prevStudent.tardy And Not currStudent.tardy) Then
                                Me._attendanceData.Item(j) = prevStudent
                                Me._attendanceData.Item(j - 1) = currStudent
                                flipping = True
                            End If
                        Else
                            Dim currStudent As AttendanceData = Me._attendanceData.Item(j)
                            Dim prevStudent As AttendanceData = Me._attendanceData.Item(j - 1)
                            If (currStudent.tardy And Not prevStudent.tardy) Then
                                Me._attendanceData.Item(j) = prevStudent
                                Me._attendanceData.Item(j - 1) = currStudent
                                flipping = True
                            End If
                        End If
                    Next

                End While

            Case 2
                While flipping
                    flipping = False

                    For i As Integer = first To last - 1
                        If sOrder = SortOrder.Ascending Then
                            Dim basicStudent As AttendanceData = Me._attendanceData.Item(i)
                            Dim nextStudent As AttendanceData = Me._attendanceData.Item(i + 1)
                            ' Swaps only on a strictly greater result, so rows with equal last
                            ' names keep their relative order. CompareTo uses the current
                            ' culture's rules.
                            If basicStudent.lastName.CompareTo(nextStudent.lastName) > 0 Then
                                Me._attendanceData.Item(i) = nextStudent
                                Me._attendanceData.Item(i + 1) = basicStudent
                                flipping = True
                            End If
                        Else
                            Dim basicStudent As AttendanceData = Me._attendanceData.Item(i)
                            Dim nextStudent As AttendanceData = Me._attendanceData.Item(i + 1)
                            If basicStudent.lastName.CompareTo(nextStudent.lastName) < 0 Then
                                Me._attendanceData.Item(i) = nextStudent
                                Me._attendanceData.Item(i + 1) = basicStudent
                                flipping = True
                            End If
                        End If
                    Next
                    last -= 1
                    For j As Integer = last To first + 1 Step -1
                        If sOrder = SortOrder.Ascending Then
                            Dim currStudent As AttendanceData = Me._attendanceData.Item(j)
                            Dim prevStudent As AttendanceData = Me._attendanceData.Item(j - 1)
                            If prevStudent.lastName.CompareTo(currStudent.lastName) > 0 Then
                                Me._attendanceData.Item(j) = prevStudent
                                Me._attendanceData.Item(j - 1) = currStudent
                                flipping = True
                            End If
                        Else
                            Dim currStudent As AttendanceData = Me._attendanceData.Item(j)
                            Dim prevStudent As AttendanceData = Me._attendanceData.Item(j - 1)
                            If currStudent.lastName.CompareTo(prevStudent.lastName) < 0 Then
                                Me._attendanceData.Item(j) = prevStudent
                                Me._attendanceData.Item(j - 1) = currStudent
                                flipping = True
                            End If
                        End If
                    Next

                End While
            Case 3
                While flipping
                    flipping = False

                    For i As Integer = first To last - 1
                        If sOrder = SortOrder.Ascending Then
                            Dim basicStudent As AttendanceData = Me._attendanceData.Item(i)
                            Dim nextStudent As AttendanceData = Me._attendanceData.Item(i + 1)
                            If basicStudent.firstName.CompareTo(nextStudent.firstName) > 0 Then
                                Me._attendanceData.Item(i) = nextStudent
                                Me._attendanceData.Item(i + 1) = basicStudent
                                flipping = True
                            End If
                        Else
                            Dim basicStudent As AttendanceData = Me._attendanceData.Item(i)
                            Dim nextStudent As AttendanceData = Me._attendanceData.Item(i + 1)
                            If basicStudent.firstName.CompareTo(nextStudent.firstName) < 0 Then
                                Me._attendanceData.Item(i) = nextStudent
                                Me._attendanceData.Item(i + 1) = basicStudent
                                flipping = True
                            End If
                        End If
                    Next
                    last -= 1
                    For j As Integer = last To first + 1 Step -1
                        If sOrder = SortOrder.Ascending Then
                            Dim currStudent As AttendanceData = Me._attendanceData.Item(j)
                            Dim prevStudent As AttendanceData = Me._attendanceData.Item(j - 1)
                            If prevStudent.firstName.CompareTo(currStudent.firstName) > 0 Then
                                Me._attendanceData.Item(j) = prevStudent
                                Me._attendanceData.Item(j - 1) = currStudent
                                flipping = True
                            End If
                        Else
                            Dim currStudent As AttendanceData = Me._attendanceData.Item(j)
                            Dim prevStudent As AttendanceData = Me._attendanceData.Item(j - 1)
                            If currStudent.firstName.CompareTo(prevStudent.firstName) < 0 Then
                                Me._attendanceData.Item(j) = prevStudent
                                Me._attendanceData.Item(j - 1) = currStudent
                                flipping = True
                            End If
                        End If
                    Next

                End While
            Case 4
                While flipping
                    flipping = False

                    For i As Integer = first To last - 1
                        If sOrder = SortOrder.Ascending Then
                            Dim basicStudent As AttendanceData = Me._attendanceData.Item(i)
                            Dim nextStudent As AttendanceData = Me._attendanceData.Item(i + 1)
                            ' userID is compared as text, so, for example, "10" sorts before "9".
                            If basicStudent.userID.CompareTo(nextStudent.userID) > 0 Then
                                Me._attendanceData.Item(i) = nextStudent
                                Me._attendanceData.Item(i + 1) = basicStudent
                                flipping = True
                            End If
                        Else
                            Dim basicStudent As AttendanceData = Me._attendanceData.Item(i)
                            Dim nextStudent As AttendanceData = Me._attendanceData.Item(i + 1)
                            If basicStudent.userID.CompareTo(nextStudent.userID) < 0 Then
                                Me._attendanceData.Item(i) = nextStudent
                                Me._attendanceData.Item(i + 1) = basicStudent
                                flipping = True
                            End If
                        End If
                    Next
                    last -= 1
                    For j As Integer = last To first + 1 Step -1
                        If sOrder = SortOrder.Ascending Then
                            Dim currStudent As AttendanceData = Me._attendanceData.Item(j)
                            Dim prevStudent As AttendanceData = Me._attendanceData.Item(j - 1)
                            If prevStudent.userID.CompareTo(currStudent.userID) > 0 Then
                                Me._attendanceData.Item(j) = prevStudent
                                Me._attendanceData.Item(j - 1) = currStudent
                                flipping = True
                            End If
                        Else
                            Dim currStudent As AttendanceData = Me._attendanceData.Item(j)
                            Dim prevStudent As AttendanceData = Me._attendanceData.Item(j - 1)
                            If currStudent.userID.CompareTo(prevStudent.userID) < 0 Then
                                Me._attendanceData.Item(j) = prevStudent
                                Me._attendanceData.Item(j - 1) = currStudent
                                flipping = True
                            End If
                        End If
                    Next

                End While

            Case Else
                '------ Do nothing at all ------
        End Select
        Me.Cursor = Cursors.Default
        ' Resort yields a bug as it is.  Instead force a data refresh. 
        ' APPARENT BUG MITIGATED BY FORCING A RELOAD UPON CHANGE OF COLUMN SORT. 
        Me.RefreshListView()
    End Sub

    ''' <summary>
    ''' Puts the class picker in front of the roster panel; btnSelect_Click hides it again after
    ''' setupForm.
    ''' </summary>
    Private Sub ShowClassPanel()
        Me.pnlChooseClass.Show()
        Me.pnlChooseClass.BringToFront()
    End Sub

    ''' <summary>
    ''' Keeps a row's present flag, its detail bits and total in step with the present check box;
    ''' the sender's Tag gives the row index.
    ''' </summary>
    Private Sub chkPresent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '---
        ' Handles check box change
        '---

        Dim tag As Integer = Integer.Parse(CType(sender, CheckBox).Tag.ToString)


        ' AttendanceData is a Structure, so attd is a copy, and the changes reach the list only
        ' when it is written back at the end.
        Dim attd As AttendanceData = Me._attendanceData.Item(tag)

        If CType(sender, CheckBox).Checked Then
            ' When checking, an odd detail has its lowest bit cleared by Xor 1; for example, 17
            ' becomes 16.
            If attd.detail Mod 2 <> 0 Then
                attd.detail = (attd.detail Xor 1)
            Else
                ' Detail 2 gains bit 1 (becoming 3) unless presentSet is vision or
                ' monitorOrVision. Detail 4 gains bit 1 (becoming 5) unless presentSet is monitor
                ' or monitorOrVision. Detail 0 and 16 become 1 and 17, and any other even value,
                ' such as 6, stays as it is.
                If (attd.detail = 2) And (presentSet <> PresenceDeterminer.vision) And (presentSet <> PresenceDeterminer.monitorOrVision) Then
                    attd.detail = (attd.detail Xor 1)
                Else
                    If (attd.detail = 4) And (presentSet <> PresenceDeterminer.monitor) And (presentSet <> PresenceDeterminer.monitorOrVision) Then
                        attd.detail = (attd.detail Xor 1)
                    Else
                        If (attd.detail = 0) Or (attd.detail = 16) Then attd.detail = (attd.detail Or 1)
                    End If
                End If
            End If
            attd.present = True
            ' total changes by one per user click. RefreshListView detaches this handler while it
            ' sets the boxes, so loading the data does not count rows twice.
            total += 1
        Else
            ' Unchecking present also unchecks tardy. That raises chkTardy_CheckedChanged, which
            ' writes its own updated row back before this handler continues.
            If (attd.tardy) Then
                attd.tardy = False
                Dim tardy As CheckBox = Me.lvStudents.GetEmbeddedControl(1, tag)
                tardy.Checked = False
            End If

            ' Reread because chkTardy_CheckedChanged has just stored the row with tardy cleared
            ' and bit 16 toggled; writing back the old copy would undo that.
            attd = Me._attendanceData(tag)
            ' An even detail is reset to 0, and an odd one loses bit 1; for example, 6 becomes 0
            ' and 3 becomes 2.
            If (attd.detail Mod 2 = 0) And (Not CType(sender, CheckBox).Checked) Then
                attd.detail = 0
            ElseIf (attd.detail Mod 2 <> 0) Then
                attd.detail = attd.detail Xor 1
            End If
            attd.present = False
            total -= 1
        End If
        lblStudents.Text = String.Format(My.Resources.ParticipantsArePresent, Me.total, Me._attendanceData.Count)
        ' Stores the modified copy so later handlers, saveData and printData see the change.
        Me._attendanceData(tag) = attd
    End Sub

    ''' <summary>
    ''' Sets or clears bit 16 of detail and the tardy flag for the row in the sender's Tag. A row
    ''' marked tardy is made present first.
    ''' </summary>
    Private Sub chkTardy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '----- handles check box change

        Dim tag As Integer = Integer.Parse(CType(sender, CheckBox).Tag.ToString)

        Dim attd As AttendanceData = Me._attendanceData.Item(tag)

        If CType(sender, CheckBox).Checked Then
            If (Not attd.present) Then
                Dim present As CheckBox = Me.lvStudents.GetEmbeddedControl(0, tag)
                ' Checking present runs chkPresent_CheckedChanged, which stores an updated row, so
                ' attd is reread before bit 16 is added. For example, an absent row with detail 0
                ' becomes 1 there and 17 here.
                present.Checked = True
                attd = Me._attendanceData.Item(tag)
            End If
            attd.detail = (attd.detail Or 16)
            attd.tardy = True
        Else
            attd.tardy = False
            ' Xor assumes bit 16 is set while tardy is checked; for example, 17 goes back to 1.
            attd.detail = (attd.detail Xor 16)
        End If
        Me._attendanceData(tag) = attd
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Reloads the roster from the server with the current presentSet, so manual check box
        ' changes that were not saved are replaced.
        refreshData()
    End Sub

    ''' <summary>
    ''' Writes an HTML report to a temporary .htm file, then loads it into a new WebBrowser whose
    ''' page calls window.print on load. The report holds the class name, today's date, the notes
    ''' and one row per list item. The class name comes from the session document when one exists
    ''' and otherwise from GetClassName; if that fails the form closes.
    ''' </summary>
    Private Function printData() As Boolean
        '--------
        ' Builds default web browser page with attendance information, then prints.
        '--------
        Try
            Dim sClass As String = ""
            Try
                If ServerCon.SessionDoc Is Nothing Then
                    sClass = GetClassName(gClassID)
                    If (sClass = "") Then
                        Throw New Exception("GetClassName returned failure.")
                    End If
                Else
                    sClass = ServerCon.SessionDoc.ClassName
                End If
            Catch ex As Exception
                Log.WriteException(ex)
                Me.Close()
                Return False
            End Try
            ' GetTempFileName creates an empty .tmp file, and ChangeExtension only changes the
            ' name, so the report is written to a separate .htm path beside it.
            Dim sFileName As String = System.IO.Path.ChangeExtension(System.IO.Path.GetTempFileName, "htm")
            Dim swStream As StreamWriter = File.CreateText(sFileName)
            swStream.Write("<html><body onload=""window.print();""><font face=Arial><p align=center size=16>" & My.Resources.AttendanceReportFor & " " & DateTime.Today.ToShortDateString & "<br>" & System.Net.WebUtility.HtmlEncode(sClass) & "</p>&nbsp;<br><table border = ""0"" style""font-family: Arial; font-size:10pt;font-weight:normal; color:Black""><tr><td align=""left"" valign=""top"">" & My.Resources.AttendanceNotes & "</td><td align=""left"" valign=""top"">" & System.Net.WebUtility.HtmlEncode(txtNotes.Text) & "</td></tr></table><br>&nbsp;<br>&nbsp;<br><table border = ""1"" style=""font-family: Arial; font-size:8pt; font-weight:normal; color:Black"" bordercolor=""#777777"" cellspacing =""0"" ><tr><td rowspan = ""2"" align = ""left"" valign = ""bottom"" width=""125"" >" & My.Resources.StudentName & "</td><td align = ""left"" valign = ""top"">" & My.Resources.DateMsg & "</td></tr><tr><td align = ""center"" valign = ""top"">" & DateTime.Today.ToShortDateString & "<br>")
            swStream.Write(DateTime.Now.ToShortTimeString)
            swStream.Write("</td></tr>")
            For Each lvi As ListViewItem In Me.lvStudents.Items
                ' Names are HTML-encoded and written as first name, then last name, taken from
                ' list subitems 3 and 2.
                swStream.Write("<tr><td style=""font-family: Arial; font-size:8pt; font-weight:normal; color:Black"" >" & System.Net.WebUtility.HtmlEncode(lvi.SubItems(3).Text) & ", " & System.Net.WebUtility.HtmlEncode(lvi.SubItems(2).Text) & "</td>")
                ' The status cell is looked up by the list item's index, which depends on the rows
                ' and _attendanceData sharing one order.
                swStream.Write(statusToString(Me._attendanceData(lvi.Index).detail))
            Next
            swStream.Write("</table></body></html>")
            swStream.Close()
            ' The browser is never shown; navigating is enough for the page's onload handler to
            ' start printing.
            Dim j As New WebBrowser() ' activates web brower component so we can print.
            j.Navigate(sFileName)
        Catch ex As Exception
            Log.WriteException(ex)
            MsgBox(ex.ToString)
        End Try
    End Function


    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' The result is not checked; printData has already reported any failure itself.
        printData()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Saves the roster exactly as it is shown; nothing is reloaded first.
        saveData()
    End Sub


    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Turns the radio choice into presentSet, updates the label, stores the rule for gClassID and
    ''' reloads, so present flags are recomputed under the new rule. Choosing none only asks for a
    ''' criterion and saves nothing.
    ''' </summary>
    Private Sub btnSaveDet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveDet.Click
        '---
        ' sends the information to the database.
        '---
        If radNone.Checked Then
            presentSet = PresenceDeterminer.none
            MessageBox.Show(My.Resources.SelectCriteria, My.Resources.NordeDor, MessageBoxButtons.OK)
            Exit Sub
        ElseIf radVisOnly.Checked Then
            presentSet = PresenceDeterminer.vision
        ElseIf radMonOnly.Checked Then
            presentSet = PresenceDeterminer.monitor
        ElseIf radVisAndMon.Checked Then
            presentSet = PresenceDeterminer.monitorAndVision
        ElseIf radVisOrMon.Checked Then
            presentSet = PresenceDeterminer.monitorOrVision
        End If
        setDelimiterMessage()
        pnlDeterminator.Visible = False
        Try
            Dim ret As Integer = 0
            ret = ServerCon.Srv.SavePresenceDetermination(ServerCon.User.gNodeID, gClassID, presentSet)
            If ret <> 0 Then
                Throw New Exception(Errors.getMessage(ret))
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(ex.Message, My.Resources.ErrorMsg, MessageBoxButtons.OK)
        End Try
        ' Runs even when the server save failed, so the roster is recomputed with the new rule
        ' either way.
        refreshData()


    End Sub

    ''' <summary>
    ''' With none ticked there is no rule to count presence by, so cancelling closes the form;
    ''' otherwise it returns to the roster.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If radNone.Checked Then
            pnlDeterminator.Visible = False ' hide panel.
            Me.Close()
        Else
            pnlDeterminator.Visible = False ' hide panel.
            Me.pnlDeterminator.SendToBack()
            Me.pnlAttendance.BringToFront()
        End If
    End Sub

    Private Sub btnDeterminer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeterminer.Click
        ' show panel if it's hidden.
        If Not pnlDeterminator.Visible Then pnlDeterminator.Visible = True
        ' Brought to the front on every click, because the panel can be visible but covered by the
        ' roster panel.
        pnlDeterminator.BringToFront()
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' Select is enabled only for a real class, so this is never the placeholder's Guid.Empty;
        ' setupForm then loads that class.
        gClassID = CType(cboClasses.SelectedItem, ListItem)._Value
        setupForm()
        pnlChooseClass.Hide()
        pnlAttendance.BringToFront()
    End Sub

    Private Sub frmAttendanceSimple2_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        '--------------------------
        ' controls removal of form from memory.
        '--------------------------
        Me.Owner = Nothing
        ' Clearing the instance makes the next QuickSave or QuickPrint load its own data instead
        ' of relying on this closed form.
        m_Instance = Nothing
    End Sub

    ''' <summary>
    ''' Ticks every present box that is not already ticked. Each tick runs
    ''' chkPresent_CheckedChanged, which updates detail, total and the label exactly as a click
    ''' would.
    ''' </summary>
    Private Sub btnAllPresent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllPresent.Click

        Dim attD As AttendanceDetail
        For i As Integer = 0 To Me.lvStudents.Items.Count - 1
            attD = CType(Me.lvStudents.Items(i).Tag, AttendanceDetail)
            Dim detailValue As Integer = attD.Value
            Dim present As CheckBox = Me.lvStudents.GetEmbeddedControl(0, i)
            If (Not present.Checked) Then
                present.Checked = True
                attD = CType(Me.lvStudents.Items(i).Tag, AttendanceDetail)
                detailValue = attD.Value
            End If
        Next

    End Sub

    ''' <summary>
    ''' Handles when Windows sends messages to the application.
    ''' </summary>
    ''' <param name="m">Message type.</param>
    ''' <remarks>Initially sent so we can remove references to this window when the window is closed.</remarks>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' &H82 is WM_NCDESTROY, the last message a window receives as it is destroyed. The MDI
        ' parent is told only while mdiNORDEDOR.Instance exists.
        If m.Msg = &H82 AndAlso Not mdiNORDEDOR.Instance Is Nothing Then
            mdiNORDEDOR.Instance.childDestroyed()
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub cboClasses_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboClasses.SelectedIndexChanged
        ' The placeholder is recognised by reference, so a selection of it, or no selection, keeps
        ' Select disabled.
        If Not cboClasses.SelectedItem Is Nothing AndAlso cboClasses.SelectedItem IsNot sSelectClass Then
            btnSelect.Enabled = True
        Else
            btnSelect.Enabled = False
        End If
    End Sub


    Private Sub btnCancelClass_Click(sender As System.Object, e As System.EventArgs) Handles btnCancelClass.Click
        ' Closing from the picker leaves gClassID unset and loads nothing.
        Me.Close()
    End Sub

#End Region

#Region "ListItem Class"
    ''' <summary>
    ''' Combo entry that pairs display text with a class Guid. ToString returns Text, which is what
    ''' the ComboBox displays.
    ''' </summary>
    Private Class ListItem
        Public _val As Guid
        Public Text As String
        Public Sub New(ByVal description As String, ByVal val As Guid)
            _val = val
            Text = description
        End Sub
        Public Overrides Function ToString() As String
            Return Text
        End Function
        Public ReadOnly Property _Value() As Guid
            Get
                Return _val
            End Get
        End Property
        Public ReadOnly Property Display() As String
            Get
                Return Text
            End Get
        End Property
    End Class
#End Region

#Region " AttendanceData "

    ''' <summary>
    ''' A value type, so reading an element of _attendanceData gives a copy; the handlers must store
    ''' the modified copy back by index.
    ''' </summary>
    Public Structure AttendanceData


        Public present As Boolean
        Public tardy As Boolean
        Public lastName As String
        Public firstName As String
        Public userID As String
        ''' <summary>
        ''' Bit flags: starts as the Or of the server's VISION and MONITOR values, then bit 1 is
        ''' changed by the present box and bit 16 by the tardy box. It is saved as STATUS and
        ''' printed through statusToString.
        ''' </summary>
        Public detail As Integer
    End Structure

    Private Structure AttendanceDetail
        Public Tag As Guid
        Public Value As Integer
    End Structure

#End Region

End Class
