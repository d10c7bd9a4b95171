<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigProjector
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents bCancel As System.Windows.Forms.Button
    Friend WithEvents bStart As System.Windows.Forms.Button
    Friend WithEvents bStop As System.Windows.Forms.Button
    Friend WithEvents tpSwap As System.Windows.Forms.ToolTip
    Friend WithEvents pMonitor1 As System.Windows.Forms.Button
    Friend WithEvents pMonitor2 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbPrimary As System.Windows.Forms.Label
    Friend WithEvents lbMonitor2 As System.Windows.Forms.Label
    Friend WithEvents bSwap As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigProjector))
        Me.bCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lbMonitor2 = New System.Windows.Forms.Label()
        Me.lbPrimary = New System.Windows.Forms.Label()
        Me.pMonitor1 = New System.Windows.Forms.Button()
        Me.pMonitor2 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.bStart = New System.Windows.Forms.Button()
        Me.bStop = New System.Windows.Forms.Button()
        Me.bSwap = New System.Windows.Forms.Button()
        Me.tpSwap = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bCancel
        '
        resources.ApplyResources(Me.bCancel, "bCancel")
        Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancel.Name = "bCancel"
        Me.tpSwap.SetToolTip(Me.bCancel, resources.GetString("bCancel.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Name = "Label1"
        Me.tpSwap.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.lbMonitor2)
        Me.GroupBox1.Controls.Add(Me.lbPrimary)
        Me.GroupBox1.Controls.Add(Me.pMonitor1)
        Me.GroupBox1.Controls.Add(Me.pMonitor2)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        Me.tpSwap.SetToolTip(Me.GroupBox1, resources.GetString("GroupBox1.ToolTip"))
        '
        'lbMonitor2
        '
        resources.ApplyResources(Me.lbMonitor2, "lbMonitor2")
        Me.lbMonitor2.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lbMonitor2.Name = "lbMonitor2"
        Me.tpSwap.SetToolTip(Me.lbMonitor2, resources.GetString("lbMonitor2.ToolTip"))
        '
        'lbPrimary
        '
        resources.ApplyResources(Me.lbPrimary, "lbPrimary")
        Me.lbPrimary.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lbPrimary.Name = "lbPrimary"
        Me.tpSwap.SetToolTip(Me.lbPrimary, resources.GetString("lbPrimary.ToolTip"))
        '
        'pMonitor1
        '
        resources.ApplyResources(Me.pMonitor1, "pMonitor1")
        Me.pMonitor1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pMonitor1.Name = "pMonitor1"
        Me.tpSwap.SetToolTip(Me.pMonitor1, resources.GetString("pMonitor1.ToolTip"))
        Me.pMonitor1.UseVisualStyleBackColor = True
        '
        'pMonitor2
        '
        resources.ApplyResources(Me.pMonitor2, "pMonitor2")
        Me.pMonitor2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pMonitor2.Name = "pMonitor2"
        Me.tpSwap.SetToolTip(Me.pMonitor2, resources.GetString("pMonitor2.ToolTip"))
        Me.pMonitor2.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label2.Name = "Label2"
        Me.tpSwap.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'bStart
        '
        resources.ApplyResources(Me.bStart, "bStart")
        Me.bStart.Name = "bStart"
        Me.tpSwap.SetToolTip(Me.bStart, resources.GetString("bStart.ToolTip"))
        '
        'bStop
        '
        resources.ApplyResources(Me.bStop, "bStop")
        Me.bStop.Name = "bStop"
        Me.tpSwap.SetToolTip(Me.bStop, resources.GetString("bStop.ToolTip"))
        '
        'bSwap
        '
        resources.ApplyResources(Me.bSwap, "bSwap")
        Me.bSwap.Name = "bSwap"
        Me.tpSwap.SetToolTip(Me.bSwap, resources.GetString("bSwap.ToolTip"))
        '
        'frmConfigProjector
        '
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.bCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.bSwap)
        Me.Controls.Add(Me.bStart)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.bStop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmConfigProjector"
        Me.ShowInTaskbar = False
        Me.tpSwap.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
