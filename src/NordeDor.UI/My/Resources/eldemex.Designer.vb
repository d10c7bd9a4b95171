Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class eldemex

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NordeDor.UI.eldemex", GetType(eldemex).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property AdHocUserWks() As String
            Get
                Return ResourceManager.GetString("AdHocUserWks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdvanceAnimation() As String
            Get
                Return ResourceManager.GetString("AdvanceAnimation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AppendPreparedPanel() As String
            Get
                Return ResourceManager.GetString("AppendPreparedPanel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Apply() As String
            Get
                Return ResourceManager.GetString("Apply", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AttendanceExistsDoYouWishToOverwrite() As String
            Get
                Return ResourceManager.GetString("AttendanceExistsDoYouWishToOverwrite", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AttendanceOverwriteAreYouSureCannotbeUndone() As String
            Get
                Return ResourceManager.GetString("AttendanceOverwriteAreYouSureCannotbeUndone", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AutoSaveBothSubmissionsAndFiles() As String
            Get
                Return ResourceManager.GetString("AutoSaveBothSubmissionsAndFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AutoSavePanelSubmissions() As String
            Get
                Return ResourceManager.GetString("AutoSavePanelSubmissions", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AutoSaveRecoveredFiles() As String
            Get
                Return ResourceManager.GetString("AutoSaveRecoveredFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BalloonTipStatusText() As String
            Get
                Return ResourceManager.GetString("BalloonTipStatusText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BalloonTipStatusTitle() As String
            Get
                Return ResourceManager.GetString("BalloonTipStatusTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Block() As String
            Get
                Return ResourceManager.GetString("Block", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BlockApplications() As String
            Get
                Return ResourceManager.GetString("BlockApplications", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BlockApplicationsHTML() As String
            Get
                Return ResourceManager.GetString("BlockApplicationsHTML", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Blocked() As String
            Get
                Return ResourceManager.GetString("Blocked", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BroadcastScreen() As String
            Get
                Return ResourceManager.GetString("BroadcastScreen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CannotFollowShortcut() As String
            Get
                Return ResourceManager.GetString("CannotFollowShortcut", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ClassViewName() As String
            Get
                Return ResourceManager.GetString("ClassViewName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ClockRemaining() As String
            Get
                Return ResourceManager.GetString("ClockRemaining", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseApplications() As String
            Get
                Return ResourceManager.GetString("CloseApplications", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColorThicknessHTML() As String
            Get
                Return ResourceManager.GetString("ColorThicknessHTML", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreationDate() As String
            Get
                Return ResourceManager.GetString("CreationDate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description() As String
            Get
                Return ResourceManager.GetString("Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NordeDorOpenNBFailureCritical() As String
            Get
                Return ResourceManager.GetString("NordeDorOpenNBFailureCritical", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NordeDorServerCurrentClasses() As String
            Get
                Return ResourceManager.GetString("NordeDorServerCurrentClasses", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EditApplicationBlockingPlan() As String
            Get
                Return ResourceManager.GetString("EditApplicationBlockingPlan", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EditPoll() As String
            Get
                Return ResourceManager.GetString("EditPoll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileAlreadyExists() As String
            Get
                Return ResourceManager.GetString("FileAlreadyExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FollowAlongOnLocked() As String
            Get
                Return ResourceManager.GetString("FollowAlongOnLocked", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GoToModeratorPanelHTML() As String
            Get
                Return ResourceManager.GetString("GoToModeratorPanelHTML", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GoToModeratorPanelHTMLMany() As String
            Get
                Return ResourceManager.GetString("GoToModeratorPanelHTMLMany", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Insert() As String
            Get
                Return ResourceManager.GetString("Insert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InsertLastPoll() As String
            Get
                Return ResourceManager.GetString("InsertLastPoll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InSession() As String
            Get
                Return ResourceManager.GetString("InSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LabWks() As String
            Get
                Return ResourceManager.GetString("LabWks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LastModified() As String
            Get
                Return ResourceManager.GetString("LastModified", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LookIn() As String
            Get
                Return ResourceManager.GetString("LookIn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MonitorChat() As String
            Get
                Return ResourceManager.GetString("MonitorChat", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MonitorChatHTML() As String
            Get
                Return ResourceManager.GetString("MonitorChatHTML", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NewApplicationBlockingPlan() As String
            Get
                Return ResourceManager.GetString("NewApplicationBlockingPlan", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property None() As String
            Get
                Return ResourceManager.GetString("None", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Notebook() As String
            Get
                Return ResourceManager.GetString("Notebook", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotebookName() As String
            Get
                Return ResourceManager.GetString("NotebookName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotebookWithFormat() As String
            Get
                Return ResourceManager.GetString("NotebookWithFormat", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OneToOneUserWks() As String
            Get
                Return ResourceManager.GetString("OneToOneUserWks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenApplications() As String
            Get
                Return ResourceManager.GetString("OpenApplications", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenSelectedDriveorFolder() As String
            Get
                Return ResourceManager.GetString("OpenSelectedDriveorFolder", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpensSelectedFile() As String
            Get
                Return ResourceManager.GetString("OpensSelectedFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PanelXofY() As String
            Get
                Return ResourceManager.GetString("PanelXofY", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Pointer() As String
            Get
                Return ResourceManager.GetString("Pointer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PollColor() As String
            Get
                Return ResourceManager.GetString("PollColor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PollEditing() As String
            Get
                Return ResourceManager.GetString("PollEditing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PollingReceivedNAnswers() As String
            Get
                Return ResourceManager.GetString("PollingReceivedNAnswers", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PollingValidAnswers() As String
            Get
                Return ResourceManager.GetString("PollingValidAnswers", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RecordingStartedSuccessfully() As String
            Get
                Return ResourceManager.GetString("RecordingStartedSuccessfully", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Refresh() As String
            Get
                Return ResourceManager.GetString("Refresh", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Refreshing() As String
            Get
                Return ResourceManager.GetString("Refreshing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RefreshWithPaddingHTML() As String
            Get
                Return ResourceManager.GetString("RefreshWithPaddingHTML", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Replay() As String
            Get
                Return ResourceManager.GetString("Replay", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RequestStatus() As String
            Get
                Return ResourceManager.GetString("RequestStatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ResultsSaved() As String
            Get
                Return ResourceManager.GetString("ResultsSaved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReturnToSessionNotebookStatus() As String
            Get
                Return ResourceManager.GetString("ReturnToSessionNotebookStatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveComplete() As String
            Get
                Return ResourceManager.GetString("SaveComplete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveNotebook() As String
            Get
                Return ResourceManager.GetString("SaveNotebook", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Saving() As String
            Get
                Return ResourceManager.GetString("Saving", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SavingPercentage() As String
            Get
                Return ResourceManager.GetString("SavingPercentage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendFiles() As String
            Get
                Return ResourceManager.GetString("SendFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendFilesHTML() As String
            Get
                Return ResourceManager.GetString("SendFilesHTML", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendPoll() As String
            Get
                Return ResourceManager.GetString("SendPoll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendPollHTML() As String
            Get
                Return ResourceManager.GetString("SendPollHTML", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SessionFileNameFormat() As String
            Get
                Return ResourceManager.GetString("SessionFileNameFormat", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SessionMonitorEndBoth() As String
            Get
                Return ResourceManager.GetString("SessionMonitorEndBoth", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedControlGiventoN() As String
            Get
                Return ResourceManager.GetString("SharedControlGiventoN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedControlGivenToUser() As String
            Get
                Return ResourceManager.GetString("SharedControlGivenToUser", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedControlOff() As String
            Get
                Return ResourceManager.GetString("SharedControlOff", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedControlOn() As String
            Get
                Return ResourceManager.GetString("SharedControlOn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedControlRemovedFromN() As String
            Get
                Return ResourceManager.GetString("SharedControlRemovedFromN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedControlRemovedFromUser() As String
            Get
                Return ResourceManager.GetString("SharedControlRemovedFromUser", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShutDown() As String
            Get
                Return ResourceManager.GetString("ShutDown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShutDownMachines() As String
            Get
                Return ResourceManager.GetString("ShutDownMachines", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Size() As String
            Get
                Return ResourceManager.GetString("Size", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Status() As String
            Get
                Return ResourceManager.GetString("Status", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StraightLineHTML() As String
            Get
                Return ResourceManager.GetString("StraightLineHTML", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SubmittedWork() As String
            Get
                Return ResourceManager.GetString("SubmittedWork", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TableDimensions() As String
            Get
                Return ResourceManager.GetString("TableDimensions", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TheModeratorHasEndedTheSession() As String
            Get
                Return ResourceManager.GetString("TheModeratorHasEndedTheSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ToFit() As String
            Get
                Return ResourceManager.GetString("ToFit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnableToLoadFileSpecified() As String
            Get
                Return ResourceManager.GetString("UnableToLoadFileSpecified", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ViewApplicationBlockingPlan() As String
            Get
                Return ResourceManager.GetString("ViewApplicationBlockingPlan", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ViewScreen() As String
            Get
                Return ResourceManager.GetString("ViewScreen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ViewScreenHTML() As String
            Get
                Return ResourceManager.GetString("ViewScreenHTML", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WillTerminateSessionDoYouWantToQuit() As String
            Get
                Return ResourceManager.GetString("WillTerminateSessionDoYouWantToQuit", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
