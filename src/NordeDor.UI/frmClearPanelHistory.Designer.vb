Partial Class frmClearPanelHistory
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnAllPanels As System.Windows.Forms.RadioButton
    Friend WithEvents rdButtonRange As System.Windows.Forms.RadioButton
    Friend WithEvents nudFrom As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudTo As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnOK As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClearPanelHistory))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.nudTo = New System.Windows.Forms.NumericUpDown()
        Me.nudFrom = New System.Windows.Forms.NumericUpDown()
        Me.rdButtonRange = New System.Windows.Forms.RadioButton()
        Me.rbtnAllPanels = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.nudTo)
        Me.GroupBox1.Controls.Add(Me.nudFrom)
        Me.GroupBox1.Controls.Add(Me.rdButtonRange)
        Me.GroupBox1.Controls.Add(Me.rbtnAllPanels)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'nudTo
        '
        resources.ApplyResources(Me.nudTo, "nudTo")
        Me.nudTo.Name = "nudTo"
        Me.nudTo.ReadOnly = True
        '
        'nudFrom
        '
        resources.ApplyResources(Me.nudFrom, "nudFrom")
        Me.nudFrom.Name = "nudFrom"
        Me.nudFrom.ReadOnly = True
        '
        'rdButtonRange
        '
        Me.rdButtonRange.Checked = True
        resources.ApplyResources(Me.rdButtonRange, "rdButtonRange")
        Me.rdButtonRange.Name = "rdButtonRange"
        Me.rdButtonRange.TabStop = True
        '
        'rbtnAllPanels
        '
        resources.ApplyResources(Me.rbtnAllPanels, "rbtnAllPanels")
        Me.rbtnAllPanels.Name = "rbtnAllPanels"
        '
        'frmClearPanelHistory
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmClearPanelHistory"
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.nudTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFrom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
