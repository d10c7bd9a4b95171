<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPalette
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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPalette))
        Me.btnCust = New System.Windows.Forms.Button()
        Me.btnFirst = New System.Windows.Forms.Button()
        Me.btnSecond = New System.Windows.Forms.Button()
        Me.btnThird = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.picPalette = New System.Windows.Forms.Panel()
        Me.cbPalettes = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'btnCust
        '
        resources.ApplyResources(Me.btnCust, "btnCust")
        Me.btnCust.BackColor = System.Drawing.SystemColors.Control
        Me.btnCust.Name = "btnCust"
        Me.ToolTip1.SetToolTip(Me.btnCust, resources.GetString("btnCust.ToolTip"))
        Me.btnCust.UseVisualStyleBackColor = False
        '
        'btnFirst
        '
        resources.ApplyResources(Me.btnFirst, "btnFirst")
        Me.btnFirst.BackColor = System.Drawing.SystemColors.Window
        Me.btnFirst.Name = "btnFirst"
        Me.ToolTip1.SetToolTip(Me.btnFirst, resources.GetString("btnFirst.ToolTip"))
        Me.btnFirst.UseVisualStyleBackColor = False
        '
        'btnSecond
        '
        resources.ApplyResources(Me.btnSecond, "btnSecond")
        Me.btnSecond.BackColor = System.Drawing.SystemColors.Window
        Me.btnSecond.Name = "btnSecond"
        Me.ToolTip1.SetToolTip(Me.btnSecond, resources.GetString("btnSecond.ToolTip"))
        Me.btnSecond.UseVisualStyleBackColor = False
        '
        'btnThird
        '
        resources.ApplyResources(Me.btnThird, "btnThird")
        Me.btnThird.BackColor = System.Drawing.SystemColors.Window
        Me.btnThird.Name = "btnThird"
        Me.ToolTip1.SetToolTip(Me.btnThird, resources.GetString("btnThird.ToolTip"))
        Me.btnThird.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Name = "btnClose"
        Me.ToolTip1.SetToolTip(Me.btnClose, resources.GetString("btnClose.ToolTip"))
        '
        'picPalette
        '
        resources.ApplyResources(Me.picPalette, "picPalette")
        Me.picPalette.BackColor = System.Drawing.Color.White
        Me.picPalette.Name = "picPalette"
        Me.ToolTip1.SetToolTip(Me.picPalette, resources.GetString("picPalette.ToolTip"))
        '
        'cbPalettes
        '
        resources.ApplyResources(Me.cbPalettes, "cbPalettes")
        Me.cbPalettes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPalettes.Name = "cbPalettes"
        Me.ToolTip1.SetToolTip(Me.cbPalettes, resources.GetString("cbPalettes.ToolTip"))
        '
        'frmPalette
        '
        Me.AcceptButton = Me.btnClose
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnClose
        Me.ControlBox = False
        Me.Controls.Add(Me.cbPalettes)
        Me.Controls.Add(Me.picPalette)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnCust)
        Me.Controls.Add(Me.btnFirst)
        Me.Controls.Add(Me.btnSecond)
        Me.Controls.Add(Me.btnThird)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPalette"
        Me.ShowInTaskbar = False
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCust As System.Windows.Forms.Button
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Friend WithEvents btnSecond As System.Windows.Forms.Button
    Friend WithEvents btnThird As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents picPalette As System.Windows.Forms.Panel
    Friend WithEvents cbPalettes As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
