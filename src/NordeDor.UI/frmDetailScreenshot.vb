''' <summary>
''' Shows a captured screenshot and lets the user add it to a new notebook or to an open notebook
''' window. On load, the notebook list gets a "new notebook" entry, then the title of each open
''' document window in the main window. Append either builds a new document around the image or
''' pastes the image into the chosen document, first adding a page and jumping to it unless that
''' notebook is still untouched. Resize scales the picture box to fit inside the ideal-aspect panel,
''' keeping the image's proportions and centring it. A shared instance is set on load and cleared
''' when the form closes.
''' </summary>
Public Class frmDetailScreenshot

    Private Shared m_Instance As frmDetailScreenshot
    Public Shared ReadOnly Property Instance() As frmDetailScreenshot
        Get
            Return m_Instance
        End Get
    End Property

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub frmDetailScreenshot_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        m_Instance = Nothing
    End Sub

    Private Sub frmDetailScreenshot_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Instance = Me
        Me.cbNotebooks.Items.Clear()
        ' This first entry is the marker that btnAppend_Click compares against to choose a new
        ' notebook, and index 0 selects it by default.
        Me.cbNotebooks.Items.Add("<--" & My.Resources.NewNotebook & "-->")
        For Each f As Form In mdiNORDEDOR.Instance.MdiChildren
            If TypeOf f Is NordeDor.UI.frmDocument Then
                ' Entries are window titles; btnAppend_Click later finds the document by this
                ' title through mdiNORDEDOR.Document.
                Me.cbNotebooks.Items.Add(f.Text)
            End If
        Next
        Me.cbNotebooks.SelectedIndex = 0
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Me.Close()
    End Sub

    Private Sub btnAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppend.Click
        ' Passing the image through the clipboard yields it as a Bitmap for pasteDemoShot, and it
        ' also replaces whatever the clipboard held.
        Clipboard.SetDataObject(picBox.Image)
        Dim bm As Bitmap = Clipboard.GetDataObject().GetData(DataFormats.Bitmap)
        If cbNotebooks.SelectedItem = "<--" & My.Resources.NewNotebook & "-->" Then
            '1. Create the new notebook.
            Dim doc As New frmDocument(String.Format(My.Resources.eldemex.NotebookWithFormat, mdiNORDEDOR.DocIndex), Guid.Empty, String.Empty, ElviLio.Enums.CUserType.Teacher, False)
            doc.Inboxes.pasteDemoShot(bm)
            Me.Close()
        Else
            ' If no open document has this title, nothing is pasted and the form stays open.
            Dim f As frmDocument = mdiNORDEDOR.Document(Me.cbNotebooks.SelectedItem)
            If f IsNot Nothing Then
                f.Activate()
                ' A notebook with no content yet takes the shot on its current page, with no page
                ' added.
                If f.Inboxes.dScroll.isVirginNotebook Then
                    f.Inboxes.pasteDemoShot(bm)
                Else
                    '2. Add a page (which automatically selects).
                    Dim doc As New ElviLio.Controls.Page
                    f.Inboxes.dScroll.AddPage(doc)
                    ' In a shared session the new page is sent to the other participants before
                    ' the jump and paste.
                    If f.Inboxes.dScroll.InSession Then
                        f.transmitObj(doc, TransmitInfo.AddPage)
                    End If
                    ' Jumps to the panel numbered by the page count after the new page was added.
                    f.Inboxes.dScroll.JumpToPanel(f.Inboxes.dScroll.PageCount)
                    f.Inboxes.pasteDemoShot(bm)
                End If
                Me.Close()
            End If
        End If
    End Sub

    Private Sub frmDetailScreenshot_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If picBox.Image Is Nothing Then
            ' Until an image is assigned there are no proportions to fit.
            Return
        End If

        ' Example with a 400x300 panel (ratio 1.333): an 800x400 image (2.0) gets width 400,
        ' height 200 and top 50; a 300x600 image (0.5) gets height 300, width 150 and left 125.
        Dim cAspectRatio As Double = CType(pnlIdealAspect.Width, Double) / CType(pnlIdealAspect.Height, Double)
        Dim aAspectRatio As Double
        With picBox.Image
            aAspectRatio = picBox.Image.Width / picBox.Image.Height
            If aAspectRatio < cAspectRatio Then
                picBox.Height = Me.pnlIdealAspect.Height
                ' If the aspect ratio is less than the container's aspect ratio (the container is wider)...
                picBox.Width = Math.Floor(picBox.Height * aAspectRatio)
            Else
                ' If the aspect ratio is greater than the container's aspect ratio (the container is taller)...
                picBox.Width = pnlIdealAspect.Width
                picBox.Height = Math.Floor(picBox.Width / aAspectRatio)
            End If
            picBox.Left = (pnlIdealAspect.Width - picBox.Width) / 2.0R
            picBox.Top = (pnlIdealAspect.Height - picBox.Height) / 2.0R
        End With
    End Sub


End Class
