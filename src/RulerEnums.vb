''' <summary>
''' Two enums: four directions for a ruler marker, and two ruler orientations.
''' </summary>
Public Enum RulerMarkerDirection
    LeftToRight
    RightToLeft
    UpToDown
    DownToUp
End Enum

Public Enum RulerDirection
    Horizontal
    Vertical
End Enum
