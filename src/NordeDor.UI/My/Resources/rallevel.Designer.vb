Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class rallevel

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NordeDor.UI.rallevel", GetType(rallevel).Assembly)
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

        Friend Shared ReadOnly Property AddWorkstationException() As String
            Get
                Return ResourceManager.GetString("AddWorkstationException", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property All() As String
            Get
                Return ResourceManager.GetString("All", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AppliedAttentionViewScreen() As String
            Get
                Return ResourceManager.GetString("AppliedAttentionViewScreen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AppliedKeyboardMouse() As String
            Get
                Return ResourceManager.GetString("AppliedKeyboardMouse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AudioDownloaded() As String
            Get
                Return ResourceManager.GetString("AudioDownloaded", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AudioDownloadError() As String
            Get
                Return ResourceManager.GetString("AudioDownloadError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AudioSaveError() As String
            Get
                Return ResourceManager.GetString("AudioSaveError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BroadcastingNoWorkstations() As String
            Get
                Return ResourceManager.GetString("BroadcastingNoWorkstations", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BroadcastingScreen() As String
            Get
                Return ResourceManager.GetString("BroadcastingScreen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ClassTakeControl() As String
            Get
                Return ResourceManager.GetString("ClassTakeControl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationError() As String
            Get
                Return ResourceManager.GetString("CommunicationError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CopyNotebookError() As String
            Get
                Return ResourceManager.GetString("CopyNotebookError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CopyNotebookErrorMsg() As String
            Get
                Return ResourceManager.GetString("CopyNotebookErrorMsg", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateGroups() As String
            Get
                Return ResourceManager.GetString("CreateGroups", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DetailedScreenshot() As String
            Get
                Return ResourceManager.GetString("DetailedScreenshot", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DetailedScreenshotError() As String
            Get
                Return ResourceManager.GetString("DetailedScreenshotError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DetailedScreenshotError2() As String
            Get
                Return ResourceManager.GetString("DetailedScreenshotError2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GraphicsErrorRecover() As String
            Get
                Return ResourceManager.GetString("GraphicsErrorRecover", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IllegalCharacters() As String
            Get
                Return ResourceManager.GetString("IllegalCharacters", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IncompatibleNotebook() As String
            Get
                Return ResourceManager.GetString("IncompatibleNotebook", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InsertImageError() As String
            Get
                Return ResourceManager.GetString("InsertImageError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InsertPoll() As String
            Get
                Return ResourceManager.GetString("InsertPoll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InSessionError() As String
            Get
                Return ResourceManager.GetString("InSessionError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidSession() As String
            Get
                Return ResourceManager.GetString("InvalidSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidVisionLicense() As String
            Get
                Return ResourceManager.GetString("InvalidVisionLicense", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JavascriptDisabled() As String
            Get
                Return ResourceManager.GetString("JavascriptDisabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JoinSessionError() As String
            Get
                Return ResourceManager.GetString("JoinSessionError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Lab_ClassTakeControlDiff() As String
            Get
                Return ResourceManager.GetString("Lab_ClassTakeControlDiff", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Lab_ClassTakeControlSame() As String
            Get
                Return ResourceManager.GetString("Lab_ClassTakeControlSame", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LabTakeControl() As String
            Get
                Return ResourceManager.GetString("LabTakeControl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LogOffConfirm() As String
            Get
                Return ResourceManager.GetString("LogOffConfirm", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LogOnError() As String
            Get
                Return ResourceManager.GetString("LogOnError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MessageSent() As String
            Get
                Return ResourceManager.GetString("MessageSent", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MonitorMessageError() As String
            Get
                Return ResourceManager.GetString("MonitorMessageError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MyComputer() As String
            Get
                Return ResourceManager.GetString("MyComputer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MyNetworkPlaces() As String
            Get
                Return ResourceManager.GetString("MyNetworkPlaces", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MyNordeDorConnectionError() As String
            Get
                Return ResourceManager.GetString("MyNordeDorConnectionError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MyNordeDorDisable() As String
            Get
                Return ResourceManager.GetString("MyNordeDorDisable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NewPoll() As String
            Get
                Return ResourceManager.GetString("NewPoll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoPassword() As String
            Get
                Return ResourceManager.GetString("NoPassword", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NordeDorError() As String
            Get
                Return ResourceManager.GetString("NordeDorError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NordeDorMonitor() As String
            Get
                Return ResourceManager.GetString("NordeDorMonitor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoServer() As String
            Get
                Return ResourceManager.GetString("NoServer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotebookOfflineError() As String
            Get
                Return ResourceManager.GetString("NotebookOfflineError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotebookSaved() As String
            Get
                Return ResourceManager.GetString("NotebookSaved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotebookSaveWait() As String
            Get
                Return ResourceManager.GetString("NotebookSaveWait", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoUsername() As String
            Get
                Return ResourceManager.GetString("NoUsername", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenFolder() As String
            Get
                Return ResourceManager.GetString("OpenFolder", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OverwriteNotebookWarn() As String
            Get
                Return ResourceManager.GetString("OverwriteNotebookWarn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PollParticipants() As String
            Get
                Return ResourceManager.GetString("PollParticipants", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PowerPointSignOn() As String
            Get
                Return ResourceManager.GetString("PowerPointSignOn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrinterUnavailable() As String
            Get
                Return ResourceManager.GetString("PrinterUnavailable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RegisterError() As String
            Get
                Return ResourceManager.GetString("RegisterError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RegistrationError() As String
            Get
                Return ResourceManager.GetString("RegistrationError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReleaseAttentionViewScreen() As String
            Get
                Return ResourceManager.GetString("ReleaseAttentionViewScreen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RequestingNotebook() As String
            Get
                Return ResourceManager.GetString("RequestingNotebook", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveCancelled() As String
            Get
                Return ResourceManager.GetString("SaveCancelled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveNotebookError() As String
            Get
                Return ResourceManager.GetString("SaveNotebookError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveNotebookErrorMsg() As String
            Get
                Return ResourceManager.GetString("SaveNotebookErrorMsg", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ScreenBroadcaster() As String
            Get
                Return ResourceManager.GetString("ScreenBroadcaster", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ScreenBroadcastStarted() As String
            Get
                Return ResourceManager.GetString("ScreenBroadcastStarted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Server50Error() As String
            Get
                Return ResourceManager.GetString("Server50Error", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedNoCopy() As String
            Get
                Return ResourceManager.GetString("SharedNoCopy", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedNoCopy2() As String
            Get
                Return ResourceManager.GetString("SharedNoCopy2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SharedNotebook() As String
            Get
                Return ResourceManager.GetString("SharedNotebook", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SoundDeviceSetup() As String
            Get
                Return ResourceManager.GetString("SoundDeviceSetup", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ThumbnailDisplayError() As String
            Get
                Return ResourceManager.GetString("ThumbnailDisplayError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnsupportedVersion() As String
            Get
                Return ResourceManager.GetString("UnsupportedVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadFileDoesNotExist() As String
            Get
                Return ResourceManager.GetString("UploadFileDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Warning() As String
            Get
                Return ResourceManager.GetString("Warning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WorkInGroups() As String
            Get
                Return ResourceManager.GetString("WorkInGroups", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
