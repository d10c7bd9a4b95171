Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJump
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose( ByVal disposing as Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components as System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJump))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.partAnswerLv = New System.Windows.Forms.ListView()
        Me.clmPanelNumber = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.clmAuthor = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.clmDate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnViewAnswer = New System.Windows.Forms.Button()
        Me.nudPage = New System.Windows.Forms.NumericUpDown()
        Me.rbtnParticipantJump = New System.Windows.Forms.RadioButton()
        Me.rbtnNumberJump = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout
        CType(Me.nudPage,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnClose,"btnClose")
        Me.btnClose.Name = "btnClose"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.partAnswerLv)
        Me.GroupBox1.Controls.Add(Me.btnViewAnswer)
        Me.GroupBox1.Controls.Add(Me.nudPage)
        Me.GroupBox1.Controls.Add(Me.rbtnParticipantJump)
        Me.GroupBox1.Controls.Add(Me.rbtnNumberJump)
        resources.ApplyResources(Me.GroupBox1,"GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = false
        '
        'partAnswerLv
        '
        Me.partAnswerLv.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmPanelNumber, Me.clmAuthor, Me.clmDate})
        Me.partAnswerLv.FullRowSelect = true
        Me.partAnswerLv.HideSelection = false
        resources.ApplyResources(Me.partAnswerLv,"partAnswerLv")
        Me.partAnswerLv.MultiSelect = false
        Me.partAnswerLv.Name = "partAnswerLv"
        Me.partAnswerLv.UseCompatibleStateImageBehavior = false
        Me.partAnswerLv.View = System.Windows.Forms.View.Details
        '
        'clmPanelNumber
        '
        resources.ApplyResources(Me.clmPanelNumber,"clmPanelNumber")
        '
        'clmAuthor
        '
        resources.ApplyResources(Me.clmAuthor,"clmAuthor")
        '
        'clmDate
        '
        resources.ApplyResources(Me.clmDate,"clmDate")
        '
        'btnViewAnswer
        '
        resources.ApplyResources(Me.btnViewAnswer,"btnViewAnswer")
        Me.btnViewAnswer.BackColor = System.Drawing.SystemColors.Control
        Me.btnViewAnswer.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnViewAnswer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnViewAnswer.Name = "btnViewAnswer"
        Me.btnViewAnswer.UseVisualStyleBackColor = false
        '
        'nudPage
        '
        resources.ApplyResources(Me.nudPage,"nudPage")
        Me.nudPage.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPage.Name = "nudPage"
        Me.nudPage.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'rbtnParticipantJump
        '
        resources.ApplyResources(Me.rbtnParticipantJump,"rbtnParticipantJump")
        Me.rbtnParticipantJump.Name = "rbtnParticipantJump"
        '
        'rbtnNumberJump
        '
        Me.rbtnNumberJump.Checked = true
        resources.ApplyResources(Me.rbtnNumberJump,"rbtnNumberJump")
        Me.rbtnNumberJump.Name = "rbtnNumberJump"
        Me.rbtnNumberJump.TabStop = true
        '
        'frmJump
        '
        resources.ApplyResources(Me,"$this")
        Me.CancelButton = Me.btnClose
        Me.ControlBox = false
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5!, 13!)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frmJump"
        Me.ShowInTaskbar = false
        Me.GroupBox1.ResumeLayout(false)
        CType(Me.nudPage,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents nudPage As NumericUpDown
    Public WithEvents btnViewAnswer As Button
    Friend WithEvents rbtnParticipantJump As RadioButton
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents partAnswerLv As ListView
    Friend WithEvents clmPanelNumber As ColumnHeader
    Friend WithEvents clmAuthor As ColumnHeader
    Friend WithEvents clmDate As ColumnHeader
    Friend WithEvents rbtnNumberJump As RadioButton
End Class
