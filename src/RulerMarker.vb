' A triangular marker belonging to a Ruler. Its shape is built once in the constructor from the
' ruler's Padding and width, and each Draw fills it light gray. LeftToRight points right from the
' ruler's left end; RightToLeft points left from its right end.
Imports System.Drawing.Drawing2D

''' <summary>
''' Position Marker
''' </summary>
Public Class RulerMarker
    Inherits Unit

    ''' <summary>
    ''' 向き
    ''' </summary>
    Public Property Direction As RulerMarkerDirection
    Public Property Ruler As Ruler
    Public Property Path As GraphicsPath

    Public Sub New(direction As RulerMarkerDirection, ruler As Ruler)
        Me.Direction = direction
        Me.Ruler = ruler

        Me.Path = GenerateGraphicsPath()
    End Sub

    Protected Function GenerateGraphicsPath() As GraphicsPath
        Dim pts(2) As Point
        ' Type 0 starts the figure, the next two points are line segments, and CloseFigure joins
        ' the last point back to the first.
        Dim types() As Byte = {0, 1, 1}

        Select Case Me.Direction
            Case RulerMarkerDirection.LeftToRight
                pts(0) = New Point(0, 0)
                ' With Padding 10 the triangle is (0,0), (10,5), (0,10), with the apex pointing
                ' right.
                pts(1) = New Point(Ruler.Padding, Ruler.Padding \ 2)
                pts(2) = New Point(0, Ruler.Padding)
            Case RulerMarkerDirection.RightToLeft
                ' With width 640 and Padding 10 the triangle is (640,0), (630,5), (640,10). The
                ' points are not shifted by the ruler's Location.
                pts(0) = New Point(Ruler.Size.Width, 0)
                pts(1) = New Point(Ruler.Size.Width - Ruler.Padding, Ruler.Padding \ 2)
                pts(2) = New Point(Ruler.Size.Width, Ruler.Padding)
        End Select

        Dim path As GraphicsPath = New GraphicsPath(pts, types)
        path.CloseFigure()
        Return path
    End Function

    Public Overrides Sub Draw(g As Graphics, permanentOnly As Boolean)
        ' Fills on every call regardless of permanentOnly; Ruler.Draw already skips that pass.
        g.FillPath(System.Drawing.Brushes.LightGray, Path)
    End Sub

End Class
