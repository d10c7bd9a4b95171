Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NordeDor.UI.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AccessToClassBlocked() As String
            Get
                Return ResourceManager.GetString("AccessToClassBlocked", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AllClasses() As String
            Get
                Return ResourceManager.GetString("AllClasses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AllFilesUploaded() As String
            Get
                Return ResourceManager.GetString("AllFilesUploaded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AllNotebooks() As String
            Get
                Return ResourceManager.GetString("AllNotebooks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AllowAll() As String
            Get
                Return ResourceManager.GetString("AllowAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AllowAllAppsExceptExceptions() As String
            Get
                Return ResourceManager.GetString("AllowAllAppsExceptExceptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property allowparticipant16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("allowparticipant16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property allowparticipant32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("allowparticipant32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property animation24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("animation24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AnimationsNotAppliedPrivateInk() As String
            Get
                Return ResourceManager.GetString("AnimationsNotAppliedPrivateInk", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AnswerBox() As String
            Get
                Return ResourceManager.GetString("AnswerBox", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AppBlockingPlanMayNotBeginWithAsterisk() As String
            Get
                Return ResourceManager.GetString("AppBlockingPlanMayNotBeginWithAsterisk", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AppliedApplicationBlockingToAllWks() As String
            Get
                Return ResourceManager.GetString("AppliedApplicationBlockingToAllWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AppliedApplicationBlockingToSomeWks() As String
            Get
                Return ResourceManager.GetString("AppliedApplicationBlockingToSomeWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AppliedAttentionMessageToAllWks() As String
            Get
                Return ResourceManager.GetString("AppliedAttentionMessageToAllWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AppliedAttentionMessageToSomeWks() As String
            Get
                Return ResourceManager.GetString("AppliedAttentionMessageToSomeWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AppliedKeyboardMouseLockToAllWks() As String
            Get
                Return ResourceManager.GetString("AppliedKeyboardMouseLockToAllWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AppliedURLFilteringToAllWks() As String
            Get
                Return ResourceManager.GetString("AppliedURLFilteringToAllWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AppliedURLFilteringToSomeWks() As String
            Get
                Return ResourceManager.GetString("AppliedURLFilteringToSomeWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ApplyAttentionToAllWorkstations() As String
            Get
                Return ResourceManager.GetString("ApplyAttentionToAllWorkstations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ApplyAttentionToSomeWks() As String
            Get
                Return ResourceManager.GetString("ApplyAttentionToSomeWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ApplyUrlFilteringToAllWks() As String
            Get
                Return ResourceManager.GetString("ApplyUrlFilteringToAllWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ApplyUrlFilteringToSomeWks() As String
            Get
                Return ResourceManager.GetString("ApplyUrlFilteringToSomeWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AppNameRCReceiver() As String
            Get
                Return ResourceManager.GetString("AppNameRCReceiver", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aqua24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("aqua24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Arrow() As String
            Get
                Return ResourceManager.GetString("Arrow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property atonce16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("atonce16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property atonce32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("atonce32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AttendanceNotes() As String
            Get
                Return ResourceManager.GetString("AttendanceNotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AttendanceReportFor() As String
            Get
                Return ResourceManager.GetString("AttendanceReportFor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AttendanceSavedSuccessfully() As String
            Get
                Return ResourceManager.GetString("AttendanceSavedSuccessfully", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property attention16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("attention16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property attention32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("attention32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property black24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("black24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BlockAllAppsExceptExceptions() As String
            Get
                Return ResourceManager.GetString("BlockAllAppsExceptExceptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property blue24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("blue24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property brown24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("brown24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CannotCopyToDocumentsFolder() As String
            Get
                Return ResourceManager.GetString("CannotCopyToDocumentsFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property capturescreenshot16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("capturescreenshot16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property capturescreenshot32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("capturescreenshot32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CharactersRemaining() As String
            Get
                Return ResourceManager.GetString("CharactersRemaining", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Chat() As String
            Get
                Return ResourceManager.GetString("Chat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property chat24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("chat24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ChatEnabled() As String
            Get
                Return ResourceManager.GetString("ChatEnabled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChatModOnly() As String
            Get
                Return ResourceManager.GetString("ChatModOnly", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChatPartDisabled() As String
            Get
                Return ResourceManager.GetString("ChatPartDisabled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChatPartToAll() As String
            Get
                Return ResourceManager.GetString("ChatPartToAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChatPartToMod() As String
            Get
                Return ResourceManager.GetString("ChatPartToMod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChatPartToModOnly() As String
            Get
                Return ResourceManager.GetString("ChatPartToModOnly", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChatReadOnly() As String
            Get
                Return ResourceManager.GetString("ChatReadOnly", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChatToAll() As String
            Get
                Return ResourceManager.GetString("ChatToAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChatToModerator() As String
            Get
                Return ResourceManager.GetString("ChatToModerator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChooseAppsToClose() As String
            Get
                Return ResourceManager.GetString("ChooseAppsToClose", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChooseAppsToOpen() As String
            Get
                Return ResourceManager.GetString("ChooseAppsToOpen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Circle() As String
            Get
                Return ResourceManager.GetString("Circle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClassName() As String
            Get
                Return ResourceManager.GetString("ClassName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClassNotFound() As String
            Get
                Return ResourceManager.GetString("ClassNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClassPeriod() As String
            Get
                Return ResourceManager.GetString("ClassPeriod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property clear16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("clear16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property clear32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("clear32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ClearPanelConfirmation() As String
            Get
                Return ResourceManager.GetString("ClearPanelConfirmation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Close() As String
            Get
                Return ResourceManager.GetString("Close", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property closeallapps16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("closeallapps16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property closeapp16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("closeapp16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property closeapp32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("closeapp32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CloseApplications() As String
            Get
                Return ResourceManager.GetString("CloseApplications", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CloseVisibleApplications() As String
            Get
                Return ResourceManager.GetString("CloseVisibleApplications", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClosingMayResolveIssue() As String
            Get
                Return ResourceManager.GetString("ClosingMayResolveIssue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_aqua32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_aqua32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_black16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_black16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_black32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_black32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_blue32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_blue32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_brown32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_brown32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_fuchsia32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_fuchsia32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_gold32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_gold32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_gray32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_gray32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_green32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_green32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_lime32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_lime32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_maroon32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_maroon32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_navy32png() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_navy32png", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_olive32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_olive32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_orange32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_orange32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_purple32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_purple32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_red32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_red32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_seagreen32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_seagreen32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_silver32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_silver32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_teal32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_teal32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_white32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_white32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorthickness_yellow32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colorthickness_yellow32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ComLockHeader() As String
            Get
                Return ResourceManager.GetString("ComLockHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommTestFailWithError() As String
            Get
                Return ResourceManager.GetString("CommTestFailWithError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommTestFailWithProxy() As String
            Get
                Return ResourceManager.GetString("CommTestFailWithProxy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommTestFailWithValidationError() As String
            Get
                Return ResourceManager.GetString("CommTestFailWithValidationError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommTestSuccess() As String
            Get
                Return ResourceManager.GetString("CommTestSuccess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommunicationInvalidProxyError() As String
            Get
                Return ResourceManager.GetString("CommunicationInvalidProxyError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommunicationValidationError() As String
            Get
                Return ResourceManager.GetString("CommunicationValidationError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ComTamperHeader() As String
            Get
                Return ResourceManager.GetString("ComTamperHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Confirm() As String
            Get
                Return ResourceManager.GetString("Confirm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CurrentTool() As String
            Get
                Return ResourceManager.GetString("CurrentTool", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomizeQuickAccessBar() As String
            Get
                Return ResourceManager.GetString("CustomizeQuickAccessBar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DateMsg() As String
            Get
                Return ResourceManager.GetString("DateMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DefaultAudioDevice() As String
            Get
                Return ResourceManager.GetString("DefaultAudioDevice", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DefaultIdentifier() As String
            Get
                Return ResourceManager.GetString("DefaultIdentifier", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DefaultPlan() As String
            Get
                Return ResourceManager.GetString("DefaultPlan", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property delete16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("delete16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Demonstrating() As String
            Get
                Return ResourceManager.GetString("Demonstrating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DemonstrationStarted() As String
            Get
                Return ResourceManager.GetString("DemonstrationStarted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Disable() As String
            Get
                Return ResourceManager.GetString("Disable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Disabled() As String
            Get
                Return ResourceManager.GetString("Disabled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoNotMonitorLabWks() As String
            Get
                Return ResourceManager.GetString("DoNotMonitorLabWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoNotMonitorUserWorkstations() As String
            Get
                Return ResourceManager.GetString("DoNotMonitorUserWorkstations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DowloadStarted() As String
            Get
                Return ResourceManager.GetString("DowloadStarted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DownloadCancelled() As String
            Get
                Return ResourceManager.GetString("DownloadCancelled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DownloadComplete() As String
            Get
                Return ResourceManager.GetString("DownloadComplete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DownloadCompletedPartial() As String
            Get
                Return ResourceManager.GetString("DownloadCompletedPartial", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DownloadingFile() As String
            Get
                Return ResourceManager.GetString("DownloadingFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToSaveChanges() As String
            Get
                Return ResourceManager.GetString("DoYouWantToSaveChanges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Duplicates() As String
            Get
                Return ResourceManager.GetString("Duplicates", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Edit() As String
            Get
                Return ResourceManager.GetString("Edit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Enable() As String
            Get
                Return ResourceManager.GetString("Enable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Enabled() As String
            Get
                Return ResourceManager.GetString("Enabled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Eraser() As String
            Get
                Return ResourceManager.GetString("Eraser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorBindingRosterData() As String
            Get
                Return ResourceManager.GetString("ErrorBindingRosterData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCreatingPrepareNotesFilm() As String
            Get
                Return ResourceManager.GetString("ErrorCreatingPrepareNotesFilm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorMsg() As String
            Get
                Return ResourceManager.GetString("ErrorMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorOccuredJoingSession() As String
            Get
                Return ResourceManager.GetString("ErrorOccuredJoingSession", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorSettingAttendance() As String
            Get
                Return ResourceManager.GetString("ErrorSettingAttendance", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorTitle() As String
            Get
                Return ResourceManager.GetString("ErrorTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorWhileCopying() As String
            Get
                Return ResourceManager.GetString("ErrorWhileCopying", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileRequest() As String
            Get
                Return ResourceManager.GetString("FileRequest", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileUploadNotSupportedOldWks() As String
            Get
                Return ResourceManager.GetString("FileUploadNotSupportedOldWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property filmstrip24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("filmstrip24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property filmstrip_refresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("filmstrip_refresh", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FollowAlongOff() As String
            Get
                Return ResourceManager.GetString("FollowAlongOff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FollowAlongOn() As String
            Get
                Return ResourceManager.GetString("FollowAlongOn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property followme32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("followme32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property followmelock32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("followmelock32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property followmeon32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("followmeon32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property fuchsia24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fuchsia24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FullPanelText() As String
            Get
                Return ResourceManager.GetString("FullPanelText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property gold24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("gold24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property gray24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("gray24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property green24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("green24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HideClassicCommSettings() As String
            Get
                Return ResourceManager.GetString("HideClassicCommSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HideOptions() As String
            Get
                Return ResourceManager.GetString("HideOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Highlighter() As String
            Get
                Return ResourceManager.GetString("Highlighter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Home() As String
            Get
                Return ResourceManager.GetString("Home", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property icon32a() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icon32a", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IfProblemPersists() As String
            Get
                Return ResourceManager.GetString("IfProblemPersists", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ImagePalette() As String
            Get
                Return ResourceManager.GetString("ImagePalette", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InfoWasSaved() As String
            Get
                Return ResourceManager.GetString("InfoWasSaved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidName() As String
            Get
                Return ResourceManager.GetString("InvalidName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidSession() As String
            Get
                Return ResourceManager.GetString("InvalidSession", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InWorkGroup() As String
            Get
                Return ResourceManager.GetString("InWorkGroup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InWorkGroups() As String
            Get
                Return ResourceManager.GetString("InWorkGroups", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property JoinSession() As String
            Get
                Return ResourceManager.GetString("JoinSession", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabName() As String
            Get
                Return ResourceManager.GetString("LabName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Launch() As String
            Get
                Return ResourceManager.GetString("Launch", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LaunchApp() As String
            Get
                Return ResourceManager.GetString("LaunchApp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lime24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("lime24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Line() As String
            Get
                Return ResourceManager.GetString("Line", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LogOffMachines() As String
            Get
                Return ResourceManager.GetString("LogOffMachines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property manageapps16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("manageapps16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property maroon24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("maroon24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Modified() As String
            Get
                Return ResourceManager.GetString("Modified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifiedTooltip() As String
            Get
                Return ResourceManager.GetString("ModifiedTooltip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Monitor() As String
            Get
                Return ResourceManager.GetString("Monitor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property monitorchat16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("monitorchat16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property monitorchat32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("monitorchat32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MonitorChatAlreadyRunning() As String
            Get
                Return ResourceManager.GetString("MonitorChatAlreadyRunning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MonitorChatOff() As String
            Get
                Return ResourceManager.GetString("MonitorChatOff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MonitorChatPartDisabled() As String
            Get
                Return ResourceManager.GetString("MonitorChatPartDisabled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MonitorChatToAll() As String
            Get
                Return ResourceManager.GetString("MonitorChatToAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MonitorChatToModerator() As String
            Get
                Return ResourceManager.GetString("MonitorChatToModerator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property monitorlist24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("monitorlist24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MonitorUserWorkstations() As String
            Get
                Return ResourceManager.GetString("MonitorUserWorkstations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MonitorViewScreen() As String
            Get
                Return ResourceManager.GetString("MonitorViewScreen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MustHaveValidNordeDorVision() As String
            Get
                Return ResourceManager.GetString("MustHaveValidNordeDorVision", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MyNordeDor() As String
            Get
                Return ResourceManager.GetString("MyNordeDor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property navy24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("navy24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NBInSessionContent() As String
            Get
                Return ResourceManager.GetString("NBInSessionContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NewChatMessage() As String
            Get
                Return ResourceManager.GetString("NewChatMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NewNotebook() As String
            Get
                Return ResourceManager.GetString("NewNotebook", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NewPanelAddedWithCapturedImage() As String
            Get
                Return ResourceManager.GetString("NewPanelAddedWithCapturedImage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property next16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("next16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property next32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("next32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NextStr() As String
            Get
                Return ResourceManager.GetString("NextStr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noanimation16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("noanimation16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property noanimation32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("noanimation32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NoAnimationsToClear() As String
            Get
                Return ResourceManager.GetString("NoAnimationsToClear", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoAttendanceAutoCriteria() As String
            Get
                Return ResourceManager.GetString("NoAttendanceAutoCriteria", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoMicrophoneDetected() As String
            Get
                Return ResourceManager.GetString("NoMicrophoneDetected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoParticipantsConnected() As String
            Get
                Return ResourceManager.GetString("NoParticipantsConnected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoParticipantsInSession() As String
            Get
                Return ResourceManager.GetString("NoParticipantsInSession", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoParticipantsInSessionMessage() As String
            Get
                Return ResourceManager.GetString("NoParticipantsInSessionMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoPreparedNotes() As String
            Get
                Return ResourceManager.GetString("NoPreparedNotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NordeDor() As String
            Get
                Return ResourceManager.GetString("NordeDor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NordeDorCommunicationSettings() As String
            Get
                Return ResourceManager.GetString("NordeDorCommunicationSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NordeDorDocumentsFolder() As String
            Get
                Return ResourceManager.GetString("NordeDorDocumentsFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NordeDorURL() As String
            Get
                Return ResourceManager.GetString("NordeDorURL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoSelectedUsersToControl() As String
            Get
                Return ResourceManager.GetString("NoSelectedUsersToControl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoSelectedWorkstations() As String
            Get
                Return ResourceManager.GetString("NoSelectedWorkstations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoServerOrIP() As String
            Get
                Return ResourceManager.GetString("NoServerOrIP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotAllFilesHaveBeenReceived() As String
            Get
                Return ResourceManager.GetString("NotAllFilesHaveBeenReceived", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotAuthorized() As String
            Get
                Return ResourceManager.GetString("NotAuthorized", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotebookWithFormat() As String
            Get
                Return ResourceManager.GetString("NotebookWithFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotSet() As String
            Get
                Return ResourceManager.GetString("NotSet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Offline() As String
            Get
                Return ResourceManager.GetString("Offline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OK() As String
            Get
                Return ResourceManager.GetString("OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property olive24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("olive24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OnlineAs() As String
            Get
                Return ResourceManager.GetString("OnlineAs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Open() As String
            Get
                Return ResourceManager.GetString("Open", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property openapp16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("openapp16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property openapp32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("openapp32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OpenApplications() As String
            Get
                Return ResourceManager.GetString("OpenApplications", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenNotebooks() As String
            Get
                Return ResourceManager.GetString("OpenNotebooks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenOrCloseApplicationsOnAllWks() As String
            Get
                Return ResourceManager.GetString("OpenOrCloseApplicationsOnAllWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenOrCloseApplicationsOnSomeWks() As String
            Get
                Return ResourceManager.GetString("OpenOrCloseApplicationsOnSomeWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenURL() As String
            Get
                Return ResourceManager.GetString("OpenURL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property openurl16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("openurl16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property openurl32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("openurl32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OpenURLInstruction() As String
            Get
                Return ResourceManager.GetString("OpenURLInstruction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenURLOnAllWks() As String
            Get
                Return ResourceManager.GetString("OpenURLOnAllWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenURLOnSomeWks() As String
            Get
                Return ResourceManager.GetString("OpenURLOnSomeWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OptionsSaveError() As String
            Get
                Return ResourceManager.GetString("OptionsSaveError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property orange24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("orange24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OTAM24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OTAM24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property panelmanagement16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("panelmanagement16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property panelmanagement32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("panelmanagement32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property panelmanagement_active16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("panelmanagement_active16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property panelmanagement_active32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("panelmanagement_active32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property paragraph16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("paragraph16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property paragraph32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("paragraph32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ParticipantCancelledFileRequest() As String
            Get
                Return ResourceManager.GetString("ParticipantCancelledFileRequest", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ParticipantsArePresent() As String
            Get
                Return ResourceManager.GetString("ParticipantsArePresent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ParticipantsInMonitor() As String
            Get
                Return ResourceManager.GetString("ParticipantsInMonitor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ParticipantsInSession() As String
            Get
                Return ResourceManager.GetString("ParticipantsInSession", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ParticipantsInSessionAndMonitor() As String
            Get
                Return ResourceManager.GetString("ParticipantsInSessionAndMonitor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ParticipantsInSessionOrMonitor() As String
            Get
                Return ResourceManager.GetString("ParticipantsInSessionOrMonitor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Pen() As String
            Get
                Return ResourceManager.GetString("Pen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pin16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pin16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pin32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pin32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pinned16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pinned16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pinned32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pinned32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PlanNameRequired() As String
            Get
                Return ResourceManager.GetString("PlanNameRequired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseSubmitYourFilesToUser() As String
            Get
                Return ResourceManager.GetString("PleaseSubmitYourFilesToUser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseSupplyAPlanName() As String
            Get
                Return ResourceManager.GetString("PleaseSupplyAPlanName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property preparednotes24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("preparednotes24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property preview16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("preview16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property preview32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("preview32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PrivateNotes() As String
            Get
                Return ResourceManager.GetString("PrivateNotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property privatenotes24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("privatenotes24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ProjectorModeCaption() As String
            Get
                Return ResourceManager.GetString("ProjectorModeCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property purple24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("purple24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RecentNotebooks() As String
            Get
                Return ResourceManager.GetString("RecentNotebooks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RecordedAudioSaved() As String
            Get
                Return ResourceManager.GetString("RecordedAudioSaved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RecordedAudioSavedSuccessfully() As String
            Get
                Return ResourceManager.GetString("RecordedAudioSavedSuccessfully", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RecordingStartedSuccessfully() As String
            Get
                Return ResourceManager.GetString("RecordingStartedSuccessfully", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RecordSaved() As String
            Get
                Return ResourceManager.GetString("RecordSaved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Rectangle() As String
            Get
                Return ResourceManager.GetString("Rectangle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property red24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("red24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ReleasedApplicationBlockingPlanFromAllWks() As String
            Get
                Return ResourceManager.GetString("ReleasedApplicationBlockingPlanFromAllWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReleasedApplicationBlockingPlanFromAllWksFilteringStillApplied() As String
            Get
                Return ResourceManager.GetString("ReleasedApplicationBlockingPlanFromAllWksFilteringStillApplied", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReleasedApplicationBlockingPlanFromSomeWks() As String
            Get
                Return ResourceManager.GetString("ReleasedApplicationBlockingPlanFromSomeWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReleasedAttentionMessageFromAllWks() As String
            Get
                Return ResourceManager.GetString("ReleasedAttentionMessageFromAllWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReleasedAttentionMessageFromSomeWks() As String
            Get
                Return ResourceManager.GetString("ReleasedAttentionMessageFromSomeWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReleasedURLFilteringFromAllWks() As String
            Get
                Return ResourceManager.GetString("ReleasedURLFilteringFromAllWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReleasedURLFilteringFromSomeWks() As String
            Get
                Return ResourceManager.GetString("ReleasedURLFilteringFromSomeWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property remotecontrol16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("remotecontrol16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property remotecontrol32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("remotecontrol32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RequestSent() As String
            Get
                Return ResourceManager.GetString("RequestSent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RestartMachines() As String
            Get
                Return ResourceManager.GetString("RestartMachines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RetrievedPanels() As String
            Get
                Return ResourceManager.GetString("RetrievedPanels", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Save() As String
            Get
                Return ResourceManager.GetString("Save", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SavingRecordedAudioToServer() As String
            Get
                Return ResourceManager.GetString("SavingRecordedAudioToServer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ScreenBroadcast() As String
            Get
                Return ResourceManager.GetString("ScreenBroadcast", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ScreenCapture() As String
            Get
                Return ResourceManager.GetString("ScreenCapture", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ScreenCaptureError() As String
            Get
                Return ResourceManager.GetString("ScreenCaptureError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ScreenCaptureNotInitialized() As String
            Get
                Return ResourceManager.GetString("ScreenCaptureNotInitialized", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property seagreen24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("seagreen24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SeeClientLogs() As String
            Get
                Return ResourceManager.GetString("SeeClientLogs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectClass() As String
            Get
                Return ResourceManager.GetString("SelectClass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectClassToStartSessionWarning() As String
            Get
                Return ResourceManager.GetString("SelectClassToStartSessionWarning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectCriteria() As String
            Get
                Return ResourceManager.GetString("SelectCriteria", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectionBox() As String
            Get
                Return ResourceManager.GetString("SelectionBox", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectionLasso() As String
            Get
                Return ResourceManager.GetString("SelectionLasso", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPreparedNotes() As String
            Get
                Return ResourceManager.GetString("SelectPreparedNotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectYourStatus() As String
            Get
                Return ResourceManager.GetString("SelectYourStatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SendFileAll() As String
            Get
                Return ResourceManager.GetString("SendFileAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SendPoll() As String
            Get
                Return ResourceManager.GetString("SendPoll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ServerNotebooks() As String
            Get
                Return ResourceManager.GetString("ServerNotebooks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Session() As String
            Get
                Return ResourceManager.GetString("Session", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SessionAlreadyRunning() As String
            Get
                Return ResourceManager.GetString("SessionAlreadyRunning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SessionAlreadyStarted() As String
            Get
                Return ResourceManager.GetString("SessionAlreadyStarted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SessionDashModerator() As String
            Get
                Return ResourceManager.GetString("SessionDashModerator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SessionDashParticipant() As String
            Get
                Return ResourceManager.GetString("SessionDashParticipant", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SessionExists() As String
            Get
                Return ResourceManager.GetString("SessionExists", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SessionExistsJoin() As String
            Get
                Return ResourceManager.GetString("SessionExistsJoin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property sessionlist24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sessionlist24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SessionWithParens() As String
            Get
                Return ResourceManager.GetString("SessionWithParens", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SetDefaultChatNote() As String
            Get
                Return ResourceManager.GetString("SetDefaultChatNote", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SharedControl() As String
            Get
                Return ResourceManager.GetString("SharedControl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SharedControlOff() As String
            Get
                Return ResourceManager.GetString("SharedControlOff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SharedControlOn() As String
            Get
                Return ResourceManager.GetString("SharedControlOn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowClassicCommSettings() As String
            Get
                Return ResourceManager.GetString("ShowClassicCommSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowOptions() As String
            Get
                Return ResourceManager.GetString("ShowOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property shutdown16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("shutdown16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property shutdown32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("shutdown32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ShutDownMachines() As String
            Get
                Return ResourceManager.GetString("ShutDownMachines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property silver24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("silver24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SixtyFourBit() As String
            Get
                Return ResourceManager.GetString("SixtyFourBit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SorryClassNoLonger() As String
            Get
                Return ResourceManager.GetString("SorryClassNoLonger", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StartBroadcast() As String
            Get
                Return ResourceManager.GetString("StartBroadcast", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property startmonitor16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("startmonitor16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property startmonitor32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("startmonitor32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StartSession() As String
            Get
                Return ResourceManager.GetString("StartSession", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property startsession16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("startsession16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property startsession32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("startsession32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StatusRequestedCaption() As String
            Get
                Return ResourceManager.GetString("StatusRequestedCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StopMonitoringCaption() As String
            Get
                Return ResourceManager.GetString("StopMonitoringCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StopMonitoringTitle() As String
            Get
                Return ResourceManager.GetString("StopMonitoringTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property stopviewing16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("stopviewing16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property stopviewing32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("stopviewing32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StraightLine() As String
            Get
                Return ResourceManager.GetString("StraightLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StudentName() As String
            Get
                Return ResourceManager.GetString("StudentName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property synchronize16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("synchronize16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property synchronize24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("synchronize24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property synchronize_not161() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("synchronize_not161", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property synchronize_not24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("synchronize_not24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Table() As String
            Get
                Return ResourceManager.GetString("Table", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property teal24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("teal24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Terminate() As String
            Get
                Return ResourceManager.GetString("Terminate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TextBox() As String
            Get
                Return ResourceManager.GetString("TextBox", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ThirtyTwoBit() As String
            Get
                Return ResourceManager.GetString("ThirtyTwoBit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ThisActionWillCloseTheFileRequest() As String
            Get
                Return ResourceManager.GetString("ThisActionWillCloseTheFileRequest", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ThisNotebook() As String
            Get
                Return ResourceManager.GetString("ThisNotebook", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property timeline16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("timeline16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property timeline32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("timeline32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ToSendPoll() As String
            Get
                Return ResourceManager.GetString("ToSendPoll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TransferComplete() As String
            Get
                Return ResourceManager.GetString("TransferComplete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnableToCopyDownloadedFileNoSpace() As String
            Get
                Return ResourceManager.GetString("UnableToCopyDownloadedFileNoSpace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnableToLaunchTheFileLocateManually() As String
            Get
                Return ResourceManager.GetString("UnableToLaunchTheFileLocateManually", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnableToLaunchTheFileNoApp() As String
            Get
                Return ResourceManager.GetString("UnableToLaunchTheFileNoApp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnableToMonitorBasedOnClassEnrollment() As String
            Get
                Return ResourceManager.GetString("UnableToMonitorBasedOnClassEnrollment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnableToTestAudio() As String
            Get
                Return ResourceManager.GetString("UnableToTestAudio", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UpdatingThumbnailsForAllWks() As String
            Get
                Return ResourceManager.GetString("UpdatingThumbnailsForAllWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UpdatingThumbnailsForSomeWks() As String
            Get
                Return ResourceManager.GetString("UpdatingThumbnailsForSomeWks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UploadingFiles() As String
            Get
                Return ResourceManager.GetString("UploadingFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UserCurrentMonitoringInstructor() As String
            Get
                Return ResourceManager.GetString("UserCurrentMonitoringInstructor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UserCurrentMonitoringInstructorClass() As String
            Get
                Return ResourceManager.GetString("UserCurrentMonitoringInstructorClass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UserID() As String
            Get
                Return ResourceManager.GetString("UserID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UserName() As String
            Get
                Return ResourceManager.GetString("UserName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UsingDevice() As String
            Get
                Return ResourceManager.GetString("UsingDevice", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ValidationError() As String
            Get
                Return ResourceManager.GetString("ValidationError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VersionWithColon() As String
            Get
                Return ResourceManager.GetString("VersionWithColon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property View() As String
            Get
                Return ResourceManager.GetString("View", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property viewscreen16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("viewscreen16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property viewscreen32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("viewscreen32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property VisionClassName() As String
            Get
                Return ResourceManager.GetString("VisionClassName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Warning() As String
            Get
                Return ResourceManager.GetString("Warning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property white24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("white24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WorkGroup() As String
            Get
                Return ResourceManager.GetString("WorkGroup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WorkstationDataLossWarning() As String
            Get
                Return ResourceManager.GetString("WorkstationDataLossWarning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property yellow24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("yellow24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property YouMayOnlyBeInOneSessionAtATime() As String
            Get
                Return ResourceManager.GetString("YouMayOnlyBeInOneSessionAtATime", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
