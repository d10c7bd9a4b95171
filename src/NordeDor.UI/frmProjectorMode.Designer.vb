Partial Class frmProjectorMode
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

   Friend WithEvents Inboxes As ElviLio.Controls.WPFInbox
   Friend WithEvents wpfHost As ElviLio.Controls.NordeDorElementHost
   Friend WithEvents tmrScreens As System.Windows.Forms.Timer
   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProjectorMode))
      Me.tmrScreens = New System.Windows.Forms.Timer(Me.components)
      Me.wpfHost = New ElviLio.Controls.NordeDorElementHost()
      Me.SuspendLayout()
      '
      'tmrScreens
      '
      Me.tmrScreens.Interval = 500
      '
      'wpfHost
      '
      Me.wpfHost.Inbox = Nothing
      resources.ApplyResources(Me.wpfHost, "wpfHost")
      Me.wpfHost.Name = "wpfHost"
      Me.wpfHost.Child = Nothing
      '
      'frmProjectorMode
      '
      resources.ApplyResources(Me, "$this")
      Me.ControlBox = False
      Me.Controls.Add(Me.wpfHost)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "frmProjectorMode"
      Me.ShowInTaskbar = False
      Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
      Me.ResumeLayout(False)

   End Sub

End Class
