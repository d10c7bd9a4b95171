''' <summary>
''' Loads a prepared-notes notebook into the session document's filmstrip. SetPreparedNotes stores
''' the notebook and flag on mdiNORDEDOR, then calls PreparedNotesFilmstrip. That method creates or
''' reuses the session document's FilmStrip50, adds one image slot per page and queues each page in
''' the image cache. On most failures it clears the filmstrip and the stored notebook;
''' SetPreparedNotes checks for this to reset its flag instead of showing the panel. Both rely on
''' ServerCon.SessionDoc: without it SetPreparedNotes skips the filmstrip, and
''' PreparedNotesFilmstrip throws into its own handler.
''' </summary>
Public Class PreparedFilmStripFill

    Public Shared Sub SetPreparedNotes(ByVal nb As ElviLio.Controls.NoteBook)
        If nb.HasAudio = True Then
            ' Audio is removed before the notebook is stored, so the stored notebook never keeps
            ' it.
            nb.ClearAudio() 'don't need audio, kill it...
        End If
        mdiNORDEDOR.nbPreparedNotes = nb
        mdiNORDEDOR.ResetPreparedNotesIndex()
        mdiNORDEDOR.boolPreparedNotes = True
        ' This status text is not reset by either method.
        mdiNORDEDOR.Instance.sbpSave.Text = My.Resources.velravex.BuildingPreparedNotesFilmstrip
        'create prepared notes filmstrip
        Dim doc As frmDocument = ServerCon.SessionDoc
        If (Not doc Is Nothing) Then
            ' On failure this clears the filmstrip and stored notebook itself, so the flag is
            ' cleared as well and the panel is left alone.
            PreparedNotesFilmstrip()
            If mdiNORDEDOR.nbPreparedNotes Is Nothing Then
                mdiNORDEDOR.boolPreparedNotes = False
            Else
                ' Add Prepared notes filmstrip to Expandable Panel
                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.PreparedNotes = doc.PreparedNotesFilmstrip
                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ActivateControl(NordeDor.Common.NordeDorControlType.PreparedNotes)
            End If
            'prepared notes showing, disable active notebook commands that relate to image creation...(notebook should be surpressing stuff but this should be disabled for safety..that way changes require more testing)

            If mdiNORDEDOR.Instance.ActiveMdiChild Is ServerCon.SessionDoc Then
                ' Document items are re-enabled only when the session document is the active MDI
                ' child.
                ServerCon.SessionDoc.EnableDocumentItems()
            End If
        End If
    End Sub

    Public Shared Sub PreparedNotesFilmstrip()
        Dim doc As frmDocument = Nothing
        Try
            If (Not ServerCon.SessionDoc Is Nothing) Then
                doc = ServerCon.SessionDoc
                Dim fs As ElviLio.Client.FilmStrip50 = Nothing
                ' An existing filmstrip is reused, so loading another prepared notebook clears and
                ' refills it instead of creating a second one.
                If (doc.PreparedNotesFilmstrip Is Nothing) Then
                    fs = New ElviLio.Client.FilmStrip50(doc.Handle, True, True)
                    doc.PreparedNotesFilmstrip = fs
                Else
                    fs = doc.PreparedNotesFilmstrip
                End If
                ' Cleared before pages are added, so images from an earlier prepared notebook do
                ' not remain.
                fs.ClearViewer()
                mdiNORDEDOR.Instance.UpdateFilmstripDock(doc)
                If (Not mdiNORDEDOR.nbPreparedNotes Is Nothing) Then
                    Dim pages As New List(Of ElviLio.Controls.Page)()

                    pages = mdiNORDEDOR.nbPreparedNotes.GetPages()
                    mdiNORDEDOR.nbPreparedNotes.JoinImageThread()

                    ' This is the same object as fs, either just created or reused above.
                    ServerCon.SessionDoc.PreparedNotesFilmstrip.SetCurrentPanel(1)
                    ' Redraw stays off while the panels are added and is turned back on once they
                    ' are all in place.
                    fs.SupressRedraw = True
                    For i As Integer = 0 To pages.Count - 1
                        ' Panels are numbered from 1, so page index 0 goes to panel 1; three pages
                        ' fill panels 1, 2 and 3.
                        fs.addImage(pages(i).UniqueID, String.Empty, i + 1, True)
                    Next
                    fs.SetCurrentPanel(1)

                    fs.SupressRedraw = False

                    ' Each page is marked dirty and queued with the same 1-based panel number and
                    ' the filmstrip's ID, so the cache's output lines up with the panel added for
                    ' it.
                    For i As Integer = 0 To pages.Count - 1
                        pages(i).IsDirty = True
                        mdiNORDEDOR.Instance.imageCache.AddPageToQueue(pages(i), i + 1, fs.ID, System.Guid.Empty, True)
                    Next
                End If
                If (Not mdiNORDEDOR.Instance Is Nothing) Then
                    mdiNORDEDOR.Instance.Activate()
                End If
            Else
                ' A missing session document is sent into the catch below, so it gets the message
                ' box and cleanup with doc still Nothing.
                Throw New Exception("Could not retrieve session document during prepared notes filmstrip creation.")
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
            ' A failure with this exact message is only logged: the message box and cleanup are
            ' skipped, so nbPreparedNotes stays set and SetPreparedNotes goes on to show the
            ' panel.
            If ex.Message = "Cannot call Invoke or InvokeAsync on a control until the window handle has been created." Then
                Return
            End If
            MessageBox.Show(My.Resources.meltenex.ErrOccuredCreatingPreparedNBNotBroughtIn, My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK)
            NordeDor.Common.Log.WriteException(ex)
            ' doc is still Nothing when the failure was the missing session document.
            If doc IsNot Nothing Then
                doc.PreparedNotesFilmstrip = Nothing
            End If
            ' SetPreparedNotes checks this field to learn that the build failed.
            mdiNORDEDOR.nbPreparedNotes = Nothing
            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.PreparedNotes = Nothing
        End Try

    End Sub

End Class
