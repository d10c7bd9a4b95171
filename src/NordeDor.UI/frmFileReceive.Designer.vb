<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileReceive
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileReceive))
        Me.lvFilesReceived = New NordeDor.UI.frmFileReceive.DoubleBufferedListView()
        Me.colUserName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colFilename = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colStatus = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnViewFolder = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRequestFiles = New System.Windows.Forms.Button()
        Me.gbRequestMessage = New System.Windows.Forms.GroupBox()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.txtReqMessage = New System.Windows.Forms.TextBox()
        Me.tmrPoll = New System.Windows.Forms.Timer(Me.components)
        Me.ssProgress = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.gbReceivedFiles = New System.Windows.Forms.GroupBox()
        Me.lblDownloadDir = New System.Windows.Forms.Label()
        Me.lnkDownloadDir = New System.Windows.Forms.LinkLabel()
        Me.gbRequestMessage.SuspendLayout()
        Me.ssProgress.SuspendLayout()
        Me.gbReceivedFiles.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvFilesReceived
        '
        resources.ApplyResources(Me.lvFilesReceived, "lvFilesReceived")
        Me.lvFilesReceived.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colUserName, Me.colFilename, Me.colStatus})
        Me.lvFilesReceived.FullRowSelect = True
        Me.lvFilesReceived.Name = "lvFilesReceived"
        Me.lvFilesReceived.ShowGroups = False
        Me.lvFilesReceived.ShowItemToolTips = True
        Me.lvFilesReceived.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvFilesReceived.TabStop = False
        Me.lvFilesReceived.UseCompatibleStateImageBehavior = False
        Me.lvFilesReceived.View = System.Windows.Forms.View.Details
        '
        'colUserName
        '
        resources.ApplyResources(Me.colUserName, "colUserName")
        '
        'colFilename
        '
        resources.ApplyResources(Me.colFilename, "colFilename")
        '
        'colStatus
        '
        resources.ApplyResources(Me.colStatus, "colStatus")
        '
        'btnViewFolder
        '
        resources.ApplyResources(Me.btnViewFolder, "btnViewFolder")
        Me.btnViewFolder.Name = "btnViewFolder"
        Me.btnViewFolder.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnRequestFiles
        '
        resources.ApplyResources(Me.btnRequestFiles, "btnRequestFiles")
        Me.btnRequestFiles.Name = "btnRequestFiles"
        Me.btnRequestFiles.UseVisualStyleBackColor = True
        '
        'gbRequestMessage
        '
        resources.ApplyResources(Me.gbRequestMessage, "gbRequestMessage")
        Me.gbRequestMessage.Controls.Add(Me.lblCount)
        Me.gbRequestMessage.Controls.Add(Me.txtReqMessage)
        Me.gbRequestMessage.Name = "gbRequestMessage"
        Me.gbRequestMessage.TabStop = False
        '
        'lblCount
        '
        resources.ApplyResources(Me.lblCount, "lblCount")
        Me.lblCount.Name = "lblCount"
        '
        'txtReqMessage
        '
        resources.ApplyResources(Me.txtReqMessage, "txtReqMessage")
        Me.txtReqMessage.Name = "txtReqMessage"
        '
        'tmrPoll
        '
        Me.tmrPoll.Interval = 5000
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
        'gbReceivedFiles
        '
        resources.ApplyResources(Me.gbReceivedFiles, "gbReceivedFiles")
        Me.gbReceivedFiles.Controls.Add(Me.lblDownloadDir)
        Me.gbReceivedFiles.Controls.Add(Me.lnkDownloadDir)
        Me.gbReceivedFiles.Controls.Add(Me.lvFilesReceived)
        Me.gbReceivedFiles.Name = "gbReceivedFiles"
        Me.gbReceivedFiles.TabStop = False
        '
        'lblDownloadDir
        '
        resources.ApplyResources(Me.lblDownloadDir, "lblDownloadDir")
        Me.lblDownloadDir.Name = "lblDownloadDir"
        '
        'lnkDownloadDir
        '
        resources.ApplyResources(Me.lnkDownloadDir, "lnkDownloadDir")
        Me.lnkDownloadDir.Name = "lnkDownloadDir"
        Me.lnkDownloadDir.TabStop = True
        '
        'frmFileReceive
        '
        Me.AcceptButton = Me.btnRequestFiles
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.gbReceivedFiles)
        Me.Controls.Add(Me.btnViewFolder)
        Me.Controls.Add(Me.ssProgress)
        Me.Controls.Add(Me.gbRequestMessage)
        Me.Controls.Add(Me.btnRequestFiles)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmFileReceive"
        Me.ShowInTaskbar = False
        Me.gbRequestMessage.ResumeLayout(false)
        Me.gbRequestMessage.PerformLayout
        Me.ssProgress.ResumeLayout(false)
        Me.ssProgress.PerformLayout
        Me.gbReceivedFiles.ResumeLayout(false)
        Me.gbReceivedFiles.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents lvFilesReceived As frmFileReceive.DoubleBufferedListView
    Friend WithEvents btnViewFolder As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents colUserName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnRequestFiles As System.Windows.Forms.Button
    Friend WithEvents gbRequestMessage As System.Windows.Forms.GroupBox
    Friend WithEvents txtReqMessage As System.Windows.Forms.TextBox
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents tmrPoll As System.Windows.Forms.Timer
    Friend WithEvents ssProgress As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents gbReceivedFiles As System.Windows.Forms.GroupBox
    Friend WithEvents lnkDownloadDir As System.Windows.Forms.LinkLabel
    Friend WithEvents lblDownloadDir As System.Windows.Forms.Label
End Class
