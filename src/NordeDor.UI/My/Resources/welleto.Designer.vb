Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class welleto

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NordeDor.UI.welleto", GetType(welleto).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property ActionWillKillScreenBroadcast() As String
            Get
                Return ResourceManager.GetString("ActionWillKillScreenBroadcast", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ActiveNotebookNoAudio() As String
            Get
                Return ResourceManager.GetString("ActiveNotebookNoAudio", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AllQuarters() As String
            Get
                Return ResourceManager.GetString("AllQuarters", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AllSupportedFiles() As String
            Get
                Return ResourceManager.GetString("AllSupportedFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AllTrimesters() As String
            Get
                Return ResourceManager.GetString("AllTrimesters", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AudioFileAlreadyExists() As String
            Get
                Return ResourceManager.GetString("AudioFileAlreadyExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AudioReplayCapability() As String
            Get
                Return ResourceManager.GetString("AudioReplayCapability", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AudioSupported() As String
            Get
                Return ResourceManager.GetString("AudioSupported", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Blank() As String
            Get
                Return ResourceManager.GetString("Blank", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BlockPlanInterferWithUrl() As String
            Get
                Return ResourceManager.GetString("BlockPlanInterferWithUrl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Busy() As String
            Get
                Return ResourceManager.GetString("Busy", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BusySynchingImagesPrompt() As String
            Get
                Return ResourceManager.GetString("BusySynchingImagesPrompt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CannotAddPreparedPanels() As String
            Get
                Return ResourceManager.GetString("CannotAddPreparedPanels", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CannotCaptureOnMargin() As String
            Get
                Return ResourceManager.GetString("CannotCaptureOnMargin", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CannotOpenRecent() As String
            Get
                Return ResourceManager.GetString("CannotOpenRecent", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CannotUseReplayWhileRecording() As String
            Get
                Return ResourceManager.GetString("CannotUseReplayWhileRecording", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ClassAccessBlocked() As String
            Get
                Return ResourceManager.GetString("ClassAccessBlocked", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseShareControlForGroups() As String
            Get
                Return ResourceManager.GetString("CloseShareControlForGroups", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateWorkGroupsPrivilageError() As String
            Get
                Return ResourceManager.GetString("CreateWorkGroupsPrivilageError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentlyBroadcastingInMonitorScreenBroadcast() As String
            Get
                Return ResourceManager.GetString("CurrentlyBroadcastingInMonitorScreenBroadcast", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentlyBroadcastingScreen() As String
            Get
                Return ResourceManager.GetString("CurrentlyBroadcastingScreen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentlyBroadcastingSession() As String
            Get
                Return ResourceManager.GetString("CurrentlyBroadcastingSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentlyCreatingWorkGroups() As String
            Get
                Return ResourceManager.GetString("CurrentlyCreatingWorkGroups", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentlyRequestFilesInMonitor() As String
            Get
                Return ResourceManager.GetString("CurrentlyRequestFilesInMonitor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentlyRequestingFiles() As String
            Get
                Return ResourceManager.GetString("CurrentlyRequestingFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentlySendingFiles() As String
            Get
                Return ResourceManager.GetString("CurrentlySendingFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentlySendingFilesInMonitor() As String
            Get
                Return ResourceManager.GetString("CurrentlySendingFilesInMonitor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentlyUsingViewScreen() As String
            Get
                Return ResourceManager.GetString("CurrentlyUsingViewScreen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentQuarter() As String
            Get
                Return ResourceManager.GetString("CurrentQuarter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentTrimester() As String
            Get
                Return ResourceManager.GetString("CurrentTrimester", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DetailedScreenShotWithDash() As String
            Get
                Return ResourceManager.GetString("DetailedScreenShotWithDash", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadAudioError() As String
            Get
                Return ResourceManager.GetString("DownloadAudioError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmbeddedPageCaptureFail() As String
            Get
                Return ResourceManager.GetString("EmbeddedPageCaptureFail", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EndDate() As String
            Get
                Return ResourceManager.GetString("EndDate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorOpeningClass() As String
            Get
                Return ResourceManager.GetString("ErrorOpeningClass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorSaveDialog() As String
            Get
                Return ResourceManager.GetString("ErrorSaveDialog", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorStartSessionDialog() As String
            Get
                Return ResourceManager.GetString("ErrorStartSessionDialog", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorStartSessionFromPPT() As String
            Get
                Return ResourceManager.GetString("ErrorStartSessionFromPPT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorWhileCreatingNB() As String
            Get
                Return ResourceManager.GetString("ErrorWhileCreatingNB", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorWhileSaving() As String
            Get
                Return ResourceManager.GetString("ErrorWhileSaving", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExitedWorkGroups() As String
            Get
                Return ResourceManager.GetString("ExitedWorkGroups", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileBeingSaved() As String
            Get
                Return ResourceManager.GetString("FileBeingSaved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileOnNordeDorServer() As String
            Get
                Return ResourceManager.GetString("FileOnNordeDorServer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileSaved() As String
            Get
                Return ResourceManager.GetString("FileSaved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileSaveSuccess() As String
            Get
                Return ResourceManager.GetString("FileSaveSuccess", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FilmstripComplete() As String
            Get
                Return ResourceManager.GetString("FilmstripComplete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FilmstripError() As String
            Get
                Return ResourceManager.GetString("FilmstripError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FilmstripErrorText() As String
            Get
                Return ResourceManager.GetString("FilmstripErrorText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FinishCreatingWorkGroups() As String
            Get
                Return ResourceManager.GetString("FinishCreatingWorkGroups", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FinishedSearchingFound0() As String
            Get
                Return ResourceManager.GetString("FinishedSearchingFound0", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FinishedSearchingNotebooks() As String
            Get
                Return ResourceManager.GetString("FinishedSearchingNotebooks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FirstEmbedPage() As String
            Get
                Return ResourceManager.GetString("FirstEmbedPage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ForGroupsRemoveParticipantsControl() As String
            Get
                Return ResourceManager.GetString("ForGroupsRemoveParticipantsControl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FoundOnPage() As String
            Get
                Return ResourceManager.GetString("FoundOnPage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FunctionalityNotSupportedUpgrade() As String
            Get
                Return ResourceManager.GetString("FunctionalityNotSupportedUpgrade", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GraphPaper() As String
            Get
                Return ResourceManager.GetString("GraphPaper", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GroupContentOff() As String
            Get
                Return ResourceManager.GetString("GroupContentOff", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GroupContentOn() As String
            Get
                Return ResourceManager.GetString("GroupContentOn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GroupMemberConcatenation() As String
            Get
                Return ResourceManager.GetString("GroupMemberConcatenation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Idle() As String
            Get
                Return ResourceManager.GetString("Idle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImageUnsupported() As String
            Get
                Return ResourceManager.GetString("ImageUnsupported", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InkEmpty() As String
            Get
                Return ResourceManager.GetString("InkEmpty", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LastLogin() As String
            Get
                Return ResourceManager.GetString("LastLogin", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LastnameFirstname() As String
            Get
                Return ResourceManager.GetString("LastnameFirstname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicenseKeyNotSupportAudio() As String
            Get
                Return ResourceManager.GetString("LicenseKeyNotSupportAudio", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LinedPaper() As String
            Get
                Return ResourceManager.GetString("LinedPaper", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LowInk() As String
            Get
                Return ResourceManager.GetString("LowInk", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MonitorChatOff() As String
            Get
                Return ResourceManager.GetString("MonitorChatOff", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MonitorChatSaved() As String
            Get
                Return ResourceManager.GetString("MonitorChatSaved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MustRemoveAudio() As String
            Get
                Return ResourceManager.GetString("MustRemoveAudio", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NeedsConvertedPrompt() As String
            Get
                Return ResourceManager.GetString("NeedsConvertedPrompt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NeedsConvertedTitle() As String
            Get
                Return ResourceManager.GetString("NeedsConvertedTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoMorePreparedPanels() As String
            Get
                Return ResourceManager.GetString("NoMorePreparedPanels", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoneNone() As String
            Get
                Return ResourceManager.GetString("NoneNone", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoPreparedNotebookSelected() As String
            Get
                Return ResourceManager.GetString("NoPreparedNotebookSelected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NordeDorChat() As String
            Get
                Return ResourceManager.GetString("NordeDorChat", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NordeDorFiles() As String
            Get
                Return ResourceManager.GetString("NordeDorFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NordeDorFilesOnly() As String
            Get
                Return ResourceManager.GetString("NordeDorFilesOnly", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NordeDorLegacyFiles() As String
            Get
                Return ResourceManager.GetString("NordeDorLegacyFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotebookModifiedTooltip() As String
            Get
                Return ResourceManager.GetString("NotebookModifiedTooltip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotInASession() As String
            Get
                Return ResourceManager.GetString("NotInASession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotLicensed() As String
            Get
                Return ResourceManager.GetString("NotLicensed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoWKSInMonitor() As String
            Get
                Return ResourceManager.GetString("NoWKSInMonitor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoWKSMonitored() As String
            Get
                Return ResourceManager.GetString("NoWKSMonitored", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OnlyActiveNotebookRetainAudio() As String
            Get
                Return ResourceManager.GetString("OnlyActiveNotebookRetainAudio", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenNotebookAdjective() As String
            Get
                Return ResourceManager.GetString("OpenNotebookAdjective", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenUrl() As String
            Get
                Return ResourceManager.GetString("OpenUrl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OperationCancelled() As String
            Get
                Return ResourceManager.GetString("OperationCancelled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OutdatedWorkstations() As String
            Get
                Return ResourceManager.GetString("OutdatedWorkstations", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OutOfPaperMany() As String
            Get
                Return ResourceManager.GetString("OutOfPaperMany", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OutOfPaperOne() As String
            Get
                Return ResourceManager.GetString("OutOfPaperOne", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PagesPrintedOfTotal() As String
            Get
                Return ResourceManager.GetString("PagesPrintedOfTotal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantsSplitUpInto() As String
            Get
                Return ResourceManager.GetString("ParticipantsSplitUpInto", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PasteWhileRecordingWarn() As String
            Get
                Return ResourceManager.GetString("PasteWhileRecordingWarn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Paused() As String
            Get
                Return ResourceManager.GetString("Paused", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PendingPPTImport() As String
            Get
                Return ResourceManager.GetString("PendingPPTImport", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PleaseCloseMCR() As String
            Get
                Return ResourceManager.GetString("PleaseCloseMCR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PleaseExitScreenbroadcaster() As String
            Get
                Return ResourceManager.GetString("PleaseExitScreenbroadcaster", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PollParticipants() As String
            Get
                Return ResourceManager.GetString("PollParticipants", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PollParticipantsWarning() As String
            Get
                Return ResourceManager.GetString("PollParticipantsWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PollParticipantsWarningMonitor() As String
            Get
                Return ResourceManager.GetString("PollParticipantsWarningMonitor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PowerpointOnlyFiles() As String
            Get
                Return ResourceManager.GetString("PowerpointOnlyFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrinterError() As String
            Get
                Return ResourceManager.GetString("PrinterError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrinterNotAvailable() As String
            Get
                Return ResourceManager.GetString("PrinterNotAvailable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrintHeader() As String
            Get
                Return ResourceManager.GetString("PrintHeader", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrivateInkWarning() As String
            Get
                Return ResourceManager.GetString("PrivateInkWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuarterYear() As String
            Get
                Return ResourceManager.GetString("QuarterYear", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReceivedPanelsFrom() As String
            Get
                Return ResourceManager.GetString("ReceivedPanelsFrom", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RecordingMuted() As String
            Get
                Return ResourceManager.GetString("RecordingMuted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RecordingStarted() As String
            Get
                Return ResourceManager.GetString("RecordingStarted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RecordingStopped() As String
            Get
                Return ResourceManager.GetString("RecordingStopped", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RecordingUnmuted() As String
            Get
                Return ResourceManager.GetString("RecordingUnmuted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RequestFiles() As String
            Get
                Return ResourceManager.GetString("RequestFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RequestFileUnsupported() As String
            Get
                Return ResourceManager.GetString("RequestFileUnsupported", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Requires51OrGreater() As String
            Get
                Return ResourceManager.GetString("Requires51OrGreater", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RestartBroadcast() As String
            Get
                Return ResourceManager.GetString("RestartBroadcast", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ScreenBroadcaster() As String
            Get
                Return ResourceManager.GetString("ScreenBroadcaster", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectYourStatus() As String
            Get
                Return ResourceManager.GetString("SelectYourStatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SemesterYear() As String
            Get
                Return ResourceManager.GetString("SemesterYear", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ServerNotCompatible() As String
            Get
                Return ResourceManager.GetString("ServerNotCompatible", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SessionOneClassAtATime() As String
            Get
                Return ResourceManager.GetString("SessionOneClassAtATime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShareControl() As String
            Get
                Return ResourceManager.GetString("ShareControl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShareControlCloseGroups() As String
            Get
                Return ResourceManager.GetString("ShareControlCloseGroups", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedControlError() As String
            Get
                Return ResourceManager.GetString("SharedControlError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedControlRemoved() As String
            Get
                Return ResourceManager.GetString("SharedControlRemoved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedControlToMany() As String
            Get
                Return ResourceManager.GetString("SharedControlToMany", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedControlToOne() As String
            Get
                Return ResourceManager.GetString("SharedControlToOne", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SpecifiedUrlInvalid() As String
            Get
                Return ResourceManager.GetString("SpecifiedUrlInvalid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StartDate() As String
            Get
                Return ResourceManager.GetString("StartDate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StartedMonitorScreenBroadcast() As String
            Get
                Return ResourceManager.GetString("StartedMonitorScreenBroadcast", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepFour() As String
            Get
                Return ResourceManager.GetString("StepFour", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepOne() As String
            Get
                Return ResourceManager.GetString("StepOne", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepThree() As String
            Get
                Return ResourceManager.GetString("StepThree", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepTwo() As String
            Get
                Return ResourceManager.GetString("StepTwo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SwitchingInkWarning() As String
            Get
                Return ResourceManager.GetString("SwitchingInkWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Synchronize() As String
            Get
                Return ResourceManager.GetString("Synchronize", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SyncingImages() As String
            Get
                Return ResourceManager.GetString("SyncingImages", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TrimesterYear() As String
            Get
                Return ResourceManager.GetString("TrimesterYear", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnableToAppendAudio() As String
            Get
                Return ResourceManager.GetString("UnableToAppendAudio", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnableToBrowseToPage() As String
            Get
                Return ResourceManager.GetString("UnableToBrowseToPage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnableToOpenSelectedNB() As String
            Get
                Return ResourceManager.GetString("UnableToOpenSelectedNB", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnableToOpenSignedOff() As String
            Get
                Return ResourceManager.GetString("UnableToOpenSignedOff", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UseNewNotesDialog() As String
            Get
                Return ResourceManager.GetString("UseNewNotesDialog", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UsersPrior53Chat() As String
            Get
                Return ResourceManager.GetString("UsersPrior53Chat", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UsersPrior53RequestFile() As String
            Get
                Return ResourceManager.GetString("UsersPrior53RequestFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UsersPrior53ScreenBroadcast() As String
            Get
                Return ResourceManager.GetString("UsersPrior53ScreenBroadcast", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ViewGroup() As String
            Get
                Return ResourceManager.GetString("ViewGroup", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VisionChatAlreadyRunning() As String
            Get
                Return ResourceManager.GetString("VisionChatAlreadyRunning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WaitForImageSync() As String
            Get
                Return ResourceManager.GetString("WaitForImageSync", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WorkGroup() As String
            Get
                Return ResourceManager.GetString("WorkGroup", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WorkInGroups() As String
            Get
                Return ResourceManager.GetString("WorkInGroups", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
