''' <summary>
''' Dialog that clears the history of one panel, a range of panels or every panel in a document's
''' book. On load, both spinners are limited to the book's panel count and set to the active panel.
''' OK checks the range and lets CancelFromExistingAudio stop the action. It then makes each chosen
''' panel current, clears its history, returns to the panel that was active before and resets the
''' book's AudioID.
''' </summary>
Public Class frmClearPanelHistory
    Public document As frmDocument

    Public Sub New(doc As frmDocument)
        Me.document = doc
        InitializeComponent()
    End Sub

    Private Sub frmClearPanelHistory_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        nudFrom.Minimum = 1
        nudFrom.Maximum = document.Inboxes.dScroll.Book.Count

        nudTo.Minimum = 1
        nudTo.Maximum = document.Inboxes.dScroll.Book.Count

        nudFrom.Value = document.Inboxes.dScroll.activePage
        nudTo.Value = document.Inboxes.dScroll.activePage
    End Sub

    Private Function isValidRanges() As Boolean
        ' The order is checked only in range mode: From 5 with To 3 shows the message and leaves
        ' the dialog open, while From 3 with To 3 clears one panel.
        If Convert.ToInt32(nudFrom.Value) > Convert.ToInt32(nudTo.Value) And rdButtonRange.Checked Then
            MessageBox.Show(String.Format(My.Resources.velravex.InvalidPanelRange), My.Resources.Resources.NordeDor)
            Return False
        End If

        Return True
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If Not isValidRanges() Then
            Return
        End If

        ' When this returns True, nothing is cleared and the dialog stays open.
        If document.CancelFromExistingAudio() Then
            Return
        End If

        Dim activePanel As Integer = document.Inboxes.dScroll.activePage
        Dim fromIndex As Integer
        Dim toIndex As Integer
        If rbtnAllPanels.Checked Then
            fromIndex = 1
            toIndex = document.Inboxes.dScroll.Book.Count
        Else
            fromIndex = Convert.ToInt32(nudFrom.Value)
            toIndex = Convert.ToInt32(nudTo.Value)
        End If

        ' The active child's filmstrip ignores layout changes while each panel is jumped to in
        ' turn.
        DirectCast(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).MyFilmStrip.ignoreLayoutChanges = True
        For i As Integer = fromIndex To toIndex
            document.jumpToPanel(i)
            document.Inboxes.ClearPanelHistory()
        Next
        DirectCast(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).MyFilmStrip.ignoreLayoutChanges = False
        document.jumpToPanel(activePanel)

        If document.Inboxes.dScroll.Book.AudioID <> Guid.Empty Then
            document.Inboxes.dScroll.Book.AudioID = Guid.Empty
        End If

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The spinners can only be edited in range mode.
    ''' </summary>
    Private Sub rdButtonRange_CheckedChanged(sender As Object, e As EventArgs) Handles rdButtonRange.CheckedChanged
        If rdButtonRange.Checked Then
            nudFrom.Enabled = True
            nudTo.Enabled = True
        Else
            nudFrom.Enabled = False
            nudTo.Enabled = False
        End If
    End Sub

End Class
