''' <summary>
''' Dialog that pastes a captured image, set by the caller in imgCapture, into a notebook picked
''' from a dropdown. The choices are a new notebook or any open frmDocument child of the main MDI
''' window. Load publishes the form through the shared Instance and fills the list, and FormClosed
''' clears it. Append adds a page to an existing notebook when needed, pastes the image and returns
''' OK. Cancel disposes the image and returns Cancel.
''' </summary>
Public Class frmRSCapture
    Public imgCapture As Image
    Public Shared m_Instance As frmRSCapture

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Shared ReadOnly Property Instance() As frmRSCapture
        Get
            Return m_Instance
        End Get
    End Property

    Private Sub frmRSCapture_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Instance = Me
        Me.cbNotebooks.Items.Clear()
        ' Entry at index 0 holds Guid.Empty and the marker text that btnAppend_Click compares
        ' against to detect the new-notebook choice.
        Me.cbNotebooks.Items.Add(New mdiNORDEDOR.comboBI(String.Format("<--{0}-->", My.Resources.NewNotebook), Guid.Empty))
        'Add each notebook to the dropbox 
        For Each f As Form In mdiNORDEDOR.Instance.MdiChildren
            If TypeOf f Is frmDocument Then
                ' The notebook's Guid is read from the form's Tag, so Tag must hold a Guid here.
                Me.cbNotebooks.Items.Add(New mdiNORDEDOR.comboBI(f.Text, CType(f.Tag, Guid)))
            End If
        Next
        Me.cbNotebooks.SelectedIndex = 0
    End Sub
    Private Sub frmRSCapture_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        m_Instance = Nothing
    End Sub

    Private Sub btnAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppend.Click
        Try
            Dim target As frmDocument
            If cbNotebooks.SelectedItem.ToString = String.Format("<--{0}-->", My.Resources.NewNotebook) Then
                target = New frmDocument(String.Format(My.Resources.eldemex.NotebookWithFormat, mdiNORDEDOR.DocIndex), Guid.Empty, String.Empty, ElviLio.Enums.CUserType.Instructor, False)
            Else
                target = mdiNORDEDOR.Document(CType(cbNotebooks.SelectedItem, mdiNORDEDOR.comboBI).data)
                If target IsNot Nothing Then
                    target.Activate()
                    ' A new page is added only when isVirginNotebook is false, so the image lands
                    ' on a fresh last page.
                    If Not target.Inboxes.dScroll.isVirginNotebook Then
                        Dim pg As New ElviLio.Controls.Page()
                        target.Inboxes.dScroll.AddPage(pg)
                        ' During a session the added page is also sent out with AddPage.
                        If target.Inboxes.dScroll.InSession Then target.transmitObj(pg, TransmitInfo.AddPage)
                        target.Inboxes.dScroll.JumpToPanel(target.Inboxes.dScroll.PageCount)
                    End If
                End If
            End If
            ' Document can return Nothing, for example for a notebook closed after Load; then
            ' nothing is pasted but OK is still returned.
            If target IsNot Nothing Then
                Me.Cursor = Cursors.WaitCursor
                target.InvokePastScreenshot(imgCapture)
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
            Me.Cursor = Cursors.Default
            ' Leaving here skips setting DialogResult, so the dialog stays open after a failure.
            Exit Sub
        End Try
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' Only Cancel disposes the capture; after Append the image stays alive.
            If imgCapture IsNot Nothing Then imgCapture.Dispose()
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
        Finally
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Try
    End Sub
End Class
