<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClock
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents btStart As System.Windows.Forms.Button
	Public WithEvents btClose As System.Windows.Forms.Button
	Friend WithEvents adjMin As System.Windows.Forms.NumericUpDown
	Friend WithEvents adjSec As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkShowToPart As System.Windows.Forms.CheckBox
    Public WithEvents btnStop As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClock))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btStart = New System.Windows.Forms.Button()
        Me.btClose = New System.Windows.Forms.Button()
        Me.adjMin = New System.Windows.Forms.NumericUpDown()
        Me.adjSec = New System.Windows.Forms.NumericUpDown()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.chkShowToPart = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.adjMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.adjSec, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Name = "Label3"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Name = "Label1"
        '
        'btStart
        '
        Me.btStart.BackColor = System.Drawing.SystemColors.Control
        Me.btStart.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.btStart, "btStart")
        Me.btStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btStart.Name = "btStart"
        Me.btStart.UseVisualStyleBackColor = False
        '
        'btClose
        '
        Me.btClose.BackColor = System.Drawing.SystemColors.Control
        Me.btClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btClose, "btClose")
        Me.btClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btClose.Name = "btClose"
        Me.btClose.UseVisualStyleBackColor = False
        '
        'adjMin
        '
        resources.ApplyResources(Me.adjMin, "adjMin")
        Me.adjMin.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.adjMin.Name = "adjMin"
        Me.adjMin.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'adjSec
        '
        resources.ApplyResources(Me.adjSec, "adjSec")
        Me.adjSec.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.adjSec.Name = "adjSec"
        '
        'btnStop
        '
        Me.btnStop.BackColor = System.Drawing.SystemColors.Control
        Me.btnStop.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.btnStop, "btnStop")
        Me.btnStop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnStop.Name = "btnStop"
        Me.btnStop.UseVisualStyleBackColor = False
        '
        'chkShowToPart
        '
        resources.ApplyResources(Me.chkShowToPart, "chkShowToPart")
        Me.chkShowToPart.Checked = True
        Me.chkShowToPart.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowToPart.Name = "chkShowToPart"
        Me.chkShowToPart.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 60000
        '
        'frmClock
        '
        Me.AcceptButton = Me.btStart
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btClose
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.chkShowToPart)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.adjSec)
        Me.Controls.Add(Me.adjMin)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btStart)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmClock"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TopMost = True
        CType(Me.adjMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.adjSec, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
