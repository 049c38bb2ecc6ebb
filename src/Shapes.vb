''' <summary>
''' The shapes that ShapeEx.Shape names. Its setter refuses Octagon, RoundedRectangle and Pentagon.
''' </summary>
Public Enum Shapes
    Rectangle
    Circle
    Hexagon
    Triangle
    Octagon
    RoundedRectangle
    Pentagon
End Enum
