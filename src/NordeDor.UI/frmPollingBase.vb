Imports System.IO
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Client

''' <summary>
''' The poll window shared by the session poll (frmPolling) and the monitor poll
''' (frmPollingMonitor). Page NAME builds the poll in PollCreator1 (Next and Back walk its steps,
''' Next on the last step sends it); page RESULTS shows the answers, refreshed by timRefresh, as a
''' table, a bar or pie graph, or one line per person. The subclass says where the poll lives and
''' how it is sent and answered. Answer tables (AsyncCallObj.obj_1, a DataSet): the tally has one
''' row per answer with columns Answer and Count; the individual list has one row per person with
''' the name columns GetFullNameFromDataRow reads and Answer.
''' </summary>
Public MustInherit Class frmPollingBase

    Public Enum PollPage
        NAME
        RESULTS
    End Enum

    Private Enum ResultView
        Table
        BarGraph
        PieGraph
        Individual
    End Enum

    Protected Const ANSWERCOL As String = "Answer"
    Protected Const COUNTCOL As String = "Count"

    Private m_page As PollPage = PollPage.NAME
    Private m_view As ResultView = ResultView.Table
    Private m_initialized As Boolean = False
    Private m_tally As DataTable
    Private m_individual As DataTable

#Region "What each poll window supplies"
    Protected MustOverride ReadOnly Property CanContinue As Boolean
    Protected MustOverride Sub Init()
    Protected MustOverride Sub Cleanup()
    Protected MustOverride ReadOnly Property DefaultFileName As String
    Public MustOverride ReadOnly Property HasSavedPolls As Boolean
    Public MustOverride ReadOnly Property PollSaveLocation As String
    Protected MustOverride Function GetPollAnswers50() As Integer
    Protected MustOverride Function GetPollAnswersIndividual() As Integer
    Protected MustOverride Sub HandleNonFrmDocument()
    Protected MustOverride Property mcPoll As DPoll
    Protected MustOverride ReadOnly Property NAMESORT As String
    Protected MustOverride ReadOnly Property IsVisionPoll As Boolean
    Protected MustOverride Property pollCount As Integer
    Protected MustOverride Function SendToServer(ByVal poll As DPoll) As Integer
    Protected MustOverride ReadOnly Property TRANS_GET_50 As Integer
    Protected MustOverride ReadOnly Property TRANS_GET_51 As Integer
    Protected MustOverride Function GetFullNameFromDataRow(ByVal dr As DataRow) As String
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Saved poll results go to the Saved Polls folder under this one.
    ''' </summary>
    Protected ReadOnly Property sNordeDorDocDir As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "NordeDor")
        End Get
    End Property

    ''' <summary>
    ''' NAME shows the poll builder, RESULTS the answers.
    ''' </summary>
    Protected Property pageNumber As PollPage
        Get
            Return m_page
        End Get
        Set(ByVal value As PollPage)
            m_page = value
            Dim onName As Boolean = (value = PollPage.NAME)
            PollCreator1.Visible = onName
            pnlExStepInfo.Visible = onName
            btnBack.Visible = onName
            btnNext.Visible = onName
            gbWaiting.Visible = Not onName
            gbResults.Visible = Not onName
            gbActionButtons.Visible = Not onName
            gbPollType.Visible = Not onName
            btnCapture.Visible = Not onName
            lnkPollSave.Visible = Not onName
            lblSaveLocation.Visible = Not onName
            btnStartOver.Enabled = Not onName
            If onName Then
                timRefresh.Stop()
                btnNext.Enabled = PollCreator1.WizardCanContinue AndAlso CanContinue
            End If
        End Set
    End Property

    Private Sub EnsureInitialized()
        If m_initialized Then Return
        m_initialized = True
        Init()
    End Sub

    ''' <summary>
    ''' Opens on the poll builder, offering to send the last poll again if there is one.
    ''' </summary>
    Public Sub Start()
        EnsureInitialized()
        PollCreator1.IsVisionPoll = IsVisionPoll
        PollCreator1.ShowSendLast = mcPoll IsNot Nothing
        PollCreator1.RestartWizard(New DPoll())
        pageNumber = PollPage.NAME
    End Sub

    ''' <summary>
    ''' Sends poll and shows its answers; the window is shown if it is not yet.
    ''' </summary>
    Public Sub SendPoll(ByVal poll As DPoll)
        EnsureInitialized()
        If Not CanContinue Then
            MessageBox.Show(Me, My.Resources.Resources.ErrorMsg, My.Resources.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        If Not Visible Then Show()
        mcPoll = poll
        pollCount += 1
        m_tally = Nothing
        m_individual = Nothing
        ShowPollSummary(poll)
        pageNumber = PollPage.RESULTS
        If SendToServer(poll) = 0 AndAlso pageNumber = PollPage.RESULTS Then
            lblSaveResults.Visible = False
            ShowResults()
            timRefresh.Start()
            RefreshAnswers()
        End If
    End Sub

    Private Sub ShowPollSummary(ByVal poll As DPoll)
        cbxMultChoice.Checked = poll.Count > 0 AndAlso Not poll.HasCustomAnswers
        cbxTrueFalse.Checked = poll.HasTF
        cbxYesNo.Checked = poll.HasYN
        cbxDontKnow.Checked = poll.HasZ
        cbxAnonymous.Checked = poll.Anonymous
        roTxtCustomAnswers.Visible = poll.HasCustomAnswers
        roTxtCustomAnswers.Text = poll.GetCustomAnswerString()
        lblValidA.Text = poll.GetDisplayAnswerString()
        btnIndividual.Enabled = Not poll.Anonymous
        If poll.Anonymous AndAlso m_view = ResultView.Individual Then m_view = ResultView.Table
    End Sub

    ''' <summary>
    ''' Asks for the answers the current view needs; they come back through ProcessAsyncReturnData.
    ''' </summary>
    Protected Sub RefreshAnswers()
        lblRefreshing.Visible = True
        Dim ret As Integer
        If m_view = ResultView.Individual Then
            ret = GetPollAnswersIndividual()
        Else
            ret = GetPollAnswers50()
        End If
        If ret <> 0 Then
            lblRefreshing.Visible = False
            Log.WriteError(ret, "Poll answers could not be requested.")
        End If
    End Sub

    ''' <summary>
    ''' Answer tables arriving from the session or the monitor (on their own thread).
    ''' </summary>
    Protected Sub ProcessAsyncReturnData(ByVal aob As AsyncCallObj)
        If aob Is Nothing OrElse (aob.Tran <> TRANS_GET_50 AndAlso aob.Tran <> TRANS_GET_51) Then Return
        If aob.RetCode <> 0 Then
            Log.WriteError(aob.RetCode, "Poll answers could not be read.")
            Return
        End If
        Dim ds As DataSet = TryCast(aob.obj_1, DataSet)
        Dim table As DataTable = If(ds IsNot Nothing AndAlso ds.Tables.Count > 0, ds.Tables(0), New DataTable())
        If IsDisposed OrElse Not IsHandleCreated Then Return
        BeginInvoke(New Action(Sub()
                                   If aob.Tran = TRANS_GET_50 Then m_tally = table Else m_individual = table
                                   lblRefreshing.Visible = False
                                   ShowResults()
                               End Sub))
    End Sub

    ''' <summary>
    ''' The tally as (answer, count) pairs in the poll's answer order.
    ''' </summary>
    Private Function TallyCounts() As List(Of KeyValuePair(Of String, Integer))
        Dim counts As New List(Of KeyValuePair(Of String, Integer))
        If m_tally Is Nothing OrElse Not m_tally.Columns.Contains(ANSWERCOL) Then Return counts
        For Each dr As DataRow In m_tally.Rows
            Dim n As Integer = 0
            If m_tally.Columns.Contains(COUNTCOL) Then Integer.TryParse(dr(COUNTCOL).ToString(), n)
            counts.Add(New KeyValuePair(Of String, Integer)(dr(ANSWERCOL).ToString(), n))
        Next
        Return counts
    End Function

    Private Sub ShowResults()
        Dim counts As List(Of KeyValuePair(Of String, Integer)) = TallyCounts()
        Dim total As Integer = counts.Sum(Function(c) c.Value)
        lblReceivedAnswers.Text = total.ToString()
        lvAnswers.Visible = (m_view = ResultView.Table)
        lvIndividual.Visible = (m_view = ResultView.Individual)
        picGraphPic.Visible = (m_view = ResultView.BarGraph OrElse m_view = ResultView.PieGraph)
        Select Case m_view
            Case ResultView.Table
                lvAnswers.BeginUpdate()
                lvAnswers.Items.Clear()
                For Each c In counts
                    Dim item As New ListViewItem(c.Key)
                    item.SubItems.Add(c.Value.ToString())
                    item.SubItems.Add(If(total = 0, "0%", Math.Round(c.Value * 100.0 / total).ToString() & "%"))
                    lvAnswers.Items.Add(item)
                Next
                lvAnswers.EndUpdate()
            Case ResultView.Individual
                lvIndividual.BeginUpdate()
                lvIndividual.Items.Clear()
                If m_individual IsNot Nothing Then
                    Dim view As New DataView(m_individual)
                    If m_individual.Columns.Contains(NAMESORT) Then view.Sort = NAMESORT
                    For Each drv As DataRowView In view
                        Dim item As New ListViewItem(GetFullNameFromDataRow(drv.Row))
                        item.SubItems.Add(If(m_individual.Columns.Contains(ANSWERCOL), drv(ANSWERCOL).ToString(), String.Empty))
                        lvIndividual.Items.Add(item)
                    Next
                End If
                lvIndividual.EndUpdate()
            Case Else
                Dim old As Image = picGraphPic.Image
                picGraphPic.Image = DrawGraph(counts, total, m_view = ResultView.PieGraph, picGraphPic.ClientSize)
                If old IsNot Nothing Then old.Dispose()
        End Select
    End Sub

    ''' <summary>
    ''' A bar graph (one bar per answer, height by share) or a pie graph of the tally.
    ''' </summary>
    Private Function DrawGraph(ByVal counts As List(Of KeyValuePair(Of String, Integer)), ByVal total As Integer, ByVal pie As Boolean, ByVal size As Size) As Bitmap
        Dim bmp As New Bitmap(Math.Max(size.Width, 100), Math.Max(size.Height, 100))
        Dim colors As Color() = {Color.SteelBlue, Color.IndianRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple, Color.DarkOrange, Color.Teal, Color.SlateGray}
        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp), f As New Font(Me.Font.FontFamily, 9)
            g.Clear(Color.White)
            If counts.Count = 0 Then Return bmp
            If pie Then
                Dim d As Integer = Math.Min(bmp.Width - 120, bmp.Height - 10)
                Dim start As Single = -90
                For i As Integer = 0 To counts.Count - 1
                    Dim sweep As Single = If(total = 0, 0, CSng(360.0 * counts(i).Value / total))
                    Using b As New SolidBrush(colors(i Mod colors.Length))
                        If sweep > 0 Then g.FillPie(b, 5, 5, d, d, start, sweep)
                        g.FillRectangle(b, d + 15, 10 + i * 18, 12, 12)
                    End Using
                    g.DrawString(counts(i).Key & " (" & counts(i).Value & ")", f, Brushes.Black, d + 30, 8 + i * 18)
                    start += sweep
                Next
            Else
                Dim w As Single = CSng((bmp.Width - 10) / counts.Count)
                Dim maxH As Integer = bmp.Height - 40
                For i As Integer = 0 To counts.Count - 1
                    Dim h As Single = If(total = 0, 0, CSng(maxH * counts(i).Value / total))
                    Using b As New SolidBrush(colors(i Mod colors.Length))
                        g.FillRectangle(b, 5 + i * w + w * 0.15F, bmp.Height - 20 - h, w * 0.7F, h)
                    End Using
                    g.DrawString(counts(i).Key, f, Brushes.Black, 5 + i * w + w * 0.15F, bmp.Height - 18)
                    g.DrawString(counts(i).Value.ToString(), f, Brushes.Black, 5 + i * w + w * 0.15F, bmp.Height - 36 - h)
                Next
            End If
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Appends the tally to the poll's CSV file: name, question, then one line per answer.
    ''' </summary>
    Private Sub SaveResults()
        Dim target As String = PollSaveLocation
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        Dim lines As New List(Of String)
        Dim q As String = If(mcPoll IsNot Nothing, mcPoll.Question, String.Empty)
        For Each c In TallyCounts()
            lines.Add(String.Join(",", {CsvField(DefaultFileName), CsvField(q), CsvField(c.Key), c.Value.ToString()}))
        Next
        File.AppendAllLines(target, lines)
        lblSaveResults.Visible = True
        lblSaveLocation.Text = target
    End Sub

    Private Shared Function CsvField(ByVal value As String) As String
        Return """" & If(value, String.Empty).Replace("""", """""") & """"
    End Function

    Protected Sub closewindow()
        If IsDisposed Then Return
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf Close))
        Else
            Close()
        End If
    End Sub

    Protected Sub UserNamePreferenceChangedHandler(ByVal useName As Boolean)
        If pageNumber = PollPage.RESULTS AndAlso m_view = ResultView.Individual Then RefreshAnswers()
    End Sub

