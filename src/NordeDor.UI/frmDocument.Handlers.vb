Imports NordeDor.ElviLio.Controls

Partial Public Class frmDocument

    ''' <summary>
    ''' Joins the notebook's inbox, its scroll bars and the shared pen-inversion event to this
    ''' window's handlers (the handlers carry no Handles clause). RemoveHandlers undoes exactly this.
    ''' </summary>
    Private Sub AddHandlers()
        AddHandler Inboxes.PageChanged, AddressOf Inboxes_PageChanged
        AddHandler Inboxes.PageChanging, AddressOf Inboxes_PageChanging
        AddHandler Inboxes.PageAdded, AddressOf Inboxes_PageAdded
        AddHandler Inboxes.AddPageToSession, AddressOf Inboxes_AddPageToSession
        AddHandler Inboxes.RequestInsertBackground, AddressOf Inboxes_RequestInsertBackground
        AddHandler Inboxes.RequestImageFromServer, AddressOf Inboxes_RequestImageFromServer
        AddHandler Inboxes.GotFocus, AddressOf Inboxes_GotFocus
        AddHandler Inboxes.NewObject, AddressOf Inboxes_NewObject
        AddHandler Inboxes.NewObjects, AddressOf Inboxes_NewObjects
        AddHandler Inboxes.NewCommand, AddressOf Inboxes_NewCommand
        AddHandler Inboxes.cmRefreshClicked, AddressOf Inboxes_cmRefreshClicked
        AddHandler Inboxes.RichTextFontChanged, AddressOf Inboxes_RichTextFontChanged
        AddHandler Inboxes.SetTextBarVisible, AddressOf Inboxes_SetTextBarVisible
        AddHandler Inboxes.SetEmbeddedPollBarVisible, AddressOf Inboxes_SetEmbeddedPollVisible
        AddHandler Inboxes.WebPanelVisibleChanged, AddressOf Inboxes_WebPanelVisibleChanged
        AddHandler Inboxes.Modified, AddressOf Inboxes_Modified
        AddHandler Inboxes.ToolChanged, AddressOf Inboxes_ToolChanged
        AddHandler Inboxes.SelectedChanged, AddressOf Inboxes_SelectedChanged
        AddHandler Inboxes.LostNode, AddressOf Inboxes_LostNode
        AddHandler Inboxes.RichTextBox_GotFocus, AddressOf Inboxes_RichTextBox_GotFocus
        AddHandler Inboxes.NextAnimationEnabledChanged, AddressOf Inboxes_NextAnimationEnabledChanged
        AddHandler Inboxes.PreviewAnimationEnabledChanged, AddressOf Inboxes_PreviewAnimationEnabledChanged
        AddHandler Inboxes.SelectionContainsAnimatableChanged, AddressOf Inboxes_SelectionContainsAnimatableChanged
        AddHandler Inboxes.RequestExitPreviewAnimation, AddressOf Inboxes_RequestExitPreviewAnimation
        AddHandler Inboxes.InboxBackgroundChanged, AddressOf Inboxes_BackgroundChanged
        AddHandler Inboxes.RequestInboxDeletePanel, AddressOf Inboxes_RequestDeletePanel
        AddHandler Inboxes.editLabel, AddressOf Inboxes_editLabel
        AddHandler Inboxes.AnimationListChanged, AddressOf UpdateAnimationTimeline
        AddHandler Inboxes.EditPollRequested, AddressOf InboxEmbeddedPoll_Edit
        AddHandler Inboxes.LaunchPollRequested, New WPFInbox.LaunchPollDelegate(AddressOf InboxEmbeddedPoll_Launch)
        AddHandler WPFInbox.PenInversionChanged, AddressOf Inboxes_PenInversionChanged

        AddHandler d_VerticalScroll.NavFirst, AddressOf d_VerticalScroll_NavFirst
        AddHandler d_VerticalScroll.NavPrev, AddressOf d_VerticalScroll_NavPrev
        AddHandler d_VerticalScroll.NavNext, AddressOf d_VerticalScroll_NavNext
        AddHandler d_VerticalScroll.NavLast, AddressOf d_VerticalScroll_NavLast
        AddHandler d_VerticalScroll.AppendBlank, AddressOf d_VerticalScroll_AppendBlank
        AddHandler d_VerticalScroll.AppendPrepared, AddressOf d_VerticalScroll_AppendPrepared
        AddHandler d_VerticalScroll.Sync, AddressOf d_VerticalScroll_Sync
        AddHandler d_VerticalScroll.AutoSynchChanged, AddressOf d_VerticalScroll_AutoSynchChanged
        AddHandler d_VerticalScroll.NextAnimation, AddressOf AdvanceAnimation
        AddHandler d_VerticalScroll.Scroll, AddressOf VerticalScroll_Scroll
        AddHandler d_HorizontalScroll.Scroll, AddressOf HorizontalScroll_Scroll
    End Sub

    Private Sub RemoveHandlers()
        If Inboxes IsNot Nothing Then
            RemoveHandler Inboxes.PageChanged, AddressOf Inboxes_PageChanged
            RemoveHandler Inboxes.PageChanging, AddressOf Inboxes_PageChanging
            RemoveHandler Inboxes.PageAdded, AddressOf Inboxes_PageAdded
            RemoveHandler Inboxes.AddPageToSession, AddressOf Inboxes_AddPageToSession
            RemoveHandler Inboxes.RequestInsertBackground, AddressOf Inboxes_RequestInsertBackground
            RemoveHandler Inboxes.RequestImageFromServer, AddressOf Inboxes_RequestImageFromServer
            RemoveHandler Inboxes.GotFocus, AddressOf Inboxes_GotFocus
            RemoveHandler Inboxes.NewObject, AddressOf Inboxes_NewObject
            RemoveHandler Inboxes.NewObjects, AddressOf Inboxes_NewObjects
            RemoveHandler Inboxes.NewCommand, AddressOf Inboxes_NewCommand
            RemoveHandler Inboxes.cmRefreshClicked, AddressOf Inboxes_cmRefreshClicked
            RemoveHandler Inboxes.RichTextFontChanged, AddressOf Inboxes_RichTextFontChanged
            RemoveHandler Inboxes.SetTextBarVisible, AddressOf Inboxes_SetTextBarVisible
            RemoveHandler Inboxes.SetEmbeddedPollBarVisible, AddressOf Inboxes_SetEmbeddedPollVisible
            RemoveHandler Inboxes.WebPanelVisibleChanged, AddressOf Inboxes_WebPanelVisibleChanged
            RemoveHandler Inboxes.Modified, AddressOf Inboxes_Modified
            RemoveHandler Inboxes.ToolChanged, AddressOf Inboxes_ToolChanged
            RemoveHandler Inboxes.SelectedChanged, AddressOf Inboxes_SelectedChanged
            RemoveHandler Inboxes.LostNode, AddressOf Inboxes_LostNode
            RemoveHandler Inboxes.RichTextBox_GotFocus, AddressOf Inboxes_RichTextBox_GotFocus
            RemoveHandler Inboxes.NextAnimationEnabledChanged, AddressOf Inboxes_NextAnimationEnabledChanged
            RemoveHandler Inboxes.PreviewAnimationEnabledChanged, AddressOf Inboxes_PreviewAnimationEnabledChanged
            RemoveHandler Inboxes.SelectionContainsAnimatableChanged, AddressOf Inboxes_SelectionContainsAnimatableChanged
            RemoveHandler Inboxes.RequestExitPreviewAnimation, AddressOf Inboxes_RequestExitPreviewAnimation
            RemoveHandler Inboxes.InboxBackgroundChanged, AddressOf Inboxes_BackgroundChanged
            RemoveHandler Inboxes.RequestInboxDeletePanel, AddressOf Inboxes_RequestDeletePanel
            RemoveHandler Inboxes.editLabel, AddressOf Inboxes_editLabel
            RemoveHandler Inboxes.AnimationListChanged, AddressOf UpdateAnimationTimeline
            RemoveHandler Inboxes.EditPollRequested, AddressOf InboxEmbeddedPoll_Edit
            RemoveHandler Inboxes.LaunchPollRequested, New WPFInbox.LaunchPollDelegate(AddressOf InboxEmbeddedPoll_Launch)
        End If
        RemoveHandler WPFInbox.PenInversionChanged, AddressOf Inboxes_PenInversionChanged

        If d_VerticalScroll IsNot Nothing Then
            RemoveHandler d_VerticalScroll.NavFirst, AddressOf d_VerticalScroll_NavFirst
            RemoveHandler d_VerticalScroll.NavPrev, AddressOf d_VerticalScroll_NavPrev
            RemoveHandler d_VerticalScroll.NavNext, AddressOf d_VerticalScroll_NavNext
            RemoveHandler d_VerticalScroll.NavLast, AddressOf d_VerticalScroll_NavLast
            RemoveHandler d_VerticalScroll.AppendBlank, AddressOf d_VerticalScroll_AppendBlank
            RemoveHandler d_VerticalScroll.AppendPrepared, AddressOf d_VerticalScroll_AppendPrepared
            RemoveHandler d_VerticalScroll.Sync, AddressOf d_VerticalScroll_Sync
            RemoveHandler d_VerticalScroll.AutoSynchChanged, AddressOf d_VerticalScroll_AutoSynchChanged
            RemoveHandler d_VerticalScroll.NextAnimation, AddressOf AdvanceAnimation
            RemoveHandler d_VerticalScroll.Scroll, AddressOf VerticalScroll_Scroll
        End If
        If d_HorizontalScroll IsNot Nothing Then RemoveHandler d_HorizontalScroll.Scroll, AddressOf HorizontalScroll_Scroll
    End Sub

End Class
