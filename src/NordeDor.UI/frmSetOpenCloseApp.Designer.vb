<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetOpenCloseApp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetOpenCloseApp))
        Me.gbMain = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblInstructionsSetupAppsList = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.lblSelectInstructions = New System.Windows.Forms.Label()
        Me.lvApps = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.imgIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.btnMakeDefault = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.imgStatic = New System.Windows.Forms.ImageList(Me.components)
        Me.gbCloseAction = New System.Windows.Forms.GroupBox()
        Me.lblCloseActionInstructions = New System.Windows.Forms.Label()
        Me.rbForce = New System.Windows.Forms.RadioButton()
        Me.rbSafe = New System.Windows.Forms.RadioButton()
        Me.ssProgress = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.gbMain.SuspendLayout()
        Me.gbCloseAction.SuspendLayout()
        Me.ssProgress.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbMain
        '
        resources.ApplyResources(Me.gbMain, "gbMain")
        Me.gbMain.Controls.Add(Me.Label2)
        Me.gbMain.Controls.Add(Me.Label1)
        Me.gbMain.Controls.Add(Me.lblInstructionsSetupAppsList)
        Me.gbMain.Controls.Add(Me.btnDelete)
        Me.gbMain.Controls.Add(Me.lblSelectInstructions)
        Me.gbMain.Controls.Add(Me.lvApps)
        Me.gbMain.Controls.Add(Me.btnMakeDefault)
        Me.gbMain.Controls.Add(Me.btnEdit)
        Me.gbMain.Name = "gbMain"
        Me.gbMain.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblInstructionsSetupAppsList
        '
        resources.ApplyResources(Me.lblInstructionsSetupAppsList, "lblInstructionsSetupAppsList")
        Me.lblInstructionsSetupAppsList.Name = "lblInstructionsSetupAppsList"
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'lblSelectInstructions
        '
        resources.ApplyResources(Me.lblSelectInstructions, "lblSelectInstructions")
        Me.lblSelectInstructions.Name = "lblSelectInstructions"
        '
        'lvApps
        '
        resources.ApplyResources(Me.lvApps, "lvApps")
        Me.lvApps.CheckBoxes = True
        Me.lvApps.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvApps.FullRowSelect = True
        Me.lvApps.HideSelection = False
        Me.lvApps.Name = "lvApps"
        Me.lvApps.SmallImageList = Me.imgIcons
        Me.lvApps.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvApps.UseCompatibleStateImageBehavior = False
        Me.lvApps.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'imgIcons
        '
        Me.imgIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.imgIcons, "imgIcons")
        Me.imgIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'btnMakeDefault
        '
        resources.ApplyResources(Me.btnMakeDefault, "btnMakeDefault")
        Me.btnMakeDefault.Name = "btnMakeDefault"
        Me.btnMakeDefault.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'imgStatic
        '
        Me.imgStatic.ImageStream = CType(resources.GetObject("imgStatic.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgStatic.TransparentColor = System.Drawing.Color.Transparent
        Me.imgStatic.Images.SetKeyName(0, "App.ico")
        '
        'gbCloseAction
        '
        resources.ApplyResources(Me.gbCloseAction, "gbCloseAction")
        Me.gbCloseAction.Controls.Add(Me.lblCloseActionInstructions)
        Me.gbCloseAction.Controls.Add(Me.rbForce)
        Me.gbCloseAction.Controls.Add(Me.rbSafe)
        Me.gbCloseAction.Name = "gbCloseAction"
        Me.gbCloseAction.TabStop = False
        '
        'lblCloseActionInstructions
        '
        resources.ApplyResources(Me.lblCloseActionInstructions, "lblCloseActionInstructions")
        Me.lblCloseActionInstructions.Name = "lblCloseActionInstructions"
        '
        'rbForce
        '
        resources.ApplyResources(Me.rbForce, "rbForce")
        Me.rbForce.Name = "rbForce"
        Me.rbForce.TabStop = True
        Me.rbForce.UseVisualStyleBackColor = True
        '
        'rbSafe
        '
        resources.ApplyResources(Me.rbSafe, "rbSafe")
        Me.rbSafe.Checked = True
        Me.rbSafe.Name = "rbSafe"
        Me.rbSafe.TabStop = True
        Me.rbSafe.UseVisualStyleBackColor = True
        '
        'ssProgress
        '
        resources.ApplyResources(Me.ssProgress, "ssProgress")
        Me.ssProgress.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.ssProgress.Name = "ssProgress"
        Me.ssProgress.SizingGrip = False
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Name = "lblStatus"
        '
        'frmSetOpenCloseApp
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.ssProgress)
        Me.Controls.Add(Me.gbCloseAction)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.gbMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSetOpenCloseApp"
        Me.ShowInTaskbar = False
        Me.gbMain.ResumeLayout(False)
        Me.gbMain.PerformLayout()
        Me.gbCloseAction.ResumeLayout(False)
        Me.gbCloseAction.PerformLayout()
        Me.ssProgress.ResumeLayout(False)
        Me.ssProgress.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbMain As System.Windows.Forms.GroupBox
    Friend WithEvents lvApps As System.Windows.Forms.ListView
    Friend WithEvents btnMakeDefault As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents imgIcons As System.Windows.Forms.ImageList
    Friend WithEvents imgStatic As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblSelectInstructions As System.Windows.Forms.Label
    Friend WithEvents gbCloseAction As System.Windows.Forms.GroupBox
    Friend WithEvents rbForce As System.Windows.Forms.RadioButton
    Friend WithEvents rbSafe As System.Windows.Forms.RadioButton
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents lblCloseActionInstructions As System.Windows.Forms.Label
    Friend WithEvents lblInstructionsSetupAppsList As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ssProgress As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
End Class
