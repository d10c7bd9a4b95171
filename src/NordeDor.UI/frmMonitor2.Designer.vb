Partial Public Class frmMonitor2

    ''' <summary>
    ''' Builds the monitor window: the header, the "initializing" panel shown while the first
    ''' workstation list loads, the thumbnail viewer with its workstation context menu, and the
    ''' timers. Plain layout, no resources.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.timerInitTimeout = New System.Windows.Forms.Timer(Me.components)
        Me.tmrAutoRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.detailTimer = New System.Windows.Forms.Timer(Me.components)
        Me.tmrInitialize = New System.Windows.Forms.Timer(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.WKS_NAME = New System.Windows.Forms.ColumnHeader()
        Me.WKS_STATE = New System.Windows.Forms.ColumnHeader()
        Me.DESCRIPTION = New System.Windows.Forms.ColumnHeader()
        Me.mnuAttention = New System.Windows.Forms.MenuItem("Lock screens")
        Me.mnuBlock = New System.Windows.Forms.MenuItem("Application blocking")
        Me.mnuURLFilter = New System.Windows.Forms.MenuItem("Web filtering")
        Me.MenuItem1 = New System.Windows.Forms.MenuItem("-")
        Me.mnuOpenApps = New System.Windows.Forms.MenuItem("Open applications")
        Me.mnuCloseApps = New System.Windows.Forms.MenuItem("Close applications")
        Me.mnuOpenURL = New System.Windows.Forms.MenuItem("Open web page")
        Me.MenuItem5 = New System.Windows.Forms.MenuItem("-")
        Me.mnuDirectSend = New System.Windows.Forms.MenuItem("Send files")
        Me.mnuDirectRequest = New System.Windows.Forms.MenuItem("Collect files")
        Me.MenuItem6 = New System.Windows.Forms.MenuItem("-")
        Me.mnuDetail = New System.Windows.Forms.MenuItem("Detailed screenshot")
        Me.mnuRefresh = New System.Windows.Forms.MenuItem("Refresh")
        Me.mnuShutdown = New System.Windows.Forms.MenuItem("Shut down")
        Me.ctxMnuItem = New System.Windows.Forms.ContextMenu(New System.Windows.Forms.MenuItem() {Me.mnuAttention, Me.mnuBlock, Me.mnuURLFilter, Me.MenuItem1, Me.mnuOpenApps, Me.mnuCloseApps, Me.mnuOpenURL, Me.MenuItem5, Me.mnuDirectSend, Me.mnuDirectRequest, Me.MenuItem6, Me.mnuDetail, Me.mnuRefresh, Me.mnuShutdown})
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.pnlThumbnailViewer = New System.Windows.Forms.Panel()
        Me.viewer = New NordeDor.ElviLio.Monitor.ImageViewer()
        Me.pnlInit = New System.Windows.Forms.Panel()
        Me.lblInitializing = New System.Windows.Forms.Label()
        Me.pbInitialize = New System.Windows.Forms.ProgressBar()
        Me.pnlThumbnailViewer.SuspendLayout()
        Me.pnlInit.SuspendLayout()
        Me.SuspendLayout()
        Me.timerInitTimeout.Interval = 45000
        Me.tmrAutoRefresh.Interval = 60000
        Me.detailTimer.Interval = 30000
        Me.tmrInitialize.Interval = 1000
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.WKS_NAME.Text = "Workstation"
        Me.WKS_STATE.Text = "State"
        Me.DESCRIPTION.Text = "Description"
        Me.mnuAttention.Name = "mnuAttention"
        Me.mnuBlock.Name = "mnuBlock"
        Me.mnuURLFilter.Name = "mnuURLFilter"
        Me.mnuOpenApps.Name = "mnuOpenApps"
        Me.mnuCloseApps.Name = "mnuCloseApps"
        Me.mnuOpenURL.Name = "mnuOpenURL"
        Me.mnuDirectSend.Name = "mnuDirectSend"
        Me.mnuDirectRequest.Name = "mnuDirectRequest"
        Me.mnuDetail.Name = "mnuDetail"
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuShutdown.Name = "mnuShutdown"
        Me.lblHeader.BackColor = System.Drawing.SystemColors.Window
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeader.Height = 24
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.viewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.viewer.Name = "viewer"
        Me.pnlThumbnailViewer.Controls.Add(Me.viewer)
        Me.pnlThumbnailViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlThumbnailViewer.Name = "pnlThumbnailViewer"
        Me.lblInitializing.Location = New System.Drawing.Point(10, 10)
        Me.lblInitializing.Size = New System.Drawing.Size(280, 20)
        Me.lblInitializing.Name = "lblInitializing"
        Me.lblInitializing.Text = "Initializing monitoring..."
        Me.pbInitialize.Location = New System.Drawing.Point(10, 36)
        Me.pbInitialize.Size = New System.Drawing.Size(280, 18)
        Me.pbInitialize.Name = "pbInitialize"
        Me.pnlInit.Controls.Add(Me.lblInitializing)
        Me.pnlInit.Controls.Add(Me.pbInitialize)
        Me.pnlInit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlInit.Size = New System.Drawing.Size(300, 66)
        Me.pnlInit.Location = New System.Drawing.Point(250, 200)
        Me.pnlInit.Name = "pnlInit"
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.pnlInit)
        Me.Controls.Add(Me.pnlThumbnailViewer)
        Me.Controls.Add(Me.lblHeader)
        Me.Name = "frmMonitor2"
        Me.Text = "Monitor"
        Me.pnlInit.BringToFront()
        Me.pnlThumbnailViewer.ResumeLayout(False)
        Me.pnlInit.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
