<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasicPartPanelManagement
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBasicPartPanelManagement))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.gbPreview = New System.Windows.Forms.GroupBox()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.PreviewBox = New System.Windows.Forms.PictureBox()
        Me.gbSubmissions = New System.Windows.Forms.GroupBox()
        Me.lvSubmissions = New System.Windows.Forms.ListView()
        Me.clmUserID = New System.Windows.Forms.ColumnHeader()
        Me.clmPages = New System.Windows.Forms.ColumnHeader()
        Me.clmTime = New System.Windows.Forms.ColumnHeader()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnUnselectAll = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.gbDocuments = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbDoc = New System.Windows.Forms.ComboBox()
        Me.btnAppend = New System.Windows.Forms.Button()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.gbRandom = New System.Windows.Forms.GroupBox()
        Me.numRndUser = New System.Windows.Forms.NumericUpDown()
        Me.lbSelectUser = New System.Windows.Forms.Label()
        Me.lbTotalUser = New System.Windows.Forms.Label()
        Me.btnRandom = New System.Windows.Forms.Button()
        Me.gbPartsRetrieve = New System.Windows.Forms.GroupBox()
        Me.rbGroups = New System.Windows.Forms.RadioButton()
        Me.rbUsers = New System.Windows.Forms.RadioButton()
        Me.connParts = New System.Windows.Forms.CheckedListBox()
        Me.btnSelectAllParts = New System.Windows.Forms.Button()
        Me.btnClearAllParts = New System.Windows.Forms.Button()
        Me.btnRefreshParticipantList = New System.Windows.Forms.Button()
        Me.gbDocumentsRetrieval = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbAMDocs = New System.Windows.Forms.ComboBox()
        Me.gbAnonymous = New System.Windows.Forms.GroupBox()
        Me.cbAnonymous = New System.Windows.Forms.CheckBox()
        Me.lblRetrievingMessage = New System.Windows.Forms.Label()
        Me.btnRetrieve = New System.Windows.Forms.Button()
        Me.gbPanelsRetrieve = New System.Windows.Forms.GroupBox()
        Me.numStartRange = New System.Windows.Forms.NumericUpDown()
        Me.numEndRange = New System.Windows.Forms.NumericUpDown()
        Me.numSinglePan = New System.Windows.Forms.NumericUpDown()
        Me.optRange = New System.Windows.Forms.RadioButton()
        Me.optSingle = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.msgTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.gbPreview.SuspendLayout()
        CType(Me.PreviewBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbSubmissions.SuspendLayout()
        Me.gbDocuments.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.gbRandom.SuspendLayout()
        CType(Me.numRndUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPartsRetrieve.SuspendLayout()
        Me.gbDocumentsRetrieval.SuspendLayout()
        Me.gbAnonymous.SuspendLayout()
        Me.gbPanelsRetrieve.SuspendLayout()
        CType(Me.numStartRange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEndRange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSinglePan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.ToolTip1.SetToolTip(Me.TabControl1, resources.GetString("TabControl1.ToolTip"))
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.BackColor = System.Drawing.Color.White
        Me.TabPage3.Controls.Add(Me.gbPreview)
        Me.TabPage3.Controls.Add(Me.gbSubmissions)
        Me.TabPage3.Controls.Add(Me.gbDocuments)
        Me.TabPage3.Controls.Add(Me.btnAppend)
        Me.TabPage3.Name = "TabPage3"
        Me.ToolTip1.SetToolTip(Me.TabPage3, resources.GetString("TabPage3.ToolTip"))
        '
        'gbPreview
        '
        resources.ApplyResources(Me.gbPreview, "gbPreview")
        Me.gbPreview.Controls.Add(Me.HScrollBar1)
        Me.gbPreview.Controls.Add(Me.PreviewBox)
        Me.gbPreview.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbPreview.Name = "gbPreview"
        Me.gbPreview.TabStop = False
        Me.ToolTip1.SetToolTip(Me.gbPreview, resources.GetString("gbPreview.ToolTip"))
        '
        'HScrollBar1
        '
        resources.ApplyResources(Me.HScrollBar1, "HScrollBar1")
        Me.HScrollBar1.LargeChange = 1
        Me.HScrollBar1.Maximum = 10000
        Me.HScrollBar1.Minimum = 1
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.ToolTip1.SetToolTip(Me.HScrollBar1, resources.GetString("HScrollBar1.ToolTip"))
        Me.HScrollBar1.Value = 1
        '
        'PreviewBox
        '
        resources.ApplyResources(Me.PreviewBox, "PreviewBox")
        Me.PreviewBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PreviewBox.Name = "PreviewBox"
        Me.PreviewBox.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PreviewBox, resources.GetString("PreviewBox.ToolTip"))
        '
        'gbSubmissions
        '
        resources.ApplyResources(Me.gbSubmissions, "gbSubmissions")
        Me.gbSubmissions.Controls.Add(Me.lvSubmissions)
        Me.gbSubmissions.Controls.Add(Me.Label2)
        Me.gbSubmissions.Controls.Add(Me.btnClear)
        Me.gbSubmissions.Controls.Add(Me.btnUnselectAll)
        Me.gbSubmissions.Controls.Add(Me.btnSelectAll)
        Me.gbSubmissions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbSubmissions.Name = "gbSubmissions"
        Me.gbSubmissions.TabStop = False
        Me.ToolTip1.SetToolTip(Me.gbSubmissions, resources.GetString("gbSubmissions.ToolTip"))
        '
        'lvSubmissions
        '
        resources.ApplyResources(Me.lvSubmissions, "lvSubmissions")
        Me.lvSubmissions.CheckBoxes = True
        Me.lvSubmissions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmUserID, Me.clmPages, Me.clmTime})
        Me.lvSubmissions.FullRowSelect = True
        Me.lvSubmissions.HideSelection = False
        Me.lvSubmissions.MultiSelect = False
        Me.lvSubmissions.Name = "lvSubmissions"
        Me.ToolTip1.SetToolTip(Me.lvSubmissions, resources.GetString("lvSubmissions.ToolTip"))
        Me.lvSubmissions.UseCompatibleStateImageBehavior = False
        Me.lvSubmissions.View = System.Windows.Forms.View.Details
        '
        'clmUserID
        '
        resources.ApplyResources(Me.clmUserID, "clmUserID")
        '
        'clmPages
        '
        resources.ApplyResources(Me.clmPages, "clmPages")
        '
        'clmTime
        '
        resources.ApplyResources(Me.clmTime, "clmTime")
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.ToolTip1.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'btnClear
        '
        resources.ApplyResources(Me.btnClear, "btnClear")
        Me.btnClear.Name = "btnClear"
        Me.ToolTip1.SetToolTip(Me.btnClear, resources.GetString("btnClear.ToolTip"))
        '
        'btnUnselectAll
        '
        resources.ApplyResources(Me.btnUnselectAll, "btnUnselectAll")
        Me.btnUnselectAll.Name = "btnUnselectAll"
        Me.ToolTip1.SetToolTip(Me.btnUnselectAll, resources.GetString("btnUnselectAll.ToolTip"))
        '
        'btnSelectAll
        '
        resources.ApplyResources(Me.btnSelectAll, "btnSelectAll")
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.ToolTip1.SetToolTip(Me.btnSelectAll, resources.GetString("btnSelectAll.ToolTip"))
        '
        'gbDocuments
        '
        resources.ApplyResources(Me.gbDocuments, "gbDocuments")
        Me.gbDocuments.Controls.Add(Me.Label4)
        Me.gbDocuments.Controls.Add(Me.cbDoc)
        Me.gbDocuments.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbDocuments.Name = "gbDocuments"
        Me.gbDocuments.TabStop = False
        Me.ToolTip1.SetToolTip(Me.gbDocuments, resources.GetString("gbDocuments.ToolTip"))
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.ToolTip1.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
        '
        'cbDoc
        '
        resources.ApplyResources(Me.cbDoc, "cbDoc")
        Me.cbDoc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDoc.Name = "cbDoc"
        Me.ToolTip1.SetToolTip(Me.cbDoc, resources.GetString("cbDoc.ToolTip"))
        '
        'btnAppend
        '
        resources.ApplyResources(Me.btnAppend, "btnAppend")
        Me.btnAppend.Name = "btnAppend"
        Me.ToolTip1.SetToolTip(Me.btnAppend, resources.GetString("btnAppend.ToolTip"))
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.gbRandom)
        Me.TabPage1.Controls.Add(Me.gbPartsRetrieve)
        Me.TabPage1.Controls.Add(Me.gbDocumentsRetrieval)
        Me.TabPage1.Controls.Add(Me.gbAnonymous)
        Me.TabPage1.Controls.Add(Me.lblRetrievingMessage)
        Me.TabPage1.Controls.Add(Me.btnRetrieve)
        Me.TabPage1.Controls.Add(Me.gbPanelsRetrieve)
        Me.TabPage1.Name = "TabPage1"
        Me.ToolTip1.SetToolTip(Me.TabPage1, resources.GetString("TabPage1.ToolTip"))
        '
        'gbRandom
        '
        resources.ApplyResources(Me.gbRandom, "gbRandom")
        Me.gbRandom.Controls.Add(Me.numRndUser)
        Me.gbRandom.Controls.Add(Me.lbSelectUser)
        Me.gbRandom.Controls.Add(Me.lbTotalUser)
        Me.gbRandom.Controls.Add(Me.btnRandom)
        Me.gbRandom.Name = "gbRandom"
        Me.gbRandom.TabStop = False
        Me.ToolTip1.SetToolTip(Me.gbRandom, resources.GetString("gbRandom.ToolTip"))
        '
        'numRndUser
        '
        resources.ApplyResources(Me.numRndUser, "numRndUser")
        Me.numRndUser.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.numRndUser.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRndUser.Name = "numRndUser"
        Me.ToolTip1.SetToolTip(Me.numRndUser, resources.GetString("numRndUser.ToolTip"))
        Me.numRndUser.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lbSelectUser
        '
        resources.ApplyResources(Me.lbSelectUser, "lbSelectUser")
        Me.lbSelectUser.Name = "lbSelectUser"
        Me.ToolTip1.SetToolTip(Me.lbSelectUser, resources.GetString("lbSelectUser.ToolTip"))
        '
        'lbTotalUser
        '
        resources.ApplyResources(Me.lbTotalUser, "lbTotalUser")
        Me.lbTotalUser.Name = "lbTotalUser"
        Me.ToolTip1.SetToolTip(Me.lbTotalUser, resources.GetString("lbTotalUser.ToolTip"))
        '
        'btnRandom
        '
        resources.ApplyResources(Me.btnRandom, "btnRandom")
        Me.btnRandom.Name = "btnRandom"
        Me.ToolTip1.SetToolTip(Me.btnRandom, resources.GetString("btnRandom.ToolTip"))
        Me.btnRandom.UseVisualStyleBackColor = True
        '
        'gbPartsRetrieve
        '
        resources.ApplyResources(Me.gbPartsRetrieve, "gbPartsRetrieve")
        Me.gbPartsRetrieve.Controls.Add(Me.rbGroups)
        Me.gbPartsRetrieve.Controls.Add(Me.rbUsers)
        Me.gbPartsRetrieve.Controls.Add(Me.connParts)
        Me.gbPartsRetrieve.Controls.Add(Me.btnSelectAllParts)
        Me.gbPartsRetrieve.Controls.Add(Me.btnClearAllParts)
        Me.gbPartsRetrieve.Controls.Add(Me.btnRefreshParticipantList)
        Me.gbPartsRetrieve.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbPartsRetrieve.Name = "gbPartsRetrieve"
        Me.gbPartsRetrieve.TabStop = False
        Me.ToolTip1.SetToolTip(Me.gbPartsRetrieve, resources.GetString("gbPartsRetrieve.ToolTip"))
        '
        'rbGroups
        '
        resources.ApplyResources(Me.rbGroups, "rbGroups")
        Me.rbGroups.Name = "rbGroups"
        Me.ToolTip1.SetToolTip(Me.rbGroups, resources.GetString("rbGroups.ToolTip"))
        Me.rbGroups.UseVisualStyleBackColor = True
        '
        'rbUsers
        '
        resources.ApplyResources(Me.rbUsers, "rbUsers")
        Me.rbUsers.Checked = True
        Me.rbUsers.Name = "rbUsers"
        Me.rbUsers.TabStop = True
        Me.ToolTip1.SetToolTip(Me.rbUsers, resources.GetString("rbUsers.ToolTip"))
        Me.rbUsers.UseVisualStyleBackColor = True
        '
        'connParts
        '
        resources.ApplyResources(Me.connParts, "connParts")
        Me.connParts.BackColor = System.Drawing.SystemColors.Window
        Me.connParts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.connParts.CheckOnClick = True
        Me.connParts.Cursor = System.Windows.Forms.Cursors.Default
        Me.connParts.ForeColor = System.Drawing.SystemColors.WindowText
        Me.connParts.Name = "connParts"
        Me.ToolTip1.SetToolTip(Me.connParts, resources.GetString("connParts.ToolTip"))
        '
        'btnSelectAllParts
        '
        resources.ApplyResources(Me.btnSelectAllParts, "btnSelectAllParts")
        Me.btnSelectAllParts.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelectAllParts.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSelectAllParts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSelectAllParts.Name = "btnSelectAllParts"
        Me.ToolTip1.SetToolTip(Me.btnSelectAllParts, resources.GetString("btnSelectAllParts.ToolTip"))
        Me.btnSelectAllParts.UseVisualStyleBackColor = False
        '
        'btnClearAllParts
        '
        resources.ApplyResources(Me.btnClearAllParts, "btnClearAllParts")
        Me.btnClearAllParts.BackColor = System.Drawing.SystemColors.Control
        Me.btnClearAllParts.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnClearAllParts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnClearAllParts.Name = "btnClearAllParts"
        Me.ToolTip1.SetToolTip(Me.btnClearAllParts, resources.GetString("btnClearAllParts.ToolTip"))
        Me.btnClearAllParts.UseVisualStyleBackColor = False
        '
        'btnRefreshParticipantList
        '
        resources.ApplyResources(Me.btnRefreshParticipantList, "btnRefreshParticipantList")
        Me.btnRefreshParticipantList.BackColor = System.Drawing.SystemColors.Control
        Me.btnRefreshParticipantList.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnRefreshParticipantList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnRefreshParticipantList.Name = "btnRefreshParticipantList"
        Me.ToolTip1.SetToolTip(Me.btnRefreshParticipantList, resources.GetString("btnRefreshParticipantList.ToolTip"))
        Me.btnRefreshParticipantList.UseVisualStyleBackColor = False
        '
        'gbDocumentsRetrieval
        '
        resources.ApplyResources(Me.gbDocumentsRetrieval, "gbDocumentsRetrieval")
        Me.gbDocumentsRetrieval.BackColor = System.Drawing.Color.White
        Me.gbDocumentsRetrieval.Controls.Add(Me.Label5)
        Me.gbDocumentsRetrieval.Controls.Add(Me.cbAMDocs)
        Me.gbDocumentsRetrieval.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbDocumentsRetrieval.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbDocumentsRetrieval.Name = "gbDocumentsRetrieval"
        Me.gbDocumentsRetrieval.TabStop = False
        Me.ToolTip1.SetToolTip(Me.gbDocumentsRetrieval, resources.GetString("gbDocumentsRetrieval.ToolTip"))
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        Me.ToolTip1.SetToolTip(Me.Label5, resources.GetString("Label5.ToolTip"))
        '
        'cbAMDocs
        '
        resources.ApplyResources(Me.cbAMDocs, "cbAMDocs")
        Me.cbAMDocs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAMDocs.Name = "cbAMDocs"
        Me.ToolTip1.SetToolTip(Me.cbAMDocs, resources.GetString("cbAMDocs.ToolTip"))
        '
        'gbAnonymous
        '
        resources.ApplyResources(Me.gbAnonymous, "gbAnonymous")
        Me.gbAnonymous.Controls.Add(Me.cbAnonymous)
        Me.gbAnonymous.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbAnonymous.Name = "gbAnonymous"
        Me.gbAnonymous.TabStop = False
        Me.ToolTip1.SetToolTip(Me.gbAnonymous, resources.GetString("gbAnonymous.ToolTip"))
        '
        'cbAnonymous
        '
        resources.ApplyResources(Me.cbAnonymous, "cbAnonymous")
        Me.cbAnonymous.Name = "cbAnonymous"
        Me.ToolTip1.SetToolTip(Me.cbAnonymous, resources.GetString("cbAnonymous.ToolTip"))
        '
        'lblRetrievingMessage
        '
        resources.ApplyResources(Me.lblRetrievingMessage, "lblRetrievingMessage")
        Me.lblRetrievingMessage.Name = "lblRetrievingMessage"
        Me.ToolTip1.SetToolTip(Me.lblRetrievingMessage, resources.GetString("lblRetrievingMessage.ToolTip"))
        '
        'btnRetrieve
        '
        resources.ApplyResources(Me.btnRetrieve, "btnRetrieve")
        Me.btnRetrieve.Name = "btnRetrieve"
        Me.ToolTip1.SetToolTip(Me.btnRetrieve, resources.GetString("btnRetrieve.ToolTip"))
        '
        'gbPanelsRetrieve
        '
        resources.ApplyResources(Me.gbPanelsRetrieve, "gbPanelsRetrieve")
        Me.gbPanelsRetrieve.BackColor = System.Drawing.Color.White
        Me.gbPanelsRetrieve.Controls.Add(Me.numStartRange)
        Me.gbPanelsRetrieve.Controls.Add(Me.numEndRange)
        Me.gbPanelsRetrieve.Controls.Add(Me.numSinglePan)
        Me.gbPanelsRetrieve.Controls.Add(Me.optRange)
        Me.gbPanelsRetrieve.Controls.Add(Me.optSingle)
        Me.gbPanelsRetrieve.Controls.Add(Me.Label1)
        Me.gbPanelsRetrieve.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbPanelsRetrieve.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbPanelsRetrieve.Name = "gbPanelsRetrieve"
        Me.gbPanelsRetrieve.TabStop = False
        Me.ToolTip1.SetToolTip(Me.gbPanelsRetrieve, resources.GetString("gbPanelsRetrieve.ToolTip"))
        '
        'numStartRange
        '
        resources.ApplyResources(Me.numStartRange, "numStartRange")
        Me.numStartRange.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numStartRange.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numStartRange.Name = "numStartRange"
        Me.ToolTip1.SetToolTip(Me.numStartRange, resources.GetString("numStartRange.ToolTip"))
        Me.numStartRange.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numEndRange
        '
        resources.ApplyResources(Me.numEndRange, "numEndRange")
        Me.numEndRange.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numEndRange.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numEndRange.Name = "numEndRange"
        Me.ToolTip1.SetToolTip(Me.numEndRange, resources.GetString("numEndRange.ToolTip"))
        Me.numEndRange.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numSinglePan
        '
        resources.ApplyResources(Me.numSinglePan, "numSinglePan")
        Me.numSinglePan.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numSinglePan.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numSinglePan.Name = "numSinglePan"
        Me.ToolTip1.SetToolTip(Me.numSinglePan, resources.GetString("numSinglePan.ToolTip"))
        Me.numSinglePan.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'optRange
        '
        resources.ApplyResources(Me.optRange, "optRange")
        Me.optRange.BackColor = System.Drawing.Color.White
        Me.optRange.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRange.Name = "optRange"
        Me.optRange.TabStop = True
        Me.ToolTip1.SetToolTip(Me.optRange, resources.GetString("optRange.ToolTip"))
        Me.optRange.UseVisualStyleBackColor = False
        '
        'optSingle
        '
        resources.ApplyResources(Me.optSingle, "optSingle")
        Me.optSingle.BackColor = System.Drawing.Color.White
        Me.optSingle.Checked = True
        Me.optSingle.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSingle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSingle.Name = "optSingle"
        Me.optSingle.TabStop = True
        Me.ToolTip1.SetToolTip(Me.optSingle, resources.GetString("optSingle.ToolTip"))
        Me.optSingle.UseVisualStyleBackColor = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'btnDone
        '
        resources.ApplyResources(Me.btnDone, "btnDone")
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnDone.Name = "btnDone"
        Me.ToolTip1.SetToolTip(Me.btnDone, resources.GetString("btnDone.ToolTip"))
        '
        'frmBasicPartPanelManagement
        '
        Me.AcceptButton = Me.btnDone
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnDone
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnDone)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBasicPartPanelManagement"
        Me.ShowInTaskbar = False
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.gbPreview.ResumeLayout(False)
        CType(Me.PreviewBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbSubmissions.ResumeLayout(False)
        Me.gbDocuments.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.gbRandom.ResumeLayout(False)
        CType(Me.numRndUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPartsRetrieve.ResumeLayout(False)
        Me.gbPartsRetrieve.PerformLayout()
        Me.gbDocumentsRetrieval.ResumeLayout(False)
        Me.gbAnonymous.ResumeLayout(False)
        Me.gbPanelsRetrieve.ResumeLayout(False)
        CType(Me.numStartRange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEndRange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSinglePan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Public WithEvents gbPanelsRetrieve As System.Windows.Forms.GroupBox
    Friend WithEvents numEndRange As System.Windows.Forms.NumericUpDown
    Friend WithEvents numStartRange As System.Windows.Forms.NumericUpDown
    Friend WithEvents numSinglePan As System.Windows.Forms.NumericUpDown
    Public WithEvents optRange As System.Windows.Forms.RadioButton
    Public WithEvents optSingle As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnRetrieve As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnAppend As System.Windows.Forms.Button
    Friend WithEvents gbDocuments As System.Windows.Forms.GroupBox
    Friend WithEvents lblRetrievingMessage As System.Windows.Forms.Label
    Friend WithEvents msgTimer As System.Windows.Forms.Timer
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnUnselectAll As System.Windows.Forms.Button
    Friend WithEvents gbSubmissions As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lvSubmissions As System.Windows.Forms.ListView
    Friend WithEvents clmUserID As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmPages As System.Windows.Forms.ColumnHeader
    Friend WithEvents gbAnonymous As System.Windows.Forms.GroupBox
    Friend WithEvents cbAnonymous As System.Windows.Forms.CheckBox
    Public WithEvents gbDocumentsRetrieval As System.Windows.Forms.GroupBox
    Friend WithEvents cbDoc As System.Windows.Forms.ComboBox
    Friend WithEvents cbAMDocs As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents gbPreview As System.Windows.Forms.GroupBox
    Friend WithEvents PreviewBox As System.Windows.Forms.PictureBox
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Public WithEvents connParts As System.Windows.Forms.CheckedListBox
    Public WithEvents btnSelectAllParts As System.Windows.Forms.Button
    Public WithEvents btnClearAllParts As System.Windows.Forms.Button
    Public WithEvents btnRefreshParticipantList As System.Windows.Forms.Button
    Friend WithEvents gbRandom As System.Windows.Forms.GroupBox
    Friend WithEvents lbSelectUser As System.Windows.Forms.Label
    Friend WithEvents lbTotalUser As System.Windows.Forms.Label
    Friend WithEvents btnRandom As System.Windows.Forms.Button
    Friend WithEvents numRndUser As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbGroups As System.Windows.Forms.RadioButton
    Friend WithEvents rbUsers As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents clmTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents gbPartsRetrieve As System.Windows.Forms.GroupBox
End Class
