' Dialog that edits the row and column counts for the table drawing tool, kept in clsDrawingTool's
' TableRows and TableCols. Load copies them into the spinners and OK writes them back, while
' Cancel leaves them unchanged. The form also closes when the main window raises
' WindowsNeedClosing.
Imports NordeDor.ElviLio.Controls
Imports System.ComponentModel

Public Class frmSetTable

    'Singleton instance
    Friend Shared ReadOnly Property Instance() As frmSetTable
        Get
            Return m_Instance
        End Get
    End Property
    Private Shared m_Instance As frmSetTable = Nothing

    Private Sub frmSetTable_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        m_Instance = Me
        ' Set Value for number of table columns
        numericRows.Value = clsDrawingTool.TableRows
        numericCols.Value = clsDrawingTool.TableCols
        ' Removed again in Closing so the main window keeps no reference to a closed dialog.
        AddHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf CloseWindow

    End Sub

    Private Sub frmSetTable_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        RemoveHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf CloseWindow
        'Remove reference to exiting owner
        Owner = Nothing
        m_Instance = Nothing
    End Sub

    Public Sub CloseWindow()
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        ' Set Value for number of table columns
        clsDrawingTool.TableCols = CInt(numericCols.Value)
        clsDrawingTool.TableRows = CInt(numericRows.Value)
    End Sub

End Class
