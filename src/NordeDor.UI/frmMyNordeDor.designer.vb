<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMyNordeDor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMyNordeDor))
        Me.pnlWeb = New System.Windows.Forms.Panel()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.pnlSignOn = New System.Windows.Forms.Panel()
        Me.ehSignOn = New System.Windows.Forms.Integration.ElementHost()
        Me.WpfSignOn1 = New NordeDor.ElviLio.WPFUtilities.wpfSignOn()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnNewNB = New System.Windows.Forms.Button()
        Me.btnOpenNB = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.tRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.tPPt = New System.Windows.Forms.Timer(Me.components)
        Me.tmrError = New System.Windows.Forms.Timer(Me.components)
        Me.pnlWeb.SuspendLayout()
        Me.pnlSignOn.SuspendLayout()
        Me.headerPanel.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'pnlWeb
        '
        Me.pnlWeb.Controls.Add(Me.WebBrowser1)
        resources.ApplyResources(Me.pnlWeb, "pnlWeb")
        Me.pnlWeb.Name = "pnlWeb"
        '
        'WebBrowser1
        '
        resources.ApplyResources(Me.WebBrowser1, "WebBrowser1")
        Me.WebBrowser1.Name = "WebBrowser1"
        '
        'pnlSignOn
        '
        Me.pnlSignOn.BackColor = System.Drawing.Color.Transparent
        Me.pnlSignOn.Controls.Add(Me.ehSignOn)
        Me.pnlSignOn.Controls.Add(Me.headerPanel)
        resources.ApplyResources(Me.pnlSignOn, "pnlSignOn")
        Me.pnlSignOn.Name = "pnlSignOn"
        '
        'ehSignOn
        '
        Me.ehSignOn.BackColorTransparent = true
        resources.ApplyResources(Me.ehSignOn, "ehSignOn")
        Me.ehSignOn.Name = "ehSignOn"
        Me.ehSignOn.Child = Me.WpfSignOn1
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.Transparent
        Me.headerPanel.Controls.Add(Me.PictureBox5)
        Me.headerPanel.Controls.Add(Me.PictureBox4)
        Me.headerPanel.Controls.Add(Me.PictureBox3)
        Me.headerPanel.Controls.Add(Me.PictureBox2)
        Me.headerPanel.Controls.Add(Me.PictureBox1)
        Me.headerPanel.Controls.Add(Me.btnNewNB)
        Me.headerPanel.Controls.Add(Me.btnOpenNB)
        Me.headerPanel.Controls.Add(Me.btnHelp)
        resources.ApplyResources(Me.headerPanel, "headerPanel")
        Me.headerPanel.Name = "headerPanel"
        '
        'PictureBox5
        '
        resources.ApplyResources(Me.PictureBox5, "PictureBox5")
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.TabStop = false
        '
        'PictureBox4
        '
        resources.ApplyResources(Me.PictureBox4, "PictureBox4")
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.TabStop = false
        '
        'PictureBox3
        '
        resources.ApplyResources(Me.PictureBox3, "PictureBox3")
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabStop = false
        '
        'PictureBox2
        '
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = false
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = false
        '
        'btnNewNB
        '
        Me.btnNewNB.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnNewNB, "btnNewNB")
        Me.btnNewNB.FlatAppearance.BorderSize = 0
        Me.btnNewNB.Name = "btnNewNB"
        Me.btnNewNB.UseVisualStyleBackColor = false
        '
        'btnOpenNB
        '
        resources.ApplyResources(Me.btnOpenNB, "btnOpenNB")
        Me.btnOpenNB.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnOpenNB.FlatAppearance.BorderSize = 0
        Me.btnOpenNB.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btnOpenNB.FlatAppearance.MouseOverBackColor = System.Drawing.Color.White
        Me.btnOpenNB.Name = "btnOpenNB"
        Me.btnOpenNB.UseVisualStyleBackColor = true
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnHelp.FlatAppearance.BorderSize = 0
        Me.btnHelp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btnHelp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.White
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = true
        '
        'tRefresh
        '
        Me.tRefresh.Interval = 3000
        '
        'tPPt
        '
        Me.tPPt.Interval = 500
        '
        'tmrError
        '
        Me.tmrError.Interval = 1000
        '
        'frmMyNordeDor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = false
        Me.Controls.Add(Me.pnlSignOn)
        Me.Controls.Add(Me.pnlWeb)
        Me.DoubleBuffered = true
        Me.Name = "frmMyNordeDor"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.pnlWeb.ResumeLayout(false)
        Me.pnlSignOn.ResumeLayout(false)
        Me.headerPanel.ResumeLayout(false)
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents pnlWeb As System.Windows.Forms.Panel
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents pnlSignOn As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnOpenNB As System.Windows.Forms.Button
    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents btnNewNB As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents ehSignOn As System.Windows.Forms.Integration.ElementHost
    Friend WpfSignOn1 As NordeDor.ElviLio.WPFUtilities.wpfSignOn
    Friend WithEvents tRefresh As System.Windows.Forms.Timer
    Friend WithEvents tPPt As System.Windows.Forms.Timer
    Friend WithEvents tmrError As System.Windows.Forms.Timer

End Class
