''' <summary>
''' Opens notebooks either from the server or from a local path. Each path builds an ElviLio
''' NoteBook, checks its RetCode, and only on 0 wraps it in a frmDocument and records it in
''' RecentlyUsedManager. A failed server open shows the error, returns the nonzero RetCode, and for
''' two specific codes drops the recent-file entry. A failed local open shows the error and returns
''' Nothing. Both failure paths reset the cursor to the default. Shared server notebooks get a name
''' suffix and are marked as modified, never saved and without a file name.
''' </summary>
Public Class NotebookManager
    ''' <summary>
    ''' Returns the notebook's RetCode, 0 on success; after an exception it shows a message and
    ''' returns -1.
    ''' </summary>
    Public Shared Function OpenServerNotebook(ByVal nbName As String, ByVal dclassid As System.Guid, _
    ByVal cName As String, ByVal sharedNB As Boolean) As Integer
        ' Any exception, whether from building the notebook, registering it or creating the
        ' document, is logged, shown with its message and turned into a return of -1.
        Try
            Dim pObj As ElviLio.Controls.NoteBook = New ElviLio.Controls.NoteBook(False, False, nbName, Application.ProductVersion, dclassid, sharedNB)

            If (Not pObj Is Nothing) Then
                If (pObj.RetCode <> 0) Then
                    MessageBox.Show(mdiNORDEDOR.Instance, Common.Errors.getMessage(pObj.RetCode), My.Resources.velravex.NotebookOpenError, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Only these two RetCodes remove the notebook from the recent server files;
                    ' other failures leave the entry in place.
                    If pObj.RetCode = 900000107 Or pObj.RetCode = 900000199 Then
                        RecentlyUsedManager.Instance.UnregisterServerFile(nbName, CommunicationStringManager.GetCommunicationString, dclassid.ToString, cName, ServerCon.User.strUserID)
                    End If
                    Cursor.Current = Cursors.Default
                    Return pObj.RetCode
                End If

                If sharedNB Then
                    ' The suffix is added after the open succeeded, so the suffixed name is what
                    ' gets registered and passed to the document, while the notebook itself was
                    ' opened under the plain name.
                    nbName = nbName & " " & My.Resources.rallevel.SharedNotebook
                End If
                RecentlyUsedManager.Instance.RegisterNewServerFile(nbName, CommunicationStringManager.GetCommunicationString, dclassid.ToString, cName, ServerCon.User.strUserID, sharedNB)
                Dim doc As New frmDocument(nbName, dclassid, cName, NordeDor.ElviLio.Enums.Convert.toCUserType(CType(ServerCon.User.nDUserTypeID, NordeDor.ElviLio.Enums.DUserType)), pObj)
                If sharedNB Then
                    ' Runs after the document is built; with no file name, isModified True and
                    ' hasBeenSaved False, the shared copy looks like new content that still has to
                    ' be saved.
                    pObj.fileName = String.Empty
                    pObj.isModified = True
                    pObj.hasBeenSaved = False
                End If
                ' Always 0 here, because every nonzero RetCode returned above.
                Return pObj.RetCode
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
            MessageBox.Show(mdiNORDEDOR.Instance, String.Format(My.Resources.velravex.ErrorOccuredTryingToOpenNotebook, ex.Message), My.Resources.velravex.OpenNotebookError, MessageBoxButtons.OK)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Returns the new document when RetCode is 0, otherwise shows the error and returns Nothing.
    ''' </summary>
    Public Shared Function OpenLocalNotebook(ByVal path As String) As frmDocument
        Dim pObj As New ElviLio.Controls.NoteBook(True, False, path, Application.ProductVersion, System.Guid.Empty, False)
        If (Not pObj Is Nothing) Then

            If (pObj.RetCode = 0) Then
                ' The title is the path trimmed by TrimFileName, Guid.Empty and an empty class
                ' name stand for no server class, and the user type is fixed to Administrator for
                ' local files.
                Dim doc As New frmDocument(NordeDor.ElviLio.Controls.NoteBook.TrimFileName(path), System.Guid.Empty, String.Empty, NordeDor.ElviLio.Enums.CUserType.Administrator, pObj)
                ' The full path is kept separately because the title only holds the trimmed name.
                doc.FilePath = path
                RecentlyUsedManager.Instance.RegisterNewFile(path)
                Return doc
            Else
                MessageBox.Show(mdiNORDEDOR.Instance, Common.Errors.getMessage(pObj.RetCode), My.Resources.velravex.NotebookOpenError, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Cursor.Current = Cursors.Default
            End If
        End If
        Return Nothing
    End Function
End Class
