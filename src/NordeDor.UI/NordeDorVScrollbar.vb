''' <summary>
''' The notebook's vertical navigation bar: a scroll bar over the panels with buttons for the
''' first and previous panel (top) and, at the bottom, next and last panel, next animation, append
''' a blank or a prepared panel, synchronize and automatic synchronization. Each button raises its
''' event; the notebook window decides what it does and which buttons are enabled.
''' </summary>
Public Class NordeDorVScrollbar
    Inherits UserControl

    Public Event NavFirst()
    Public Event NavPrev()
    Public Event NavNext()
    Public Event NavLast()
    Public Event AppendBlank()
    Public Event AppendPrepared()
    Public Event Sync()
    Public Event AutoSynchChanged(ByVal synchVal As Boolean)
    Public Event NextAnimation()
    Public Shadows Event Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs)

    Private WithEvents scrBar As New VScrollBar With {.Dock = DockStyle.Fill}
    Private WithEvents btnFirst As Button = NewButton("«", "First panel")
    Private WithEvents btnPrev As Button = NewButton("‹", "Previous panel")
    Private WithEvents btnNext As Button = NewButton("›", "Next panel")
    Private WithEvents btnLast As Button = NewButton("»", "Last panel")
    Private WithEvents btnNextAnimation As Button = NewButton("▶", "Next animation")
    Private WithEvents btnAppendBlank As Button = NewButton("+", "Append a blank panel")
    Private WithEvents btnAppendPrepared As Button = NewButton("P", "Append the next prepared panel")
    Private WithEvents btnSync As Button = NewButton("S", "Synchronize")
    Private WithEvents chkAutoSync As New CheckBox With {.Appearance = Appearance.Button, .Dock = DockStyle.Bottom, .Height = 22, .Text = "A", .TextAlign = ContentAlignment.MiddleCenter}
    Private ReadOnly tips As New ToolTip()
    Private m_settingAutoSync As Boolean = False

    Private Shared Function NewButton(ByVal glyph As String, ByVal tip As String) As Button
        Return New Button With {.Text = glyph, .Tag = tip, .Height = 22, .FlatStyle = FlatStyle.Flat, .Margin = Padding.Empty}
    End Function

    Public Sub New()
        SuspendLayout()
        ' Added in reverse of their stacking order: the last docked control sits nearest the edge.
        Controls.Add(scrBar)
        For Each b As Control In New Control() {btnPrev, btnFirst}
            b.Dock = DockStyle.Top
            Controls.Add(b)
        Next
        For Each b As Control In New Control() {btnNext, btnLast, btnNextAnimation, btnAppendBlank, btnAppendPrepared, btnSync, chkAutoSync}
            b.Dock = DockStyle.Bottom
            Controls.Add(b)
        Next
        For Each b As Button In New Button() {btnFirst, btnPrev, btnNext, btnLast, btnNextAnimation, btnAppendBlank, btnAppendPrepared, btnSync}
            tips.SetToolTip(b, CStr(b.Tag))
        Next
        tips.SetToolTip(chkAutoSync, "Synchronize automatically")
        Width = 22
        ResumeLayout(False)
    End Sub

