' A ruler strip Padding pixels thick, lying along the top (horizontal) or the left (vertical)
' edge. A horizontal ruler builds two triangle markers in its constructor and draws them; a
' vertical ruler has no markers and draws nothing. FitWorkspaceSize stretches only the long side
' to match the workspace.
Imports System.Drawing.Drawing2D

Public Class Ruler
    Inherits Unit

    Public Property Direction As RulerDirection
    Public Property Padding As Integer
    Public Property Markers As List(Of RulerMarker)

    Public Sub New(direction As RulerDirection)
        Me.Padding = 10
        Markers = New List(Of RulerMarker)
        Me.Direction = direction

        If direction = RulerDirection.Horizontal Then
            Me.Location = New Point(Padding, 0)
            ' Size is set before the markers are built, because the RightToLeft marker takes its
            ' position from the ruler's width at construction.
            Me.Size = New Size(640, Padding)

            Markers.Add(New RulerMarker(RulerMarkerDirection.LeftToRight, Me))
            Markers.Add(New RulerMarker(RulerMarkerDirection.RightToLeft, Me))

        Else
            Me.Location = New Point(0, Padding)
            Me.Size = New Size(Padding, 640)
        End If
    End Sub

    ''' <summary>
    ''' Workspaceに合わせてスケールを変更する
    ''' </summary>
    Public Sub FitWorkspaceSize(width As Integer, height As Integer)
        If Me.Direction = RulerDirection.Horizontal Then
            ' The markers' paths are not rebuilt here, so the RightToLeft marker keeps the width
            ' it saw when it was created.
            Me.Size = New Size(width, Me.Padding)
        Else
            Me.Size = New Size(Me.Padding, height)
        End If
    End Sub

    Public Overrides Sub Draw(g As Graphics, permanentOnly As Boolean)
        ' Vertical rulers and the permanentOnly pass draw nothing.
        If permanentOnly OrElse Me.Direction <> RulerDirection.Horizontal Then Return

        For Each marker In Markers
            marker.Draw(g, permanentOnly)
        Next
    End Sub

End Class
