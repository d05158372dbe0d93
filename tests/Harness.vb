Imports System.Reflection

' The forms share one X display and one pointer, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's own forms as a user would. Private handlers and Friend controls are
''' reached by name, and the real pointer on the X display is moved for the gestures that read it.
''' </summary>
Module Harness
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Function Member(target As Object, name As String) As Object
        Return target.GetType().GetProperty(name, Flags).GetValue(target)
    End Function

    Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, Flags).Invoke(target, args)
    End Function

    Function ShowForm(Of T As {Form, New})() As T
        Dim form As New T
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Function DesignerOf(form As Form) As ImagingProto.Designer
        Return Member(form, "designer")
    End Function

    Function AddRectangle(designer As ImagingProto.Designer, bounds As Rectangle) As ImagingProto.PolygonUnit
        Dim unit = designer.AddRectangle()
        unit.Location = bounds.Location
        unit.Size = bounds.Size
        ' The first paint gives the unit the display's resolution, which its text needs.
        Application.DoEvents()
        Return unit
    End Function

    ''' <summary>
    ''' Mono's X11 driver keeps the held buttons in this field; Control.MouseButtons reads it.
    ''' </summary>
    Sub HoldLeftButton(held As Boolean)
        Dim driver = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11")
        driver.GetField("MouseState", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, If(held, MouseButtons.Left, MouseButtons.None))
    End Sub

    Sub Mouse(designer As ImagingProto.Designer, action As String, at As Point)
        CallPrivate(designer, "pictureBoxValue_" & action, designer.PictureBox, New MouseEventArgs(MouseButtons.Left, 1, at.X, at.Y, 0))
    End Sub

    ''' <summary>
    ''' Press at one canvas point, move the pointer to another with the button held, release.
    ''' </summary>
    Sub Gesture(designer As ImagingProto.Designer, from As Point, [to] As Point)
        Cursor.Position = New Point(400, 400)
        Mouse(designer, "MouseDown", from)
        HoldLeftButton(True)
        Try
            Mouse(designer, "MouseMove", from)
            Cursor.Position = New Point(400 + [to].X - from.X, 400 + [to].Y - from.Y)
            Mouse(designer, "MouseMove", [to])
            Mouse(designer, "MouseMove", [to])
        Finally
            HoldLeftButton(False)
        End Try
        Mouse(designer, "MouseUp", [to])
    End Sub

    ''' <summary>
    ''' Answers the next message box with the button named after the given result (Mono names
    ''' them so), and gives back the box's title once it has been answered.
    ''' </summary>
    Function AnswerNextBox(answer As DialogResult) As Func(Of String)
        Dim title As String = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms
                    For Each button In box.Controls.OfType(Of Button)()
                        If button.Text = answer.ToString() Then
                            timer.Stop()
                            title = box.Text
                            button.PerformClick()
                            Return
                        End If
                    Next
                Next
            End Sub
        timer.Start()
        Return Function() title
    End Function

    Function TempFile(extension As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
    End Function

    Function SavePicture(width As Integer, height As Integer) As String
        Dim path = TempFile(".png")
        Using bmp As New Bitmap(width, height)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.Green)
            End Using
            bmp.Save(path, Imaging.ImageFormat.Png)
        End Using
        Return path
    End Function
End Module

''' <summary>
''' A shown frmMain for each test, closed after it.
''' </summary>
Public MustInherit Class MainWindowTest
    Implements IDisposable

    Protected ReadOnly form As ImagingProto.frmMain = ShowForm(Of ImagingProto.frmMain)()
    Protected ReadOnly designer As ImagingProto.Designer = DesignerOf(form)

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub
End Class
