''' <summary>
''' Routes diagnostic text into one shared TextBox. Initialize must run before any other member,
''' since each one writes through that stored box; Write appends without a line break.
''' </summary>
Public Class DebugOutput
    Private Shared Property DebugTextBox As TextBox
    Public Shared Sub Initialize(textbox As TextBox)
        DebugTextBox = textbox
    End Sub
    Public Shared Sub SetText(message As String)
        DebugTextBox.Text = message
    End Sub
    Public Shared Sub WriteLine(message As String)
        DebugTextBox.Text += message & vbNewLine
    End Sub
    Public Shared Sub Write(message As String)
        DebugTextBox.Text += message
    End Sub
    Public Shared Sub Clear()
        SetText("")
    End Sub
End Class
