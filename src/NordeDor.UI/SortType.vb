''' <summary>
''' Sort categories backed by Byte, so each value takes one byte.
''' </summary>
Public Enum SortType As Byte
    NoType = 0
    StringType = 1
    DateType = 2
    SizeType = 3
    RangeType = 4
End Enum
