Namespace SVG2
''' <summary>
''' Members match the SVG stroke-linejoin keywords.
''' </summary>
Public Enum StrokeLineJoin
    Miter
    Round
    Bevel
End Enum

Public Enum StrokeLineCap
    Butt
    Round
    Square
End Enum

''' <summary>
''' Picks the interior test for filling: non-zero winding or even-odd.
''' </summary>
Public Enum FillRule
    NonZero
    EvenOdd
End Enum

End Namespace
