''' <summary>
''' Draws a dashed one-pixel black rectangle around its bounds. It marks itself as a support unit
''' and reports that it cannot be selected, and each Draw switches the Graphics to high-speed
''' smoothing.
''' </summary>
Public Class Selector
    Inherits Unit
    Private bpen As Pen
    Sub New()
        Name = "Selector"
        IsSupportUnit = True
        bpen = New Pen(Color.Black, 1)
        bpen.DashStyle = Drawing2D.DashStyle.Dash
        PropertyBinder = New PropertyBinder(Me)
    End Sub
    Public Overrides Sub Draw(g As Graphics, permanentOnly As Boolean)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        g.DrawRectangle(bpen, Me.Rectangle)
    End Sub

    Public Overrides ReadOnly Property Selectable As Boolean
        Get
            Return False
        End Get
    End Property
End Class
