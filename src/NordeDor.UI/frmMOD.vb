''' <summary>
''' Shows a shared message-of-the-day string in a dialog. Callers set MessOfDay before showing the
''' form, and Load copies it into the text box and sets bBeenDisplay. Instance refers to the open
''' form from Load until Closing clears it.
''' </summary>
Public Class frmMOD
    Public Shared bBeenDisplay As Boolean = False
    Private Shared strMod As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    ' Instance property indicates if the property form is currently
    ' active; it is either a valid reference or Nothing (if not
    ' visible)
    Friend Shared ReadOnly Property Instance() As frmMOD
        Get
            Return m_Instance
        End Get
    End Property


    Public Shared ReadOnly Property bHaveMessage() As Boolean
        Get
            ' True for any non-empty text, including text that is only whitespace.
            Return Not strMod.Equals(String.Empty)
        End Get
    End Property

    Public Shared Property MessOfDay() As String
        Get
            Return strMod
        End Get
        Set(ByVal Value As String)
            strMod = Value
        End Set
    End Property

    Private Shared m_Instance As frmMOD

    Private Sub frmMOD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Instance = Me
        txtBox.Text = strMod
        ' Nothing in this class resets this flag, so it records that the form has been loaded at
        ' least once.
        bBeenDisplay = True
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub frmMOD_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate

    End Sub

    Private Sub frmMOD_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Owner = Nothing
        m_Instance = Nothing
    End Sub
End Class
