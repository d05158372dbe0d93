Imports System.Drawing.Drawing2D
Imports ImagingProto

''' <summary>
''' The rules that drawing, selecting, resizing, fitting and exporting rest on.
''' </summary>
Public Class RuleTests
    Inherits MainWindowTest

    ''' <summary>
    ''' A bare Unit at the given bounds starts a resize on one handle. The designer then returns its
    ''' bounds after a drag by the given offset. Any ratio above 0 turns on ratio keeping.
    ''' </summary>
    Private Function Resized(before As Rectangle, drag As Point, handle As BoxDirection, Optional ratio As Double = 0) As Rectangle
        Dim unit As New Unit With {.Location = before.Location, .Size = before.Size, .OriginalAspectRatio = ratio}
        unit.BeginResize(handle)
        Return designer.CalcNewResize(unit, drag, handle, ratio > 0)
    End Function

    <Fact>
    Public Sub CalcNewResize_DraggingPastTheOppositeEdgeFlipsTheBox()
        ' Dragging the left edge +20 gives left 120 and width 30. At +80 the left edge would pass
        ' the right edge at 150, so the box flips to start at 150, 30 wide.
        Assert.Equal(New Rectangle(120, 0, 30, 20), Resized(New Rectangle(100, 0, 50, 20), New Point(20, 0), BoxDirection.MiddleLeft))
        Assert.Equal(New Rectangle(150, 0, 30, 20), Resized(New Rectangle(100, 0, 50, 20), New Point(80, 0), BoxDirection.MiddleLeft))
        Assert.Equal(New Rectangle(70, 0, 30, 20), Resized(New Rectangle(100, 0, 50, 20), New Point(-80, 0), BoxDirection.MiddleRight))
        ' The same flip holds on the vertical axis: the top would reach 180, past the bottom at
        ' 150.
        Assert.Equal(New Rectangle(0, 150, 20, 30), Resized(New Rectangle(0, 100, 20, 50), New Point(0, 80), BoxDirection.TopCenter))
        Assert.Equal(New Rectangle(0, 70, 20, 30), Resized(New Rectangle(0, 100, 20, 50), New Point(0, -80), BoxDirection.BottomCenter))
    End Sub

    <Fact>
    Public Sub CalcNewResize_FixedRatioKeepsTheRatioAndTheOppositeCorner()
        ' The bottom-right corner (160,140) stays where it was.
        Assert.Equal(New Rectangle(70, 80, 90, 60), Resized(New Rectangle(100, 100, 60, 40), New Point(-30, 0), BoxDirection.TopLeft, 1.5))
        ' A TopRight drag of +30 widens 60 to 90 and, by ratio 1.5, the height to 60. The
        ' bottom-left corner (100,140) stays, so the top becomes 80.
        Assert.Equal(New Rectangle(100, 80, 90, 60), Resized(New Rectangle(100, 100, 60, 40), New Point(30, 0), BoxDirection.TopRight, 1.5))
        ' A middle handle drops the ratio and moves one edge only.
        Assert.Equal(New Rectangle(100, 100, 60, 70), Resized(New Rectangle(100, 100, 60, 40), New Point(0, 30), BoxDirection.BottomCenter, 1.5))
    End Sub

    ''' <summary>
    ''' The unit is 20x10, a ratio of 2. Unfixed, the request is returned as it is.
    ''' </summary>
    <Fact>
    Public Sub CalcNewSize_KeepsTheRatioFromTheRelativelyLargerSideOrTheFixedOne()
        Dim unit As New Unit With {.Size = New Size(20, 10)}
        Assert.Equal(New Size(300, 100), unit.CalcNewSize(New Size(300, 100)))
        unit.FixAspectRatio = True
        ' For (300,100) the width grew 15 times and the height only 10 times, so the width wins
        ' and the height becomes 150.
        Assert.Equal(New Size(300, 150), unit.CalcNewSize(New Size(300, 100)))
        ' For (200,200) the height grew more, 20 times, so the width follows to 400.
        Assert.Equal(New Size(400, 200), unit.CalcNewSize(New Size(200, 200)))
        ' NS keeps the requested height of 100, giving width 200. EW keeps the width of 200,
        ' giving height 100.
        Assert.Equal(New Size(200, 100), unit.CalcNewSize(New Size(300, 100), FixedDirection.NS))
        Assert.Equal(New Size(200, 100), unit.CalcNewSize(New Size(200, 300), FixedDirection.EW))
    End Sub

    <Fact>
    Public Sub BoxRecalcLocation_CentresHandlesAndPutsTheGripAboveOrBelowNearTheTop()
        Dim parent As New Unit With {.Location = New Point(100, 100), .Size = New Size(60, 60)}
        ' Handles are centred on their point with a five-pixel offset: the top-right corner
        ' (160,100) gives (155,95).
        Assert.Equal(New Point(155, 95), New Box(parent, BoxDirection.TopRight).Location)
        ' The grip is centred a third of the height above the top, at (130,80), which gives
        ' (125,75).
        Assert.Equal(New Point(125, 75), New Box(parent, BoxDirection.Rotation).Location)
        parent.Location = New Point(100, 20)
        ' With the top at 20 there is no room above, so the grip moves to a third below the bottom
        ' edge (80 + 20 = 100), giving y 95.
        Assert.Equal(New Point(125, 95), New Box(parent, BoxDirection.Rotation).Location)
    End Sub

    <Fact>
    Public Sub GenerateBackBrush_TransparentStaysTransparentAndOpacityBecomesAlpha()
        ' The default back colour is transparent, and opacity leaves it so.
        Dim unit As New PolygonUnit With {.Opacity = 128}
        Assert.Equal(Color.Transparent, DirectCast(unit.BackBrush, SolidBrush).Color)
        unit.BackColor = Color.FromArgb(200, 255, 0, 0)
        ' Opacity replaces the colour's own alpha of 200 with 128.
        Assert.Equal(Color.FromArgb(128, 255, 0, 0), DirectCast(unit.BackBrush, SolidBrush).Color)
    End Sub

    <Fact>
    Public Sub RSPositionWithBorder_AddsTheBordersOuterHalfAndFollowsRotation()
        Dim unit As New PolygonUnit With {.Size = New Size(100, 50), .BorderWidth = 3}
        ' The border's outer half, 3 / 2 taken as 2, extends the corner from (100,50) to (102,52).
        ' A transparent border adds nothing.
        Assert.Equal(New Point(102, 52), unit.RSPositionWithBorder)
        unit.BorderColor = Color.Transparent
        Assert.Equal(New Point(100, 50), unit.RSPositionWithBorder)
        unit.Rotation = 90
        ' Turned 90 degrees about its centre (50,25), the 100x50 box covers 50x100, so its far
        ' corner is (75,75).
        Assert.Equal(New Point(75, 75), unit.RSPositionWithBorder)
    End Sub

    <Fact>
    Public Sub FitWorkspaceSize_SkipsHandlesAndKeepsTheMinimum()
        Dim unit = AddRectangle(designer, New Rectangle(10, 10, 100, 50))
        unit.BorderWidth = 0
        unit.IsSelected = True
        designer.FitWorkspaceSize(New Size(1, 1))
        ' The selected unit's handles stick out past its bounds but are skipped. With no border
        ' the canvas is exactly 110x60.
        Assert.Equal(New Size(110, 60), designer.Size)
        designer.FitWorkspaceSize(New Size(200, 20))
        ' The given size acts as a minimum for each side separately: width 200 wins, height stays
        ' 60.
        Assert.Equal(New Size(200, 60), designer.Size)
    End Sub

    <Fact>
    Public Sub MoveUnitTopAndBottom_KeepTheMovedUnitsInOrder()
        For Each name In "DCBA"
            ' Each new unit goes to the front, so adding D, C, B, A in turn leaves the order ABCD.
            AddRectangle(designer, Rectangle.Empty).Name = name
        Next
        Dim order = Function() String.Concat(designer.Units.Select(Function(u) u.Name))
        Dim selection = designer.Units.Where(Function(u) u.Name = "B" OrElse u.Name = "D").ToList()
        ' B and D move to the front, and their relative order is kept.
        designer.MoveUnitTop(selection)
        Assert.Equal("BDAC", order())
        ' Moving them to the back appends them in the same order after A and C.
        designer.MoveUnitBottom(selection)
        Assert.Equal("ACBD", order())
    End Sub

    <Fact>
    Public Sub UnselectAllUnit_KeepsTheExceptedUnitsParent()
        Dim parent = AddRectangle(designer, New Rectangle(10, 10, 50, 50))
        Dim other = AddRectangle(designer, New Rectangle(100, 10, 50, 50))
        parent.IsSelected = True
        other.IsSelected = True
        ' Excepting one of parent's handles keeps its parent selected, while every other unit
        ' loses its selection.
        designer.UnselectAllUnit(parent.Boxes(0))
        Assert.True(parent.IsSelected)
        Assert.False(other.IsSelected)
    End Sub

    <Fact>
    Public Sub ToSVGPath_WritesMovesLinesAndCurves()
        Dim points = {New PointF(0, 0), New PointF(10, 0), New PointF(20, 0), New PointF(20, 10), New PointF(10, 10)}
        ' In the point types, 0 starts a figure, 1 draws a line and 3 marks Bezier points. The
        ' flag &H80 on the last point closes the figure, which is written as Z.
        Dim types As Byte() = {0, 1, 3, 3, 3}
        Using path As New GraphicsPath(points, types)
            Assert.Equal("M 0 0 L 10 0 C 20 0 20 10 10 10 ", SVG2.SVGUtil.ToSVGPath(path.PathData).d)
        End Using
        Using closed As New GraphicsPath(points, New Byte() {0, 1, 3, 3, &H83})
            Assert.Equal("M 0 0 L 10 0 C 20 0 20 10 10 10 Z ", SVG2.SVGUtil.ToSVGPath(closed.PathData).d)
        End Using
    End Sub

    <Fact>
    Public Sub BeginSelect_LeavesOneSetOfHandlesInTheDesigner()
        Dim unit = AddRectangle(designer, New Rectangle(10, 10, 50, 50))
        unit.BeginSelect()
        ' Selecting adds nine support units beside the unit, and ending the selection removes them
        ' all.
        Assert.Equal(10, designer.Units.Count)
        unit.EndSelect()
        Assert.Single(designer.Units)
    End Sub

    <Fact>
    Public Sub XmlSerialize_KeepsTheBackColor()
        Dim unit As New PolygonUnit With {.BackColor = Color.Lime}
        ' A colour must survive the round trip through the form's Serialize and Deserialize.
        Assert.Equal(Color.Lime, form.Deserialize(Of PolygonUnit)(form.Serialize(unit)).BackColor)
    End Sub

    <Fact>
    Public Sub TestTypeConverter_ShowsAStandardValueAsItsOwnText()
        Dim converter As New TestTypeConverter()
        ' A string standard value converts to itself, while True converts to its display text.
        Assert.Equal("維持しない", converter.ConvertToString("維持しない"))
        Assert.Equal("維持する", converter.ConvertToString(True))
    End Sub
End Class
