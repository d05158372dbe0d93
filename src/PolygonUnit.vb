''' <summary>
''' A drawable shape unit, a rectangle, ellipse or line chosen by Shape, with optional text laid out
''' inside its rectangle. The colour, width and opacity setters store plain values and rebuild the
''' matching cached Brush or Pen, disposing the old one; the getters also build these lazily when
''' empty. Draw paints the fill, then the haloed text, then the border, under an optional rotation
''' about the centre, and RenderSvg writes the same layers as SVG. Save and Load carry only the
''' plain values, so Restore must follow Load to rebuild the caches and the property binder.
''' </summary>
<Serializable>
Public Class PolygonUnit
    Inherits Unit
    Const FEATURE_TRANSPARENT_BORDER As Boolean = False
    Property Shape As PolygonShape

    ''' <summary>
    ''' These backing values are what Save writes. The Brush, Pen and GraphicsPath fields further
    ''' down are caches derived from them.
    ''' </summary>
    Private backColorValue As Color
    Private borderColorValue As Color
    Private borderWidthValue As Integer
    Private textValue As String
    Private fontValue As Font
    Private foreColorValue As Color
    Private opacityValue As Byte
    ''' <summary>
    ''' Only this constructor runs Initialize and attaches the binder; the serialization constructor
    ''' leaves that to Load and Restore.
    ''' </summary>
    Sub New()
        Initialize()
        PropertyBinder = New PolygonUnitPropertyBinder(Me)
    End Sub

    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Sets the defaults: transparent fill, blue 2-pixel border, empty text, black text colour and
    ''' full opacity. Fields are set directly, so no brush or pen is built here; the lazy getters
    ''' create them on first use.
    ''' </summary>
    Public Overridable Sub Initialize()
        backColorValue = Color.Transparent
        borderColorValue = Color.Blue
        borderWidthValue = 2
        textValue = ""
        foreColorValue = Color.Black
        opacityValue = 255
    End Sub

    <Xml.Serialization.XmlIgnore()>
    Public Property BackColor As Color
        Get
            Return backColorValue
        End Get
        Set(value As Color)
            ' Returning on an equal colour avoids disposing and rebuilding an identical brush.
            If value = backColorValue Then Return
            backColorValue = value
            GenerateBackBrush()
        End Set
    End Property
    ''' <summary>
    ''' String form of BackColor for XML serialization, standing in for the XmlIgnore'd Color
    ''' property and hidden from IntelliSense.
    ''' </summary>
    <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
    Public Property BackColorForSerializer As String
        Get
            Return SerializeUtility.SerializeByTypeConverter(BackColor)
        End Get
        Set(strValue As String)
            BackColor = SerializeUtility.DeserializeByTypeConverter(Of Color)(strValue)
        End Set
    End Property

    Public Property Opacity As Byte
        Get
            Return opacityValue
        End Get
        Set(value As Byte)
            If value = opacityValue Then Return
            opacityValue = value
            GenerateBackBrush()
            GenerateBorderPen()
        End Set
    End Property
    Private backBrushValue As Brush
    <Xml.Serialization.XmlIgnore()>
    Public Property BackBrush As Brush
        Get
            ' The first read after construction builds the brush from the current colour and
            ' opacity.
            If backBrushValue Is Nothing Then
                GenerateBackBrush()
            End If
            Return backBrushValue
        End Get
        Set(value As Brush)
            backBrushValue = value
        End Set
    End Property
    Private borderPenValue As Pen
    <Xml.Serialization.XmlIgnore()>
    Public Property BorderPen As Pen
        Get
            If borderPenValue Is Nothing Then
                GenerateBorderPen()
            End If
            Return borderPenValue
        End Get
        Set(value As Pen)
            borderPenValue = value
        End Set
    End Property
    Private textBrushValue As Brush
    <Xml.Serialization.XmlIgnore()>
    Public Property TextBrush As Brush
        Get
            If textBrushValue Is Nothing Then
                GenerateTextBrush()
            End If
            Return textBrushValue
        End Get
        Set(value As Brush)
            textBrushValue = value
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()>
    Public Overridable Property BorderColor As Color
        Get
            Return borderColorValue
        End Get
        Set(value As Color)
            If value = borderColorValue Then Return
            borderColorValue = value
            GenerateBorderPen()
        End Set
    End Property
    <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
    Public Property BorderColorForSerializer As String
        Get
            Return SerializeUtility.SerializeByTypeConverter(BorderColor)
        End Get
        Set(strValue As String)
            BorderColor = SerializeUtility.DeserializeByTypeConverter(Of Color)(strValue)
        End Set
    End Property

    Public Overridable Property BorderWidth As Integer
        Get
            Return borderWidthValue
        End Get
        Set(value As Integer)
            If value = borderWidthValue Then Return
            borderWidthValue = value
            GenerateBorderPen()
        End Set
    End Property
    ''' <summary>
    ''' The new pen is created before the old one is disposed, and then assigned through the
    ''' property. A BorderWidth of 0 still produces a pen, but Draw skips the border in that case.
    ''' </summary>
    Public Overridable Sub GenerateBorderPen()
        Dim newBorderPen As Pen
        newBorderPen = New Pen(BorderColor, BorderWidth)
        borderPenValue?.Dispose()
        BorderPen = newBorderPen
    End Sub
    Public Overridable Sub GenerateBackBrush()
        Dim newBackBrush As Brush
        ' A transparent back colour keeps its zero alpha regardless of Opacity. Any other colour
        ' has its own alpha replaced by Opacity, so red with Opacity 128 fills at ARGB
        ' (128,255,0,0).
        If BackColor = Color.Transparent Then
            newBackBrush = New SolidBrush(BackColor)
        Else
            newBackBrush = New SolidBrush(Color.FromArgb(Opacity, BackColor.R, BackColor.G, BackColor.B))
        End If
        backBrushValue?.Dispose()
        BackBrush = newBackBrush
    End Sub
    Public Overridable Sub GenerateTextBrush()
        Dim newTextBrush As Brush
        newTextBrush = New SolidBrush(Me.ForeColor)
        textBrushValue?.Dispose()
        TextBrush = newTextBrush
    End Sub
    Public Overrides Sub Draw(g As Graphics, permanentOnly As Boolean)
        Dim bgBrush As Brush
        Dim outlinePen As Pen
        ' DpiY is taken from the first Graphics that draws the unit and kept afterwards.
        ' GenerateTextPath multiplies the font size by it, so a path built before the first draw
        ' or Load has zero-size text.
        If Me.DpiY = 0 Then Me.DpiY = g.DpiY

        bgBrush = Me.BackBrush
        '回転
        If Rotation <> 0 Then
            Dim m As New Drawing.Drawing2D.Matrix()
            m.RotateAt(Rotation, New PointF(Size.Width \ 2 + Location.X, Size.Height \ 2 + Location.Y))
            g.Transform = m
            m.Dispose()
        End If

        Select Case Shape
            Case PolygonShape.Rectangle
                g.FillRectangle(bgBrush, Me.Rectangle)
            Case PolygonShape.Ellipse
                g.FillEllipse(bgBrush, Me.Rectangle)
        End Select

        ' Text is drawn between the fill and the border, so the border stays visible over the
        ' text's white halo.
        DrawText(g, Text)

        ' Zero width means no border. For a Line shape that means nothing is drawn at all, because
        ' a line is drawn only with the border pen.
        If BorderWidth > 0 Then
            Select Case Shape
                Case PolygonShape.Rectangle
                    outlinePen = Me.BorderPen
                    g.DrawRectangle(outlinePen, Me.Rectangle)
                Case PolygonShape.Ellipse
                    outlinePen = Me.BorderPen
                    g.DrawEllipse(outlinePen, Me.Rectangle)
                Case PolygonShape.Line
                    outlinePen = Me.BorderPen
                    g.DrawLine(outlinePen, Location, RSPosition)
            End Select
        End If
        g.ResetTransform()
    End Sub
    ''' <summary>
    ''' Writes the same layers as Draw, in SVG form. An optional rotation group is opened first; the
    ''' closing text returned by Render is written at the end. Between them come the shape element
    ''' and then the text, as a white 10-wide rounded stroke under a ForeColor fill.
    ''' </summary>
    Public Overrides Sub RenderSvg(writer As System.IO.StreamWriter)
        Dim groupEnd As String = ""
        If Rotation <> 0 Then
            Dim rotsvg As New SVG2.SVGCoordinate
            rotsvg.Transforms.Add(New SVG2.Transform() With {.Rotate = Rotation, .RotateCenter = CenterPosition})
            groupEnd = rotsvg.Render(writer)
        End If

        Select Case Shape
            Case PolygonShape.Rectangle
                Dim svg As New SVG2.SVGRect
                svg.X = Me.Location.X
                svg.Y = Me.Location.Y
                svg.Width = Me.Size.Width
                svg.Height = Me.Size.Height
                ' SVG opacity is a 0–1 fraction, so Opacity 255 maps to 1 and Opacity 128 maps to
                ' about 0.502.
                svg.Opacity = Me.Opacity / 255
                svg.Fill = Me.BackColor
                svg.Stroke = Me.BorderColor
                svg.StrokeWidth = Me.BorderWidth
                svg.Render(writer)
            Case PolygonShape.Ellipse
                Dim svg As New SVG2.SVGEllipse
                ' The centre and radii come from the bounding box. For example, location (10,20)
                ' with size 100×40 gives centre (60,40) and radii 50 and 20.
                svg.CX = Me.Location.X + Me.Size.Width / 2
                svg.CY = Me.Location.Y + Me.Size.Height / 2
                svg.RX = Me.Size.Width / 2
                svg.RY = Me.Size.Height / 2
                svg.Opacity = Me.Opacity / 255
                svg.Fill = Me.BackColor
                svg.Stroke = Me.BorderColor
                svg.StrokeWidth = Me.BorderWidth
                svg.Render(writer)
            Case PolygonShape.Line
                Dim svg As New SVG2.SVGLine
                svg.X1 = Me.Location.X
                svg.Y1 = Me.Location.Y
                svg.X2 = Me.Location.X + Me.Size.Width
                svg.Y2 = Me.Location.Y + Me.Size.Height
                svg.Opacity = Me.Opacity / 255
                svg.Stroke = Me.BorderColor
                svg.StrokeWidth = Me.BorderWidth
                svg.Render(writer)
        End Select
        writer.WriteLine()

        ' The text is emitted only when present. The path is rebuilt first so that it matches the
        ' current text, font and rectangle.
        If Len(Text) > 0 Then
            Me.GenerateTextPath()
            Dim svg As SVG2.SVGPath

            svg = SVG2.SVGUtil.ToSVGPath(TextPath.PathData)
            ' The wide white stroke is rendered before the fill, giving the glyphs the same halo
            ' that DrawText paints on screen.
            svg.Stroke = Color.White
            svg.StrokeWidth = 10
            svg.StrokeLineCap = SVG2.StrokeLineCap.Round
            svg.StrokeLineJoin = SVG2.StrokeLineJoin.Round
            svg.Render(writer)
            writer.WriteLine()

            svg = SVG2.SVGUtil.ToSVGPath(TextPath.PathData)
            svg.Fill = ForeColor
            svg.Render(writer)
            writer.WriteLine()
        End If
        If Rotation <> 0 Then
            writer.WriteLine(groupEnd)
        End If
    End Sub
    ''' <summary>
    ''' Outlines the text path with a 10-pixel white round-joined pen and then fills it with
    ''' TextBrush on top, so the text stays readable over the shape's fill. The halo pen is
    ''' temporary and is disposed here, unlike the cached pens.
    ''' </summary>
    Protected Overridable Sub DrawText(g As Graphics, text As String)
        Me.GenerateTextPath()
        Dim newBorderColor As Color = Color.White
        ' AntiAlias stays set on the Graphics afterwards, so the border drawn after the text is
        ' also smoothed.
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim newBorderPen As Pen = New Pen(newBorderColor, 10)
        newBorderPen.LineJoin = Drawing2D.LineJoin.Round
        g.DrawPath(newBorderPen, Me.TextPath)

        g.FillPath(TextBrush, Me.TextPath)

        newBorderPen.Dispose()
    End Sub
    ''' <summary>
    ''' Vertical resolution used to convert font points into pixels for the text path; 0 means it is
    ''' not yet known.
    ''' </summary>
    Public Property DpiY As Single
    Private textPathValue As System.Drawing.Drawing2D.GraphicsPath
    Public Property TextPath As System.Drawing.Drawing2D.GraphicsPath
        Get
            If textPathValue Is Nothing Then
                Me.GenerateTextPath()
            End If
            Return textPathValue
        End Get
        Set(value As System.Drawing.Drawing2D.GraphicsPath)
            textPathValue = value
        End Set
    End Property
    ''' <summary>
    ''' Reuses one GraphicsPath, clearing it with Reset rather than allocating a new one each time,
    ''' and leaves it empty when there is no text. The glyphs are laid out inside the unit's
    ''' Rectangle.
    ''' </summary>
    Protected Sub GenerateTextPath()
        If textPathValue Is Nothing Then
            TextPath = New Drawing2D.GraphicsPath()
        Else
            TextPath.Reset()
        End If

        If Me.Text = "" Then Return
        Dim sizePt As Single
        ' AddString takes the em size in pixels here, computed as points × DpiY / 72; for example,
        ' 12 pt at 96 dpi gives 16.
        sizePt = Me.Font.SizeInPoints * Me.DpiY / 72
        TextPath.AddString(Me.Text, Me.Font.FontFamily, Me.Font.Style, sizePt, Me.Rectangle, Drawing.StringFormat.GenericDefault)

    End Sub
    Public Overridable Property Text As String
        Get
            Return textValue
        End Get
        Set(value As String)
            ' Nothing is stored as an empty string, so Len and equality checks on Text never see
            ' Nothing. Setting Text does not rebuild the path; that happens at draw or render
            ' time.
            If value Is Nothing Then
                textValue = ""
            Else
                textValue = value
            End If
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()>
    Public Overridable Property Font As Font
        Get
            If fontValue Is Nothing Then
                fontValue = New Font("メイリオ", 12)
            End If
            Return fontValue
        End Get
        Set(value As Font)
            fontValue = value
            ' Unlike Text, a font change rebuilds the text path immediately.
            GenerateTextPath()
        End Set
    End Property
    <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
    Public Property FontForSerializer As String
        Get
            Return ComponentModel.TypeDescriptor.GetConverter(GetType(Font)).ConvertToString(Font)
        End Get
        Set(strValue As String)
            Dim converter = ComponentModel.TypeDescriptor.GetConverter(GetType(Font))
            Font = converter.ConvertFromString(strValue)
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()>
    Public Overridable Property ForeColor As Color
        Get
            Return foreColorValue
        End Get
        Set(value As Color)
            If value = foreColorValue Then Return
            foreColorValue = value
            GenerateTextBrush()
        End Set
    End Property
    <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
    Public Property ForeColorForSerializer As String
        Get
            Return ComponentModel.TypeDescriptor.GetConverter(GetType(Color)).ConvertToString(ForeColor)
        End Get
        Set(strValue As String)
            Dim converter = ComponentModel.TypeDescriptor.GetConverter(GetType(Color))
            ForeColor = converter.ConvertFromString(strValue)
        End Set
    End Property


    Public Overrides Property Size As Size
        Get
            Return MyBase.Size
        End Get
        Set(value As Size)
            MyBase.Size = value
        End Set
    End Property

    Public Overrides Property Location As Point
        Get
            Return MyBase.Location
        End Get
        Set(value As Point)
            MyBase.Location = value
        End Set
    End Property
    ''' <summary>
    ''' The key names must match Load. The cached brush, pens and text path are not saved; Restore
    ''' rebuilds them.
    ''' </summary>
    Public Overrides Sub Save(info As Runtime.Serialization.SerializationInfo)
        MyBase.Save(info)
        info.AddValue("Shape", Shape)
        info.AddValue("backColorValue", backColorValue)
        info.AddValue("borderColorValue", borderColorValue)
        info.AddValue("borderWidthValue", borderWidthValue)
        info.AddValue("DpiY", DpiY)
        info.AddValue("textValue", textValue)
        info.AddValue("fontValue", fontValue)
        info.AddValue("foreColorValue", foreColorValue)
        info.AddValue("opacityValue", opacityValue)
    End Sub
    ''' <summary>
    ''' Shape is read back as UInt32 and converted to the enum. The other fields are assigned
    ''' directly, bypassing the setters, so no brush, pen or path is rebuilt here.
    ''' </summary>
    Public Overrides Sub Load(info As Runtime.Serialization.SerializationInfo)
        MyBase.Load(info)
        Shape = info.GetUInt32("Shape")
        backColorValue = info.GetValue("backColorValue", GetType(Color))
        borderColorValue = info.GetValue("borderColorValue", GetType(Color))
        borderWidthValue = info.GetInt32("borderWidthValue")
        DpiY = info.GetSingle("DpiY")
        textValue = info.GetString("textValue")
        fontValue = info.GetValue("fontValue", GetType(Font))
        foreColorValue = info.GetValue("foreColorValue", GetType(Color))
        opacityValue = info.GetByte("opacityValue")
    End Sub
    ''' <summary>
    ''' Rebuilds every cache from the loaded values and attaches a fresh binder. It must follow
    ''' Load, because nothing else rebuilds the binder.
    ''' </summary>
    Public Overrides Sub Restore()
        MyBase.Restore()
        Me.GenerateBackBrush()
        ' Reading BorderPen builds a pen lazily if none exists. The next line then replaces it
        ' with one using the current colour and width.
        Me.BorderPen.Width = Me.BorderWidth
        Me.GenerateBorderPen()
        Me.GenerateTextBrush()
        Me.GenerateTextPath()
        PropertyBinder = New PolygonUnitPropertyBinder(Me)
    End Sub
    ''' <summary>
    ''' Gives the bottom-right extent of the rotated shape, including half the border. The four
    ''' corners are pushed outward by borderSpace, rotated about the centre, and the largest X and Y
    ''' are kept. For example, a width-3 opaque border gives borderSpace Ceiling(1.5) = 2; at
    ''' rotation 0, location (10,10) with size 100×50 then yields (112,62).
    ''' </summary>
    Public Overrides ReadOnly Property RSPositionWithBorder As Point
        Get
            Dim borderSpace As Integer
            If BorderColor = Color.Transparent OrElse BorderWidth = 0 Then
                borderSpace = 0
            Else
                borderSpace = Math.Ceiling(BorderWidth / 2)
            End If
            Dim lt As New Point(Location.X - borderSpace, Location.Y - borderSpace)
            Dim rt As New Point(Location.X + Size.Width + borderSpace, Location.Y - borderSpace)
            Dim rs As New Point(Location.X + Size.Width + borderSpace, Location.Y + Size.Height + borderSpace)
            Dim ls As New Point(Location.X - borderSpace, Location.Y + Size.Height + borderSpace)

            Dim m As New Drawing.Drawing2D.Matrix()
            m.RotateAt(Rotation, CenterPosition)

            Dim newPosition() As Point = {lt, rt, rs, ls}

            m.TransformPoints(newPosition)

            ' Starting the maxima at 0 means neither coordinate of the result is ever negative.
            Dim maxX As Integer = 0
            Dim maxY As Integer = 0
            For Each i In newPosition
                maxX = Math.Max(maxX, i.X)
                maxY = Math.Max(maxY, i.Y)
            Next
            Return New Point(maxX, maxY)
        End Get
    End Property
End Class
