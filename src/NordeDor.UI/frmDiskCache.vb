''' <summary>
''' Shows a dialog where a trackbar and a numeric box stay in step, starting from the saved audio
''' cache size. OK stores the trackbar value in the shared field and Cancel stores -1, so the caller
''' reads that field after the dialog closes.
''' </summary>
Public Class frmDiskCache
    Public Shared diskCacheSize As Integer
    Private Sub frmDiskCache_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        nudDiskCacheSize.Value = ServerCon.Settings.AudioCacheSize
    End Sub
    Private Sub tbDiskCacheSize_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDiskCacheSize.Scroll
        ' Assigning only on a real difference keeps the two controls' handlers from needlessly
        ' setting each other back.
        If nudDiskCacheSize.Value <> tbDiskCacheSize.Value Then
            nudDiskCacheSize.Value = tbDiskCacheSize.Value
        End If
    End Sub
    Private Sub nudDiskCacheSIze_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudDiskCacheSize.ValueChanged
        If nudDiskCacheSize.Value <> tbDiskCacheSize.Value Then
            ' The numeric box holds a Decimal and the trackbar an Integer, so CInt rounds the
            ' value, for example 2.5 to 2.
            tbDiskCacheSize.Value = CInt(nudDiskCacheSize.Value)
        End If
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        diskCacheSize = tbDiskCacheSize.Value
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        diskCacheSize = -1
        Me.Close()
    End Sub
End Class
