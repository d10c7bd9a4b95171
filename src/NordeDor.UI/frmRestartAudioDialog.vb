Imports System.IO
Imports NordeDor.Common

''' <summary>
''' Shown when the session audio program could not be copied into place (error 900020031), which
''' happens while an earlier copy of it is still running. Close ends that program so the media can
''' be relaunched.
''' </summary>
Public Class frmRestartAudioDialog

    Private ReadOnly m_ProgramName As String

    ''' <param name="programName">The audio program's file name, as LateStartMedia, RestartMedia
    ''' or LateJoinMedia hand it back.</param>
    Public Sub New(ByVal programName As String)
        InitializeComponent()
        m_ProgramName = Path.GetFileNameWithoutExtension(If(programName, String.Empty))
        lblMessage.Text = String.Format("The session audio could not start because the audio program {0} is still running. Close it, then relaunch the media.", m_ProgramName)
        btnCloseProgram.Enabled = m_ProgramName.Length > 0
    End Sub

    Private Sub btnCloseProgram_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCloseProgram.Click
        For Each p As Process In Process.GetProcessesByName(m_ProgramName)
            Try
                p.Kill()
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        Next
        DialogResult = DialogResult.OK
    End Sub

End Class
