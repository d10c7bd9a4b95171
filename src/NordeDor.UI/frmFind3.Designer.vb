<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFind3
	Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        If FindNextSearchBox IsNot Nothing Then
            FindNextSearchBox = Nothing
        End If
        searchRichTextBox.Dispose()

        MyBase.Dispose(disposing)
    End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFind3))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ttNoRecognizer = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.pbTotal = New System.Windows.Forms.ToolStripProgressBar()
        Me.statusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblFoundNothing = New System.Windows.Forms.Label()
        Me.lvNotebooks = New System.Windows.Forms.ListView()
        Me.NotebookName = New System.Windows.Forms.ColumnHeader()
        Me.Page = New System.Windows.Forms.ColumnHeader()
        Me.cName = New System.Windows.Forms.ColumnHeader()
        Me.Description = New System.Windows.Forms.ColumnHeader()
        Me.Semester_Year = New System.Windows.Forms.ColumnHeader()
        Me.gbSearchOptions = New System.Windows.Forms.GroupBox()
        Me.cbWholeWord = New System.Windows.Forms.CheckBox()
        Me.cbCase = New System.Windows.Forms.CheckBox()
        Me.cbLimitFirstOcc = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbSearch = New System.Windows.Forms.ComboBox()
        Me.gbServerSearchOptions = New System.Windows.Forms.GroupBox()
        Me.rbAllSemesters = New System.Windows.Forms.RadioButton()
        Me.rbCurrSemester = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbClassList = New System.Windows.Forms.ComboBox()
        Me.btnFindAll = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbLookIn = New System.Windows.Forms.ComboBox()
        Me.btnFindNext = New System.Windows.Forms.Button()
        Me.btnMoreLess = New System.Windows.Forms.Button()
        Me.StatusStrip1.SuspendLayout()
        Me.gbSearchOptions.SuspendLayout()
        Me.gbServerSearchOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'ttNoRecognizer
        '
        Me.ttNoRecognizer.ToolTipTitle = "No recognizers installed. Handwriting recognition is disabled."
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pbTotal, Me.statusLabel})
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'pbTotal
        '
        Me.pbTotal.Maximum = 600
        Me.pbTotal.Name = "pbTotal"
        resources.ApplyResources(Me.pbTotal, "pbTotal")
        '
        'statusLabel
        '
        Me.statusLabel.Name = "statusLabel"
        resources.ApplyResources(Me.statusLabel, "statusLabel")
        '
        'lblFoundNothing
        '
        resources.ApplyResources(Me.lblFoundNothing, "lblFoundNothing")
        Me.lblFoundNothing.Name = "lblFoundNothing"
        '
        'lvNotebooks
        '
        Me.lvNotebooks.AllowColumnReorder = True
        resources.ApplyResources(Me.lvNotebooks, "lvNotebooks")
        Me.lvNotebooks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NotebookName, Me.Page, Me.cName, Me.Description, Me.Semester_Year})
        Me.lvNotebooks.FullRowSelect = True
        Me.lvNotebooks.MultiSelect = False
        Me.lvNotebooks.Name = "lvNotebooks"
        Me.lvNotebooks.UseCompatibleStateImageBehavior = False
        Me.lvNotebooks.View = System.Windows.Forms.View.Details
        '
        'NotebookName
        '
        resources.ApplyResources(Me.NotebookName, "NotebookName")
        '
        'Page
        '
        resources.ApplyResources(Me.Page, "Page")
        '
        'cName
        '
        resources.ApplyResources(Me.cName, "cName")
        '
        'Description
        '
        resources.ApplyResources(Me.Description, "Description")
        '
        'Semester_Year
        '
        resources.ApplyResources(Me.Semester_Year, "Semester_Year")
        '
        'gbSearchOptions
        '
        Me.gbSearchOptions.Controls.Add(Me.cbWholeWord)
        Me.gbSearchOptions.Controls.Add(Me.cbCase)
        resources.ApplyResources(Me.gbSearchOptions, "gbSearchOptions")
        Me.gbSearchOptions.Name = "gbSearchOptions"
        Me.gbSearchOptions.TabStop = False
        '
        'cbWholeWord
        '
        resources.ApplyResources(Me.cbWholeWord, "cbWholeWord")
        Me.cbWholeWord.Name = "cbWholeWord"
        '
        'cbCase
        '
        resources.ApplyResources(Me.cbCase, "cbCase")
        Me.cbCase.Name = "cbCase"
        '
        'cbLimitFirstOcc
        '
        resources.ApplyResources(Me.cbLimitFirstOcc, "cbLimitFirstOcc")
        Me.cbLimitFirstOcc.Name = "cbLimitFirstOcc"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cbSearch
        '
        resources.ApplyResources(Me.cbSearch, "cbSearch")
        Me.cbSearch.Name = "cbSearch"
        '
        'gbServerSearchOptions
        '
        resources.ApplyResources(Me.gbServerSearchOptions, "gbServerSearchOptions")
        Me.gbServerSearchOptions.Controls.Add(Me.rbAllSemesters)
        Me.gbServerSearchOptions.Controls.Add(Me.rbCurrSemester)
        Me.gbServerSearchOptions.Controls.Add(Me.cbLimitFirstOcc)
        Me.gbServerSearchOptions.Controls.Add(Me.Label2)
        Me.gbServerSearchOptions.Controls.Add(Me.cbClassList)
        Me.gbServerSearchOptions.Name = "gbServerSearchOptions"
        Me.gbServerSearchOptions.TabStop = False
        '
        'rbAllSemesters
        '
        resources.ApplyResources(Me.rbAllSemesters, "rbAllSemesters")
        Me.rbAllSemesters.Name = "rbAllSemesters"
        Me.rbAllSemesters.UseVisualStyleBackColor = True
        '
        'rbCurrSemester
        '
        resources.ApplyResources(Me.rbCurrSemester, "rbCurrSemester")
        Me.rbCurrSemester.Checked = True
        Me.rbCurrSemester.Name = "rbCurrSemester"
        Me.rbCurrSemester.TabStop = True
        Me.rbCurrSemester.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'cbClassList
        '
        Me.cbClassList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbClassList.FormattingEnabled = True
        Me.cbClassList.Items.AddRange(New Object() {resources.GetString("cbClassList.Items")})
        resources.ApplyResources(Me.cbClassList, "cbClassList")
        Me.cbClassList.Name = "cbClassList"
        '
        'btnFindAll
        '
        resources.ApplyResources(Me.btnFindAll, "btnFindAll")
        Me.btnFindAll.Name = "btnFindAll"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'cbLookIn
        '
        resources.ApplyResources(Me.cbLookIn, "cbLookIn")
        Me.cbLookIn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLookIn.Name = "cbLookIn"
        Me.cbLookIn.Sorted = True
        '
        'btnFindNext
        '
        resources.ApplyResources(Me.btnFindNext, "btnFindNext")
        Me.btnFindNext.Name = "btnFindNext"
        '
        'btnMoreLess
        '
        resources.ApplyResources(Me.btnMoreLess, "btnMoreLess")
        Me.btnMoreLess.Name = "btnMoreLess"
        Me.btnMoreLess.UseVisualStyleBackColor = True
        '
        'frmFind3
        '
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.btnMoreLess)
        Me.Controls.Add(Me.btnFindNext)
        Me.Controls.Add(Me.cbLookIn)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblFoundNothing)
        Me.Controls.Add(Me.gbSearchOptions)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbSearch)
        Me.Controls.Add(Me.btnFindAll)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.gbServerSearchOptions)
        Me.Controls.Add(Me.lvNotebooks)
        Me.DoubleBuffered = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFind3"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.gbSearchOptions.ResumeLayout(False)
        Me.gbServerSearchOptions.ResumeLayout(False)
        Me.gbServerSearchOptions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents ttNoRecognizer As System.Windows.Forms.ToolTip
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents pbTotal As System.Windows.Forms.ToolStripProgressBar
	Friend WithEvents statusLabel As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
	Friend WithEvents lblFoundNothing As System.Windows.Forms.Label
	Friend WithEvents lvNotebooks As System.Windows.Forms.ListView
	Friend WithEvents cName As System.Windows.Forms.ColumnHeader
	Friend WithEvents NotebookName As System.Windows.Forms.ColumnHeader
	Friend WithEvents Description As System.Windows.Forms.ColumnHeader
	Friend WithEvents Semester_Year As System.Windows.Forms.ColumnHeader
	Friend WithEvents Page As System.Windows.Forms.ColumnHeader
	Friend WithEvents gbSearchOptions As System.Windows.Forms.GroupBox
	Friend WithEvents cbWholeWord As System.Windows.Forms.CheckBox
	Friend WithEvents cbLimitFirstOcc As System.Windows.Forms.CheckBox
    Friend WithEvents cbCase As System.Windows.Forms.CheckBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents cbSearch As System.Windows.Forms.ComboBox
	Friend WithEvents gbServerSearchOptions As System.Windows.Forms.GroupBox
	Friend WithEvents rbAllSemesters As System.Windows.Forms.RadioButton
	Friend WithEvents rbCurrSemester As System.Windows.Forms.RadioButton
	Friend WithEvents btnFindAll As System.Windows.Forms.Button
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents cbLookIn As System.Windows.Forms.ComboBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents cbClassList As System.Windows.Forms.ComboBox
    Friend WithEvents btnFindNext As System.Windows.Forms.Button
    Friend WithEvents btnMoreLess As System.Windows.Forms.Button
End Class
