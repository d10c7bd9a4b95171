Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Controls

Partial Public Class mdiNORDEDOR

    ''' <summary>
    ''' Sets what the window's code reads before use, then opens the start (sign-on) page. A
    ''' notebook named on the command line opens over it; recovered autosaves open too, while
    ''' autosaved panel submissions wait behind the status bar's recover button.
    ''' </summary>
    Private Sub mdiNORDEDOR_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        mInstance = Me

        StudentMargin = New WPFInbox(BaseBox.BoxType.PrivateNotes)
        ExpandableNordeDorControls1.PrivateNotes = New NordeDorElementHost With {.Child = StudentMargin}
        ColorButtons = New List(Of DevComponents.DotNetBar.ButtonItem)
        LoadColorButtons()
        ' Empty until the stored preferences or the first notebook's setSpeedToolbar fill them.
        speedColors = New List(Of String)
        speedNumbers = New List(Of Integer)
        imageCache = New imageCaching()
        statusArray = New List(Of StatusObject)
        qPointer = New Queue(Of Pointer)
        thrdTimAutoSave = New System.Threading.Timer(AddressOf DoAutoSave, Nothing, AutoSaveTime, AutoSaveTime)
        _OldScreenBounds = Screen.GetBounds(Screen.PrimaryScreen.Bounds)
        AddHandler Microsoft.Win32.SystemEvents.DisplaySettingsChanged, AddressOf DetectScreenRotation

        ApplyPreferences(True, False)
        LoadRecentlyUsed()
        SetMenusAndToolbarState()

        Dim comLine As String = My.MyApplication.CommandLineText(My.Application.CommandLineArgs)
        Loader = New LoadClass(comLine)
        StartPage()

        Select Case HasRecoverableAutoSaves()
            Case 1
                btnRecoverSub.Text = My.Resources.eldemex.AutoSavePanelSubmissions
                btnRecoverSub.Visible = True
            Case 2
                RecoverAutoSaves()
                ShowNotifyIcon(My.Resources.eldemex.AutoSaveRecoveredFiles)
            Case 3
                RecoverAutoSaves()
                ShowNotifyIcon(My.Resources.eldemex.AutoSaveBothSubmissionsAndFiles)
        End Select

        If Loader.hasFile Then ProcessWndProcCommandLine(comLine)
    End Sub

End Class
