<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectLink
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAlias As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbWebLink As System.Windows.Forms.RadioButton
    Friend WithEvents txtLocalPath As System.Windows.Forms.TextBox
    Friend WithEvents pnlLocal As System.Windows.Forms.Panel
    Friend WithEvents pnlWeb As System.Windows.Forms.Panel
    Friend WithEvents txtWebPath As System.Windows.Forms.TextBox
    Friend WithEvents rbLocalFile As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbDefaultColor As System.Windows.Forms.CheckBox
    Friend WithEvents cbToolTip As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectLink))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtLocalPath = New System.Windows.Forms.TextBox()
        Me.txtAlias = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlLocal = New System.Windows.Forms.Panel()
        Me.pnlWeb = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtWebPath = New System.Windows.Forms.TextBox()
        Me.rbLocalFile = New System.Windows.Forms.RadioButton()
        Me.rbWebLink = New System.Windows.Forms.RadioButton()
        Me.cbDefaultColor = New System.Windows.Forms.CheckBox()
        Me.cbToolTip = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlLocal.SuspendLayout()
        Me.pnlWeb.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.Name = "btnBrowse"
        '
        'txtLocalPath
        '
        resources.ApplyResources(Me.txtLocalPath, "txtLocalPath")
        Me.txtLocalPath.Name = "txtLocalPath"
        '
        'txtAlias
        '
        resources.ApplyResources(Me.txtAlias, "txtAlias")
        Me.txtAlias.Name = "txtAlias"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'pnlLocal
        '
        resources.ApplyResources(Me.pnlLocal, "pnlLocal")
        Me.pnlLocal.Controls.Add(Me.btnBrowse)
        Me.pnlLocal.Controls.Add(Me.Label1)
        Me.pnlLocal.Controls.Add(Me.txtLocalPath)
        Me.pnlLocal.Name = "pnlLocal"
        '
        'pnlWeb
        '
        resources.ApplyResources(Me.pnlWeb, "pnlWeb")
        Me.pnlWeb.Controls.Add(Me.Label3)
        Me.pnlWeb.Controls.Add(Me.txtWebPath)
        Me.pnlWeb.Name = "pnlWeb"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtWebPath
        '
        resources.ApplyResources(Me.txtWebPath, "txtWebPath")
        Me.txtWebPath.Name = "txtWebPath"
        '
        'rbLocalFile
        '
        resources.ApplyResources(Me.rbLocalFile, "rbLocalFile")
        Me.rbLocalFile.Name = "rbLocalFile"
        '
        'rbWebLink
        '
        resources.ApplyResources(Me.rbWebLink, "rbWebLink")
        Me.rbWebLink.Checked = True
        Me.rbWebLink.Name = "rbWebLink"
        Me.rbWebLink.TabStop = True
        '
        'cbDefaultColor
        '
        resources.ApplyResources(Me.cbDefaultColor, "cbDefaultColor")
        Me.cbDefaultColor.Checked = True
        Me.cbDefaultColor.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbDefaultColor.Name = "cbDefaultColor"
        Me.ToolTip1.SetToolTip(Me.cbDefaultColor, resources.GetString("cbDefaultColor.ToolTip"))
        '
        'cbToolTip
        '
        resources.ApplyResources(Me.cbToolTip, "cbToolTip")
        Me.cbToolTip.BackColor = System.Drawing.Color.Transparent
        Me.cbToolTip.Checked = True
        Me.cbToolTip.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbToolTip.Name = "cbToolTip"
        Me.cbToolTip.UseVisualStyleBackColor = True
        '
        'frmSelectLink
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.cbToolTip)
        Me.Controls.Add(Me.cbDefaultColor)
        Me.Controls.Add(Me.rbWebLink)
        Me.Controls.Add(Me.rbLocalFile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtAlias)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pnlWeb)
        Me.Controls.Add(Me.pnlLocal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectLink"
        Me.ShowInTaskbar = False
        Me.pnlLocal.ResumeLayout(False)
        Me.pnlLocal.PerformLayout()
        Me.pnlWeb.ResumeLayout(False)
        Me.pnlWeb.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As ToolTip
End Class
