Imports NordeDor.ElviLio.Graphics
Imports NordeDor.ElviLio.Controls


''' <summary>
''' Palette thumbnails on frmPalette.picPalette. Each Tag holds the box's index, which is also its
''' index into frmPalette.fileNames.
''' </summary>
Public Class paletteArray : Inherits CollectionBase
    Implements IDisposable
    Private ReadOnly HostForm As Form

    Default Public ReadOnly Property Item(ByVal Index As Integer) As PictureBox
        Get
            Return DirectCast(List(Index), PictureBox)
        End Get
    End Property

    Function AddNewPalette() As PictureBox
        Dim newPicture = New PictureBox()
        newPicture.Parent = frmPalette.instance.picPalette
        AddHandler newPicture.Click, AddressOf ClickHandler

        List.Add(newPicture)
        frmPalette.instance.picPalette.Controls.Add(newPicture)

        newPicture.Width = 49
        newPicture.Height = 49
        newPicture.BorderStyle = BorderStyle.None
        ' The index is taken after adding, so the first box is 0.
        newPicture.Tag = Count - 1
        ' The grid is four per row with a 60 px pitch and a 4 px margin. For example, index 5
        ' gives row 1, column 1, so Top and Left are both 64.
        newPicture.Top = (newPicture.Tag \ 4) * 60 + 4
        newPicture.Left = (newPicture.Tag Mod 4) * 60 + 4
        newPicture.Visible = True
        Return newPicture
    End Function

    Public Sub New(ByVal host As Form)
        HostForm = host
    End Sub

    Public Sub ClickHandler(sender As Object, e As EventArgs)
        ' Selecting a palette sets the drawing tool's file, borders the clicked box and clears
        ' every other border.
        clsDrawingTool.PalettePathAndFile = frmPalette.instance.fileNames(CInt(CStr(CType(sender, PictureBox).Tag)))
        CType(sender, PictureBox).BorderStyle = BorderStyle.FixedSingle
        UnselectOthers(CType(sender, PictureBox))
    End Sub

    Public Sub UnselectOthers(pic As PictureBox)
        For j = 0 To Count - 1
            If j <> pic.Tag Then
                Me(j).BorderStyle = BorderStyle.None
            End If
        Next
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Picture boxes are disposed only on an explicit Dispose, never from a finalizer.
        If Not Me.disposedValue Then
            If disposing Then
                For Each Picbox As PictureBox In List
                    Picbox.Dispose()
                Next
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
