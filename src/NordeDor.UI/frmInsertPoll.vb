' Runs a wizard that builds or edits a poll through the PollCreator1 control, returning it in Poll
' with DialogResult OK. The Stage property drives everything: Next adds one and Back subtracts
' one. Stage 1 restarts the creator. Stage 2 shows the custom answers step. Stage 3 captures the
' poll and closes the form. EmbeddedPoll_Edit loads an existing poll and switches to editing mode,
' where Start Over stays hidden and the final button reads Apply instead of Insert.
Imports NordeDor.ElviLio
Imports NordeDor.Common
Imports NordeDor.ElviLio.Controls

Public Class frmInsertPoll
    Inherits Form


    ''' <summary>
    ''' Starts at 0 so that the constructor's assignment of 1 counts as a change and the setter
    ''' runs.
    ''' </summary>
    Dim i_Stage As Integer = 0


    Private isEditing As Boolean = False 

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Runs the stage 1 branch: Next is labelled, Back is disabled and the creator restarts.
        Stage = 1
        PollCreator1.ShowSendLast = False

        isEditing = False
        PollCreator1.btnSendLastPoll.Text = My.Resources.eldemex.InsertLastPoll
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        ' From stage 2 this reaches stage 3, which inserts the poll and closes the form.
        Stage += 1
    End Sub

    Private Sub InsertPoll()
        ' Stores the finished poll where the Poll property hands it to the caller.
        m_poll = PollCreator1.GetPoll
        isEditing = False
        btnStartOver.Visible = True
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

#Region "properties"
    Private Property Stage() As Integer
        Get
            Return i_Stage
        End Get
        Set(ByVal Value As Integer)

            ' Assigning the current value is ignored, so no step is redone.
            If i_Stage <> Value Then
                Try
                    i_Stage = Value
                    If isEditing Then
                        btnStartOver.Visible = False
                    End If
                    ' Values other than 1 to 3 only update i_Stage and leave the controls as they
                    ' are.
                    Select Case i_Stage
                        Case 1
                            btnNext.Text = My.Resources.Resources.NextStr
                            btnBack.Enabled = False
                            ' Passes the creator's own current poll back in, unlike Start Over,
                            ' which passes a new DPoll.
                            PollCreator1.RestartWizard(PollCreator1.GetPoll())
                        Case 2
                            PollCreator1.SetupCustomAnswersWizard(PollCreator1.GetPoll)

                            If isEditing Then
                                btnNext.Text = My.Resources.eldemex.Apply
                            Else
                                btnNext.Text = My.Resources.eldemex.Insert
                            End If
                            btnBack.Enabled = True
                        Case 3
                            InsertPoll()
                    End Select
                Catch ex As Exception
                    Log.WriteException(ex)

                    ' Set on the field directly, so the setter is not entered again while it
                    ' recovers.
                    i_Stage = 1
                    PollCreator1.RestartWizard(New DPoll())
                End Try
            End If
        End Set
    End Property

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Stage = Stage - 1
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnStartOver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartOver.Click
        ' Needed even when already at stage 1, because Stage = 1 is then a no-op and would not
        ' restart anything.
        PollCreator1.RestartWizard(New DPoll())
        Stage = 1
    End Sub

    Private Sub PollCreator1_WizardCanContinueChanged() Handles PollCreator1.WizardCanContinueChanged
        ' Next is usable only while the creator reports that its current step is complete.
        btnNext.Enabled = PollCreator1.WizardCanContinue
    End Sub

#End Region


    'Edit Tasks--------------------------------------------------------------------------------------------------------------------------------

#Region "Edit Tasks"
    'Begins the editing
    Public Sub EmbeddedPoll_Edit(ByVal d As DPoll)
        ' Poll holds the given poll until a completed wizard replaces it with the creator's
        ' result.
        Poll = d
        isEditing = True
        ' Stage is left unchanged; isEditing makes the stage 2 button read Apply.
        PollCreator1.RestartWizard(d)
        btnStartOver.Visible = False
    End Sub
#End Region

#Region "Function Variables"
    '-------------------------------------------------------------------------------------------------------------------------------------------

#Region "Function Variables"
    Private m_poll As DPoll

    Public Property Poll() As DPoll
        Get
            Return m_poll
        End Get
        Set(ByVal value As DPoll)
            m_poll = value
        End Set
    End Property
#End Region

#End Region

    Private Sub frmInsertPoll_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Above 96 DPI the form is resized so the buttons sit 20 px under the poll creator with 20
        ' px below them; e.g. Bottom 300 and group height 50 give client height 390 and group Top 320.
        If NordeDor.ElviLio.InkSpaceConversion.DPI > 96 Then
            ' This will make the button on the bottom not cut off the end of the websectino
            Dim topstart As Integer = PollCreator1.Bottom + 20

            Dim currentheight As Integer = gbButtons.Height
            Dim bottomspace As Integer = 20

            Me.ClientSize = New System.Drawing.Size(Me.ClientSize.Width, topstart + currentheight + bottomspace)

            gbButtons.Top = Me.ClientSize.Height - gbButtons.Height - bottomspace
            ' Keeps the group's right margin equal to its left, e.g. Left 10 in a 400 px client
            ' gives a width of 380.
            gbButtons.Width = Me.ClientSize.Width - 2 * gbButtons.Left
        End If
    End Sub

#Region "Event Handlers"

    Private Sub PollCreator1_WizardCanContinueChanged(ByVal CanContinue As Boolean) Handles PollCreator1.WizardCanContinueChanged

    End Sub

#End Region


End Class
