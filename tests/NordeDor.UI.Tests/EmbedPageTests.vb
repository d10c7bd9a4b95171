Imports NordeDor.UI

''' <summary>
''' The web page dialog (frmEmbedPage) finds its address in the browser dialog (frmFindURL).
''' </summary>
Public Class EmbedPageTests

    <Fact>
    Public Sub Browse_TakesTheAddressChosenInTheBrowserDialog()
        Using dlg As New frmEmbedPage()
            dlg.Show()
            Dim chosen As Boolean = False
            ' The browser dialog is modal: the user's choice is made from the idle loop it runs.
            Dim choose As EventHandler =
                Sub(s, e)
                    Dim find As frmFindURL = Application.OpenForms.OfType(Of frmFindURL)().FirstOrDefault()
                    If find Is Nothing OrElse chosen Then Return
                    chosen = True
                    Try
                        find.Controls.Find("txtURL", True).Single().Text = "http://example.org/lesson"
                        DirectCast(find.Controls.Find("btnInsert", True).Single(), Button).PerformClick()
                    Finally
                        If find.Visible AndAlso find.DialogResult = DialogResult.None Then find.DialogResult = DialogResult.Cancel
                    End Try
                End Sub
            AddHandler Application.Idle, choose
            Try
                DirectCast(dlg.Controls.Find("btnBrowse", True).Single(), Button).PerformClick()
            Finally
                RemoveHandler Application.Idle, choose
            End Try
            Assert.True(chosen)
            Assert.Equal("http://example.org/lesson", dlg.URL)
            dlg.Close()
        End Using
    End Sub

End Class
