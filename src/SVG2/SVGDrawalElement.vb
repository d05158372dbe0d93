Imports System.Globalization

Namespace SVG2
''' <summary>
''' Base of the drawn elements. Render writes the presentation attributes they share into the
''' element's open tag; an unset or transparent colour paints nothing.
''' </summary>
Public Class SVGDrawalElement

    Public Property Fill As Color
    Public Property Stroke As Color
    Public Property StrokeWidth As Integer
    ''' <summary>
    ''' 0 is fully transparent and 1 fully opaque.
    ''' </summary>
    Public Property Opacity As Double = 1.0
    Public Property StrokeLineCap As StrokeLineCap
    Public Property StrokeLineJoin As StrokeLineJoin

    Public Overridable Function Render(writer As IO.StreamWriter) As String
        writer.Write(String.Format("fill=""{0}"" ", SVGUtil.ToSVGColorName(Me.Fill)))
        writer.Write(String.Format("stroke=""{0}"" ", SVGUtil.ToSVGColorName(Me.Stroke)))
        writer.Write(String.Format("stroke-width=""{0}"" ", Me.StrokeWidth))
        writer.Write(String.Format(CultureInfo.InvariantCulture, "opacity=""{0}"" ", Me.Opacity))
        writer.Write(String.Format("stroke-linecap=""{0}"" ", Me.StrokeLineCap.ToString().ToLower()))
        writer.Write(String.Format("stroke-linejoin=""{0}"" ", Me.StrokeLineJoin.ToString().ToLower()))
        Return ""
    End Function

End Class

''' <summary>
''' Writes one &lt;ellipse&gt; element. The centre and radii keep their fractions.
''' </summary>
Public Class SVGEllipse
    Inherits SVGDrawalElement

    Public Property CX As Double
    Public Property CY As Double
    Public Property RX As Double
    Public Property RY As Double

    Public Overrides Function Render(writer As IO.StreamWriter) As String
        writer.Write("<ellipse ")
        writer.Write(String.Format(CultureInfo.InvariantCulture, "cx=""{0}"" cy=""{1}"" rx=""{2}"" ry=""{3}"" ", Me.CX, Me.CY, Me.RX, Me.RY))
        MyBase.Render(writer)
        writer.Write("/>")
        Return ""
    End Function

End Class

''' <summary>
''' A rotation by Rotate degrees, clockwise on screen, about RotateCenter.
''' </summary>
Public Class Transform
    Public Property Rotate As Integer
    Public Property RotateCenter As Point
End Class

''' <summary>
''' Opens a group that applies its transforms to everything written after it. Render returns the
''' text that closes the group, for the caller to write after the group's content.
''' </summary>
Public Class SVGCoordinate

    Public Property Transforms As New List(Of Transform)

    Public Function Render(writer As IO.StreamWriter) As String
        Dim transformText As New List(Of String)
        For Each t As Transform In Me.Transforms
            transformText.Add(String.Format("rotate({0} {1} {2})", t.Rotate, t.RotateCenter.X, t.RotateCenter.Y))
        Next
        writer.Write(String.Format("<g transform=""{0}"">", String.Join(" ", transformText)))
        Return "</g>"
    End Function

End Class

End Namespace
