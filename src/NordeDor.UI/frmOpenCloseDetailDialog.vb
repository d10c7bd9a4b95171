Imports System.IO
Imports NordeDor.Common

''' <summary>
''' Manages the list of applications the teacher can open or close on workstations
''' (UserPreferences.OpenCloseAppList): add a program, remove one. Changes are kept only on OK; a
''' program added here is marked new, so the open/close dialog preselects it once.
''' </summary>
Public Class frmOpenCloseDetailDialog

    Private ReadOnly m_Apps As New List(Of ApplicationInfo)

    Private Sub frmOpenCloseDetailDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If ServerCon.Preferences.OpenCloseAppList IsNot Nothing Then m_Apps.AddRange(ServerCon.Preferences.OpenCloseAppList)
        RefreshList()
    End Sub

    Private Sub RefreshList()
        lbApps.BeginUpdate()
        lbApps.Items.Clear()
        For Each app As ApplicationInfo In m_Apps
            lbApps.Items.Add(app)
        Next
        lbApps.EndUpdate()
        btnRemove.Enabled = lbApps.Items.Count > 0
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        Using dlg As New OpenFileDialog
            dlg.DereferenceLinks = True
            dlg.Filter = My.Resources.velravex.ExeFileType
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                Dim app As New ApplicationInfo(Path.GetFileNameWithoutExtension(dlg.FileName), dlg.FileName)
                If m_Apps.Contains(app) Then Return
                app.isNewApp = True
                m_Apps.Add(app)
                RefreshList()
                lbApps.SelectedItem = app
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End Using
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        Dim app As ApplicationInfo = TryCast(lbApps.SelectedItem, ApplicationInfo)
        If app Is Nothing Then Return
        m_Apps.Remove(app)
        RefreshList()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ServerCon.Preferences.OpenCloseAppList = New List(Of ApplicationInfo)(m_Apps)
        ' A removed default application stops being the default.
        If ServerCon.Preferences.DefaultOpenApplication IsNot Nothing AndAlso Not m_Apps.Contains(ServerCon.Preferences.DefaultOpenApplication) _
            AndAlso Not ApplicationInfo.GetDefaultApps.Contains(ServerCon.Preferences.DefaultOpenApplication) Then
            ServerCon.Preferences.DefaultOpenApplication = New ApplicationInfo
        End If
        DialogResult = DialogResult.OK
    End Sub

End Class
