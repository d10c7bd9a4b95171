' Runs a small browser dialog: the user types an address into txtURL, browses to it in the Page1
' browser control, and closes with OK or Cancel. The caller then reads URL to get the chosen
' address. The txtURL box and the browser stay in step: Enter or btnBrowse navigates to the typed
' text, and each finished navigation writes the real address back into the box. The shared
' instance refers to the form only between its Load and Closing events, and is Nothing at all
' other times.
Imports NordeDor.Common
Imports System.ComponentModel

Public Class frmFindURL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set in KeyDown and read in the KeyPress that follows for the same key, so it always reflects
    ''' the key just pressed.
    ''' </summary>
    Private boolEnterPressed As Boolean = False

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Singleton Instance Task"

    ''' <summary>
    ''' Gives other code access to the open dialog, or Nothing when it isn't loaded.
    ''' </summary>
    Friend Shared ReadOnly Property instance() As frmFindURL
        Get
            Return m_Instance
        End Get
    End Property

    Private Shared m_Instance As frmFindURL = Nothing

#End Region
 
#Region "Function Variables"

    ''' <summary>
    ''' Until a page has loaded, Page1.Url is Nothing, so the typed text is returned instead; after
    ''' any navigation the browser's address wins, even if the box was edited later.
    ''' </summary>
    Public ReadOnly Property URL()
        Get
            If Page1.Url Is Nothing Then : Return txtURL.Text : End If
            Return Page1.Url.ToString
        End Get
    End Property

#End Region

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Try
            ' Evaluate the Button property to determine which button was clicked.
            Select Case e.Button.Tag.ToString
                ' Buttons are told apart by their Tag strings; a Tag not listed here does nothing,
                ' and a missing Tag throws and is only logged.
                Case "back"
                    Page1.GoBack()
                Case "forward"
                    Page1.GoForward()
                Case "refresh"
                    Page1.Refresh()
                Case "stop"
                    Page1.Stop()
                Case "select"
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Case "cancel"
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End Select
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Runs after every navigation, including back, forward and followed links, so the box shows
    ''' where the browser actually is.
    ''' </summary>
    Private Sub AdjustURL(ByVal sender As Object, ByVal e As WebBrowserNavigatedEventArgs) Handles Page1.Navigated
        txtURL.Text = Page1.Url.ToString
    End Sub

    Private Sub BrowseTo(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try
            Page1.Navigate(txtURL.Text)
        Catch ex As Exception
            Log.WriteException(ex)

            ' The owner is detached only while the message box is open and restored right after.
            Dim old As System.Windows.Forms.Form = Me.Owner
            Me.Owner = Nothing
            MessageBox.Show(Me, My.Resources.welleto.UnableToBrowseToPage, My.Resources.Resources.NordeDor, System.Windows.Forms.MessageBoxButtons.OK)
            Me.Owner = old

        End Try
    End Sub

    Private Sub txtURL_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtURL.KeyDown
        If e.KeyCode = Keys.Enter Then
            boolEnterPressed = True
        Else
            boolEnterPressed = False
        End If
    End Sub

    Private Sub txtURL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtURL.KeyPress
        ' Enter therefore acts like clicking btnBrowse.
        If boolEnterPressed Then btnBrowse.PerformClick()
    End Sub

    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Clearing the shared field here makes instance return Nothing once the dialog goes away.
    ''' </summary>
    Private Sub frmFindURL_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Owner = Nothing
        m_Instance = Nothing
    End Sub

    Private Sub frmFindURL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Instance = Me
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
