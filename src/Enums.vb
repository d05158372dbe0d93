''' <summary>
''' Enumerations for drawing tool modes, eight bounding-box handle positions plus a rotation handle,
''' unit interaction states, and a fixed direction.
''' </summary>
Public Enum FixedDirection
    None
    NS
    EW
End Enum

Public Enum DrawingMode
    [Select]
    Rectangle
    Ellipse
    Line
    Path
    [String]
End Enum

Public Enum BoxDirection
    TopLeft
    TopCenter
    TopRight

    MiddleLeft
    MiddleRight

    BottomLeft
    BottomCenter
    BottomRight

    Rotation
End Enum

Public Enum UnitStatus
    None
    Gazing
    Resizing
    Dragging
    Rotating
End Enum
