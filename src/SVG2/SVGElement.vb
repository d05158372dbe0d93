' Writes SVG shape elements straight to a stream. Each element writes its tag and geometry
' attributes, calls the base Render to add the shared attributes, then closes the tag and returns
' an empty string. SVGUtil turns GDI+ colors into SVG color strings, and turns GraphicsPath point
' data into an SVGPath whose d string holds M, L, C and Z commands.
Imports System.Drawing.Drawing2D
Imports System.Text

Namespace SVG2
Public Class SVGLine
    Inherits SVGDrawalElement

    Public Property X1 As Integer
    Public Property Y1 As Integer
    Public Property X2 As Integer
    Public Property Y2 As Integer

    Public Overrides Function Render(writer As IO.StreamWriter) As String
        writer.Write("<line ")
        writer.Write(String.Format("x1=""{0}"" ", Me.X1))
        writer.Write(String.Format("y1=""{0}"" ", Me.Y1))
        writer.Write(String.Format("x2=""{0}"" ", Me.X2))
        writer.Write(String.Format("y2=""{0}"" ", Me.Y2))
        ' The base attributes must be written before "/>" closes the tag.
        MyBase.Render(writer)
        writer.Write("/>")
        ' All output goes to the writer; the return value is always empty.
        Return ""
    End Function

End Class

Public Class SVGPath
    Inherits SVGDrawalElement

    Public Property d As String

    Public Overrides Function Render(writer As IO.StreamWriter) As String
        writer.Write("<path ")
        writer.Write(String.Format("d=""{0}"" ", d))
        MyBase.Render(writer)
        ' Unlike line and rect, path ends its tag with a line break.
        writer.WriteLine("/>")
        Return ""
    End Function


End Class

Public Class SVGRect
    Inherits SVGDrawalElement

    Public Property X As Integer
    Public Property Y As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Rx As Integer
    Public Property Ry As Integer

    Public Overrides Function Render(writer As IO.StreamWriter) As String
        writer.Write("<rect ")
        writer.Write(String.Format("x=""{0}"" ", Me.X))
        writer.Write(String.Format("y=""{0}"" ", Me.Y))
        writer.Write(String.Format("width=""{0}"" ", Me.Width))
        writer.Write(String.Format("height=""{0}"" ", Me.Height))
        ' rx and ry are written even when they are zero.
        writer.Write(String.Format("rx=""{0}"" ", Me.Rx))
        writer.Write(String.Format("ry=""{0}"" ", Me.Ry))
        MyBase.Render(writer)
        writer.Write("/>")
        Return ""
    End Function

End Class

Public Class SVGUtil

    Public Shared Function ToSVGColorName(color As Color) As String
        ' ToHtml gives a known color's name, such as "Red", or a #RRGGBB value. An empty result
        ' and "Transparent" both become "none".
        Dim htmlColor As String = ColorTranslator.ToHtml(color)
        If htmlColor = "" OrElse htmlColor = "Transparent" Then
            Return "none"
        Else
            Return htmlColor
        End If
    End Function

    Public Shared Function ToSVGPath(gp As PathData) As SVGPath
        Dim strPath As StringBuilder = New StringBuilder()
        ' pointCount holds the last index, not the number of points.
        Dim pointCount As Integer = gp.Points.Length - 1

        For i As Integer = 0 To pointCount
            Dim pt As PointF = gp.Points(i)
            Dim pointType As Byte = gp.Types(i)
            ' Type 3 also has bit 1 set, so this test must come before the line test. A curve uses
            ' this point and the next two, and the loop skips past them. The close flag (&H80) sits
            ' on the last point of a closed figure, so a line or curve ending there writes Z after it.
            If (pointType And &H3) = &H3 Then
                Dim cp1 As PointF = gp.Points(i + 1)
                Dim cp2 As PointF = gp.Points(i + 2)
                i += 2
                ' The three consecutive points become the C command's two control points and its
                ' end point, in that order.
                strPath.AppendFormat("C {0} {1} {2} {3} {4} {5} ", pt.X, pt.Y, cp1.X, cp1.Y, cp2.X, cp2.Y)
                ' After i += 2, Types(i) is the curve's last point, so the close flag is tested
                ' there.
                If (gp.Types(i) And &H80) = &H80 Then strPath.Append("Z ")
            ElseIf (pointType And &H1) = &H1 Then
                strPath.AppendFormat("L {0} {1} ", pt.X, pt.Y)
                If (pointType And &H80) = &H80 Then strPath.Append("Z ")
            ElseIf (pointType And &H80) = &H80 Then
                strPath.Append("Z ")
            ElseIf pointType = &H0 Then
                ' Type 0 starts a new subpath with M.
                strPath.AppendFormat("M {0} {1} ", pt.X, pt.Y)
            Else
                ' Any other low-bit value, such as 2, breaks into an attached debugger and adds
                ' nothing to the path.
                System.Diagnostics.Debugger.Break()
            End If
        Next

        ' The d string ends with a trailing space, and no paint attributes are set here.
        Return New SVGPath With {.d = strPath.ToString()}
    End Function

End Class

End Namespace
