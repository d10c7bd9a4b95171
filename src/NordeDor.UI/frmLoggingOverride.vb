Imports NordeDor.Common

''' <summary>
''' Lets an administrator override on this computer the logging level the server sets: follow the
''' server (-1), always log (7) or never log (0). The choice is saved in NordeDorSettings.
''' </summary>
Public Class frmLoggingOverride

    Private Const OverrideNone As Integer = -1
    Private Const OverrideOn As Integer = 7
    Private Const OverrideOff As Integer = 0

    Private Sub frmLoggingOverride_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim settings As NordeDorSettings = NordeDorSettings.Load()
        Select Case settings.LoggingOverride
            Case OverrideNone
                rbServerDefault.Checked = True
            Case OverrideOff
                rbAlwaysOff.Checked = True
            Case Else
                rbAlwaysOn.Checked = True
        End Select
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim settings As NordeDorSettings = NordeDorSettings.Load()
        If rbServerDefault.Checked Then
            settings.LoggingOverride = OverrideNone
        ElseIf rbAlwaysOn.Checked Then
            settings.LoggingOverride = OverrideOn
        Else
            settings.LoggingOverride = OverrideOff
        End If
        settings.LoggingOverrideByUser = False
        settings.Save()
        DialogResult = DialogResult.OK
    End Sub

End Class
