''' <summary>
''' Gradient directions with explicit values 0 to 3, with None as 4.
''' </summary>
Public Enum LinearGradientMode
    Horizontal = 0
    Vertical = 1
    ForwardDiagonal = 2
    BackwardDiagonal = 3
    None = 4
End Enum
