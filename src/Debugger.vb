' Draws eight debug strings over a target control and refreshes them about every 100 ms. The timer
' raises Tick and then invalidates the control, and the control's Paint handler draws the strings.
' Callers can update DebugLine1 to DebugLine8 from Tick.
Imports System.Windows.Forms
Imports System.Drawing

Public Class Debugger

    ''' <summary>
    ''' WithEvents means that setting Control to another control moves the Paint handler to the new
    ''' one.
    ''' </summary>
    Private WithEvents controlValue As Control
    Private WithEvents Timer As Windows.Forms.Timer
    Event Tick(ByVal sender As Object, ByVal e As EventArgs)

    Public Property Control As Control
        Set(value As Control)
            controlValue = value
        End Set
        Get
            Return controlValue
        End Get
    End Property

    Public Property DebugLine1 As String
    Public Property DebugLine2 As String
    Public Property DebugLine3 As String
    Public Property DebugLine4 As String
    Public Property DebugLine5 As String
    Public Property DebugLine6 As String
    Public Property DebugLine7 As String
    Public Property DebugLine8 As String


    Public Sub New(targetControl As Control)
        Me.Control = targetControl
        Timer = New Windows.Forms.Timer
        Timer.Interval = 100
        ' The timer starts here and later calls Control.Invalidate, so Control must not be
        ' Nothing.
        Timer.Enabled = True
    End Sub

    Private Sub controlValue_Paint(sender As Object, e As PaintEventArgs) Handles controlValue.Paint

        ' Line n is drawn at y = (n - 1) * 20, so DebugLine8 is at 140, whatever the font height.
        e.Graphics.DrawString(DebugLine1, Control.Font, Brushes.Black, 0, 0)
        e.Graphics.DrawString(DebugLine2, Control.Font, Brushes.Black, 0, 20)
        e.Graphics.DrawString(DebugLine3, Control.Font, Brushes.Black, 0, 40)
        e.Graphics.DrawString(DebugLine4, Control.Font, Brushes.Black, 0, 60)
        e.Graphics.DrawString(DebugLine5, Control.Font, Brushes.Black, 0, 80)
        e.Graphics.DrawString(DebugLine6, Control.Font, Brushes.Black, 0, 100)
        e.Graphics.DrawString(DebugLine7, Control.Font, Brushes.Black, 0, 120)
        e.Graphics.DrawString(DebugLine8, Control.Font, Brushes.Black, 0, 140)

    End Sub

    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles Timer.Tick
        ' Tick is raised before Invalidate, so any values set in Tick are drawn on the same
        ' repaint.
        RaiseEvent Tick(Me, EventArgs.Empty)
        Control.Invalidate()
    End Sub

End Class
