Imports NordeDor.Common

''' <summary>
''' Creates a class on the server, or copies (mode 1) or extends (mode 2) an existing one. A new
''' class takes a name, a description and its dates; a copy takes the dates of the new class; an
''' extension takes the new end date. OK closes the dialog only when the server accepted the
''' change.
''' </summary>
Public Class frmAddClass

    Private Const ModeCreate As Integer = 0
    Private Const ModeCopy As Integer = 1
    Private Const ModeExtend As Integer = 2

    Private ReadOnly m_ClassID As Guid = Guid.Empty
    Private ReadOnly m_Mode As Integer = ModeCreate
    Private m_AutoName As Integer = 0
    Private m_SemesterID As Integer = 0
    Private m_SemesterYear As Integer = 0

    ''' <summary>
    ''' A new class. The server's class rules are read when the dialog loads.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Copy (mode 1) or extend (mode 2) the class classid, with the rules GetCVDclassRequired
    ''' returned. Semesters off (bUseSemester False) means the dates are chosen here.
    ''' </summary>
    Public Sub New(ByVal classid As Guid, ByVal nRequiredFields As Integer, ByVal nAutoName As Integer, ByVal nAutoDesc As Integer, ByVal autoValues As DataSet, ByVal mode As Integer, ByVal bUseSemester As Boolean)
        InitializeComponent()
        m_ClassID = classid
        m_Mode = mode
        m_AutoName = nAutoName
    End Sub

    Private Sub frmAddClass_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        dtpStart.Value = Date.Today
        dtpEnd.Value = Date.Today.AddMonths(4)
        Select Case m_Mode
            Case ModeCreate
                Dim required, autoDesc, cycle As Integer
                Dim useSemester As Boolean
                Dim semesterName As String = String.Empty
                Dim today As DateTime
                Dim values As New DataSet
                Dim ret As Integer = ServerCon.Srv.GetCVDclassRequired(ServerCon.User.gNodeID, required, m_AutoName, autoDesc, useSemester, m_SemesterID, cycle, semesterName, m_SemesterYear, today, values)
                If ret <> 0 Then
                    MessageBox.Show(Me, Errors.getMessage(ret), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Text = "New class"
            Case ModeCopy
                Text = "Copy class"
                SetNameFieldsVisible(False)
            Case ModeExtend
                Text = "Extend class"
                SetNameFieldsVisible(False)
                lblStart.Visible = False
                dtpStart.Visible = False
        End Select
    End Sub

    Private Sub SetNameFieldsVisible(ByVal visible As Boolean)
        lblName.Visible = visible
        txtName.Visible = visible
        lblDescription.Visible = visible
        txtDescription.Visible = visible
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim ret As Integer
        If m_Mode <> ModeExtend AndAlso dtpEnd.Value.Date <= dtpStart.Value.Date Then
            MessageBox.Show(Me, "The end date must come after the start date.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Select Case m_Mode
            Case ModeCopy
                ret = ServerCon.Srv.CVCopyClass(ServerCon.User.gNodeID, m_ClassID, dtpStart.Value.Date, dtpEnd.Value.Date)
            Case ModeExtend
                ret = ServerCon.Srv.CVExtendClass(ServerCon.User.gNodeID, m_ClassID, dtpEnd.Value.Date)
            Case Else
                ' A name is needed unless the server names classes itself.
                If m_AutoName = 0 AndAlso txtName.Text.Trim().Length = 0 Then
                    MessageBox.Show(Me, "Enter a name for the class.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                ret = ServerCon.Srv.CVAddClass(ServerCon.User.gNodeID, m_SemesterID, m_SemesterYear, dtpStart.Value.Date, dtpEnd.Value.Date,
                                               txtName.Text.Trim(), txtDescription.Text.Trim(), String.Empty, String.Empty, String.Empty, 0, 0,
                                               String.Empty, String.Empty, String.Empty, String.Empty)
        End Select
        If ret = 0 Then
            DialogResult = DialogResult.OK
        Else
            MessageBox.Show(Me, Errors.getMessage(ret), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

End Class
