' Shows a dialog for picking a drawing colour and line thickness for the active document. Swatch
' clicks only preview the colour in pnlNew; OK, or a double-click on a swatch or the auto label,
' passes it to mdiNORDEDOR.Instance.setColor and closes the form. The trackbar and numeric box
' stay in step, and trackbar changes raise DrawingThickChanged, while Button2 re-raises the
' starting thickness. The shared instance is set on Load and cleared on Closed, and the active
' document's Moderator flag picks the default colour and whether the purple swatch shows.
Imports NordeDor.ElviLio.Controls

Public Class frmColorPicker

    Public Event DrawingThickChanged(ByVal ftSize As Integer)
    ''' <summary>
    ''' Thickness when the dialog opened, sent again by Button2 so listeners return to it.
    ''' </summary>
    Private mOldThick As Int32 = 2
    Private mThickness As Int32 = 2
    Private bModerator As Boolean = False

    ''' <summary>
    ''' Set in Load and cleared in Closed, so Instance is Nothing before the form loads and after it
    ''' closes.
    ''' </summary>
    Private Shared m_Instance As frmColorPicker = Nothing

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Seeds the preview and both thickness fields, then nests a 16x16 swatch inside lblAuto as its
    ''' first child, which setModerator later recolours through Controls(0).
    ''' </summary>
    Public Sub New(ByVal curColor As Color, ByVal curThick As Int32)
        InitializeComponent()
        pnlCurrent.BackColor = curColor
        mOldThick = curThick
        mThickness = curThick
        lblLine.Height = mThickness
        numThick.Text = mThickness
        TrackBar1.Value = mThickness

        Dim autoSwatch As New Panel
        With autoSwatch
            .Size = New Size(16, 16)
            .BackColor = Color.Black
            .Location = New Point(4, 4)
        End With
        lblAuto.Controls.Add(autoSwatch)
    End Sub

    Public Shared ReadOnly Property Instance() As frmColorPicker
        Get
            ' Return the instance
            Return m_Instance
        End Get
    End Property


    ''' <summary>
    ''' The setter sets the auto swatch to black with purple shown when true, or to blue with purple
    ''' hidden when false, matching the colour that lblAuto's click handlers preview.
    ''' </summary>
    Public Property setModerator() As Boolean
        Get
            Return bModerator
        End Get
        Set(ByVal value As Boolean)
            bModerator = value
            If bModerator Then
                CType(lblAuto.Controls(0), Panel).BackColor = pnlBlack.BackColor
                pnlPurple.Visible = True
            Else
                CType(lblAuto.Controls(0), Panel).BackColor = pnlBlue.BackColor
                pnlPurple.Visible = False
            End If
        End Set
    End Property


    ''' <summary>
    ''' The getter reads lblLine.Height rather than mThickness. Setting numThick.Value feeds
    ''' TrackBar1 through numThick_ValueChanged, so after Load this also raises DrawingThickChanged.
    ''' Values outside the trackbar or numeric box range throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Property setThickness() As Integer
        Get
            Return lblLine.Height
        End Get
        Set(ByVal value As Integer)
            mThickness = value
            lblLine.Height = value
            ' Centres the sample line on a point 10 px below the trackbar top. For value 6 that
            ' gives Top = TrackBar1.Top + 7, and for odd heights the fractional result is rounded
            ' when assigned to Top.
            lblLine.Top = TrackBar1.Top + 10 - lblLine.Height / 2
            numThick.Value = value
            TrackBar1.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Needs the active MDI child to be a frmDocument, because both casts below fail otherwise.
    ''' </summary>
    Private Sub frmColorPicker_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Instance = Me
        setModerator = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Moderator
        lblLine.Top = TrackBar1.Top + 10 - lblLine.Height / 2

        lblLine.BackColor = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.localTool.drawingColor
        ' Attached here rather than with Handles, so the constructor's TrackBar1.Value assignment
        ' raises no DrawingThickChanged.
        AddHandler TrackBar1.ValueChanged, AddressOf TrackBar1_ValueChanged
        ' Removed again in the Closed handler.
        AddHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow

        ' set the tooltip text
        SetColorToolTips()
    End Sub

    ''' <summary>
    ''' Gives each swatch a localized colour name as its tooltip.
    ''' </summary>
    Private Sub SetColorToolTips()
        Dim tt As New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlBlack, My.Resources.velravex.Black)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlBlue, My.Resources.velravex.Blue)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlGrey, My.Resources.velravex.Gray)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlSeaGreen, My.Resources.velravex.SeaGreen)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlSilver, My.Resources.velravex.Silver)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlWhite, My.Resources.velravex.White)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlLime, My.Resources.velravex.Lime)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlRed, My.Resources.velravex.Red)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlGreen, My.Resources.velravex.Green)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlMaroon, My.Resources.velravex.Maroon)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlBrown, My.Resources.velravex.Brown)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlTeal, My.Resources.velravex.Teal)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlOlive, My.Resources.velravex.Olive)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlOrange, My.Resources.velravex.Orange)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlFuscia, My.Resources.velravex.Fuchsia)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlAqua, My.Resources.velravex.Aqua)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlYellow, My.Resources.velravex.Yellow)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlGold, My.Resources.velravex.Gold)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlPurple, My.Resources.velravex.Purple)
        tt = New System.Windows.Forms.ToolTip
        tt.SetToolTip(pnlNavy, My.Resources.velravex.Navy)
    End Sub

    Private Sub frmColorPicker_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        m_Instance = Nothing
        ' Unsubscribing stops the long-lived MDI form from holding a reference to this closed
        ' dialog.
        RemoveHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
    End Sub

    ''' <summary>
    ''' A single click only previews the colour; nothing is applied until OK or a double-click.
    ''' </summary>
    Private Sub color_SingleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlBlue.Click, pnlRed.Click, pnlFuscia.Click, pnlAqua.Click, pnlLime.Click, pnlYellow.Click, pnlGrey.Click, pnlTeal.Click, pnlOlive.Click, pnlSilver.Click, pnlWhite.Click, pnlPurple.Click, pnlBlack.Click, pnlNavy.Click, pnlGreen.Click, pnlMaroon.Click, pnlSeaGreen.Click, pnlGold.Click, pnlOrange.Click, pnlBrown.Click
        pnlNew.BackColor = CType(sender, Panel).BackColor
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        setColor()
        Me.Close()
    End Sub

    ''' <summary>
    ''' A pnlNew still showing SystemColors.Control counts as no choice, so neither the MDI colour
    ''' nor the sample line changes.
    ''' </summary>
    Private Sub setColor()
        If Not pnlNew.BackColor.Equals(SystemColors.Control) Then

            mdiNORDEDOR.Instance.setColor(pnlNew.BackColor)
            lblLine.BackColor = pnlNew.BackColor
        End If

    End Sub
    ''' <summary>
    ''' Setting numThick.Value calls back into TrackBar1.Value with the same number, and the
    ''' trackbar raises ValueChanged only on a change, so the loop stops there.
    ''' </summary>
    Private Sub TrackBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        lblLine.Height = TrackBar1.Value
        lblLine.Top = TrackBar1.Top + 10 - lblLine.Height / 2
        numThick.Value = TrackBar1.Value
        mThickness = TrackBar1.Value
        Dim FormColor As mdiNORDEDOR = CType(Me.Owner, mdiNORDEDOR)
        RaiseEvent DrawingThickChanged(mThickness)
    End Sub
    Private Sub closewindow()
    End Sub

    ''' <summary>
    ''' Previews the default colour for the current role: black for moderators, blue otherwise.
    ''' </summary>
    Private Sub lblAuto_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblAuto.Click
        If bModerator Then
            pnlNew.BackColor = pnlBlack.BackColor
        Else
            pnlNew.BackColor = pnlBlue.BackColor
        End If
    End Sub

    ''' <summary>
    ''' Same choice as a single click, but applied at once before closing.
    ''' </summary>
    Private Sub lblAuto_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblAuto.DoubleClick
        If bModerator Then
            pnlNew.BackColor = pnlBlack.BackColor
        Else
            pnlNew.BackColor = pnlBlue.BackColor
        End If
        setColor()
        Me.Close()
    End Sub

    Private Sub lblAuto_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblAuto.MouseEnter
        lblAuto.BackColor = Color.Khaki
    End Sub

    Private Sub lblAuto_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblAuto.MouseLeave
        lblAuto.BackColor = SystemColors.Control
    End Sub


    Private Sub Color_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlBlue.DoubleClick, pnlRed.DoubleClick, pnlFuscia.DoubleClick, pnlAqua.DoubleClick, pnlLime.DoubleClick, pnlYellow.DoubleClick, pnlGrey.DoubleClick, pnlTeal.DoubleClick, pnlOlive.DoubleClick, pnlSilver.DoubleClick, pnlWhite.DoubleClick, pnlPurple.DoubleClick, pnlBlack.DoubleClick, pnlNavy.DoubleClick, pnlGreen.DoubleClick, pnlMaroon.DoubleClick, pnlSeaGreen.DoubleClick, pnlGold.DoubleClick, pnlOrange.DoubleClick, pnlBrown.DoubleClick
        pnlNew.BackColor = CType(sender, Panel).BackColor
        setColor()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel restores the opening thickness for listeners and applies no colour.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        RaiseEvent DrawingThickChanged(mOldThick)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Routes numeric edits through the trackbar so that only its handler updates the line and
    ''' raises the event.
    ''' </summary>
    Private Sub numThick_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numThick.ValueChanged
        TrackBar1.Value = numThick.Value
    End Sub

End Class
