''' <summary>
''' Bit flags picking which corners are curved. Each corner owns one bit (1, 2, 4, 8), so each named
''' combination is an Or of those bits. For example, TopLeft_TopRight is 3.
''' </summary>
<Flags()>
Public Enum CornerCurveMode
    None = 0
    TopLeft = 1
    TopRight = 2
    TopLeft_TopRight = TopLeft Or TopRight
    BottomLeft = 4
    TopLeft_BottomLeft = TopLeft Or BottomLeft
    TopRight_BottomLeft = TopRight Or BottomLeft
    TopLeft_TopRight_BottomLeft = TopLeft Or TopRight Or BottomLeft
    ''' <summary>
    ''' BottomRight takes the highest bit. The combinations before it use only the lower three bits.
    ''' </summary>
    BottomRight = 8
    BottomRight_TopLeft = BottomRight Or TopLeft
    BottomRight_TopRight = BottomRight Or TopRight
    BottomRight_TopLeft_TopRight = BottomRight Or TopLeft Or TopRight
    BottomRight_BottomLeft = BottomRight Or BottomLeft
    BottomRight_TopLeft_BottomLeft = BottomRight Or TopLeft Or BottomLeft
    BottomRight_TopRight_BottomLeft = BottomRight Or TopRight Or BottomLeft
    ''' <summary>
    ''' All sets every corner bit: 1 Or 2 Or 4 Or 8 = 15.
    ''' </summary>
    All = TopLeft Or TopRight Or BottomLeft Or BottomRight
End Enum
