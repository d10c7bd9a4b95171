Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class velravex

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NordeDor.UI.velravex", GetType(velravex).Assembly)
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

        Friend Shared ReadOnly Property AllWorkstations() As String
            Get
                Return ResourceManager.GetString("AllWorkstations", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AnErrorHasOccured() As String
            Get
                Return ResourceManager.GetString("AnErrorHasOccured", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AnimatedContentNotInSessionWillNotBeReplayedUsePreview() As String
            Get
                Return ResourceManager.GetString("AnimatedContentNotInSessionWillNotBeReplayedUsePreview", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Anonymous() As String
            Get
                Return ResourceManager.GetString("Anonymous", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AnonymousPanelsCannotBeReturned() As String
            Get
                Return ResourceManager.GetString("AnonymousPanelsCannotBeReturned", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Aqua() As String
            Get
                Return ResourceManager.GetString("Aqua", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AreYouSureYouWantToCancelLogUpload() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCancelLogUpload", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AreYouSureYouWantToClearAllSubmittedPanels() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToClearAllSubmittedPanels", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AreYouSureYouWantToStopScreenBroadcast() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToStopScreenBroadcast", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AudioDownloadStarted() As String
            Get
                Return ResourceManager.GetString("AudioDownloadStarted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AudioSuccessfullyRetrievedServer() As String
            Get
                Return ResourceManager.GetString("AudioSuccessfullyRetrievedServer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AudioSuccessfullyRetrievedServerElapsedTime() As String
            Get
                Return ResourceManager.GetString("AudioSuccessfullyRetrievedServerElapsedTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AudioSuccessfullySavedServer() As String
            Get
                Return ResourceManager.GetString("AudioSuccessfullySavedServer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Black() As String
            Get
                Return ResourceManager.GetString("Black", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Blue() As String
            Get
                Return ResourceManager.GetString("Blue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Brown() As String
            Get
                Return ResourceManager.GetString("Brown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BuildingPreparedNotesFilmstrip() As String
            Get
                Return ResourceManager.GetString("BuildingPreparedNotesFilmstrip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Cancelled() As String
            Get
                Return ResourceManager.GetString("Cancelled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CannotCreateWorkGroupsWhileOffline() As String
            Get
                Return ResourceManager.GetString("CannotCreateWorkGroupsWhileOffline", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CantDropHereWillCreateCircularReference() As String
            Get
                Return ResourceManager.GetString("CantDropHereWillCreateCircularReference", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationError() As String
            Get
                Return ResourceManager.GetString("CommunicationError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CopyClassDialog() As String
            Get
                Return ResourceManager.GetString("CopyClassDialog", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CopyClassIntoCurrentPeriod() As String
            Get
                Return ResourceManager.GetString("CopyClassIntoCurrentPeriod", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DemonstrationMode() As String
            Get
                Return ResourceManager.GetString("DemonstrationMode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DiagnosticsSuccessfullyUploaded() As String
            Get
                Return ResourceManager.GetString("DiagnosticsSuccessfullyUploaded", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DirectoryContainsNoImages() As String
            Get
                Return ResourceManager.GetString("DirectoryContainsNoImages", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadAudioAtKBSec() As String
            Get
                Return ResourceManager.GetString("DownloadAudioAtKBSec", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadAudioAtUnknownKBSec() As String
            Get
                Return ResourceManager.GetString("DownloadAudioAtUnknownKBSec", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadAudioCompleteElapsedTime() As String
            Get
                Return ResourceManager.GetString("DownloadAudioCompleteElapsedTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EndBroadcastScreen() As String
            Get
                Return ResourceManager.GetString("EndBroadcastScreen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorBuildingListOfItems() As String
            Get
                Return ResourceManager.GetString("ErrorBuildingListOfItems", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorDuringFileTransfer() As String
            Get
                Return ResourceManager.GetString("ErrorDuringFileTransfer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorFileIneligible() As String
            Get
                Return ResourceManager.GetString("ErrorFileIneligible", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorFilesAlreadyOnList() As String
            Get
                Return ResourceManager.GetString("ErrorFilesAlreadyOnList", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorMaxFileSizeExceeded() As String
            Get
                Return ResourceManager.GetString("ErrorMaxFileSizeExceeded", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorNotALink() As String
            Get
                Return ResourceManager.GetString("ErrorNotALink", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorOccuredResettingMultipleChoiceAnswers() As String
            Get
                Return ResourceManager.GetString("ErrorOccuredResettingMultipleChoiceAnswers", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorOccuredTryingToOpenNotebook() As String
            Get
                Return ResourceManager.GetString("ErrorOccuredTryingToOpenNotebook", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorOccuredWhileReceivingPanelsFromParticipant() As String
            Get
                Return ResourceManager.GetString("ErrorOccuredWhileReceivingPanelsFromParticipant", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorOpeningPowerPointFile() As String
            Get
                Return ResourceManager.GetString("ErrorOpeningPowerPointFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorStartingMCRWithCodeAndMessage() As String
            Get
                Return ResourceManager.GetString("ErrorStartingMCRWithCodeAndMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExeFileType() As String
            Get
                Return ResourceManager.GetString("ExeFileType", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExitProjectorModeToBroadcastScreen() As String
            Get
                Return ResourceManager.GetString("ExitProjectorModeToBroadcastScreen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExtendClassDialog() As String
            Get
                Return ResourceManager.GetString("ExtendClassDialog", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExtendClassIntoCurrentPeriod() As String
            Get
                Return ResourceManager.GetString("ExtendClassIntoCurrentPeriod", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileNameHasInvalidCharacters() As String
            Get
                Return ResourceManager.GetString("FileNameHasInvalidCharacters", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Find() As String
            Get
                Return ResourceManager.GetString("Find", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FinishedSearchingNotebook() As String
            Get
                Return ResourceManager.GetString("FinishedSearchingNotebook", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Fuchsia() As String
            Get
                Return ResourceManager.GetString("Fuchsia", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property General() As String
            Get
                Return ResourceManager.GetString("General", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Gold() As String
            Get
                Return ResourceManager.GetString("Gold", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GraphicFileTypes() As String
            Get
                Return ResourceManager.GetString("GraphicFileTypes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Gray() As String
            Get
                Return ResourceManager.GetString("Gray", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Green() As String
            Get
                Return ResourceManager.GetString("Green", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GroupName() As String
            Get
                Return ResourceManager.GetString("GroupName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property HighQualityImagesIncreaseNotebookSize() As String
            Get
                Return ResourceManager.GetString("HighQualityImagesIncreaseNotebookSize", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IllegalCharactersInLinksLabel() As String
            Get
                Return ResourceManager.GetString("IllegalCharactersInLinksLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IllegalCharactersLink() As String
            Get
                Return ResourceManager.GetString("IllegalCharactersLink", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidCustomPath() As String
            Get
                Return ResourceManager.GetString("InvalidCustomPath", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidPanelRange() As String
            Get
                Return ResourceManager.GetString("InvalidPanelRange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidPath() As String
            Get
                Return ResourceManager.GetString("InvalidPath", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Lime() As String
            Get
                Return ResourceManager.GetString("Lime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LogOffAllMachines() As String
            Get
                Return ResourceManager.GetString("LogOffAllMachines", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LogOffSomeMachines() As String
            Get
                Return ResourceManager.GetString("LogOffSomeMachines", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Maroon() As String
            Get
                Return ResourceManager.GetString("Maroon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MustBeModeratorToCreateWorkGroups() As String
            Get
                Return ResourceManager.GetString("MustBeModeratorToCreateWorkGroups", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MustBeSignedOnToBroadcastScreen() As String
            Get
                Return ResourceManager.GetString("MustBeSignedOnToBroadcastScreen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MustHaveAtLeastTwoDisplaysForProjectorMode() As String
            Get
                Return ResourceManager.GetString("MustHaveAtLeastTwoDisplaysForProjectorMode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NameInUseByStudents() As String
            Get
                Return ResourceManager.GetString("NameInUseByStudents", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Navy() As String
            Get
                Return ResourceManager.GetString("Navy", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NewPanelAddedWithCapturedImage() As String
            Get
                Return ResourceManager.GetString("NewPanelAddedWithCapturedImage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoneAsDefault() As String
            Get
                Return ResourceManager.GetString("NoneAsDefault", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoParticipantAnswersReturned() As String
            Get
                Return ResourceManager.GetString("NoParticipantAnswersReturned", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoParticipantsSelectedToGroup() As String
            Get
                Return ResourceManager.GetString("NoParticipantsSelectedToGroup", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NordeDorError() As String
            Get
                Return ResourceManager.GetString("NordeDorError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NormalQualityImagesReduceNotebookSize() As String
            Get
                Return ResourceManager.GetString("NormalQualityImagesReduceNotebookSize", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotebookOpenError() As String
            Get
                Return ResourceManager.GetString("NotebookOpenError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotebookSuccessfulyReturnedToXStudents() As String
            Get
                Return ResourceManager.GetString("NotebookSuccessfulyReturnedToXStudents", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotebooksWereNotReturnedToXStudents() As String
            Get
                Return ResourceManager.GetString("NotebooksWereNotReturnedToXStudents", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Number1() As String
            Get
                Return ResourceManager.GetString("Number1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Number2() As String
            Get
                Return ResourceManager.GetString("Number2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Olive() As String
            Get
                Return ResourceManager.GetString("Olive", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenNotebookError() As String
            Get
                Return ResourceManager.GetString("OpenNotebookError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Orange() As String
            Get
                Return ResourceManager.GetString("Orange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PalettesDirectoryNotFound() As String
            Get
                Return ResourceManager.GetString("PalettesDirectoryNotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PanelHasNoReturnableAnswers() As String
            Get
                Return ResourceManager.GetString("PanelHasNoReturnableAnswers", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PanelManagement() As String
            Get
                Return ResourceManager.GetString("PanelManagement", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PleaseEnterFilename() As String
            Get
                Return ResourceManager.GetString("PleaseEnterFilename", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PleaseSelectClass() As String
            Get
                Return ResourceManager.GetString("PleaseSelectClass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Port443() As String
            Get
                Return ResourceManager.GetString("Port443", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Port80() As String
            Get
                Return ResourceManager.GetString("Port80", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrimaryMonitor() As String
            Get
                Return ResourceManager.GetString("PrimaryMonitor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ProjectorHiddenWhileBroadcasting() As String
            Get
                Return ResourceManager.GetString("ProjectorHiddenWhileBroadcasting", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ProjectorMode() As String
            Get
                Return ResourceManager.GetString("ProjectorMode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ProjectorModeRequiresExtendedDesktopMode() As String
            Get
                Return ResourceManager.GetString("ProjectorModeRequiresExtendedDesktopMode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Purple() As String
            Get
                Return ResourceManager.GetString("Purple", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReceivedFrom0ofXUsers() As String
            Get
                Return ResourceManager.GetString("ReceivedFrom0ofXUsers", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Red() As String
            Get
                Return ResourceManager.GetString("Red", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RequestedNotebookNoLongerAvailable() As String
            Get
                Return ResourceManager.GetString("RequestedNotebookNoLongerAvailable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RestartAllMachines() As String
            Get
                Return ResourceManager.GetString("RestartAllMachines", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RestartSomeMachines() As String
            Get
                Return ResourceManager.GetString("RestartSomeMachines", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RetrievingRecordedAudioFromNordeDorServer() As String
            Get
                Return ResourceManager.GetString("RetrievingRecordedAudioFromNordeDorServer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReturnedWorkWithDate() As String
            Get
                Return ResourceManager.GetString("ReturnedWorkWithDate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReturningNotebookXofY() As String
            Get
                Return ResourceManager.GetString("ReturningNotebookXofY", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReturnNotebookComplete() As String
            Get
                Return ResourceManager.GetString("ReturnNotebookComplete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SeaGreen() As String
            Get
                Return ResourceManager.GetString("SeaGreen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SecondaryMonitor() As String
            Get
                Return ResourceManager.GetString("SecondaryMonitor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectedNotebookCouldNotBeFound() As String
            Get
                Return ResourceManager.GetString("SelectedNotebookCouldNotBeFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectTheApplicationsToClose() As String
            Get
                Return ResourceManager.GetString("SelectTheApplicationsToClose", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectTheApplicationsToOpen() As String
            Get
                Return ResourceManager.GetString("SelectTheApplicationsToOpen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendFilesToSomeWks() As String
            Get
                Return ResourceManager.GetString("SendFilesToSomeWks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShutdownAllMachine() As String
            Get
                Return ResourceManager.GetString("ShutdownAllMachine", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShutdownSomeMachines() As String
            Get
                Return ResourceManager.GetString("ShutdownSomeMachines", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Silver() As String
            Get
                Return ResourceManager.GetString("Silver", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SplitWithHypan() As String
            Get
                Return ResourceManager.GetString("SplitWithHypan", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SubmissionCancelled() As String
            Get
                Return ResourceManager.GetString("SubmissionCancelled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SubmissionSuccessfulToWks() As String
            Get
                Return ResourceManager.GetString("SubmissionSuccessfulToWks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Submitted() As String
            Get
                Return ResourceManager.GetString("Submitted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SubmittedPage() As String
            Get
                Return ResourceManager.GetString("SubmittedPage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SubmittedRange() As String
            Get
                Return ResourceManager.GetString("SubmittedRange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SubmittedXNewPanels() As String
            Get
                Return ResourceManager.GetString("SubmittedXNewPanels", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Submitting() As String
            Get
                Return ResourceManager.GetString("Submitting", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SubmittingFilesPartial() As String
            Get
                Return ResourceManager.GetString("SubmittingFilesPartial", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SubmittingFilesPartialToWks() As String
            Get
                Return ResourceManager.GetString("SubmittingFilesPartialToWks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Teal() As String
            Get
                Return ResourceManager.GetString("Teal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ThisWillCancelAudioTranfer() As String
            Get
                Return ResourceManager.GetString("ThisWillCancelAudioTranfer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TimeRemaining() As String
            Get
                Return ResourceManager.GetString("TimeRemaining", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TwoOrMoreStudentsMustBeInWorkGroup() As String
            Get
                Return ResourceManager.GetString("TwoOrMoreStudentsMustBeInWorkGroup", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadAudioCompleteElapsedTime() As String
            Get
                Return ResourceManager.GetString("UploadAudioCompleteElapsedTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadingAudioAtKBSec() As String
            Get
                Return ResourceManager.GetString("UploadingAudioAtKBSec", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadingAudioAtUnknownKBSec() As String
            Get
                Return ResourceManager.GetString("UploadingAudioAtUnknownKBSec", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadSuccessful() As String
            Get
                Return ResourceManager.GetString("UploadSuccessful", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UsersInClass() As String
            Get
                Return ResourceManager.GetString("UsersInClass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UseWebPageToolToUseEmbedObjectTag() As String
            Get
                Return ResourceManager.GetString("UseWebPageToolToUseEmbedObjectTag", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property White() As String
            Get
                Return ResourceManager.GetString("White", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WindowsMediaAudioType() As String
            Get
                Return ResourceManager.GetString("WindowsMediaAudioType", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WorkGroupsForClassChangedSaveChanges() As String
            Get
                Return ResourceManager.GetString("WorkGroupsForClassChangedSaveChanges", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WorkGroupsSaved() As String
            Get
                Return ResourceManager.GetString("WorkGroupsSaved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Workstations() As String
            Get
                Return ResourceManager.GetString("Workstations", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XPanelsAccepted() As String
            Get
                Return ResourceManager.GetString("XPanelsAccepted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Yellow() As String
            Get
                Return ResourceManager.GetString("Yellow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property YouCantDeleteTheWorkGroupNumber() As String
            Get
                Return ResourceManager.GetString("YouCantDeleteTheWorkGroupNumber", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property YouMustEnterAPositiveIntegerValue() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAPositiveIntegerValue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property YouMustSelectAnInputDeviceToRecordAudio() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAnInputDeviceToRecordAudio", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
