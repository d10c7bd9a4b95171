Partial Class frmFileTransfer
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileTransfer))
        Me.msgTimer = New System.Windows.Forms.Timer(Me.components)
        Me.btnTransmit = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbDestination = New System.Windows.Forms.GroupBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtCustomLoc = New System.Windows.Forms.TextBox()
        Me.rbLocCustom = New System.Windows.Forms.RadioButton()
        Me.rbLocDesktop = New System.Windows.Forms.RadioButton()
        Me.rbLocMyDocs = New System.Windows.Forms.RadioButton()
        Me.gbFiles = New System.Windows.Forms.GroupBox()
        Me.lvOutbox = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ilIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.btnAddFile = New System.Windows.Forms.Button()
        Me.lblExample = New System.Windows.Forms.Label()
        Me.pnlProgress = New System.Windows.Forms.Panel()
        Me.lblTransferCount = New System.Windows.Forms.Label()
        Me.pbTransfer = New System.Windows.Forms.ProgressBar()
        Me.ssProgress = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.gbDestination.SuspendLayout()
        Me.gbFiles.SuspendLayout()
        Me.pnlProgress.SuspendLayout()
        Me.ssProgress.SuspendLayout()
        Me.SuspendLayout()
        '
        'msgTimer
        '
        Me.msgTimer.Interval = 1000
        '
        'btnTransmit
        '
        resources.ApplyResources(Me.btnTransmit, "btnTransmit")
        Me.btnTransmit.Name = "btnTransmit"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'gbDestination
        '
        resources.ApplyResources(Me.gbDestination, "gbDestination")
        Me.gbDestination.Controls.Add(Me.btnBrowse)
        Me.gbDestination.Controls.Add(Me.txtCustomLoc)
        Me.gbDestination.Controls.Add(Me.rbLocCustom)
        Me.gbDestination.Controls.Add(Me.rbLocDesktop)
        Me.gbDestination.Controls.Add(Me.rbLocMyDocs)
        Me.gbDestination.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbDestination.Name = "gbDestination"
        Me.gbDestination.TabStop = False
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'txtCustomLoc
        '
        resources.ApplyResources(Me.txtCustomLoc, "txtCustomLoc")
        Me.txtCustomLoc.Name = "txtCustomLoc"
        '
        'rbLocCustom
        '
        resources.ApplyResources(Me.rbLocCustom, "rbLocCustom")
        Me.rbLocCustom.Name = "rbLocCustom"
        Me.rbLocCustom.UseVisualStyleBackColor = True
        '
        'rbLocDesktop
        '
        resources.ApplyResources(Me.rbLocDesktop, "rbLocDesktop")
        Me.rbLocDesktop.Checked = True
        Me.rbLocDesktop.Name = "rbLocDesktop"
        Me.rbLocDesktop.TabStop = True
        Me.rbLocDesktop.UseVisualStyleBackColor = True
        '
        'rbLocMyDocs
        '
        resources.ApplyResources(Me.rbLocMyDocs, "rbLocMyDocs")
        Me.rbLocMyDocs.Name = "rbLocMyDocs"
        Me.rbLocMyDocs.UseVisualStyleBackColor = True
        '
        'gbFiles
        '
        resources.ApplyResources(Me.gbFiles, "gbFiles")
        Me.gbFiles.Controls.Add(Me.lvOutbox)
        Me.gbFiles.Controls.Add(Me.btnAddFile)
        Me.gbFiles.Controls.Add(Me.lblExample)
        Me.gbFiles.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbFiles.Name = "gbFiles"
        Me.gbFiles.TabStop = False
        '
        'lvOutbox
        '
        resources.ApplyResources(Me.lvOutbox, "lvOutbox")
        Me.lvOutbox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvOutbox.CheckBoxes = True
        Me.lvOutbox.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvOutbox.FullRowSelect = True
        Me.lvOutbox.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvOutbox.MultiSelect = False
        Me.lvOutbox.Name = "lvOutbox"
        Me.lvOutbox.OwnerDraw = True
        Me.lvOutbox.SmallImageList = Me.ilIcons
        Me.lvOutbox.UseCompatibleStateImageBehavior = False
        Me.lvOutbox.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'ilIcons
        '
        Me.ilIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ilIcons, "ilIcons")
        Me.ilIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'btnAddFile
        '
        resources.ApplyResources(Me.btnAddFile, "btnAddFile")
        Me.btnAddFile.Name = "btnAddFile"
        Me.btnAddFile.UseVisualStyleBackColor = True
        '
        'lblExample
        '
        resources.ApplyResources(Me.lblExample, "lblExample")
        Me.lblExample.ForeColor = System.Drawing.Color.Black
        Me.lblExample.Name = "lblExample"
        '
        'pnlProgress
        '
        resources.ApplyResources(Me.pnlProgress, "pnlProgress")
        Me.pnlProgress.Controls.Add(Me.lblTransferCount)
        Me.pnlProgress.Controls.Add(Me.pbTransfer)
        Me.pnlProgress.Name = "pnlProgress"
        '
        'lblTransferCount
        '
        resources.ApplyResources(Me.lblTransferCount, "lblTransferCount")
        Me.lblTransferCount.Name = "lblTransferCount"
        '
        'pbTransfer
        '
        resources.ApplyResources(Me.pbTransfer, "pbTransfer")
        Me.pbTransfer.Name = "pbTransfer"
        Me.pbTransfer.Step = 1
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
        'frmFileTransfer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.ssProgress)
        Me.Controls.Add(Me.pnlProgress)
        Me.Controls.Add(Me.gbDestination)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnTransmit)
        Me.Controls.Add(Me.gbFiles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFileTransfer"
        Me.ShowInTaskbar = False
        Me.gbDestination.ResumeLayout(False)
        Me.gbDestination.PerformLayout()
        Me.gbFiles.ResumeLayout(False)
        Me.gbFiles.PerformLayout()
        Me.pnlProgress.ResumeLayout(False)
        Me.pnlProgress.PerformLayout()
        Me.ssProgress.ResumeLayout(False)
        Me.ssProgress.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents msgTimer As System.Windows.Forms.Timer
    Friend WithEvents btnTransmit As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents gbDestination As System.Windows.Forms.GroupBox
    Friend WithEvents rbLocCustom As System.Windows.Forms.RadioButton
    Friend WithEvents rbLocDesktop As System.Windows.Forms.RadioButton
    Friend WithEvents rbLocMyDocs As System.Windows.Forms.RadioButton
    Friend WithEvents gbFiles As System.Windows.Forms.GroupBox
    Friend WithEvents btnAddFile As System.Windows.Forms.Button
    Friend WithEvents txtCustomLoc As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lvOutbox As System.Windows.Forms.ListView
    Friend WithEvents ilIcons As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlProgress As System.Windows.Forms.Panel
    Friend WithEvents lblTransferCount As System.Windows.Forms.Label
    Friend WithEvents pbTransfer As System.Windows.Forms.ProgressBar
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ssProgress As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblExample As System.Windows.Forms.Label
End Class
