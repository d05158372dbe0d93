''' <summary>
''' Lists three basic shape kinds: rectangle, ellipse and line.
''' </summary>
Public Enum PolygonShape
    Rectangle
    Ellipse
    Line
End Enum
