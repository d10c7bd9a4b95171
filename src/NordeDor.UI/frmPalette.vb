''' <summary>
''' Lists palette folders and shows each folder's images as thumbnail picture boxes, then hands the
''' chosen image path to the drawing tool. Load fills the combo box from the subfolders of the
''' Palettes directory next to the executable, followed by user-added folders, and then selects one.
''' Each selection change clears the old boxes, builds the folder path, starts a Dir enumeration in
''' Nam and calls loadPalette, which walks the remaining Dir results and then calls setPictures. The
''' shared fields outlive the form, so the next instance gets back the folder list, the last palette
''' and the window position. Closing saves these values and unhooks from the main window's close
''' request.
''' </summary>
Public Class frmPalette

    Public Delegate Function GetThumbnailImageAbort() As Boolean
    Private callback As System.Drawing.Image.GetThumbnailImageAbort
    Public Shared customDIRS As New List(Of String)
    Public Shared LastPalette As String = String.Empty
    ''' <summary>
    ''' The trailing backslash lets folder and file names be appended directly.
    ''' </summary>
    Private paletteDir As String = Application.StartupPath & "\Palettes\"
    Public palettes As paletteArray
    Public fileNames As New List(Of String)
    ''' <summary>
    ''' path and Nam carry state between methods: loadPalette continues the Dir enumeration that its
    ''' caller started on path.
    ''' </summary>
    Dim path As String
    Dim Nam As String
    Dim amtloaded As Integer
    Public statusBarHold As String
    ''' <summary>
    ''' Stays Point.Empty until the first close, so the first window opens at its default location.
    ''' </summary>
    Private Shared _LastLoc As Point
    ''' <summary>
    ''' Set in Load and cleared in Closing, so instance is Nothing while no palette window is open.
    ''' </summary>
    Shared m_Instance As frmPalette = Nothing

    Friend Shared ReadOnly Property instance() As frmPalette
        Get
            Return m_Instance
        End Get
    End Property

    Private Sub frmPalette_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Screen.PrimaryScreen IsNot Nothing Then
            If Screen.PrimaryScreen.Bounds.Height <= 480 Then
                Me.Height = 200
            End If
        End If
        If Not _LastLoc.IsEmpty Then
            Me.Location = _LastLoc
        End If

        path = paletteDir
        m_Instance = Me

        ' Dir returns an empty string when the folder is missing.
        If Dir(path, FileAttribute.Directory) = String.Empty Then
            MessageBox.Show(Me, My.Resources.velravex.PalettesDirectoryNotFound, My.Resources.Resources.ErrorMsg)
        Else

            Nam = Dir(path, FileAttribute.Directory)
            ' Dir with the Directory attribute can also return plain files, and the loop stops at
            ' the first entry that is not a directory.
            Do While Nam <> String.Empty And (GetAttr(path & Nam) And FileAttribute.Directory) = FileAttribute.Directory

                cbPalettes.Items.Add(Nam)
                Nam = Dir()

            Loop

            ' Each custom path widens the drop-down to its measured text width plus 2 pixels when
            ' it would not fit.
            If customDIRS.Count <> 0 Then
                Dim g As Drawing.Graphics
                For A As Integer = 0 To customDIRS.Count - 1
                    cbPalettes.Items.Add(customDIRS.Item(A))

                    g = Me.CreateGraphics
                    Dim l As SizeF = g.MeasureString(customDIRS.Item(A), cbPalettes.Font)
                    If l.Width > cbPalettes.DropDownWidth Then

                        cbPalettes.DropDownWidth = CInt(g.MeasureString(customDIRS.Item(A), cbPalettes.Font).Width + 2)
                    End If
                    g.Dispose()
                Next
            End If
        End If

        If cbPalettes.Items.Count <> 0 Then
            ' Setting SelectedItem raises SelectedIndexChanged, which loads that palette.
            If cbPalettes.Items.Contains(LastPalette) Then
                cbPalettes.SelectedItem = LastPalette
            Else
                cbPalettes.SelectedItem = My.Resources.velravex.General
            End If
        End If

        ' Lets the main window close this form; Closing removes the handler.
        AddHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closeWindow

    End Sub

    Private Function loadPalette() As Boolean
        ' Disposing the previous paletteArray releases the old picture boxes before new ones are
        ' built.
        amtloaded = 0

        If palettes IsNot Nothing Then
            palettes.Dispose()
        End If
        palettes = New paletteArray(Me)
        Dim y As Integer = 0

        'add new pictureboxes
        Do Until Nam = String.Empty
            'check to make sure that it is a file and not that a directory of pictures is another directory and not another palette
            If (Nam.EndsWith(".jpg") Or Nam.EndsWith(".gif") Or Nam.EndsWith(".bmp") Or Nam.EndsWith(".ico") Or Nam.EndsWith(".png")) AndAlso (GetAttr(path & Nam) <> FileAttribute.Directory And Nam <> String.Empty) Then
                ' The extension test is case-sensitive, but Nam is lowercased by LCase in the
                ' caller and after each Dir(), so a file named PHOTO.PNG still matches. Each match
                ' adds one box and stores its full path at the same index in fileNames.
                If y >= amtloaded Then
                    'load a palette and its picture box if its of a valid type
                    If Nam.EndsWith(".jpg") Or Nam.EndsWith(".gif") Or Nam.EndsWith(".bmp") Or Nam.EndsWith(".ico") Or Nam.EndsWith(".png") Then
                        palettes.AddNewPalette()  'dynamically create new picture boxes based on number of images
                        amtloaded += 1
                        fileNames.Add(path & Nam) 'add the name of the pic

                        y += 1

                    End If
                End If
            End If


            ' Dir() without arguments continues the last enumeration and returns an empty string
            ' at the end, which ends the loop.
            Nam = Dir()
            If Not Nam Is Nothing Then
                Nam = Nam.ToLower()
            End If
        Loop
        setPictures()
        If amtloaded > 0 Then
            ' The first image is outlined and becomes the drawing tool's file. Returning False
            ' tells the caller that the folder had no images.
            palettes.Item(0).BorderStyle = BorderStyle.FixedSingle
            ElviLio.Controls.clsDrawingTool.PalettePathAndFile = fileNames.Item(0)
            Return True
        Else
            ElviLio.Controls.clsDrawingTool.PalettePathAndFile = String.Empty
            Return False
        End If
    End Function

    Private Sub setPictures()
        Try
            Dim aBmp As Bitmap
            For i = 0 To amtloaded - 1
                Me.palettes.Item(i).SizeMode = PictureBoxSizeMode.StretchImage
                ' Image.FromFile keeps the file locked until disposal, so the full bitmap is
                ' scaled to the box size and then disposed, while the thumbnail is kept.
                aBmp = CType(Image.FromFile(fileNames.Item(i)), Bitmap)
                Me.palettes.Item(i).Image = aBmp.GetThumbnailImage(Me.palettes.Item(i).Width, Me.palettes.Item(i).Height, Me.callback, IntPtr.Zero)
                aBmp.Dispose()
            Next
        Catch ex As Exception
            ' A failure stops the remaining images; boxes filled earlier keep their thumbnails.
            Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This must run before loadPalette resets amtloaded. Clearing fileNames makes the indices
    ''' start at 0 again.
    ''' </summary>
    Private Sub clear()
        For i = 0 To amtloaded - 1
            picPalette.Controls.Remove(Me.palettes.Item(i))
        Next
        fileNames.Clear()
    End Sub

    Private Sub cbPalettes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPalettes.SelectedIndexChanged
        Try

            clear()

            ' A colon as the second character marks a full drive path such as C:\Images, which is
            ' a custom folder. Any other entry is a subfolder name under paletteDir.
            If CStr(cbPalettes.SelectedItem)(1) = ":" Then
                path = cbPalettes.SelectedItem & "\"
            Else
                path = paletteDir & cbPalettes.SelectedItem & "\"
            End If
            ' FileAttribute.Normal returns files, and this first name primes Nam for loadPalette.
            Nam = LCase(Dir(path, FileAttribute.Normal))
            If Not loadPalette() Then
                MessageBox.Show(Me, My.Resources.velravex.DirectoryContainsNoImages, My.Resources.Resources.NordeDor)

                ' A folder with no images is dropped from both lists. Selecting index 0 re-enters
                ' this handler to load the first remaining entry.
                customDIRS.Remove(CStr(cbPalettes.SelectedItem))
                cbPalettes.Items.RemoveAt(cbPalettes.SelectedIndex)
                If cbPalettes.Items.Count > 0 Then
                    cbPalettes.SelectedIndex = 0
                End If

            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnCust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCust.Click
        Dim dlg As New FolderBrowserDialog()
        dlg.ShowNewFolderButton = False
        Dim result As DialogResult = dlg.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            customDIRS.Add(dlg.SelectedPath)
            Me.cbPalettes.Items.Add(dlg.SelectedPath)

            Dim g As Drawing.Graphics = Me.CreateGraphics()
            Dim s As SizeF = g.MeasureString(dlg.SelectedPath, Me.cbPalettes.Font)

            If s.Width > cbPalettes.DropDownWidth Then

                Me.cbPalettes.DropDownWidth = CInt(g.MeasureString(dlg.SelectedPath, Me.cbPalettes.Font).Width + 2)
            End If

            g.Dispose()
            ' This raises SelectedIndexChanged; if the folder has no images, it is removed again
            ' there.
            Me.cbPalettes.SelectedItem = dlg.SelectedPath
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' DirectCast throws if the active MDI child is not a frmDocument.
        Dim frmActive As frmDocument = DirectCast(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument)
        ' Any palette graphic still in progress in the document or the margin is finished before
        ' the tool used before the palette is reselected.
        If frmActive.Inboxes.localTool.activeGraphic Then
            frmActive.Inboxes.FinishPalette()
        End If
        If mdiNORDEDOR.Instance.StudentMargin.localTool.activeGraphic Then
            mdiNORDEDOR.Instance.StudentMargin.FinishPalette()
        End If
        mdiNORDEDOR.Instance.SelectTool(frmActive.Inboxes.localTool.nonPaletteTool)
        Me.Close()
    End Sub

    Private Sub closeWindow()
        ' PerformClick makes a close requested by the main window run the same finishing steps as
        ' the Close button.
        Me.btnClose.PerformClick()
    End Sub

    Private Sub frmPalette_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        _LastLoc = Me.Location

        RemoveHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closeWindow
        ElviLio.Controls.clsDrawingTool.activePalette = False
        Me.Owner = Nothing
        m_Instance = Nothing
        ' The combo text is saved so that Load can reselect this palette next time.
        LastPalette = Me.cbPalettes.Text

        ' Puts back the status bar text held in statusBarHold.
        mdiNORDEDOR.Instance.sbpTool.Text = statusBarHold
    End Sub
End Class