#Region "Control events"
    Private Sub PollCreator1_WizardCanContinueChanged(ByVal canGoOn As Boolean) Handles PollCreator1.WizardCanContinueChanged
        btnNext.Enabled = canGoOn AndAlso CanContinue
    End Sub

    Private Sub PollCreator1_SendLastPollClicked(ByVal sender As Object, ByVal e As EventArgs) Handles PollCreator1.SendLastPollClicked
        If mcPoll IsNot Nothing Then SendPoll(mcPoll)
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        If Not PollCreator1.ShowNextPanel() Then SendPoll(PollCreator1.GetPoll())
    End Sub

    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
        PollCreator1.ShowPreviousPanel()
    End Sub

    Private Sub btnStartOver_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStartOver.Click
        Start()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        RefreshAnswers()
    End Sub

    Private Sub timRefresh_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timRefresh.Tick
        RefreshAnswers()
    End Sub

    Private Sub ViewButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTable.Click, btnBarGraph.Click, btnPieGraph.Click, btnIndividual.Click
        Dim wanted As ResultView = If(sender Is btnBarGraph, ResultView.BarGraph, If(sender Is btnPieGraph, ResultView.PieGraph, If(sender Is btnIndividual, ResultView.Individual, ResultView.Table)))
        Dim needsOtherTable As Boolean = (wanted = ResultView.Individual) <> (m_view = ResultView.Individual)
        m_view = wanted
        ShowResults()
        If needsOtherTable Then RefreshAnswers()
    End Sub

    Private Sub lnkPollSave_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkPollSave.LinkClicked
        Try
            SaveResults()
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(Me, ex.Message, My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Puts a picture of the results on the active notebook panel (a notebook is opened or
    ''' activated first when the active window is not one).
    ''' </summary>
    Private Sub btnCapture_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCapture.Click
        Try
            If Not TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument Then HandleNonFrmDocument()
            Dim doc As frmDocument = TryCast(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument)
            If doc Is Nothing Then Return
            Using bmp As New Bitmap(pnlResults.Width, pnlResults.Height)
                pnlResults.DrawToBitmap(bmp, New Rectangle(Point.Empty, pnlResults.Size))
                Dim imageString As String = String.Empty
                ElviLio.Graphics.Image.PasteImage(bmp, imageString)
                doc.Inboxes.Commit()
                doc.Inboxes.localTool.activeGraphic = True
                doc.Inboxes.insertImageBox(imageString, New System.Windows.Point(10, 10))
            End Using
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub frmPollingBase_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        timRefresh.Stop()
        If m_initialized Then Cleanup()
    End Sub
#End Region

End Class