#Region "Buttons"
    Public Property FirstEnabled As Boolean
        Get
            Return btnFirst.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnFirst.Enabled = value
        End Set
    End Property

    Public Property PrevEnabled As Boolean
        Get
            Return btnPrev.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnPrev.Enabled = value
        End Set
    End Property

    Public Property NextEnabled As Boolean
        Get
            Return btnNext.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnNext.Enabled = value
        End Set
    End Property

    Public Property LastEnabled As Boolean
        Get
            Return btnLast.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnLast.Enabled = value
        End Set
    End Property

    Public Property NextAnimationEnabled As Boolean
        Get
            Return btnNextAnimation.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnNextAnimation.Enabled = value
        End Set
    End Property

    Public Property AppendBlankEnabled As Boolean
        Get
            Return btnAppendBlank.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnAppendBlank.Enabled = value
        End Set
    End Property

    Public Property AppendPreparedEnabled As Boolean
        Get
            Return btnAppendPrepared.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnAppendPrepared.Enabled = value
        End Set
    End Property

    Public Property SynchEnabled As Boolean
        Get
            Return btnSync.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnSync.Enabled = value
        End Set
    End Property

    Public Property AutoSynchEnabled As Boolean
        Get
            Return chkAutoSync.Enabled
        End Get
        Set(ByVal value As Boolean)
            chkAutoSync.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' The page shown is the one the class is synchronized to; the sync button shows it pressed.
    ''' </summary>
    Public Property IsSynched As Boolean
        Get
            Return btnSync.FlatStyle = FlatStyle.Standard
        End Get
        Set(ByVal value As Boolean)
            btnSync.FlatStyle = If(value, FlatStyle.Standard, FlatStyle.Flat)
        End Set
    End Property

    ''' <summary>
    ''' Setting this shows the state without raising AutoSynchChanged.
    ''' </summary>
    Public Property IsAutoSynched As Boolean
        Get
            Return chkAutoSync.Checked
        End Get
        Set(ByVal value As Boolean)
            m_settingAutoSync = True
            chkAutoSync.Checked = value
            m_settingAutoSync = False
        End Set
    End Property

    Private Sub btnFirst_Click(sender As Object, e As EventArgs) Handles btnFirst.Click
        RaiseEvent NavFirst()
    End Sub

    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        RaiseEvent NavPrev()
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        RaiseEvent NavNext()
    End Sub

    Private Sub btnLast_Click(sender As Object, e As EventArgs) Handles btnLast.Click
        RaiseEvent NavLast()
    End Sub

    Private Sub btnNextAnimation_Click(sender As Object, e As EventArgs) Handles btnNextAnimation.Click
        RaiseEvent NextAnimation()
    End Sub

    Private Sub btnAppendBlank_Click(sender As Object, e As EventArgs) Handles btnAppendBlank.Click
        RaiseEvent AppendBlank()
    End Sub

    Private Sub btnAppendPrepared_Click(sender As Object, e As EventArgs) Handles btnAppendPrepared.Click
        RaiseEvent AppendPrepared()
    End Sub

    Private Sub btnSync_Click(sender As Object, e As EventArgs) Handles btnSync.Click
        RaiseEvent Sync()
    End Sub

    Private Sub chkAutoSync_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoSync.CheckedChanged
        If Not m_settingAutoSync Then RaiseEvent AutoSynchChanged(chkAutoSync.Checked)
    End Sub
#End Region

#Region "Scroll bar"
    Public Property ScrollbarEnabled As Boolean
        Get
            Return scrBar.Enabled
        End Get
        Set(ByVal value As Boolean)
            scrBar.Enabled = value
        End Set
    End Property

    Public Property Value As Integer
        Get
            Return scrBar.Value
        End Get
        Set(ByVal value As Integer)
            scrBar.Value = Math.Max(scrBar.Minimum, Math.Min(value, scrBar.Maximum))
        End Set
    End Property

    Public Property Minimum As Integer
        Get
            Return scrBar.Minimum
        End Get
        Set(ByVal value As Integer)
            scrBar.Minimum = value
        End Set
    End Property

    Public Property Maximum As Integer
        Get
            Return scrBar.Maximum
        End Get
        Set(ByVal value As Integer)
            scrBar.Maximum = value
        End Set
    End Property

    Public Property LargeChange As Integer
        Get
            Return scrBar.LargeChange
        End Get
        Set(ByVal value As Integer)
            scrBar.LargeChange = value
        End Set
    End Property

    Public Property SmallChange As Integer
        Get
            Return scrBar.SmallChange
        End Get
        Set(ByVal value As Integer)
            scrBar.SmallChange = value
        End Set
    End Property

    ''' <summary>
    ''' The scroll bar's Scroll, with this control as sender; a handler may change e.NewValue.
    ''' </summary>
    Private Sub scrBar_Scroll(sender As Object, e As ScrollEventArgs) Handles scrBar.Scroll
        RaiseEvent Scroll(Me, e)
    End Sub
#End Region

End Class
