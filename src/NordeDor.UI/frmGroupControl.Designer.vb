<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGroupControl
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
        Me.GroupCreator1 = New NordeDor.UI.GroupCreator()
        Me.lblRand = New System.Windows.Forms.Label()
        Me.numRandGroups = New System.Windows.Forms.NumericUpDown()
        Me.btnRand = New System.Windows.Forms.Button()
        Me.rbAllPanels = New System.Windows.Forms.RadioButton()
        Me.rbRange = New System.Windows.Forms.RadioButton()
        Me.nudFrom = New System.Windows.Forms.NumericUpDown()
        Me.nudTo = New System.Windows.Forms.NumericUpDown()
        Me.cbCanViewList = New System.Windows.Forms.CheckBox()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.numRandGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.GroupCreator1.Location = New System.Drawing.Point(12, 12)
        Me.GroupCreator1.Size = New System.Drawing.Size(460, 300)
        Me.GroupCreator1.Name = "GroupCreator1"
        Me.lblRand.Location = New System.Drawing.Point(12, 324)
        Me.lblRand.Size = New System.Drawing.Size(120, 20)
        Me.lblRand.Text = "Random groups:"
        Me.numRandGroups.Location = New System.Drawing.Point(138, 322)
        Me.numRandGroups.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRandGroups.Size = New System.Drawing.Size(60, 20)
        Me.numRandGroups.Name = "numRandGroups"
        Me.btnRand.Location = New System.Drawing.Point(204, 320)
        Me.btnRand.Size = New System.Drawing.Size(90, 24)
        Me.btnRand.Name = "btnRand"
        Me.btnRand.Text = "Make groups"
        Me.rbAllPanels.Location = New System.Drawing.Point(12, 352)
        Me.rbAllPanels.Size = New System.Drawing.Size(150, 22)
        Me.rbAllPanels.Name = "rbAllPanels"
        Me.rbAllPanels.Text = "Work on all panels"
        Me.rbRange.Location = New System.Drawing.Point(12, 376)
        Me.rbRange.Size = New System.Drawing.Size(120, 22)
        Me.rbRange.Name = "rbRange"
        Me.rbRange.Text = "Work on panels"
        Me.nudFrom.Location = New System.Drawing.Point(138, 376)
        Me.nudFrom.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudFrom.Size = New System.Drawing.Size(60, 20)
        Me.nudFrom.Name = "nudFrom"
        Me.nudTo.Location = New System.Drawing.Point(204, 376)
        Me.nudTo.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudTo.Size = New System.Drawing.Size(60, 20)
        Me.nudTo.Name = "nudTo"
        Me.cbCanViewList.Location = New System.Drawing.Point(12, 404)
        Me.cbCanViewList.Size = New System.Drawing.Size(300, 22)
        Me.cbCanViewList.Name = "cbCanViewList"
        Me.cbCanViewList.Text = "Participants can see who is in their group"
        Me.btnStart.Location = New System.Drawing.Point(235, 436)
        Me.btnStart.Size = New System.Drawing.Size(75, 25)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Text = "Start"
        Me.btnEnd.Location = New System.Drawing.Point(316, 436)
        Me.btnEnd.Size = New System.Drawing.Size(75, 25)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Text = "End groups"
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(397, 436)
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Text = "Close"
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(484, 473)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupCreator1, Me.lblRand, Me.numRandGroups, Me.btnRand, Me.rbAllPanels, Me.rbRange, Me.nudFrom, Me.nudTo, Me.cbCanViewList, Me.btnStart, Me.btnEnd, Me.btnClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmGroupControl"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Work groups"
        CType(Me.numRandGroups, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents GroupCreator1 As NordeDor.UI.GroupCreator
    Friend WithEvents lblRand As System.Windows.Forms.Label
    Friend WithEvents numRandGroups As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnRand As System.Windows.Forms.Button
    Friend WithEvents rbAllPanels As System.Windows.Forms.RadioButton
    Friend WithEvents rbRange As System.Windows.Forms.RadioButton
    Friend WithEvents nudFrom As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudTo As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbCanViewList As System.Windows.Forms.CheckBox
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
