Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class mwoodsmall

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NordeDor.UI.mwoodsmall", GetType(mwoodsmall).Assembly)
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

        Friend Shared ReadOnly Property ActionWillEndViewScreen() As String
            Get
                Return ResourceManager.GetString("ActionWillEndViewScreen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AlreadyUsingPreparedNotesWarning() As String
            Get
                Return ResourceManager.GetString("AlreadyUsingPreparedNotesWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Blank() As String
            Get
                Return ResourceManager.GetString("Blank", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeServerMessageSignedIn() As String
            Get
                Return ResourceManager.GetString("ChangeServerMessageSignedIn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeServerMessageSignedOut() As String
            Get
                Return ResourceManager.GetString("ChangeServerMessageSignedOut", resourceCulture)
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

        Friend Shared ReadOnly Property CurrentlyRequestingFiles() As String
            Get
                Return ResourceManager.GetString("CurrentlyRequestingFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmailNoAngleBrackets() As String
            Get
                Return ResourceManager.GetString("EmailNoAngleBrackets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnterEmailAddress() As String
            Get
                Return ResourceManager.GetString("EnterEmailAddress", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnterFirstName() As String
            Get
                Return ResourceManager.GetString("EnterFirstName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnterLastName() As String
            Get
                Return ResourceManager.GetString("EnterLastName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnterMiddleInitial() As String
            Get
                Return ResourceManager.GetString("EnterMiddleInitial", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnterPassword() As String
            Get
                Return ResourceManager.GetString("EnterPassword", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnterStudentIDNumber() As String
            Get
                Return ResourceManager.GetString("EnterStudentIDNumber", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnterUsername() As String
            Get
                Return ResourceManager.GetString("EnterUsername", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorProcessingPPTRequest() As String
            Get
                Return ResourceManager.GetString("ErrorProcessingPPTRequest", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FirstNameNoAngleBrackets() As String
            Get
                Return ResourceManager.GetString("FirstNameNoAngleBrackets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LastNameNoAngleBrackets() As String
            Get
                Return ResourceManager.GetString("LastNameNoAngleBrackets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MiddleInitialNoAngleBrackets() As String
            Get
                Return ResourceManager.GetString("MiddleInitialNoAngleBrackets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MonitorConnectionError() As String
            Get
                Return ResourceManager.GetString("MonitorConnectionError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MonitorViewScreen2() As String
            Get
                Return ResourceManager.GetString("MonitorViewScreen2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoLiveView() As String
            Get
                Return ResourceManager.GetString("NoLiveView", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotebookDoesNotExistForAccount() As String
            Get
                Return ResourceManager.GetString("NotebookDoesNotExistForAccount", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NowConnectedSignInToOpen() As String
            Get
                Return ResourceManager.GetString("NowConnectedSignInToOpen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordConfirmation() As String
            Get
                Return ResourceManager.GetString("PasswordConfirmation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordsDidNotMatch() As String
            Get
                Return ResourceManager.GetString("PasswordsDidNotMatch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordsNoAngleBrackets() As String
            Get
                Return ResourceManager.GetString("PasswordsNoAngleBrackets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordsNoWhitespace() As String
            Get
                Return ResourceManager.GetString("PasswordsNoWhitespace", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PendingOpenNotebook() As String
            Get
                Return ResourceManager.GetString("PendingOpenNotebook", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PendingPPTImport() As String
            Get
                Return ResourceManager.GetString("PendingPPTImport", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PleaseExitScreenbroadcaster() As String
            Get
                Return ResourceManager.GetString("PleaseExitScreenbroadcaster", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RegistrationComplete() As String
            Get
                Return ResourceManager.GetString("RegistrationComplete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReloadMultipleInstances() As String
            Get
                Return ResourceManager.GetString("ReloadMultipleInstances", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendFileUnsupported() As String
            Get
                Return ResourceManager.GetString("SendFileUnsupported", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SignInToOpen() As String
            Get
                Return ResourceManager.GetString("SignInToOpen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StudentIDNoAngleBrackets() As String
            Get
                Return ResourceManager.GetString("StudentIDNoAngleBrackets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuccessfullyAppliedOpenApps() As String
            Get
                Return ResourceManager.GetString("SuccessfullyAppliedOpenApps", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuccessfullyClosedApplicationsOnMachines() As String
            Get
                Return ResourceManager.GetString("SuccessfullyClosedApplicationsOnMachines", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuccessfullySentURLToMachines() As String
            Get
                Return ResourceManager.GetString("SuccessfullySentURLToMachines", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TransferFiles() As String
            Get
                Return ResourceManager.GetString("TransferFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UsernameNoAngleBrackets() As String
            Get
                Return ResourceManager.GetString("UsernameNoAngleBrackets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UsernameNoWhitespace() As String
            Get
                Return ResourceManager.GetString("UsernameNoWhitespace", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ViewOneScreenAtATime() As String
            Get
                Return ResourceManager.GetString("ViewOneScreenAtATime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ViewScreen() As String
            Get
                Return ResourceManager.GetString("ViewScreen", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
