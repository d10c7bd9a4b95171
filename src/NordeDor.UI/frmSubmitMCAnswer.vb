' A dialog for answering a multiple-choice poll. On load it builds one radio button per answer
' from mcPoll, sizes the form to fit them and hooks two main-window events that close it. The
' buttons do not check themselves; a shared click handler keeps exactly one checked and enables
' OK, and a typed letter clicks the matching button. OK sends the first character of the checked
' button through SessionX.MCVote and handles the result. Closing unhooks the events and clears the
' shared instance.
Imports System.ComponentModel
Imports NordeDor.Common
Imports Microsoft.VisualBasic
Imports NordeDor.ModernUITools.ModernUIManager
Imports System.Collections.Generic
Imports Microsoft.Win32
Imports NordeDor.ElviLio

Friend Class frmSubmitMCAnswer
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every button built by createRadioButton, in creation order; OK, KeyPress and the click
    ''' handler all scan this list.
    ''' </summary>
    Dim radButtons As New List(Of RadioButton)
    ''' <summary>
    ''' Stays Nothing until the first click; that click clears every button, then checks and
    ''' records the sender.
    ''' </summary>
    Dim lastChecked As RadioButton = Nothing
    ''' <summary>
    ''' Set in Load and cleared in Closing, so instance is not Nothing only while a loaded form is
    ''' open.
    ''' </summary>
    Private Shared m_Instance As frmSubmitMCAnswer = Nothing

    Friend Shared ReadOnly Property instance As frmSubmitMCAnswer
        Get
            Return m_Instance
        End Get
    End Property

	Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
		dim theAnswer as String = ""
	
		'must check all options to find which one is selected and then build
		'answer string.
		For Each theButton as RadioButton in radButtons
            If theButton.Checked Then
                ' The vote is the first character of the button text, so "A )   Red" sends "A".
                theAnswer = theButton.Text(0)
                ' Only a lowercase "f" is rewritten; default answers are uppercased at load, so
                ' their "F" is sent unchanged.
                If theAnswer = "f" Then
                    theAnswer = "G"
                End If
            End If
        Next

        Dim result As Integer = SessionX.MCVote(theAnswer)
		if result=0
            Log.WriteFormatted("Vision Polling", "Sending " & theAnswer)
        ElseIf result = Errors.WARN_MC_ALREADY_VOTED
        MessageBox.Show(Me, Errors.getMessage(result))
        Log.WriteFormatted("Vision Polling", "User already voted on poll")
        ElseIf result = Errors.ERR_NO_NODE Then
            ' PerformClick runs the cancel handler, which logs and closes the form before the vote
            ' path reaches its own Close.
            mdiNORDEDOR.Instance.ForcedOffline(Errors.ERR_NO_NODE)
            Log.WriteFormatted("Vision Polling", "User forced offline...")
            btnCancel.PerformClick()
        Else
            Log.WriteError(result, "Vision Polling")
            MessageBox.Show(Me, Errors.getMessage(result, 1400))
		End If
	
		' The form closes after every outcome, so each dialog makes one vote attempt.
		Me.Close()
	End Sub
	
	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		
		Log.WriteFormatted("Vision Polling", "Cancelling poll without sending...")
		Me.Close()
	End Sub

    ''' <summary>
    ''' Handler for both main-window close events; it goes through Cancel so the close is logged.
    ''' </summary>
    Private Sub closewindow()
        btnCancel.PerformClick()
    End Sub

	Private Sub frmSubmitMCAnswer_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Unhooking here stops the main window from holding and calling into a closed form.
        RemoveHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
        RemoveHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow

        Me.Owner = Nothing
        m_Instance = Nothing
	End Sub

    ''' <summary>
    ''' Not wired by Handles; createRadioButton attaches it to each button, and because AutoCheck is
    ''' off this is the only code that checks them.
    ''' </summary>
    Private Sub frmSubmitMCAnswer_Click(sender As Object, e As System.EventArgs)

        'deal with radio buttons
        If lastChecked Is Nothing Then
            For Each aButton As RadioButton In radButtons
                aButton.Checked = False
            Next
            lastChecked = sender
            lastChecked.Checked = True
            btnOK.Enabled = True
            Exit Sub
        End If
        'uncheck radio button
        Dim thebutton As RadioButton = sender
        ' Later clicks uncheck just the previous choice; clicking the same button again unchecks
        ' it and then checks it, so it stays selected.
        lastChecked.Checked = False
        'check this button
        thebutton.Checked = True
        lastChecked = thebutton
        btnOK.Enabled = True

    End Sub

    ''' <summary>
    ''' Matches the key against each button's first character without regard to case, so pressing
    ''' "b" clicks "B"; the first match wins.
    ''' </summary>
    Private Sub frmSubmitMCAnswer_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        For Each theButton As RadioButton In radButtons
            If Char.ToUpper(theButton.Text(0)) = Char.ToUpper(e.KeyChar) Then
                theButton.PerformClick()
                Exit Sub
            End If
        Next
    End Sub

    Private Sub frmSubmitMCAnswer_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'form with radio buttons?
        Dim button As RadioButton
        Dim labelY As Integer
        Dim LabelX As Integer
        Dim buttons As Integer
        Dim oldWidth As Integer = Me.Width
        Dim oldHeight As Integer = Me.Height

        m_Instance = Me

        AddHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
        AddHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow

        'make sure there are some answers...
        If mcPoll.GetCustomAnswerString().Length < 1 Then
            mcPoll.UseAnswers("ABCDTF")
        End If

        ' labelY is passed as the horizontal offset and LabelX as the vertical one, so LabelX is
        ' the running top edge.
        labelY = 24
        LabelX = 24
        buttons = 1

        ' Clearing first means a reload does not stack duplicate buttons.
        radButtons.Clear()
        Frame1.Controls.Clear()

        If Not String.IsNullOrEmpty(mcPoll.Question) Then
            lblQuestion.Text = mcPoll.Question
            Frame1.Controls.Add(lblQuestion)
            ' Answer buttons start 3 pixels below the question label.
            LabelX = lblQuestion.Bottom + 3
        End If


        ' No custom answers: one uppercased button per character of the answer string, each placed
        ' at the previous button's bottom.
        If mcPoll.CustomAnswers Is Nothing OrElse mcPoll.CustomAnswers.Count <= 0 Then
            For i As Integer = 0 To mcPoll.GetMCAnswersString.Length - 1
                Dim theAnswer As String
                theAnswer = mcPoll.GetMCAnswersString()(i)
                theAnswer = theAnswer.ToUpper()
                button = createRadioButton(labelY, LabelX, theAnswer, buttons)
                LabelX = button.Bottom
                buttons = buttons + 1
            Next
        Else
            ' A custom answer with a long text becomes "short )   long", e.g. "B )   Blue";
            ' otherwise only the short text shows.
            Dim theCustomAnswers As SelfSortingList = mcPoll.CustomAnswers
            For Each theCustomAnswer As DPollAnswer In theCustomAnswers
                'if is empty, then just shortanswer showing
                Dim theAnswer As String
                If Not String.IsNullOrEmpty(theCustomAnswer.LongAnswer) Then
                    'make answer string =  shortanswer + " )   " + longanswer
                    theAnswer = theCustomAnswer.ShortAnswer + " )   " + theCustomAnswer.LongAnswer
                Else
                    theAnswer = theCustomAnswer.ShortAnswer
                End If

                button = createRadioButton(labelY, LabelX, theAnswer, buttons)
                LabelX = button.Bottom
                buttons = buttons + 1
            Next
        End If

        'set the tab order of the ok and cancel buttons to be last.
        btnOK.TabIndex = buttons
        ' The counter ends one past the last button, so six buttons take tab 1 to 6, OK 7 and
        ' Cancel 8.
        btnCancel.TabIndex = buttons + 1

        ' resize the bottom of the form
        Me.Height = 85 * mdiNORDEDOR.Instance.ScaleFactor + LabelX


        'center on screen??
        If oldHeight < Me.Height Then
            ' Moving up by half the growth keeps the centre fixed; growing 100 pixels moves Top up
            ' 50.
            Me.Top = CInt(Me.Top - (Me.Height - oldHeight) / 2.0)
        End If
        If oldWidth < Me.Width Then
            Me.Left = CInt(Me.Left - (Me.Width - oldWidth) / 2.0)
        End If

        Frame1.Focus()

        If IsWin8AndLauncherVisible() Then
            sendToast(My.Resources.rallevel.NewPoll)
        End If

    End Sub

    Private Function createRadioButton(ByVal XOff As Integer, ByVal YOff As Integer, ByVal theAnswer As String, ByVal TabOrderOffset As Integer) As RadioButton

        Dim button As RadioButton = New RadioButton()

        Try


            'need to check button answer text length, if long,w e will
            'need to write line and wrap.
            Dim pos As Integer = 100, lastpos As Integer

            While pos < theAnswer.Length
                lastpos = theAnswer.IndexOf(" ", pos)
                If lastpos >= 0 Then
                    theAnswer = theAnswer.Insert(lastpos, Environment.NewLine)
                End If
                pos = pos + 100
            End While

            button.Checked = False


            button.Text = theAnswer
            button.Location = New System.Drawing.Point(XOff, YOff)
            button.TextAlign = ContentAlignment.TopLeft
            button.CheckAlign = ContentAlignment.TopLeft
            button.BackColor = Color.Transparent
            button.AutoEllipsis = False
            button.AutoSize = True
            ' Clicks do not toggle the check; frmSubmitMCAnswer_Click decides what is checked.
            button.AutoCheck = False
            radButtons.Add(button)
            Frame1.Controls.Add(button)
            button.TabStop = True
            ' Tab order follows creation order, starting at 1.
            button.TabIndex = TabOrderOffset

            AddHandler button.Click, AddressOf frmSubmitMCAnswer_Click

        Catch ex As Exception
            ' After an error the button is still returned, maybe not in the list or frame, and the
            ' caller reads its Bottom.
            Log.WriteException(ex)
        End Try

        Return button

    End Function

End Class
