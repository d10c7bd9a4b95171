<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrint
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrint))
        Me.gbPrinters = New System.Windows.Forms.GroupBox()
        Me.lblWhere = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbPrinters = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.numFrom = New System.Windows.Forms.NumericUpDown()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.numTo = New System.Windows.Forms.NumericUpDown()
        Me.btnRange = New System.Windows.Forms.RadioButton()
        Me.btnAll = New System.Windows.Forms.RadioButton()
        Me.gbPublicRange = New System.Windows.Forms.GroupBox()
        Me.pnl1 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pnl4 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.fourPanel = New System.Windows.Forms.RadioButton()
        Me.onePanel = New System.Windows.Forms.RadioButton()
        Me.gbFormat = New System.Windows.Forms.GroupBox()
        Me.twoPanel = New System.Windows.Forms.RadioButton()
        Me.pnl2 = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numCopies = New System.Windows.Forms.NumericUpDown()
        Me.gbCopies = New System.Windows.Forms.GroupBox()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbIncludeItems = New System.Windows.Forms.GroupBox()
        Me.cbChat = New System.Windows.Forms.CheckBox()
        Me.cbFootnotes = New System.Windows.Forms.CheckBox()
        Me.cbMargins = New System.Windows.Forms.CheckBox()
        Me.gbPrinters.SuspendLayout()
        CType(Me.numFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPublicRange.SuspendLayout()
        Me.pnl1.SuspendLayout()
        Me.pnl4.SuspendLayout()
        Me.gbFormat.SuspendLayout()
        Me.pnl2.SuspendLayout()
        CType(Me.numCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbCopies.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gbIncludeItems.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbPrinters
        '
        resources.ApplyResources(Me.gbPrinters, "gbPrinters")
        Me.gbPrinters.Controls.Add(Me.lblWhere)
        Me.gbPrinters.Controls.Add(Me.lblType)
        Me.gbPrinters.Controls.Add(Me.lblStatus)
        Me.gbPrinters.Controls.Add(Me.Label11)
        Me.gbPrinters.Controls.Add(Me.Label10)
        Me.gbPrinters.Controls.Add(Me.Label9)
        Me.gbPrinters.Controls.Add(Me.Label7)
        Me.gbPrinters.Controls.Add(Me.cbPrinters)
        Me.gbPrinters.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbPrinters.Name = "gbPrinters"
        Me.gbPrinters.TabStop = False
        '
        'lblWhere
        '
        resources.ApplyResources(Me.lblWhere, "lblWhere")
        Me.lblWhere.Name = "lblWhere"
        '
        'lblType
        '
        resources.ApplyResources(Me.lblType, "lblType")
        Me.lblType.Name = "lblType"
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Name = "lblStatus"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'cbPrinters
        '
        resources.ApplyResources(Me.cbPrinters, "cbPrinters")
        Me.cbPrinters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPrinters.Name = "cbPrinters"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'numFrom
        '
        resources.ApplyResources(Me.numFrom, "numFrom")
        Me.numFrom.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numFrom.Name = "numFrom"
        Me.numFrom.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblTo
        '
        resources.ApplyResources(Me.lblTo, "lblTo")
        Me.lblTo.Name = "lblTo"
        '
        'lblFrom
        '
        resources.ApplyResources(Me.lblFrom, "lblFrom")
        Me.lblFrom.Name = "lblFrom"
        '
        'numTo
        '
        resources.ApplyResources(Me.numTo, "numTo")
        Me.numTo.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numTo.Name = "numTo"
        Me.numTo.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnRange
        '
        resources.ApplyResources(Me.btnRange, "btnRange")
        Me.btnRange.Name = "btnRange"
        '
        'btnAll
        '
        resources.ApplyResources(Me.btnAll, "btnAll")
        Me.btnAll.Checked = True
        Me.btnAll.Name = "btnAll"
        Me.btnAll.TabStop = True
        '
        'gbPublicRange
        '
        resources.ApplyResources(Me.gbPublicRange, "gbPublicRange")
        Me.gbPublicRange.Controls.Add(Me.numFrom)
        Me.gbPublicRange.Controls.Add(Me.lblTo)
        Me.gbPublicRange.Controls.Add(Me.lblFrom)
        Me.gbPublicRange.Controls.Add(Me.numTo)
        Me.gbPublicRange.Controls.Add(Me.btnRange)
        Me.gbPublicRange.Controls.Add(Me.btnAll)
        Me.gbPublicRange.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbPublicRange.Name = "gbPublicRange"
        Me.gbPublicRange.TabStop = False
        '
        'pnl1
        '
        resources.ApplyResources(Me.pnl1, "pnl1")
        Me.pnl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl1.Controls.Add(Me.Label6)
        Me.pnl1.Name = "pnl1"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Name = "Label6"
        '
        'pnl4
        '
        resources.ApplyResources(Me.pnl4, "pnl4")
        Me.pnl4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl4.Controls.Add(Me.Label5)
        Me.pnl4.Controls.Add(Me.Label4)
        Me.pnl4.Controls.Add(Me.Label3)
        Me.pnl4.Controls.Add(Me.Label2)
        Me.pnl4.Name = "pnl4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Name = "Label2"
        '
        'fourPanel
        '
        resources.ApplyResources(Me.fourPanel, "fourPanel")
        Me.fourPanel.Checked = True
        Me.fourPanel.Name = "fourPanel"
        Me.fourPanel.TabStop = True
        '
        'onePanel
        '
        resources.ApplyResources(Me.onePanel, "onePanel")
        Me.onePanel.Name = "onePanel"
        '
        'gbFormat
        '
        resources.ApplyResources(Me.gbFormat, "gbFormat")
        Me.gbFormat.Controls.Add(Me.twoPanel)
        Me.gbFormat.Controls.Add(Me.fourPanel)
        Me.gbFormat.Controls.Add(Me.onePanel)
        Me.gbFormat.Controls.Add(Me.pnl4)
        Me.gbFormat.Controls.Add(Me.pnl1)
        Me.gbFormat.Controls.Add(Me.pnl2)
        Me.gbFormat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbFormat.Name = "gbFormat"
        Me.gbFormat.TabStop = False
        '
        'twoPanel
        '
        resources.ApplyResources(Me.twoPanel, "twoPanel")
        Me.twoPanel.Name = "twoPanel"
        '
        'pnl2
        '
        resources.ApplyResources(Me.pnl2, "pnl2")
        Me.pnl2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl2.Controls.Add(Me.Label14)
        Me.pnl2.Controls.Add(Me.Label15)
        Me.pnl2.Name = "pnl2"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label14.Name = "Label14"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label15.Name = "Label15"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'numCopies
        '
        resources.ApplyResources(Me.numCopies, "numCopies")
        Me.numCopies.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numCopies.Name = "numCopies"
        Me.numCopies.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'gbCopies
        '
        resources.ApplyResources(Me.gbCopies, "gbCopies")
        Me.gbCopies.Controls.Add(Me.Label1)
        Me.gbCopies.Controls.Add(Me.numCopies)
        Me.gbCopies.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbCopies.Name = "gbCopies"
        Me.gbCopies.TabStop = False
        '
        'btnPreview
        '
        resources.ApplyResources(Me.btnPreview, "btnPreview")
        Me.btnPreview.Name = "btnPreview"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.txtUsername)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'txtUsername
        '
        resources.ApplyResources(Me.txtUsername, "txtUsername")
        Me.txtUsername.Name = "txtUsername"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'gbIncludeItems
        '
        resources.ApplyResources(Me.gbIncludeItems, "gbIncludeItems")
        Me.gbIncludeItems.Controls.Add(Me.cbChat)
        Me.gbIncludeItems.Controls.Add(Me.cbFootnotes)
        Me.gbIncludeItems.Controls.Add(Me.cbMargins)
        Me.gbIncludeItems.Name = "gbIncludeItems"
        Me.gbIncludeItems.TabStop = False
        '
        'cbChat
        '
        resources.ApplyResources(Me.cbChat, "cbChat")
        Me.cbChat.Checked = True
        Me.cbChat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbChat.Name = "cbChat"
        '
        'cbFootnotes
        '
        resources.ApplyResources(Me.cbFootnotes, "cbFootnotes")
        Me.cbFootnotes.Checked = True
        Me.cbFootnotes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbFootnotes.Name = "cbFootnotes"
        '
        'cbMargins
        '
        resources.ApplyResources(Me.cbMargins, "cbMargins")
        Me.cbMargins.Checked = True
        Me.cbMargins.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbMargins.Name = "cbMargins"
        '
        'frmPrint
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.gbIncludeItems)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnPreview)
        Me.Controls.Add(Me.gbPublicRange)
        Me.Controls.Add(Me.gbPrinters)
        Me.Controls.Add(Me.gbCopies)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gbFormat)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrint"
        Me.ShowInTaskbar = False
        Me.gbPrinters.ResumeLayout(False)
        CType(Me.numFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPublicRange.ResumeLayout(False)
        Me.pnl1.ResumeLayout(False)
        Me.pnl4.ResumeLayout(False)
        Me.gbFormat.ResumeLayout(False)
        Me.pnl2.ResumeLayout(False)
        CType(Me.numCopies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbCopies.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gbIncludeItems.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cbPrinters As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents lblWhere As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnl1 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents pnl4 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents fourPanel As System.Windows.Forms.RadioButton
    Friend WithEvents onePanel As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents numCopies As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents gbPrinters As System.Windows.Forms.GroupBox
    Friend WithEvents gbPublicRange As System.Windows.Forms.GroupBox
    Friend WithEvents gbFormat As System.Windows.Forms.GroupBox
    Friend WithEvents gbCopies As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents numFrom As System.Windows.Forms.NumericUpDown
    Friend WithEvents numTo As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnRange As System.Windows.Forms.RadioButton
    Friend WithEvents btnAll As System.Windows.Forms.RadioButton
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents twoPanel As System.Windows.Forms.RadioButton
    Friend WithEvents pnl2 As System.Windows.Forms.Panel
    Friend WithEvents gbIncludeItems As System.Windows.Forms.GroupBox
    Friend WithEvents cbMargins As System.Windows.Forms.CheckBox
    Friend WithEvents cbFootnotes As System.Windows.Forms.CheckBox
    Friend WithEvents cbChat As System.Windows.Forms.CheckBox
End Class
