' A polygon unit whose Points are percentages of its own width and height, scaled by Size and
' shifted by Location whenever it is drawn. Draw builds a closed GraphicsPath from them and
' rotates it about the unit's center when Rotation is nonzero. It then fills the path, draws the
' text and outlines the path. RenderSvg builds the same path and passes its PathData to
' SVGUtil.ToSVGPath, then sets the fill, opacity and stroke before writing. Save and Load carry
' the Points list under one key, alongside the base fields.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Runtime.Serialization

Imports ImagingProto.SVG2
<Serializable>
Public Class PathUnit
    Inherits PolygonUnit

    ''' <summary>
    ''' Coordinates run from 0 to 100 on each axis, so (100,70) means the right edge, 70% of the way
    ''' down.
    ''' </summary>
    Public Points As List(Of Point)

    Public Sub New()
        Me.Initialize()
        Me.PropertyBinder = New PolygonUnitPropertyBinder(Me)
    End Sub

    Public Overrides Sub Initialize()
        Me.BorderColor = Color.Red
        Me.BackColor = Color.Red
        Me.ForeColor = Color.Black
        Me.Text = ""
        Me.BorderWidth = 1
        Me.Opacity = &HFF
        Points = New List(Of Point)
        ' The seven default points form a left-pointing arrow: tip at (0,50), head from X 0 to 40,
        ' shaft from Y 30 to 70.
        Points.Add(New Point(0, 50))
        Points.Add(New Point(40, 0))
        Points.Add(New Point(40, 30))
        Points.Add(New Point(100, 30))
        Points.Add(New Point(100, 70))
        Points.Add(New Point(40, 70))
        Points.Add(New Point(40, 100))
    End Sub

    Public Overrides Sub Draw(g As Graphics, permanentOnly As Boolean)
        ' DpiY is taken from the first Graphics drawn on and kept from then on.
        If Me.DpiY = 0 Then
            Me.DpiY = g.DpiY
        End If

        ' Segmentに変換する
        Dim pathPoints = (From pathPoint As Point In Me.Points
                          Select New Point(pathPoint.X / 100 * Me.Size.Width + Me.Location.X, pathPoint.Y / 100 * Me.Size.Height + Me.Location.Y)).ToList
        ' The first point is appended again so the last segment leads back to the start.
        pathPoints.Add(pathPoints(0))
        ' Segmentの書き方
        Dim types As Byte() = New Byte(pathPoints.Count - 1) {}
        For i = 0 To types.Length - 1
            ' Every point, the first included, gets path type 1 (line); CloseFigure then marks the
            ' figure as closed.
            types(i) = 1
        Next i
        Dim path As GraphicsPath = New GraphicsPath(pathPoints.ToArray(), types)
        path.CloseFigure()

        ' 回転
        If Me.Rotation Then
            Dim rotationMx As Matrix = New Matrix()
            rotationMx.RotateAt(Me.Rotation, New PointF(Me.Size.Width \ 2 + Me.Location.X, Me.Size.Height \ 2 + Me.Location.Y))
            path.Transform(rotationMx)
            rotationMx.Dispose()
        End If

        ' The fill comes first, then the text, then the border, so the outline is painted over the
        ' text.
        g.FillPath(Me.BackBrush, path)
        Me.DrawText(g, Me.Text)
        If Me.BorderWidth > 0 Then
            g.DrawPath(Me.BorderPen, path)
        End If
        path.Dispose()
    End Sub

    ''' <summary>
    ''' Repeats Draw's path construction, rotation included, so the SVG shape matches the one drawn
    ''' on screen.
    ''' </summary>
    Public Overrides Sub RenderSvg(writer As StreamWriter)
        Dim pathPoints = (From pathPoint As Point In Me.Points
                          Select New Point(pathPoint.X / 100 * Me.Size.Width + Me.Location.X, pathPoint.Y / 100 * Me.Size.Height + Me.Location.Y)).ToList
        pathPoints.Add(pathPoints(0))
        Dim types As Byte() = New Byte(pathPoints.Count - 1) {}
        For i = 0 To types.Length - 1
            types(i) = 1
        Next i
        Dim path As GraphicsPath = New GraphicsPath(pathPoints.ToArray(), types)
        path.CloseFigure()

        ' 回転
        If Me.Rotation Then
            Dim rotationMx As Matrix = New Matrix()
            rotationMx.RotateAt(Me.Rotation, New PointF(Me.Size.Width \ 2 + Me.Location.X, Me.Size.Height \ 2 + Me.Location.Y))
            path.Transform(rotationMx)
            rotationMx.Dispose()
        End If

        ' The converted path carries only its d string; the paint attributes are set below, after
        ' the GraphicsPath is disposed.
        Dim svgPath = SVGUtil.ToSVGPath(path.PathData)
        path.Dispose()
        svgPath.Fill = Me.BackColor
        ' Maps the 0–255 Opacity to the 0–1 range, so &HFF gives 1.0 and 128 gives about 0.5.
        svgPath.Opacity = Me.Opacity / 255.0F
        svgPath.Stroke = Me.BorderColor
        svgPath.StrokeWidth = Me.BorderWidth
        svgPath.Render(writer)

    End Sub

#Region "Serialize"

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    Public Overrides Sub Save(info As SerializationInfo)
        MyBase.Save(info)

        ' Stores the list under the key "Points", which Load reads back.
        info.AddValue("Points", Me.Points)
    End Sub

    Public Overrides Sub Load(info As SerializationInfo)
        MyBase.Load(info)

        Points = info.GetValue("Points", GetType(List(Of Point)))

        If Me.Revision = Nothing Then

        End If
    End Sub

    Public Overrides Sub Restore()
        MyBase.Restore()

    End Sub
#End Region

End Class
