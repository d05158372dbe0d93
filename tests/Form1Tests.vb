Imports ImagingProto

''' <summary>
''' The test form's buttons, on its own designer.
''' </summary>
Public Class Form1Tests

    <Fact>
    Public Sub Buttons_AddPictureAndRectangle_BringToFrontAndBack_Clear()
        ' TempFile with an empty extension gives a unique name under the temp folder. Making it a
        ' directory gives Button1 a private working folder, so its relative picture name resolves
        ' there.
        Dim folder = IO.Directory.CreateDirectory(TempFile("")).FullName
        Dim current = Environment.CurrentDirectory
        Using form = ShowForm(Of Form1)()
            Dim designer = DesignerOf(form)
            ' Member finds the button by property name, and PerformClick fires its Click handler
            ' without any pointer movement.
            Dim click = Sub(name As String) DirectCast(Member(form, name), Button).PerformClick()

            click("Button2")
            click("Button2")
            ' After two Button2 clicks, Last() is the unit that btnTopSelectedUnit must move to
            ' index 0, the front of Units.
            Dim first = designer.Units.Last()
            Assert.Equal(New Size(100, 100), first.Size)
            first.IsSelected = True
            click("btnTopSelectedUnit")
            Assert.Same(first, designer.Units.First())
            click("btnLastSelectedUnit")
            Assert.Same(first, designer.Units.Last())

            ' On Linux the fixed Windows path is one relative file name in the working folder.
            IO.File.Copy(SavePicture(30, 20), IO.Path.Combine(folder, "C:\Users\norravo\Pictures\無題の画像.png"))
            ' Button1 opens its picture by a relative name, so the working folder must be switched
            ' before the click.
            Environment.CurrentDirectory = folder
            click("Button1")
            Assert.Equal(New Size(30, 20), Assert.IsType(Of PictureUnit)(designer.Units.First()).Size)

            click("btnClear")
            Assert.Empty(designer.Units)
        End Using
        ' The working folder is process-wide, and tests run one at a time, so the earlier folder
        ' is put back here.
        Environment.CurrentDirectory = current
    End Sub
End Class
