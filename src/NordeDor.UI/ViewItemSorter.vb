' Orders ListView items by the text of one sub-item column, for use as a ListView item sorter.
' ColumnIndex, Sorting and SortAs are set before a sort. Compare then reads the chosen column from
' both items and compares it as a number, a date, the start of a range, or plain text. It flips
' the result for descending order and returns 0 when the order is None.
Imports System.Collections
Imports System.Windows.Forms
Public Class viewItemSorter
    Implements IComparer

    Private m_columnindex As Integer = 0
    Private m_order As SortOrder = SortOrder.Ascending
    ''' <summary>
    ''' Stays at its default value until SortAs is set; any value other than the three handled types
    ''' sorts as text.
    ''' </summary>
    Private m_SortType As SortType
    Public Property ColumnIndex() As Integer
        Get
            Return m_columnindex
        End Get
        Set(ByVal Value As Integer)
            m_columnindex = Value
        End Set
    End Property

    Public Property Sorting() As SortOrder
        Get
            Return m_order
        End Get
        Set(ByVal Value As SortOrder)
            m_order = Value
        End Set
    End Property

    Public Property SortAs() As SortType
        Get
            Return m_SortType
        End Get
        Set(ByVal Value As NordeDor.UI.SortType)
            m_SortType = Value
        End Set
    End Property
    ''' <summary>
    ''' Both arguments must be ListViewItems with a sub-item at ColumnIndex, since the casts and
    ''' sub-item reads depend on it.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim lvItemX As ListViewItem = CType(x, ListViewItem)
        Dim lvItemY As ListViewItem = CType(y, ListViewItem)

        If m_SortType = SortType.SizeType Then
            ' Val reads the leading number of the text, so 12 KB gives 12, and text with no
            ' leading number gives 0.
            Dim sizeX As Integer = Val(lvItemX.SubItems(m_columnindex).Text)
            Dim sizeY As Integer = Val(lvItemY.SubItems(m_columnindex).Text)
            ' Starts at 0, so equal sizes compare as equal.
            Dim comparison As Integer
            If sizeX > sizeY Then
                comparison = 1
            ElseIf sizeX < sizeY Then
                comparison = -1
            End If
            If m_order = SortOrder.Ascending Then
                Return comparison
            ElseIf m_order = SortOrder.Descending Then
                Return -comparison
            ElseIf m_order = SortOrder.None Then
                Return 0
            End If
        ElseIf m_SortType = SortType.DateType Then
            Dim dateX As Date
            Dim ParsedX As Boolean = Date.TryParse(lvItemX.SubItems(m_columnindex).Text, dateX)
            Dim dateY As Date
            Dim ParsedY As Boolean = Date.TryParse(lvItemY.SubItems(m_columnindex).Text, dateY)

            ' If either side fails to parse, the pair is treated as equal.
            If Not ParsedX Or Not ParsedY Then
                Return 0
            End If

            If m_order = SortOrder.Ascending Then
                Return Date.Compare(dateX, dateY)
            ElseIf m_order = SortOrder.Descending Then
                ' For descending order the arguments are swapped rather than the result negated.
                Return Date.Compare(dateY, dateX)
            ElseIf m_order = SortOrder.None Then
                Return 0
            End If

        ElseIf m_SortType = SortType.RangeType Then

            ' Only the part before the first dash is compared, so 10-20 against 5-8 compares 10
            ' with 5 and gives 1 when ascending.
            Dim RangeX() As String = lvItemX.SubItems(m_columnindex).Text().Split("-")
            Dim RangeY() As String = lvItemY.SubItems(m_columnindex).Text().Split("-")

            Dim numX As Integer = Val(RangeX(0))
            Dim numY As Integer = Val(RangeY(0))
            ' Stays 0 when the starting numbers are equal, so ranges that share a start tie.
            Dim comparison As Integer
            If numX > numY Then
                comparison = 1
            ElseIf numX < numY Then
                comparison = -1
            End If
            If m_order = SortOrder.Ascending Then
                Return comparison
            ElseIf m_order = SortOrder.Descending Then
                Return -comparison
            ElseIf m_order = SortOrder.None Then
                Return 0
            End If
        Else
            Dim textX As String = lvItemX.SubItems(m_columnindex).Text
            Dim textY As String = lvItemY.SubItems(m_columnindex).Text
            If m_order = SortOrder.Ascending Then
                ' String.Compare with two arguments compares by the current culture and is
                ' case-sensitive.
                Return [String].Compare(textX, textY)
            ElseIf m_order = SortOrder.Descending Then
                Return [String].Compare(textY, textX)
            ElseIf m_order = SortOrder.None Then
                Return 0
            End If

        End If

    End Function

End Class
