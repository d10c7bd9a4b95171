' This partial form class handles buttons on the options form: testing audio, opening offline
' workgroups, and switching between a single communication-string box and the classic per-field
' server settings. The two communication views are kept consistent by synchCommunicationSettings,
' which treats whichever side is editable as the source (the string box when enabled, otherwise
' the classic fields), copies it through dykCommSettings into the other side, and then checks the
' proxy address when a proxy is used. The view toggle changes panels only when that sync returns
' Success; otherwise it shows a message chosen from the returned code and leaves the view as it
' was.
Imports System.Resources
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports NordeDor.UI.Presenter
Imports NordeDor.ElviLio.Controls.Ink
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports System.Drawing.Text
Imports NordeDor.Demonstration

Partial Public Class frmNordeDorOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Result of synchCommunicationSettings. ValidateCommString covers a malformed string, a string
    ''' that could not be rebuilt, and a missing server name, while ValidateProxy is returned only
    ''' after the server settings themselves passed.
    ''' </summary>
    Private Enum CommRetVal
        Success
        ValidateCommString
        ValidateProxy
    End Enum
    Public Enum ShowPanel
        Popular
        Session
        Tools
        ComSettings
        Customize
        Resources
    End Enum
#Region "Streaming Audio Recording"

    Private Sub btnTestAudio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTestAudio.Click
        ' The test is refused only when all three hold: a session is active, an audio controller
        ' exists and it is recording. Otherwise the test dialog opens modally and the Using block
        ' disposes it after it closes.
        If ServerCon.InSession Then
            If mdiNORDEDOR.Instance.audioController IsNot Nothing Then
                If mdiNORDEDOR.Instance.audioController.isRecording Then
                    MessageBox.Show(Me, My.Resources.UnableToTestAudio, My.Resources.NordeDor, MessageBoxButtons.OK)
                    Return
                End If
            End If
        End If
        Using atf As New frmAudioTest
            atf.ShowDialog()
        End Using
    End Sub

#End Region

#Region "Offline Workgroups Viewing"

        Private Sub btnWorkGroups_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWorkGroups.Click
            mdiNORDEDOR.Instance.OfflineWorkGroups()
        End Sub

#End Region

    Private Sub btnClassicView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClassicView.Click
        ' The sync runs once before branching so both directions use the same result. The button's
        ' text acts as the state flag: the "show" text means the classic panel is currently
        ' hidden.
        Dim synch As CommRetVal = synchCommunicationSettings()
        If btnClassicView.Text.Equals(My.Resources.ShowClassicCommSettings) Then
            If synch = CommRetVal.Success Then
                icipClassic.Visible = True
                btnClassicView.Text = My.Resources.HideClassicCommSettings
                ' Disabling the string box makes the classic fields the source for the next sync.
                tbxCommunicationString.Enabled = False
            Else
                If synch = CommRetVal.ValidateProxy Then
                    MessageBox.Show(My.Resources.CommTestFailWithProxy, My.Resources.NordeDor, MessageBoxButtons.OK)
                Else
                    MessageBox.Show(My.Resources.CommTestFailWithValidationError, My.Resources.NordeDor, MessageBoxButtons.OK)
                End If
            End If
        Else
            If synch = CommRetVal.Success Then
                icipClassic.Visible = False
                btnClassicView.Text = My.Resources.ShowClassicCommSettings
                tbxCommunicationString.Enabled = True
            Else
                If synch = CommRetVal.ValidateProxy Then
                    MessageBox.Show(My.Resources.CommTestFailWithProxy, My.Resources.NordeDor, MessageBoxButtons.OK)
                Else
                    MessageBox.Show(My.Resources.CommTestFailWithValidationError, My.Resources.NordeDor, MessageBoxButtons.OK)
                End If

            End If
        End If
    End Sub

    Private Function synchCommunicationSettings() As CommRetVal
        Dim commSuccess As CommRetVal = CommRetVal.Success
        ' The Enabled state of the string box decides which side is copied into the other.
        If tbxCommunicationString.Enabled Then
            If Not String.IsNullOrEmpty(tbxCommunicationString.Text) Then
                If dykCommSettings.ValidateCommunicationString(tbxCommunicationString.Text) Then
                    dykCommSettings.ParseCommunicationString(tbxCommunicationString.Text)
                    tbxServerName.Text = dykCommSettings.Server
                    tbxServerID.Text = dykCommSettings.InstitutionName
                    cbSSL.Checked = dykCommSettings.SSL
                    tbxPort.Text = dykCommSettings.Port
                    Dim commString As String = String.Empty
                    ' The string is regenerated from the parsed settings so the box shows the form
                    ' dykCommSettings produces; if regeneration fails the typed text stays and the
                    ' result is still Success.
                    If dykCommSettings.CreateCommunicationString(commString) Then
                        tbxCommunicationString.Text = commString
                    End If
                    commSuccess = CommRetVal.Success
                Else
                    commSuccess = CommRetVal.ValidateCommString
                End If
            Else
                ' An empty string with no stored server is accepted as is. With a stored server,
                ' every setting is reset (blank server and institution, the default port resource,
                ' SSL off), so clearing the string clears the connection.
                If String.IsNullOrEmpty(dykCommSettings.Server) Then
                    commSuccess = CommRetVal.Success
                Else
                    dykCommSettings.Server = ""
                    tbxServerID.Text = ""
                    dykCommSettings.InstitutionName = ""
                    tbxServerName.Text = ""
                    dykCommSettings.Port = My.Resources.velravex.Port80
                    tbxPort.Text = My.Resources.velravex.Port80
                    dykCommSettings.SSL = False
                    cbSSL.Checked = False
                    commSuccess = CommRetVal.Success
                End If
            End If
        Else
            If Not String.IsNullOrEmpty(tbxServerName.Text) Then
                dykCommSettings.Server = tbxServerName.Text
                dykCommSettings.InstitutionName = tbxServerID.Text
                dykCommSettings.SSL = cbSSL.Checked
                dykCommSettings.Port = tbxPort.Text
                Dim commString As String = String.Empty
                ' Unlike the string path, failing to build a string from the classic fields is
                ' reported as ValidateCommString.
                If dykCommSettings.CreateCommunicationString(commString) Then
                    tbxCommunicationString.Text = commString
                    commSuccess = CommRetVal.Success
                Else
                    commSuccess = CommRetVal.ValidateCommString
                End If
            Else
                If String.IsNullOrEmpty(dykCommSettings.Server) Then
                    commSuccess = CommRetVal.Success
                Else
                    ' This message is shown here and the caller then shows its own
                    ' validation-failure message as well.
                    MessageBox.Show(Me, My.Resources.NoServerOrIP, My.Resources.ValidationError, MessageBoxButtons.OK)
                    commSuccess = CommRetVal.ValidateCommString

                End If
            End If
        End If
        If commSuccess = CommRetVal.Success Then
            If cbUseProxy.Checked Then
                Try
                    ' Constructing the Uri is used purely as a format check and the object is
                    ' discarded; a relative or malformed address throws, which is logged and
                    ' mapped to ValidateProxy.
                    Dim u As New Uri(tbxProxy.Text)
                Catch ex As Exception
                    Log.WriteException(ex)
                    commSuccess = CommRetVal.ValidateProxy
                End Try
            End If
        End If
        Return commSuccess
    End Function

    Private Sub lblMonChat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblMonChat.Click

    End Sub

    Private Sub lblWorkstartionRestrictions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblWorkstartionRestrictions.Click

    End Sub
End Class
