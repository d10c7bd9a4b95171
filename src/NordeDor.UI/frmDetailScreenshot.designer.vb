<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDetailScreenshot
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

    Public WithEvents picBox As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents gbAppend As System.Windows.Forms.GroupBox
    Friend WithEvents btnAppend As System.Windows.Forms.Button
    Friend WithEvents cbNotebooks As System.Windows.Forms.ComboBox
    Friend WithEvents pnlIdealAspect As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailScreenshot))
        Me.picBox = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.gbAppend = New System.Windows.Forms.GroupBox()
        Me.btnAppend = New System.Windows.Forms.Button()
        Me.cbNotebooks = New System.Windows.Forms.ComboBox()
        Me.pnlIdealAspect = New System.Windows.Forms.Panel()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.gbAppend.SuspendLayout()
        Me.pnlIdealAspect.SuspendLayout()
        Me.SuspendLayout()
        '
        'picBox
        '
        resources.ApplyResources(Me.picBox, "picBox")
        Me.picBox.Name = "picBox"
        Me.picBox.TabStop = False
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.btnDone)
        Me.Panel1.Controls.Add(Me.gbAppend)
        Me.Panel1.Name = "Panel1"
        '
        'btnDone
        '
        resources.ApplyResources(Me.btnDone, "btnDone")
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnDone.Name = "btnDone"
        '
        'gbAppend
        '
        resources.ApplyResources(Me.gbAppend, "gbAppend")
        Me.gbAppend.Controls.Add(Me.btnAppend)
        Me.gbAppend.Controls.Add(Me.cbNotebooks)
        Me.gbAppend.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbAppend.Name = "gbAppend"
        Me.gbAppend.TabStop = False
        '
        'btnAppend
        '
        resources.ApplyResources(Me.btnAppend, "btnAppend")
        Me.btnAppend.Name = "btnAppend"
        '
        'cbNotebooks
        '
        resources.ApplyResources(Me.cbNotebooks, "cbNotebooks")
        Me.cbNotebooks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbNotebooks.DropDownWidth = 288
        Me.cbNotebooks.Name = "cbNotebooks"
        '
        'pnlIdealAspect
        '
        resources.ApplyResources(Me.pnlIdealAspect, "pnlIdealAspect")
        Me.pnlIdealAspect.Controls.Add(Me.picBox)
        Me.pnlIdealAspect.Name = "pnlIdealAspect"
        '
        'frmDetailScreenshot
        '
        Me.AcceptButton = Me.btnAppend
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnDone
        Me.Controls.Add(Me.pnlIdealAspect)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmDetailScreenshot"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.gbAppend.ResumeLayout(False)
        Me.pnlIdealAspect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
