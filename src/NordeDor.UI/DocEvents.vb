''' <summary>
''' Follows the active MDI notebook and re-raises its page events. Handlers are attached to only one
''' document at a time.
''' </summary>
Public Class DocEvents
    Public Event ActiveDocChanged()
    Public Event PanelAdded()
    Public Event PanelRemoved()
    Private CurrentDoc As frmDocument
    Private LastPanelCount As Integer
    ''' <summary>
    ''' Old handlers are removed before new ones are attached, so a previous document can no longer
    ''' raise events here.
    ''' </summary>
    Private Sub ActiveMDIDocChanged(ByVal Sender As Object, ByVal e As EventArgs)
        CleanUpCurrentDocHandlers()
        CheckActiveDoc()
        RaiseEvent ActiveDocChanged()
    End Sub
    Private Sub UpdateCurrentDocAndHandlers(newDoc As frmDocument)
        CurrentDoc = newDoc
        AddHandler CurrentDoc.Inboxes.PageAdded, AddressOf PageAdded
        AddHandler CurrentDoc.Inboxes.PageChanged, AddressOf PageChanged
        AddHandler CurrentDoc.Inboxes.dScroll.SpecialPaste, AddressOf SpecialPaste
        LastPanelCount = CurrentDoc.Inboxes.dScroll.PageCount
    End Sub
    ''' <summary>
    ''' When the active child is not a notebook, no handlers stay attached and CurrentDoc keeps its
    ''' previous value.
    ''' </summary>
    Private Sub CheckActiveDoc()
        Dim activeFrm As Form = mdiNORDEDOR.Instance.ActiveMdiChild
        If activeFrm IsNot Nothing Then

            If TypeOf activeFrm Is frmDocument Then
                UpdateCurrentDocAndHandlers(DirectCast(activeFrm, frmDocument))
            End If
        End If
    End Sub
    Private Sub CleanUpCurrentDocHandlers()
        If CurrentDoc IsNot Nothing Then
            RemoveHandler CurrentDoc.Inboxes.PageAdded, AddressOf PageAdded
            RemoveHandler CurrentDoc.Inboxes.PageChanged, AddressOf PageChanged
            RemoveHandler CurrentDoc.Inboxes.dScroll.SpecialPaste, AddressOf SpecialPaste
            LastPanelCount = 0
        End If
    End Sub
    Private Sub PageAdded(ByVal CurPage As Integer, ByVal TotalPage As Integer)
        RaiseEvent PanelAdded()
        LastPanelCount = TotalPage
    End Sub
    ''' <summary>
    ''' Compared with the count recorded at the last add, page change or document switch. This handler
    ''' then records the current count.
    ''' </summary>
    Private Sub PageChanged(ByVal CurPage As Integer, ByVal TotalPage As Integer)
        If LastPanelCount > TotalPage Then
            RaiseEvent PanelRemoved()
        End If
        LastPanelCount = TotalPage
    End Sub
    ''' <summary>
    ''' Reported as an addition, and LastPanelCount is updated to the current count.
    ''' </summary>
    Private Sub SpecialPaste()
        RaiseEvent PanelAdded()
        LastPanelCount = CurrentDoc.Inboxes.dScroll.PageCount
    End Sub
    ''' <summary>
    ''' Requires the main window to exist. CleanUp must be called to detach from it.
    ''' </summary>
    Public Sub New()
        AddHandler mdiNORDEDOR.Instance.MdiChildActivate, AddressOf ActiveMDIDocChanged
        CheckActiveDoc()
    End Sub
    Public Sub CleanUp()
        RemoveHandler mdiNORDEDOR.Instance.MdiChildActivate, AddressOf ActiveMDIDocChanged
        CleanUpCurrentDocHandlers()
        CurrentDoc = Nothing
    End Sub
End Class
