Imports System.Xml
Imports ImagingProto

''' <summary>
''' frmMain's own SVG save, on units that the program itself adds.
''' </summary>
Public Class SvgExportTests
    Inherits MainWindowTest

    ''' <summary>
    ''' Calls the form's private SaveAsSvg into a temp file, then parses it with DTD processing
    ''' ignored and no resolver, so loading fetches nothing external.
    ''' </summary>
    Private Function SaveAndRead() As XmlDocument
        Dim file = TempFile(".svg")
        CallPrivate(form, "SaveAsSvg", file)
        Dim settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing}
        Dim document As New XmlDocument()
        Using reader = XmlReader.Create(file, settings)
            document.Load(reader)
        End Using
        Return document
    End Function

    ''' <summary>
    ''' Matches on local name within the SVG namespace and returns hits in document order, which the
    ''' index-based checks below rely on.
    ''' </summary>
    Private Shared Function Elements(document As XmlDocument, name As String) As List(Of XmlElement)
        Return document.GetElementsByTagName(name, "http://www.w3.org/2000/svg").Cast(Of XmlElement)().ToList()
    End Function

    ''' <summary>
    ''' Pairs alternate attribute name and expected value; an odd count throws when reading pairs(i
    ''' + 1).
    ''' </summary>
    Private Shared Sub AssertAttributes(element As XmlElement, ParamArray pairs As String())
        For i = 0 To pairs.Length - 1 Step 2
            Assert.Equal(pairs(i + 1), element.GetAttribute(pairs(i)))
        Next
    End Sub

    <Fact>
    Public Sub SaveAsSvg_WritesEachShapeWithItsPaint()
        Dim rect = AddRectangle(designer, New Rectangle(5, 6, 30, 20))
        rect.BackColor = Color.Lime
        rect.Opacity = 51
        Dim ellipse = designer.AddEllipse()
        ellipse.Location = New Point(10, 20)
        ellipse.Size = New Size(100, 50)
        Dim line = designer.AddLine()
        line.Location = New Point(0, 100)
        line.Size = New Size(50, 20)
        AddRectangle(designer, New Rectangle(200, 200, 80, 20)).Text = "A"
        Dim path = designer.AddPath()
        path.Location = New Point(300, 0)
        path.Size = New Size(100, 100)

        Dim svg = SaveAndRead()
        ' The first rect is the plain unit; opacity 51 out of 255 is written as 0.2.
        AssertAttributes(Elements(svg, "rect")(0), "x", "5", "y", "6", "width", "30", "height", "20",
                         "fill", "Lime", "stroke", "Red", "stroke-width", "5", "opacity", "0.2")
        ' Centre and radii come from the bounds: cx = 10 + 100/2 = 60, cy = 20 + 50/2 = 45, rx =
        ' 50, ry = 25.
        AssertAttributes(Elements(svg, "ellipse").Single(), "cx", "60", "cy", "45", "rx", "50", "ry", "25",
                         "fill", "none", "stroke", "Blue", "stroke-width", "2", "opacity", "1")
        ' The line runs from Location to Location plus Size, so y2 = 100 + 20 = 120.
        AssertAttributes(Elements(svg, "line").Single(), "x1", "0", "y1", "100", "x2", "50", "y2", "120",
                         "fill", "none", "stroke", "Blue")
        ' The text gives a white rounded halo under its fill, then the arrow of the path unit.
        Dim paths = Elements(svg, "path")
        ' Two paths draw the text "A" and one draws the path unit.
        Assert.Equal(3, paths.Count)
        AssertAttributes(paths(0), "fill", "none", "stroke", "White", "stroke-width", "10",
                         "stroke-linecap", "round", "stroke-linejoin", "round")
        AssertAttributes(paths(1), "fill", "Black", "stroke", "none")
        ' The halo and the fill trace the same outline.
        Assert.Equal(paths(0).GetAttribute("d"), paths(1).GetAttribute("d"))
        ' In bounds 300..400 by 0..100, the tip is at the left midpoint, the head ends 40% across
        ' at x 340, and the shaft spans 30% to 70% of the height.
        AssertAttributes(paths(2), "d", "M 300 50 L 340 0 L 340 30 L 400 30 L 400 70 L 340 70 L 340 100 L 300 50 Z ",
                         "fill", "Red", "stroke", "Red", "stroke-width", "1")
    End Sub

    <Fact>
    Public Sub SaveAsSvg_PutsARotatedUnitAndItsTextInAGroupThatTurnsAboutItsCentre()
        Dim turned = AddRectangle(designer, New Rectangle(200, 10, 40, 20))
        turned.Text = "T"
        turned.Rotation = 30
        AddRectangle(designer, New Rectangle(0, 0, 10, 10))

        Dim group = Elements(SaveAndRead(), "g").Single()
        ' Centre of (200, 10, 40, 20) is 200 + 20 = 220 and 10 + 10 = 20.
        Assert.Equal("rotate(30 220 20)", group.GetAttribute("transform"))
        Assert.Equal({"rect", "path", "path"}, group.ChildNodes.Cast(Of XmlNode)().Select(Function(n) n.LocalName))
        Assert.Equal("200", DirectCast(group.FirstChild, XmlElement).GetAttribute("x"))
        ' The unrotated rectangle sits after the group, outside it.
        Assert.Equal("rect", group.NextSibling.LocalName)
    End Sub
End Class
