' Runs a modal dialog that collects PowerPoint import options and imports the file into a
' notebook, closing with OK or Cancel. The options are the import mode (advanced, JPG or PNG),
' fit-to-page, aspect, scale and justification. On load, the registered PowerPoint version decides
' whether advanced mode is offered. OK builds a PowerPointImport from the options, initializes it
' and starts the import. The importer's ppImportEvent is routed by HandleImportEvent to the
' progress bar or to UpdateStatus, marshalled onto the UI thread. A status beginning with "done"
' stores the imported notebook for NewNoteBook; "exception" or "cancel" ends with Cancel, and each
' of these endings closes PowerPoint, disposes the importer and clears the field.
Imports NordeDor.Common
Imports NordeDor.PowerPointImport
Imports NordeDor.ElviLio
Imports System.Threading
Imports Microsoft.Win32
Imports System.ComponentModel

Partial Public Class frmAdvPowerPoint
    Inherits Form

    ''' <summary>
    ''' Subkey under HKEY_CLASSES_ROOT whose value names the current PowerPoint automation version;
    ''' Load compares it against a fixed list.
    ''' </summary>
    Const PPT_STRSUBKEY As String = "\PowerPoint.Application\CurVer"
    ''' <summary>
    ''' Assigned only when the importer reports "done", so NewNoteBook returns Nothing after a
    ''' cancelled or failed import.
    ''' </summary>
    Private nb As Controls.NoteBook
    Private m_Filename As String
    Private m_classID As Guid

    Private Const InboxWidth As Integer = 1036
    Private Const InboxHeight As Integer = 780

    Private maxSlides As Integer
    Private currentSlide As Integer
    Private slideWidth As Integer
    Private slideHeight As Integer
    Private slideSpot As New DPoint()
    Private aspectRatio As Decimal
    Private newPath As String
    Private normalTip As New ToolTip()
    Private highTip As New ToolTip()

    Private vJustify As String
    Private hJustify As String

    Public Sub New(ByVal fileName As String, ByVal ClassID As Guid)
        MyBase.New()
        InitializeComponent()
        m_Filename = fileName
        m_classID = ClassID
    End Sub

    ''' <summary>
    ''' Because the field is WithEvents, assigning a new importer in btnOK_Click moves the Handles
    ''' binding of HandleImportEvent to that new instance.
    ''' </summary>
    Private WithEvents importTool As New PowerPointImport.PowerPointImport()
    Private t As Thread

    ''' <summary>
    ''' Reached through Invoke from HandleImportEvent when the importer raises progress events off
    ''' the UI thread.
    ''' </summary>
    Private Sub UpdatePbVal(ByVal value As Integer)
        Me.ProgressBar1.Value = value
    End Sub

    Private Sub UpdatePbMax(ByVal value As Integer)
        Me.ProgressBar1.Maximum = value
    End Sub

    Public Delegate Sub UpdatePbValDel(ByVal value As Integer)
    Public Delegate Sub UpdatePbMaxDel(ByVal value As Integer)

    ''' <summary>
    ''' Always goes through Invoke, whatever the calling thread; Invoke is synchronous, so the
    ''' caller waits until UpdateStatus_Handler finishes.
    ''' </summary>
    Private Sub UpdateStatus(ByVal msg As String)
        Dim del As New UpdateStatusDel(AddressOf UpdateStatus_Handler)
        Invoke(del, New Object() {msg})
    End Sub

    ''' <summary>
    ''' Messages are matched as follows: a case-insensitive "done" prefix, or exact "exception" or
    ''' "cancel" after lowercasing; any other text is just displayed. For example, "Done importing"
    ''' finishes the import, but "Cancelled" is not "cancel" and only appears in lblStatusMsg.
    ''' </summary>
    Private Sub UpdateStatus_Handler(ByVal msg As String)
        If (msg.StartsWith("done", StringComparison.InvariantCultureIgnoreCase)) Then
            Try
                ' The notebook is taken before the importer is closed, disposed and set to
                ' Nothing, since the reference would be lost afterwards.
                nb = importTool.ImportedNotebook
                importTool.ClosePowerPoint()
                importTool.Dispose()
                importTool = Nothing
                Windows.Forms.Cursor.Current = Cursors.Default
                Me.Cursor = Cursors.Default
                ' Setting DialogResult on a modal form closes it, returning OK to the caller.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Catch ex As Exception
                MessageBox.Show(Me, My.Resources.velravex.AnErrorHasOccured, My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Log.WriteException(ex)
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End Try
        ElseIf msg.ToLower = "exception" Then
            MessageBox.Show(Me, My.Resources.velravex.AnErrorHasOccured, My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Guarded because another path may already have released the importer.
            If (Not importTool Is Nothing) Then
                importTool.ClosePowerPoint()
                importTool.Dispose()
                importTool = Nothing
            End If
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ElseIf msg.ToLower = "cancel" Then
            If (Not importTool Is Nothing) Then
                importTool.ClosePowerPoint()
                importTool.Dispose()
                importTool = Nothing
            End If
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Else
            Me.lblStatusMsg.Text = msg
        End If

    End Sub

    Public Delegate Sub UpdateStatusDel(ByVal msg As String)

    Public ReadOnly Property NewNoteBook() As Controls.NoteBook
        Get
            Return Me.nb
        End Get
    End Property

    Public ReadOnly Property Filename() As String
        Get
            Return m_Filename
        End Get
    End Property


    ''' <summary>
    ''' Builds the importer from the current options and starts it. On success the dialog stays
    ''' open; UpdateStatus_Handler closes it later.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.Cursor = Cursors.AppStarting

        Try
            ' The status panel covers the options, and Cancel is raised above it so the import can
            ' still be cancelled.
            Me.pnlStatus.BringToFront()
            Me.pnlStatus.Visible = True
            Me.btnCancel.BringToFront()
            Dim intfileType As PowerPointImportType
            Dim intTeacherID As Short = 0
            Dim intErrorCode As Integer
            Dim hJustify As PowerPointSlideHorizontalJustify
            Dim vJustify As PowerPointSlideVerticalJustify

            ' Takes the signed-on user's type ID; type 2, or no sign-on, becomes 1. For example,
            ' type 3 stays 3, and type 2 becomes 1.
            If ServerCon.SignedOn Then
                intTeacherID = CShort(ServerCon.User.nDUserTypeID)
            End If

            If (intTeacherID = 2) Or Not ServerCon.SignedOn Then
                intTeacherID = 1
            End If

            If (Me.RadAdv.Checked) Then

                intfileType = PowerPointImportType.advanced

            ElseIf (Me.radJPG.Checked) Then

                intfileType = PowerPointImportType.jpg

            ElseIf (Me.radPNG.Checked) Then

                intfileType = PowerPointImportType.png

            Else

                intfileType = PowerPointImportType.jpg 'if not changed select jpg

            End If

            ' Combo text is compared in lowercase. If no branch matches, the local keeps its enum
            ' default of zero.
            If Me.cbHorizJustify.SelectedItem.ToString.ToLower = "left" Then

                hJustify = PowerPointSlideHorizontalJustify.left

            ElseIf Me.cbHorizJustify.SelectedItem.ToString.ToLower = "center" Then

                hJustify = PowerPointSlideHorizontalJustify.center

            ElseIf Me.cbHorizJustify.SelectedItem.ToString.ToLower = "right" Then

                hJustify = PowerPointSlideHorizontalJustify.right

            End If

            If Me.cbVertJustify.SelectedItem.ToString.ToLower = "top" Then

                vJustify = PowerPointSlideVerticalJustify.top

            ElseIf Me.cbVertJustify.SelectedItem.ToString.ToLower = "center" Then

                vJustify = PowerPointSlideVerticalJustify.center

            ElseIf Me.cbVertJustify.SelectedItem.ToString.ToLower = "bottom" Then

                vJustify = PowerPointSlideVerticalJustify.bottom

            End If

            importTool = New PowerPointImport.PowerPointImport(m_Filename, _
                                                        m_classID, _
                                                        intTeacherID, _
                                                        PowerPointImportParentType.NordeDor, _
                                                        intfileType, _
                                                        Me.cbFitToPage.Checked, Me.cbAspect.Checked, hJustify, vJustify)

            ' Zero means success. Any other code is turned into a message by Errors.getMessage,
            ' and the importer is released at once.
            intErrorCode = importTool.InitializeImporter

            If intErrorCode = 0 Then
                ' DialogResult is not set here, so the dialog stays open. The result arrives
                ' through ppImportEvent status messages.
                importTool.ImportPresentation()
            Else
                MessageBox.Show(Me, Errors.getMessage(intErrorCode), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                importTool.ClosePowerPoint()
                importTool.Dispose()
                importTool = Nothing
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If

        Catch ex As Exception
            ' Any failure while building or starting the importer ends the dialog with Cancel
            ' after releasing whatever importer exists.
            MessageBox.Show(Me, My.Resources.velravex.ErrorOpeningPowerPointFile, My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Log.WriteException(ex)
            If (Not importTool Is Nothing) Then
                importTool.ClosePowerPoint()
                importTool.Dispose()
                importTool = Nothing
            End If
            Windows.Forms.Cursor.Current = Cursors.Default
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Try


    End Sub

    ''' <summary>
    ''' Args item 0 holds the progress maximum, the tick value or the status text, depending on
    ''' EventType. Other event types are ignored.
    ''' </summary>
    Private Sub HandleImportEvent(ByVal sender As Object, ByVal e As NordeDorPowerPointEventArgs) Handles importTool.ppImportEvent
        Select Case e.EventType
            Case NordeDorPowerPointEventArgs.EventID.PROGRESS_BAR_MAX
                ' Progress updates are marshalled only when needed. Status text is not checked
                ' here because UpdateStatus always invokes.
                If ProgressBar1.InvokeRequired Then
                    Dim del As New UpdatePbMaxDel(AddressOf UpdatePbMax)
                    Invoke(del, New Object() {CType(e.Args.Item(0), Integer)})
                Else
                    ProgressBar1.Maximum = CType(e.Args.Item(0), Integer)
                End If
            Case NordeDorPowerPointEventArgs.EventID.PROGRESS_BAR_TICK
                If ProgressBar1.InvokeRequired Then
                    Dim del As New UpdatePbValDel(AddressOf UpdatePbVal)
                    Invoke(del, New Object() {CType(e.Args.Item(0), Integer)})
                Else
                    ProgressBar1.Value = CType(e.Args.Item(0), Integer)
                End If
            Case NordeDorPowerPointEventArgs.EventID.STATUSUPDATE
                Dim className As String = e.Args.Item(0).ToString
                UpdateStatus(className)
        End Select
    End Sub


    ''' <summary>
    ''' While the status panel is visible, the import is running, so Cancel only flags
    ''' CancelConversion. Resetting DialogResult to None keeps the form open. Before an import
    ''' starts, Cancel closes the dialog directly.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        If Me.pnlStatus.Visible Then
            Me.importTool.CancelConversion = True
            Me.DialogResult = Windows.Forms.DialogResult.None
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If


    End Sub

    ''' <summary>
    ''' CType from a string throws on non-numeric text, which resets the box to 100. Numeric text is
    ''' normalised: "050" becomes "50", and "50.6" rounds to 51.
    ''' </summary>
    Private Sub txtXScale_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtXScale.Leave
        Dim x As Integer
        Try
            x = CType(Me.txtXScale.Text, Integer)
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(Me, My.Resources.velravex.YouMustEnterAPositiveIntegerValue, My.Resources.NordeDor)
            Me.txtXScale.Text = 100.ToString
            Exit Sub
        End Try

        ' Writing the value back raises TextChanged, which copies it to the Y box when aspect is
        ' checked.
        Me.txtXScale.Text = x.ToString

        ' Zero passes; only negative values are replaced by 100.
        If x < 0 Then
            MessageBox.Show(Me, My.Resources.velravex.YouMustEnterAPositiveIntegerValue, My.Resources.NordeDor)
            Me.txtXScale.Text = 100.ToString
        End If
    End Sub

    ''' <summary>
    ''' Mirrors txtXScale_Leave for the Y scale, with the same reset to 100.
    ''' </summary>
    Private Sub txtYScale_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtYScale.Leave
        Dim y As Integer
        Try
            y = CType(Me.txtYScale.Text, Integer)
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(Me, My.Resources.velravex.YouMustEnterAPositiveIntegerValue, My.Resources.NordeDor)
            Me.txtYScale.Text = 100.ToString
            Exit Sub
        End Try

        Me.txtYScale.Text = y.ToString

        If y < 0 Then
            MessageBox.Show(Me, My.Resources.velravex.YouMustEnterAPositiveIntegerValue, My.Resources.NordeDor)
            Me.txtYScale.Text = 100.ToString
        End If
    End Sub

    ''' <summary>
    ''' Also handles cbAspect toggles, so checking aspect immediately copies X into Y. X and Y stay
    ''' equal while it is checked.
    ''' </summary>
    Private Sub txtXScale_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtXScale.TextChanged, cbAspect.CheckedChanged
        If Me.cbAspect.Checked Then
            Me.txtYScale.Text = Me.txtXScale.Text
        End If
    End Sub

    ''' <summary>
    ''' Editing Y while aspect is checked overwrites X with the same text.
    ''' </summary>
    Private Sub txtYScale_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtYScale.TextChanged
        If Me.cbAspect.Checked Then
            Me.txtXScale.Text = Me.txtYScale.Text
        End If
    End Sub

    Private Sub frmAdvPowerPoint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Advanced mode is enabled and preselected only for the three listed version strings. Any
        ' other value, such as "powerpoint.application.16", or a missing key disables it and
        ' selects JPG.
        Dim strPPT As String = HTTPRegistry.GetRegEntString(Registry.ClassesRoot, PPT_STRSUBKEY)
        If Not String.IsNullOrEmpty(strPPT) Then

            If strPPT.ToLower.Equals("powerpoint.application.12") OrElse _
               strPPT.ToLower.Equals("powerpoint.application.14") OrElse _
              strPPT.ToLower.Equals("powerpoint.application.15") Then

                Me.RadAdv.Enabled = True
                Me.RadAdv.Checked = True
            Else
                Me.RadAdv.Enabled = False
                radJPG.Checked = True
            End If
        Else
            Me.RadAdv.Enabled = False
            radJPG.Checked = True
        End If

        ' Both justification combos start on their second item.
        Me.cbHorizJustify.SelectedIndex = 1
        Me.cbVertJustify.SelectedIndex = 1


        'Set default ToolTip 
        normalTip.AutoPopDelay = 3000
        normalTip.InitialDelay = 500
        normalTip.ReshowDelay = 500
        normalTip.SetToolTip(Me.radJPG, String.Format(My.Resources.velravex.NormalQualityImagesReduceNotebookSize))


        'Set high ToolTip
        highTip.AutoPopDelay = 3000
        highTip.InitialDelay = 500
        highTip.ReshowDelay = 500
        highTip.SetToolTip(Me.radPNG, String.Format(My.Resources.velravex.HighQualityImagesIncreaseNotebookSize))

        ' Reading Handle forces the window handle to be created, which Control.Invoke needs.
        Dim ptr As IntPtr = Me.Handle

    End Sub

    Private Sub frmAdvPowerPoint_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Detaches the dialog from its owner form as it closes.
        Me.Owner = Nothing
    End Sub

    ''' <summary>
    ''' Any change of the advanced radio checks fit-to-page, including when it becomes unchecked.
    ''' </summary>
    Private Sub RadAdv_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadAdv.CheckedChanged
        Me.cbFitToPage.Checked = True
        If Me.RadAdv.Checked Then
            Me.pnlImage.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' While advanced mode is selected, unchecking fit-to-page is undone at once, so it stays
    ''' checked.
    ''' </summary>
    Private Sub cbFitToPage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFitToPage.CheckedChanged
        If Me.RadAdv.Checked Then
            Me.cbFitToPage.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Each of the three mode radios enables pnlImage when selected; none of these handlers
    ''' disables it.
    ''' </summary>
    Private Sub radJPG_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radJPG.CheckedChanged
        If Me.radJPG.Checked Then
            Me.pnlImage.Enabled = True
        End If
    End Sub

    Private Sub radPNG_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPNG.CheckedChanged
        If Me.radPNG.Checked Then
            Me.pnlImage.Enabled = True
        End If
    End Sub


End Class
