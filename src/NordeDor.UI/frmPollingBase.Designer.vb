<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPollingBase
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPollingBase))
        Me.pnlExStepInfo = New DevComponents.DotNetBar.PanelEx()
        Me.PollCreator1 = New NordeDor.ElviLio.Controls.PollCreator()
        Me.gbPollType = New System.Windows.Forms.GroupBox()
        Me.lblAnswerType = New System.Windows.Forms.Label()
        Me.cbxMultChoice = New System.Windows.Forms.CheckBox()
        Me.cmbMultAnswers = New System.Windows.Forms.ComboBox()
        Me.cbxTrueFalse = New System.Windows.Forms.CheckBox()
        Me.cbxYesNo = New System.Windows.Forms.CheckBox()
        Me.cbxDontKnow = New System.Windows.Forms.CheckBox()
        Me.cbxAnonymous = New System.Windows.Forms.CheckBox()
        Me.roTxtCustomAnswers = New System.Windows.Forms.TextBox()
        Me.gbWaiting = New System.Windows.Forms.GroupBox()
        Me.lblReceivedAnswers = New System.Windows.Forms.Label()
        Me.lblValidA = New System.Windows.Forms.Label()
        Me.lblRefreshing = New System.Windows.Forms.Label()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.gbResults = New System.Windows.Forms.GroupBox()
        Me.pnlResults = New System.Windows.Forms.Panel()
        Me.lvAnswers = New System.Windows.Forms.ListView()
        Me.lvIndividual = New System.Windows.Forms.ListView()
        Me.picGraphPic = New System.Windows.Forms.PictureBox()
        Me.gbActionButtons = New System.Windows.Forms.GroupBox()
        Me.tblDisplayButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.btnTable = New System.Windows.Forms.Button()
        Me.btnBarGraph = New System.Windows.Forms.Button()
        Me.btnPieGraph = New System.Windows.Forms.Button()
        Me.btnIndividual = New System.Windows.Forms.Button()
        Me.lblSaveResults = New System.Windows.Forms.Label()
        Me.lnkPollSave = New System.Windows.Forms.LinkLabel()
        Me.lblSaveLocation = New System.Windows.Forms.Label()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnStartOver = New System.Windows.Forms.Button()
        Me.btnCapture = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Answer = New System.Windows.Forms.ColumnHeader()
        Me.Count = New System.Windows.Forms.ColumnHeader()
        Me.Percentage = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.timRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.pnlExStepInfo.SuspendLayout()
        Me.gbPollType.SuspendLayout()
        Me.gbWaiting.SuspendLayout()
        Me.gbResults.SuspendLayout()
        Me.pnlResults.SuspendLayout()
        Me.gbActionButtons.SuspendLayout()
        Me.tblDisplayButtons.SuspendLayout()
        CType(Me.picGraphPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlExStepInfo
        '
        resources.ApplyResources(Me.pnlExStepInfo, "pnlExStepInfo")
        Me.pnlExStepInfo.Name = "pnlExStepInfo"
        '
        'PollCreator1
        '
        resources.ApplyResources(Me.PollCreator1, "PollCreator1")
        Me.PollCreator1.Name = "PollCreator1"
        '
        'gbPollType
        '
        Me.gbPollType.Controls.Add(Me.lblAnswerType)
        Me.gbPollType.Controls.Add(Me.cbxMultChoice)
        Me.gbPollType.Controls.Add(Me.cmbMultAnswers)
        Me.gbPollType.Controls.Add(Me.cbxTrueFalse)
        Me.gbPollType.Controls.Add(Me.cbxYesNo)
        Me.gbPollType.Controls.Add(Me.cbxDontKnow)
        Me.gbPollType.Controls.Add(Me.cbxAnonymous)
        Me.gbPollType.Controls.Add(Me.roTxtCustomAnswers)
        Me.gbPollType.Enabled = False
        resources.ApplyResources(Me.gbPollType, "gbPollType")
        Me.gbPollType.Name = "gbPollType"
        '
        'lblAnswerType
        '
        resources.ApplyResources(Me.lblAnswerType, "lblAnswerType")
        Me.lblAnswerType.Name = "lblAnswerType"
        '
        'cbxMultChoice
        '
        resources.ApplyResources(Me.cbxMultChoice, "cbxMultChoice")
        Me.cbxMultChoice.Name = "cbxMultChoice"
        '
        'cmbMultAnswers
        '
        Me.cmbMultAnswers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMultAnswers.Items.AddRange(New Object() {resources.GetString("cmbMultAnswers.Items"), resources.GetString("cmbMultAnswers.Items1"), resources.GetString("cmbMultAnswers.Items2"), resources.GetString("cmbMultAnswers.Items3"), resources.GetString("cmbMultAnswers.Items4")})
        resources.ApplyResources(Me.cmbMultAnswers, "cmbMultAnswers")
        Me.cmbMultAnswers.Name = "cmbMultAnswers"
        '
        'cbxTrueFalse
        '
        resources.ApplyResources(Me.cbxTrueFalse, "cbxTrueFalse")
        Me.cbxTrueFalse.Name = "cbxTrueFalse"
        '
        'cbxYesNo
        '
        resources.ApplyResources(Me.cbxYesNo, "cbxYesNo")
        Me.cbxYesNo.Name = "cbxYesNo"
        '
        'cbxDontKnow
        '
        resources.ApplyResources(Me.cbxDontKnow, "cbxDontKnow")
        Me.cbxDontKnow.Name = "cbxDontKnow"
        '
        'cbxAnonymous
        '
        resources.ApplyResources(Me.cbxAnonymous, "cbxAnonymous")
        Me.cbxAnonymous.Name = "cbxAnonymous"
        '
        'roTxtCustomAnswers
        '
        Me.roTxtCustomAnswers.ReadOnly = True
        resources.ApplyResources(Me.roTxtCustomAnswers, "roTxtCustomAnswers")
        Me.roTxtCustomAnswers.Name = "roTxtCustomAnswers"
        '
        'gbWaiting
        '
        Me.gbWaiting.Controls.Add(Me.lblReceivedAnswers)
        Me.gbWaiting.Controls.Add(Me.lblValidA)
        Me.gbWaiting.Controls.Add(Me.lblRefreshing)
        Me.gbWaiting.Controls.Add(Me.btnRefresh)
        resources.ApplyResources(Me.gbWaiting, "gbWaiting")
        Me.gbWaiting.Name = "gbWaiting"
        '
        'lblReceivedAnswers
        '
        resources.ApplyResources(Me.lblReceivedAnswers, "lblReceivedAnswers")
        Me.lblReceivedAnswers.Name = "lblReceivedAnswers"
        '
        'lblValidA
        '
        resources.ApplyResources(Me.lblValidA, "lblValidA")
        Me.lblValidA.Name = "lblValidA"
        '
        'lblRefreshing
        '
        resources.ApplyResources(Me.lblRefreshing, "lblRefreshing")
        Me.lblRefreshing.Name = "lblRefreshing"
        '
        'btnRefresh
        '
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.Name = "btnRefresh"
        '
        'gbResults
        '
        Me.gbResults.Controls.Add(Me.pnlResults)
        resources.ApplyResources(Me.gbResults, "gbResults")
        Me.gbResults.Name = "gbResults"
        '
        'pnlResults
        '
        Me.pnlResults.Controls.Add(Me.lvAnswers)
        Me.pnlResults.Controls.Add(Me.lvIndividual)
        Me.pnlResults.Controls.Add(Me.picGraphPic)
        resources.ApplyResources(Me.pnlResults, "pnlResults")
        Me.pnlResults.Name = "pnlResults"
        '
        'lvAnswers
        '
        Me.lvAnswers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Answer, Me.Count, Me.Percentage})
        Me.lvAnswers.FullRowSelect = True
        Me.lvAnswers.View = System.Windows.Forms.View.Details
        resources.ApplyResources(Me.lvAnswers, "lvAnswers")
        Me.lvAnswers.Name = "lvAnswers"
        '
        'lvIndividual
        '
        Me.lvIndividual.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvIndividual.FullRowSelect = True
        Me.lvIndividual.View = System.Windows.Forms.View.Details
        resources.ApplyResources(Me.lvIndividual, "lvIndividual")
        Me.lvIndividual.Name = "lvIndividual"
        '
        'picGraphPic
        '
        Me.picGraphPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        resources.ApplyResources(Me.picGraphPic, "picGraphPic")
        Me.picGraphPic.Name = "picGraphPic"
        '
        'gbActionButtons
        '
        Me.gbActionButtons.Controls.Add(Me.tblDisplayButtons)
        resources.ApplyResources(Me.gbActionButtons, "gbActionButtons")
        Me.gbActionButtons.Name = "gbActionButtons"
        '
        'tblDisplayButtons
        '
        Me.tblDisplayButtons.Controls.Add(Me.btnTable)
        Me.tblDisplayButtons.Controls.Add(Me.btnBarGraph)
        Me.tblDisplayButtons.Controls.Add(Me.btnPieGraph)
        Me.tblDisplayButtons.Controls.Add(Me.btnIndividual)
        resources.ApplyResources(Me.tblDisplayButtons, "tblDisplayButtons")
        Me.tblDisplayButtons.Name = "tblDisplayButtons"
        '
        'btnTable
        '
        resources.ApplyResources(Me.btnTable, "btnTable")
        Me.btnTable.Name = "btnTable"
        '
        'btnBarGraph
        '
        resources.ApplyResources(Me.btnBarGraph, "btnBarGraph")
        Me.btnBarGraph.Name = "btnBarGraph"
        '
        'btnPieGraph
        '
        resources.ApplyResources(Me.btnPieGraph, "btnPieGraph")
        Me.btnPieGraph.Name = "btnPieGraph"
        '
        'btnIndividual
        '
        resources.ApplyResources(Me.btnIndividual, "btnIndividual")
        Me.btnIndividual.Name = "btnIndividual"
        '
        'lblSaveResults
        '
        resources.ApplyResources(Me.lblSaveResults, "lblSaveResults")
        Me.lblSaveResults.Name = "lblSaveResults"
        '
        'lnkPollSave
        '
        resources.ApplyResources(Me.lnkPollSave, "lnkPollSave")
        Me.lnkPollSave.Name = "lnkPollSave"
        '
        'lblSaveLocation
        '
        resources.ApplyResources(Me.lblSaveLocation, "lblSaveLocation")
        Me.lblSaveLocation.Name = "lblSaveLocation"
        '
        'btnBack
        '
        resources.ApplyResources(Me.btnBack, "btnBack")
        Me.btnBack.Name = "btnBack"
        '
        'btnNext
        '
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.btnNext.Name = "btnNext"
        '
        'btnStartOver
        '
        resources.ApplyResources(Me.btnStartOver, "btnStartOver")
        Me.btnStartOver.Name = "btnStartOver"
        '
        'btnCapture
        '
        resources.ApplyResources(Me.btnCapture, "btnCapture")
        Me.btnCapture.Name = "btnCapture"
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        resources.ApplyResources(Me.Answer, "Answer")
        resources.ApplyResources(Me.Count, "Count")
        resources.ApplyResources(Me.Percentage, "Percentage")
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'timRefresh
        '
        Me.timRefresh.Interval = 5000
        '
        'frmPollingBase
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlExStepInfo)
        Me.Controls.Add(Me.PollCreator1)
        Me.Controls.Add(Me.gbPollType)
        Me.Controls.Add(Me.gbWaiting)
        Me.Controls.Add(Me.gbResults)
        Me.Controls.Add(Me.gbActionButtons)
        Me.Controls.Add(Me.lblSaveResults)
        Me.Controls.Add(Me.lnkPollSave)
        Me.Controls.Add(Me.lblSaveLocation)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnStartOver)
        Me.Controls.Add(Me.btnCapture)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmPollingBase"
        Me.tblDisplayButtons.ResumeLayout(False)
        Me.gbActionButtons.ResumeLayout(False)
        Me.pnlResults.ResumeLayout(False)
        Me.gbResults.ResumeLayout(False)
        Me.gbWaiting.ResumeLayout(False)
        Me.gbPollType.ResumeLayout(False)
        Me.pnlExStepInfo.ResumeLayout(False)
        CType(Me.picGraphPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents pnlExStepInfo As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PollCreator1 As NordeDor.ElviLio.Controls.PollCreator
    Friend WithEvents gbPollType As System.Windows.Forms.GroupBox
    Friend WithEvents lblAnswerType As System.Windows.Forms.Label
    Friend WithEvents cbxMultChoice As System.Windows.Forms.CheckBox
    Friend WithEvents cmbMultAnswers As System.Windows.Forms.ComboBox
    Friend WithEvents cbxTrueFalse As System.Windows.Forms.CheckBox
    Friend WithEvents cbxYesNo As System.Windows.Forms.CheckBox
    Friend WithEvents cbxDontKnow As System.Windows.Forms.CheckBox
    Friend WithEvents cbxAnonymous As System.Windows.Forms.CheckBox
    Friend WithEvents roTxtCustomAnswers As System.Windows.Forms.TextBox
    Friend WithEvents gbWaiting As System.Windows.Forms.GroupBox
    Friend WithEvents lblReceivedAnswers As System.Windows.Forms.Label
    Friend WithEvents lblValidA As System.Windows.Forms.Label
    Friend WithEvents lblRefreshing As System.Windows.Forms.Label
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents gbResults As System.Windows.Forms.GroupBox
    Friend WithEvents pnlResults As System.Windows.Forms.Panel
    Friend WithEvents lvAnswers As System.Windows.Forms.ListView
    Friend WithEvents lvIndividual As System.Windows.Forms.ListView
    Friend WithEvents picGraphPic As System.Windows.Forms.PictureBox
    Friend WithEvents gbActionButtons As System.Windows.Forms.GroupBox
    Friend WithEvents tblDisplayButtons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnTable As System.Windows.Forms.Button
    Friend WithEvents btnBarGraph As System.Windows.Forms.Button
    Friend WithEvents btnPieGraph As System.Windows.Forms.Button
    Friend WithEvents btnIndividual As System.Windows.Forms.Button
    Friend WithEvents lblSaveResults As System.Windows.Forms.Label
    Friend WithEvents lnkPollSave As System.Windows.Forms.LinkLabel
    Friend WithEvents lblSaveLocation As System.Windows.Forms.Label
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnStartOver As System.Windows.Forms.Button
    Friend WithEvents btnCapture As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Answer As System.Windows.Forms.ColumnHeader
    Friend WithEvents Count As System.Windows.Forms.ColumnHeader
    Friend WithEvents Percentage As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents timRefresh As System.Windows.Forms.Timer
End Class
