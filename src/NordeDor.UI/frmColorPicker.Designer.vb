<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColorPicker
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmColorPicker))
        Me.pnlBlue = New System.Windows.Forms.Panel()
        Me.pnlRed = New System.Windows.Forms.Panel()
        Me.pnlFuscia = New System.Windows.Forms.Panel()
        Me.pnlAqua = New System.Windows.Forms.Panel()
        Me.pnlLime = New System.Windows.Forms.Panel()
        Me.pnlYellow = New System.Windows.Forms.Panel()
        Me.pnlGrey = New System.Windows.Forms.Panel()
        Me.pnlTeal = New System.Windows.Forms.Panel()
        Me.pnlOlive = New System.Windows.Forms.Panel()
        Me.pnlSilver = New System.Windows.Forms.Panel()
        Me.pnlWhite = New System.Windows.Forms.Panel()
        Me.pnlPurple = New System.Windows.Forms.Panel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.numThick = New System.Windows.Forms.NumericUpDown()
        Me.lblLine = New System.Windows.Forms.Label()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.pnlBlack = New System.Windows.Forms.Panel()
        Me.pnlNavy = New System.Windows.Forms.Panel()
        Me.pnlGreen = New System.Windows.Forms.Panel()
        Me.pnlMaroon = New System.Windows.Forms.Panel()
        Me.pnlNew = New System.Windows.Forms.Panel()
        Me.pnlCurrent = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblAuto = New System.Windows.Forms.Label()
        Me.pnlSeaGreen = New System.Windows.Forms.Panel()
        Me.pnlGold = New System.Windows.Forms.Panel()
        Me.pnlOrange = New System.Windows.Forms.Panel()
        Me.pnlBrown = New System.Windows.Forms.Panel()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numThick, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBlue
        '
        resources.ApplyResources(Me.pnlBlue, "pnlBlue")
        Me.pnlBlue.BackColor = System.Drawing.Color.Blue
        Me.pnlBlue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBlue.Name = "pnlBlue"
        '
        'pnlRed
        '
        resources.ApplyResources(Me.pnlRed, "pnlRed")
        Me.pnlRed.BackColor = System.Drawing.Color.Red
        Me.pnlRed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlRed.Name = "pnlRed"
        '
        'pnlFuscia
        '
        resources.ApplyResources(Me.pnlFuscia, "pnlFuscia")
        Me.pnlFuscia.BackColor = System.Drawing.Color.Fuchsia
        Me.pnlFuscia.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlFuscia.Name = "pnlFuscia"
        '
        'pnlAqua
        '
        resources.ApplyResources(Me.pnlAqua, "pnlAqua")
        Me.pnlAqua.BackColor = System.Drawing.Color.Aqua
        Me.pnlAqua.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlAqua.Name = "pnlAqua"
        '
        'pnlLime
        '
        resources.ApplyResources(Me.pnlLime, "pnlLime")
        Me.pnlLime.BackColor = System.Drawing.Color.Lime
        Me.pnlLime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLime.Name = "pnlLime"
        '
        'pnlYellow
        '
        resources.ApplyResources(Me.pnlYellow, "pnlYellow")
        Me.pnlYellow.BackColor = System.Drawing.Color.Yellow
        Me.pnlYellow.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlYellow.Name = "pnlYellow"
        '
        'pnlGrey
        '
        resources.ApplyResources(Me.pnlGrey, "pnlGrey")
        Me.pnlGrey.BackColor = System.Drawing.Color.Gray
        Me.pnlGrey.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlGrey.Name = "pnlGrey"
        '
        'pnlTeal
        '
        resources.ApplyResources(Me.pnlTeal, "pnlTeal")
        Me.pnlTeal.BackColor = System.Drawing.Color.Teal
        Me.pnlTeal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlTeal.Name = "pnlTeal"
        '
        'pnlOlive
        '
        resources.ApplyResources(Me.pnlOlive, "pnlOlive")
        Me.pnlOlive.BackColor = System.Drawing.Color.Olive
        Me.pnlOlive.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlOlive.Name = "pnlOlive"
        '
        'pnlSilver
        '
        resources.ApplyResources(Me.pnlSilver, "pnlSilver")
        Me.pnlSilver.BackColor = System.Drawing.Color.Silver
        Me.pnlSilver.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlSilver.Name = "pnlSilver"
        '
        'pnlWhite
        '
        resources.ApplyResources(Me.pnlWhite, "pnlWhite")
        Me.pnlWhite.BackColor = System.Drawing.Color.White
        Me.pnlWhite.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlWhite.Name = "pnlWhite"
        '
        'pnlPurple
        '
        resources.ApplyResources(Me.pnlPurple, "pnlPurple")
        Me.pnlPurple.BackColor = System.Drawing.Color.Purple
        Me.pnlPurple.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlPurple.Name = "pnlPurple"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Name = "Button2"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.numThick)
        Me.GroupBox2.Controls.Add(Me.lblLine)
        Me.GroupBox2.Controls.Add(Me.TrackBar1)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'numThick
        '
        resources.ApplyResources(Me.numThick, "numThick")
        Me.numThick.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.numThick.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numThick.Name = "numThick"
        Me.numThick.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblLine
        '
        resources.ApplyResources(Me.lblLine, "lblLine")
        Me.lblLine.BackColor = System.Drawing.Color.Black
        Me.lblLine.Name = "lblLine"
        '
        'TrackBar1
        '
        resources.ApplyResources(Me.TrackBar1, "TrackBar1")
        Me.TrackBar1.LargeChange = 4
        Me.TrackBar1.Maximum = 31
        Me.TrackBar1.Minimum = 1
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.TickFrequency = 3
        Me.TrackBar1.Value = 1
        '
        'pnlBlack
        '
        resources.ApplyResources(Me.pnlBlack, "pnlBlack")
        Me.pnlBlack.BackColor = System.Drawing.Color.Black
        Me.pnlBlack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBlack.Name = "pnlBlack"
        '
        'pnlNavy
        '
        resources.ApplyResources(Me.pnlNavy, "pnlNavy")
        Me.pnlNavy.BackColor = System.Drawing.Color.Navy
        Me.pnlNavy.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlNavy.Name = "pnlNavy"
        '
        'pnlGreen
        '
        resources.ApplyResources(Me.pnlGreen, "pnlGreen")
        Me.pnlGreen.BackColor = System.Drawing.Color.Green
        Me.pnlGreen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlGreen.Name = "pnlGreen"
        '
        'pnlMaroon
        '
        resources.ApplyResources(Me.pnlMaroon, "pnlMaroon")
        Me.pnlMaroon.BackColor = System.Drawing.Color.Maroon
        Me.pnlMaroon.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMaroon.Name = "pnlMaroon"
        '
        'pnlNew
        '
        resources.ApplyResources(Me.pnlNew, "pnlNew")
        Me.pnlNew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNew.Name = "pnlNew"
        '
        'pnlCurrent
        '
        resources.ApplyResources(Me.pnlCurrent, "pnlCurrent")
        Me.pnlCurrent.BackColor = System.Drawing.Color.Black
        Me.pnlCurrent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCurrent.Name = "pnlCurrent"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'lblAuto
        '
        resources.ApplyResources(Me.lblAuto, "lblAuto")
        Me.lblAuto.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAuto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAuto.Name = "lblAuto"
        '
        'pnlSeaGreen
        '
        resources.ApplyResources(Me.pnlSeaGreen, "pnlSeaGreen")
        Me.pnlSeaGreen.BackColor = System.Drawing.Color.SeaGreen
        Me.pnlSeaGreen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlSeaGreen.Name = "pnlSeaGreen"
        '
        'pnlGold
        '
        resources.ApplyResources(Me.pnlGold, "pnlGold")
        Me.pnlGold.BackColor = System.Drawing.Color.Gold
        Me.pnlGold.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlGold.Name = "pnlGold"
        '
        'pnlOrange
        '
        resources.ApplyResources(Me.pnlOrange, "pnlOrange")
        Me.pnlOrange.BackColor = System.Drawing.Color.Orange
        Me.pnlOrange.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlOrange.Name = "pnlOrange"
        '
        'pnlBrown
        '
        resources.ApplyResources(Me.pnlBrown, "pnlBrown")
        Me.pnlBrown.BackColor = System.Drawing.Color.SaddleBrown
        Me.pnlBrown.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBrown.Name = "pnlBrown"
        '
        'frmColorPicker
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.Button2
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlSeaGreen)
        Me.Controls.Add(Me.pnlGold)
        Me.Controls.Add(Me.pnlOrange)
        Me.Controls.Add(Me.pnlBrown)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.pnlCurrent)
        Me.Controls.Add(Me.pnlNew)
        Me.Controls.Add(Me.pnlMaroon)
        Me.Controls.Add(Me.pnlGreen)
        Me.Controls.Add(Me.pnlNavy)
        Me.Controls.Add(Me.pnlBlack)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.pnlPurple)
        Me.Controls.Add(Me.pnlWhite)
        Me.Controls.Add(Me.pnlSilver)
        Me.Controls.Add(Me.pnlOlive)
        Me.Controls.Add(Me.pnlTeal)
        Me.Controls.Add(Me.pnlGrey)
        Me.Controls.Add(Me.pnlYellow)
        Me.Controls.Add(Me.pnlLime)
        Me.Controls.Add(Me.pnlAqua)
        Me.Controls.Add(Me.pnlFuscia)
        Me.Controls.Add(Me.pnlRed)
        Me.Controls.Add(Me.pnlBlue)
        Me.Controls.Add(Me.lblAuto)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColorPicker"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numThick, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlBlue As System.Windows.Forms.Panel
    Friend WithEvents pnlRed As System.Windows.Forms.Panel
    Friend WithEvents pnlFuscia As System.Windows.Forms.Panel
    Friend WithEvents pnlAqua As System.Windows.Forms.Panel
    Friend WithEvents pnlLime As System.Windows.Forms.Panel
    Friend WithEvents pnlYellow As System.Windows.Forms.Panel
    Friend WithEvents pnlGrey As System.Windows.Forms.Panel
    Friend WithEvents pnlTeal As System.Windows.Forms.Panel
    Friend WithEvents pnlOlive As System.Windows.Forms.Panel
    Friend WithEvents pnlSilver As System.Windows.Forms.Panel
    Friend WithEvents pnlWhite As System.Windows.Forms.Panel
    Friend WithEvents pnlPurple As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents pnlBlack As System.Windows.Forms.Panel
    Friend WithEvents pnlNavy As System.Windows.Forms.Panel
    Friend WithEvents pnlGreen As System.Windows.Forms.Panel
    Friend WithEvents pnlMaroon As System.Windows.Forms.Panel
    Friend WithEvents pnlNew As System.Windows.Forms.Panel
    Friend WithEvents pnlCurrent As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Friend WithEvents numThick As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblAuto As System.Windows.Forms.Label
    Friend WithEvents pnlSeaGreen As System.Windows.Forms.Panel
    Friend WithEvents pnlGold As System.Windows.Forms.Panel
    Friend WithEvents pnlOrange As System.Windows.Forms.Panel
    Friend WithEvents pnlBrown As System.Windows.Forms.Panel
End Class
