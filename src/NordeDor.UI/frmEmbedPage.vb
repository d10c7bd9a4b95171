Imports NordeDor.Common
Imports NordeDor.ElviLio.Enums

''' <summary>
''' Asks for the web page to embed in the active panel: its address, optional embed code (HTML the
''' panel shows in place of the address) and where on the panel it goes (a BrowserPos, 0 is full
''' screen). The caller reads URL, SavedEmbed and TargetSpot after OK.
''' </summary>
Public Class frmEmbedPage

    Private Shared m_Instance As frmEmbedPage = Nothing

    ''' <summary>
    ''' The open dialog, Nothing while none is open (the main window pastes into its text boxes).
    ''' </summary>
    Friend Shared ReadOnly Property instance() As frmEmbedPage
        Get
            Return m_Instance
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        cboPosition.Items.AddRange([Enum].GetNames(GetType(BrowserPos)))
        cboPosition.SelectedIndex = BrowserPos.FullScreen
    End Sub

    Public Property URL As String
        Get
            Return txtURL.Text.Trim()
        End Get
        Set(ByVal value As String)
            txtURL.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The embed code the panel shows now; the dialog starts from it.
    ''' </summary>
    Public WriteOnly Property EmbeddedContent As String
        Set(ByVal value As String)
            txtEmbed.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The embed code to store with the page.
    ''' </summary>
    Public ReadOnly Property SavedEmbed As String
        Get
            Return txtEmbed.Text.Trim()
        End Get
    End Property

    Public Property TargetSpot As Integer
        Get
            Return cboPosition.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            If value >= 0 AndAlso value < cboPosition.Items.Count Then cboPosition.SelectedIndex = value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If URL.Length = 0 AndAlso SavedEmbed.Length = 0 Then
            MessageBox.Show(Me, "Enter the address of the page to embed.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        If URL.Length > 0 AndAlso Not URL.Contains("://") Then URL = "http://" & URL
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Finds the page in the browser dialog; the address it closes on with OK becomes URL.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Using find As New frmFindURL()
            If find.ShowDialog(Me) = DialogResult.OK Then URL = find.URL
        End Using
    End Sub

    Private Sub frmEmbedPage_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        m_Instance = Me
    End Sub

    Private Sub frmEmbedPage_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        m_Instance = Nothing
    End Sub

End Class
