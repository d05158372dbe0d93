''' <summary>
''' Carries the text of a Designer.DebugMessage event.
''' </summary>
Public Class DebugMessageEventArgs
    Inherits EventArgs

    Property Message As String
End Class
