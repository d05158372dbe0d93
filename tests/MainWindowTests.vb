Imports ImagingProto

''' <summary>
''' One test for each job of the main window, run through a shown frmMain as its Load joins it.
''' </summary>
Public Class MainWindowTests
    Inherits MainWindowTest

    ''' <summary>
    ''' Base-class fields are initialised first, so form is already shown when these run. Member
    ''' reaches the controls through properties of the same name on frmMain.
    ''' </summary>
    Private ReadOnly list As UnitListBox = Member(form, "lstUnits")
    Private ReadOnly grid As PropertyGrid = Member(form, "PropertyGrid1")

    ''' <summary>
    ''' A name with no matching property makes GetProperty return Nothing, and the call then throws
    ''' instead of returning Nothing.
    ''' </summary>
    Private Function Item(name As String) As ToolStripItem
        Return Member(form, name)
    End Function

    ''' <summary>
    ''' Selecting a unit adds support units to Units. Filtering them out keeps counts and order the
    ''' same whatever is selected.
    ''' </summary>
    Private Function Shapes() As List(Of Unit)
        Return designer.Units.Where(Function(u) Not u.IsSupportUnit).ToList()
    End Function

    ''' <summary>
    ''' Load must wire the panel, list, grid and output box to the designer. Selecting with no click
    ''' then has to reach all three through the designer's events.
    ''' </summary>
    <Fact>
    Public Sub Start_LoadJoinsCanvasListGridAndDebugOutput()
        Assert.Same(Member(form, "mainPanel"), designer.PictureBox)
        Assert.Same(designer, list.Designer)
        Assert.IsType(Of DesignerPropertyBinder)(grid.SelectedObject)
        Assert.Same(designer.PropertyBinder, grid.SelectedObject)

        ' The designer's own AddRectangle is used, without the Harness wait for paint. Selection
        ' reaches the list and grid at once, with no pumping of messages.
        Dim unit = designer.AddRectangle()
        unit.IsSelected = True
        Assert.Same(unit, list.SelectedItem)
        Assert.Same(unit.PropertyBinder, grid.SelectedObject)
        Assert.Contains("UnitSelected Rectangle", DirectCast(Member(form, "txtOutput"), TextBox).Text)
    End Sub

    <Fact>
    Public Sub Draw_EachToolCreatesResizesAndSelectsItsShapeThenReturnsToSelect()
        ' tools and kinds are read in step by i. Each shape is drawn 70 pixels further right, so
        ' no press lands on an earlier shape. For i = 2 the drag runs from (150,20) to (210,60),
        ' clear of the Ellipse at 80..140.
        Dim tools = {"btnToolRect", "btnToolEllipse", "btnToolLine", "btnToolString", "btnToolPath"}
        Dim kinds = {"Rectangle", "Ellipse", "Line", "String", "Path"}
        For i = 0 To tools.Length - 1
            Dim tool As ToolStripButton = Item(tools(i))
            tool.PerformClick()
            ' (300,300) lies below every shape drawn here (y 20..60). A move over empty canvas in
            ' a locating mode must show the Cross cursor.
            Mouse(designer, "MouseMove", New Point(300, 300))
            Assert.Equal(Cursors.Cross, designer.PictureBox.Cursor)

            Gesture(designer, New Point(10 + i * 70, 20), New Point(70 + i * 70, 60))

            ' After release, the new unit is the only one selected. Its status is back to None,
            ' the mode has fallen back to Select, and the tool button is unchecked.
            Dim unit = designer.SelectedUnits.Single()
            Assert.Equal(kinds(i), unit.Name)
            Assert.Equal(New Rectangle(10 + i * 70, 20, 60, 40), unit.Rectangle)
            Assert.Equal(UnitStatus.None, unit.Status)
            Assert.Equal(DrawingMode.Select, designer.DrawingMode)
            Assert.False(tool.Checked)
            Assert.Same(unit, list.SelectedItem)
        Next
        ' The Path, drawn last, comes first, so new units go to the front of Units. The list holds
        ' the five shapes and no support units.
        Assert.IsType(Of PathUnit)(Shapes().First())
        Assert.Equal(5, list.Items.Count)
    End Sub

    <Fact>
    Public Sub Select_ClickRubberBandAndListStayInStep()
        Dim a = AddRectangle(designer, New Rectangle(10, 10, 50, 50))
        Dim b = AddRectangle(designer, New Rectangle(100, 10, 50, 50))
        Dim c = AddRectangle(designer, New Rectangle(140, 100, 50, 50))

        ' A gesture whose two ends match is a plain click. (30,30) lies inside a, which spans
        ' 10..60.
        Gesture(designer, New Point(30, 30), New Point(30, 30))
        Assert.True(a.IsSelected)
        ' A plain click on b at (120,30) replaces the selection rather than adding to it.
        Gesture(designer, New Point(120, 30), New Point(120, 30))
        Assert.False(a.IsSelected)
        Assert.True(b.IsSelected)
        Assert.Same(b.PropertyBinder, grid.SelectedObject)

        ' The band encloses a and b whole and c only in part.
        Gesture(designer, New Point(2, 2), New Point(170, 80))
        ' SelectedUnits follows the order of Units, where b, added later, comes before a. The
        ' band's temporary Selector unit must be gone once the button is released.
        Assert.Equal({b, a}, designer.SelectedUnits)
        Assert.Empty(designer.Units.OfType(Of Selector)())
        ' The list mirrors the two selected units, and the grid takes both as a multi-object
        ' selection.
        Assert.Equal(2, list.SelectedItems.Count)
        Assert.Equal(2, grid.SelectedObjects.Length)

        ' Selection also flows from the list back to the designer: after ClearSelected, choosing c
        ' alone leaves only c selected and in the grid.
        list.ClearSelected()
        list.SetSelected(list.Items.IndexOf(c), True)
        Assert.Equal({c}, designer.SelectedUnits)
        Assert.Same(c.PropertyBinder, grid.SelectedObject)
    End Sub

    <Fact>
    Public Sub Move_DragAndArrowKeysOnListAndCanvas()
        Dim unit = AddRectangle(designer, New Rectangle(10, 10, 50, 50))
        ' Hovering inside an unselected unit already shows SizeAll, the move cursor.
        Mouse(designer, "MouseMove", New Point(20, 20))
        Assert.Equal(Cursors.SizeAll, designer.PictureBox.Cursor)
        ' A drag by (30,20) moves the corner from (10,10) to (40,30). The status label follows
        ' with the new location after its prefix.
        Gesture(designer, New Point(20, 20), New Point(50, 40))
        Assert.Equal(New Point(40, 30), unit.Location)
        Assert.Equal("位置:40, 30", Item("lblLocation").Text)

        ' The unit is still selected after the drag, so Right on the list moves it one pixel, from
        ' (40,30) to (41,30).
        CallPrivate(list, "OnKeyDown", New KeyEventArgs(Keys.Right))
        Assert.Equal(New Point(41, 30), unit.Location)

        ' The canvas panel must hold focus for the form's key handler to move the selection. Down
        ' gives (41,31), and Boxes(0) follows to (36,26), five pixels up and left of the corner.
        DirectCast(Member(form, "mainPanel"), Panel).Focus()
        CallPrivate(form, "OnKeyDown", New KeyEventArgs(Keys.Down))
        Assert.Equal(New Point(41, 31), unit.Location)
        Assert.Equal(New Point(36, 26), unit.Boxes(0).Location)
    End Sub

    <Fact>
    Public Sub ResizeWithHandlesKeepingRatioAndRotateWithGrip()
        Dim unit = AddRectangle(designer, New Rectangle(100, 100, 60, 40))
        unit.IsSelected = True
        ' The bottom-right handle is centred on the corner (160,140).
        Mouse(designer, "MouseMove", New Point(160, 140))
        Assert.Equal(Cursors.SizeNWSE, designer.PictureBox.Cursor)
        ' Dragging the bottom-right handle by (30,20) keeps the top-left at (100,100) and grows
        ' 60x40 to 90x60.
        Gesture(designer, New Point(160, 140), New Point(190, 160))
        Assert.Equal(New Rectangle(100, 100, 90, 60), unit.Rectangle)

        ' With the ratio fixed at 1.5, a (60,0) drag widens 90 to 150, and the height follows to
        ' 150 / 1.5 = 100.
        unit.PropertyBinder.FixAspectRatio = True
        Gesture(designer, New Point(190, 160), New Point(250, 160))
        Assert.Equal(New Rectangle(100, 100, 150, 100), unit.Rectangle)

        ' The grip sits a third of the height above the top edge, centred.
        Gesture(designer, New Point(175, 67), New Point(225, 67))
        ' The grip sits at (175,67): x is 100 + 150/2 and y is 100 − 100/3. Dragging it 50 pixels
        ' right gives a quarter turn, and the unit stays selected.
        Assert.Equal(90, unit.Rotation)
        Assert.True(unit.IsSelected)

        ' A flat line has no height, so its width sets the travel for a turn.
        Dim line = designer.AddLine()
        line.Location = New Point(300, 300)
        line.Size = New Size(50, 0)
        line.IsSelected = True
        Gesture(designer, New Point(325, 300), New Point(350, 300))
        Assert.Equal(90, line.Rotation)
        ' Keeping its ratio counts the missing height as 1.
        line.PropertyBinder.FixAspectRatio = True
        Gesture(designer, New Point(350, 300), New Point(400, 300))
        ' Doubling the width from 50 to 100 doubles the height counted as 1, so the line becomes 2
        ' high.
        Assert.Equal(New Rectangle(300, 300, 100, 2), line.Rectangle)
    End Sub

    ''' <summary>
    ''' The test ends by deleting the unit and drawing a new rectangle. That works only if neither
    ''' gesture left the unit in CapturedUnits.
    ''' </summary>
    <Fact>
    Public Sub HandleAndGripGesturesReleaseTheirUnitSoDrawingGoesOnAfterDelete()
        Dim unit = AddRectangle(designer, New Rectangle(100, 100, 60, 40))
        unit.IsSelected = True
        Gesture(designer, New Point(160, 140), New Point(190, 160))
        Assert.Empty(designer.CapturedUnits)
        ' After the resize to 90x60, the grip is centred at (100 + 90/2, 100 − 60/3) = (145,80).
        Gesture(designer, New Point(145, 80), New Point(160, 80))
        Assert.NotEqual(0, unit.Rotation)
        Assert.Empty(designer.CapturedUnits)

        DirectCast(Member(form, "mainPanel"), Panel).Focus()
        ' Delete acts on key up, through the form, while the canvas has focus.
        CallPrivate(form, "OnKeyUp", New KeyEventArgs(Keys.Delete))
        Item("btnToolRect").PerformClick()
        Gesture(designer, New Point(10, 10), New Point(50, 40))
        ' The new rectangle spans the drag from (10,10) to (50,40), so it is 40x30. The Rect tool
        ' therefore still works after the delete.
        Assert.Equal(New Rectangle(10, 10, 40, 30), designer.SelectedUnits.Single().Rectangle)
    End Sub

    <Fact>
    Public Sub Delete_SelectionWithDeleteKeyAndAllAfterConfirmation()
        Dim kept = AddRectangle(designer, New Rectangle(10, 10, 50, 50))
        Dim deleted = AddRectangle(designer, New Rectangle(100, 10, 50, 50))
        deleted.IsSelected = True

        DirectCast(Member(form, "mainPanel"), Panel).Focus()
        ' Only the selected unit goes, and the list drops it too.
        CallPrivate(form, "OnKeyUp", New KeyEventArgs(Keys.Delete))
        Assert.Equal({kept}, designer.Units)
        Assert.Equal({kept}, list.Items.Cast(Of Unit)())

        ' The confirmation box is modal, so PerformClick returns only after it closes. The
        ' answering timer must therefore be started before the click; it ticks inside the box's
        ' message loop.
        Dim title = AnswerNextBox(DialogResult.Yes)
        DirectCast(Item("mnuEditDeleteAll"), ToolStripMenuItem).PerformClick()
        Assert.Equal("削除の確認", title())
        Assert.Empty(designer.Units)
        Assert.Empty(list.Items)
    End Sub

    <Fact>
    Public Sub ZOrder_ToolbarBringsSelectionToFrontAndBack()
        Dim a = AddRectangle(designer, New Rectangle(10, 10, 50, 50))
        Dim b = AddRectangle(designer, New Rectangle(20, 20, 50, 50))
        ' With nothing selected the button is disabled, so the z-order commands need a selection.
        Assert.False(Item("btnBringToFront").Enabled)
        a.IsSelected = True

        Item("btnBringToFront").PerformClick()
        Assert.Same(a, designer.Units.First())
        Item("btnBringToBack").PerformClick()
        Assert.Same(a, designer.Units.Last())
        ' Shapes() is used for b because a is still selected, and its support units sit in Units
        ' as well.
        Assert.Same(b, Shapes().First())
    End Sub

    <Fact>
    Public Sub PropertyGrid_BindersChangeTheCanvasAndTheUnit()
        ' With no unit selected, the grid shows the canvas binder. Each property set on it writes
        ' straight through to the designer.
        Dim canvas As DesignerPropertyBinder = grid.SelectedObject
        canvas.BackColor = Color.Yellow
        canvas.AutoFit = False
        canvas.Size = New Size(300, 200)
        Assert.Equal(Color.Yellow, designer.BackColor)
        Assert.False(designer.AutoFit)
        Assert.Equal(New Size(300, 200), designer.Size)

        Dim unit = AddRectangle(designer, New Rectangle(0, 0, 40, 20))
        unit.IsSelected = True
        ' Selecting the unit swaps the grid's object for the unit's PolygonUnitPropertyBinder.
        Dim binder As PolygonUnitPropertyBinder = grid.SelectedObject
        binder.Note = "memo"
        binder.Location = New Point(5, 6)
        binder.FixAspectRatio = True
        ' The unit is 40x20, a ratio of 2. With the ratio fixed, the requested height 0 is
        ' replaced by 80 / 2 = 40.
        binder.Size = New Size(80, 0)
        binder.BackColor = Color.Green
        binder.BorderColor = Color.Navy
        binder.BorderWidth = 7
        binder.Shape = PolygonShape.Ellipse
        binder.Text = "abc"
        binder.Font = New Font(FontFamily.GenericSansSerif, 30)
        binder.ForeColor = Color.Purple
        binder.Rotation = 45
        ' Opacity becomes the back brush's alpha, so the Green fill gets alpha 100 while its
        ' colour is kept.
        binder.Opacity = 100

        Assert.Equal("memo", DirectCast(grid.SelectedObject, PropertyBinder).Note)
        Assert.Equal(New Rectangle(5, 6, 80, 40), unit.Rectangle)
        ' Boxes(0) sits at (0,1), five pixels up and left of the new location (5,6), so the
        ' handles followed the move.
        Assert.Equal(New Point(0, 1), unit.Boxes(0).Location)
        Assert.Equal(Color.FromArgb(100, Color.Green), DirectCast(unit.BackBrush, SolidBrush).Color)
        Assert.Equal(Color.Navy, unit.BorderPen.Color)
        Assert.Equal(7.0F, unit.BorderPen.Width)
        Assert.Equal(PolygonShape.Ellipse, unit.Shape)
        Assert.Equal("abc", unit.Text)
        Assert.Equal(30.0F, unit.Font.Size)
        Assert.Equal(Color.Purple, DirectCast(unit.TextBrush, SolidBrush).Color)
        Assert.Equal(45, unit.Rotation)
    End Sub

    <Fact>
    Public Sub CopyAndPaste_UnitsThroughTheClipboard()
        Dim original = AddRectangle(designer, New Rectangle(30, 40, 60, 20))
        original.Text = "copied"
        original.IsSelected = True
        ' The canvas's right-click menu sends its command to the form, which copies.
        Using menu As New DesignerMenu(designer)
            ' The menu is built on the designer only for this click and disposed right after.
            menu.Items(0).PerformClick()
        End Using
        Item("btnPaste").PerformClick()

        Dim pasted = DirectCast(designer.SelectedUnits.Single(), PolygonUnit)
        Assert.NotSame(original, pasted)
        ' The copy keeps its size and text but lands at (0,0). Only the pasted unit stays
        ' selected, in the list as well.
        Assert.Equal(New Rectangle(0, 0, 60, 20), pasted.Rectangle)
        Assert.Equal("copied", pasted.Text)
        Assert.Same(pasted, list.SelectedItem)
        Assert.False(original.IsSelected)
    End Sub

    <Fact>
    Public Sub Paste_StillWorksAfterTheEditMenuShowedNothingToPaste()
        ' With only plain text on the clipboard, showing the Edit drop-down leaves Paste disabled.
        ' The rest checks that the toolbar copy and paste still work after that.
        Clipboard.SetText("text")
        Dim edit = DirectCast(Item("mnuEdit"), ToolStripMenuItem)
        edit.ShowDropDown()
        Assert.False(DirectCast(Item("mnuEditPaste"), ToolStripMenuItem).Enabled)
        edit.HideDropDown()
        Dim original = AddRectangle(designer, New Rectangle(30, 40, 60, 20))
        original.IsSelected = True
        Item("btnCopy").PerformClick()
        Item("btnPaste").PerformClick()

        Dim pasted = designer.SelectedUnits.Single()
        Assert.NotSame(original, pasted)
        ' The original and the pasted copy are the two shapes.
        Assert.Equal(2, Shapes().Count)
    End Sub

    <Fact>
    Public Sub CopyCanvasAsImageAndAsSvg()
        AddRectangle(designer, New Rectangle(10, 10, 40, 30))
        Clipboard.Clear()
        ' Mono's clipboard keeps the image but cannot hand it back, so only its presence is read.
        DirectCast(Item("mnuEditCopyAsImage"), ToolStripMenuItem).PerformClick()
        Assert.True(Clipboard.ContainsImage())
        ' The rectangle ends at (50,40), and its default border reaches 3 pixels further, so the
        ' canvas is 53x43.
        Assert.Equal(New Size(53, 43), designer.Size)

        DirectCast(Item("mnuEditCopyAsSVG"), ToolStripMenuItem).PerformClick()
        Dim svg = Clipboard.GetText()
        ' The SVG root carries the canvas size, and the rect carries the unit's own bounds without
        ' the border.
        Assert.StartsWith("<svg width=""53"" height=""43""", svg)
        Assert.Contains("<rect x=""10"" y=""10"" width=""40"" height=""30""", svg)
        Assert.EndsWith("</svg>", svg)
    End Sub

    <Fact>
    Public Sub WigSaveAndOpen_RestoreUnitsInOrderWithAPicture()
        designer.AddImage(SavePicture(20, 10))
        Dim rect = AddRectangle(designer, New Rectangle(10, 20, 30, 40))
        rect.Text = "wig"
        rect.Rotation = 30
        rect.BackColor = Color.Orange
        rect.IsSelected = True
        Dim file = TempFile(".wig")
        ' SaveAsWig and LoadFromWig are private and are invoked by reflection with the file path.
        CallPrivate(form, "SaveAsWig", file)

        designer.Clear()
        CallPrivate(form, "LoadFromWig", file)
        Dim loaded = Shapes()
        ' The rectangle, added after the picture, comes back first, so the file keeps the
        ' front-to-back order of Units.
        Assert.Equal({"Rectangle", "Image"}, loaded.Select(Function(u) u.Name))
        Dim restored = DirectCast(loaded(0), PolygonUnit)
        Assert.Equal(New Rectangle(10, 20, 30, 40), restored.Rectangle)
        Assert.Equal("wig", restored.Text)
        Assert.Equal(30, restored.Rotation)
        ' Color equality also compares names, and a loaded colour is not the named Orange, so only
        ' the ARGB values are compared.
        Assert.Equal(Color.Orange.ToArgb(), DirectCast(restored.BackBrush, SolidBrush).Color.ToArgb())
        Assert.Equal(New Size(20, 10), DirectCast(loaded(1), PictureUnit).Image.Size)
        Assert.Equal(2, list.Items.Count)
        restored.IsSelected = True
        Assert.Same(restored.PropertyBinder, grid.SelectedObject)
    End Sub

    <Fact>
    Public Sub OpenAndDropAnImageFileAddAPicture()
        designer.AddImage(SavePicture(40, 30))
        Dim opened = Assert.IsType(Of PictureUnit)(Shapes().Single())
        Assert.Equal(New Size(40, 30), opened.Size)
        ' A picture keeps its aspect ratio from the moment it is added.
        Assert.True(opened.FixAspectRatio)

        Dim data As New DataObject(DataFormats.FileDrop, {SavePicture(25, 15)})
        Dim drop As New DragEventArgs(data, 0, 10, 10, DragDropEffects.Copy, DragDropEffects.None)
        ' DragEnter must accept the file drop with Copy before DragDrop adds the file. The new
        ' picture comes first in Units.
        CallPrivate(designer, "pictureBoxValue_DragEnter", designer.PictureBox, drop)
        Assert.Equal(DragDropEffects.Copy, drop.Effect)
        CallPrivate(designer, "pictureBoxValue_DragDrop", designer.PictureBox, drop)
        Assert.Equal(New Size(25, 15), DirectCast(Shapes().First(), PictureUnit).Image.Size)
    End Sub

    <Fact>
    Public Sub AutoFit_CanvasFitsUnitsAndAResizedPictureIsRescaled()
        designer.AutoFit = False
        Dim rect = AddRectangle(designer, New Rectangle(100, 50, 60, 40))
        DirectCast(Item("mnuEditAutoFit"), ToolStripMenuItem).PerformClick()
        ' The 5-pixel border reaches three pixels past the edge.
        Assert.Equal(New Size(163, 93), designer.Size)

        designer.AutoFit = True
        designer.AddImage(SavePicture(40, 20))
        Dim picture = DirectCast(Shapes().First(), PictureUnit)
        picture.IsSelected = True
        ' The press lands on the picture's bottom-right corner at (40,20). A 160-pixel drag gives
        ' width 200, and its ratio of 2 sets the height to 100.
        Gesture(designer, New Point(40, 20), New Point(200, 20))
        ' The shown image is resampled to the new size, while OriginalImage keeps the loaded
        ' 40x20.
        Assert.Equal(New Size(200, 100), picture.Image.Size)
        Assert.Equal(New Size(40, 20), picture.OriginalImage.Size)
        ' With AutoFit on again, the canvas follows the resized picture to 200x100.
        Assert.Equal(New Size(200, 100), designer.Size)
    End Sub

    <Fact>
    Public Sub VersionBoxShowsTheProgramName()
        Dim title = AnswerNextBox(DialogResult.OK)
        DirectCast(Item("mnuHelpVersionInfo"), ToolStripMenuItem).PerformClick()
        ' The title is read only after the timer has clicked OK, which closes the box.
        Assert.Equal("Web Image Generator", title())
    End Sub

    <Fact>
    Public Sub DebugMode_ShowsCountersTabAndOutputPane()
        Dim split As SplitContainer = Member(form, "SplitContainer1")
        Dim tabs As TabControl = Member(form, "TabControl1")
        Assert.True(split.Panel2Collapsed)
        Assert.Equal(1, tabs.TabPages.Count)

        ' Debug mode shows the output pane under the split and adds a second tab.
        Item("btnDebugMode").PerformClick()
        Assert.False(split.Panel2Collapsed)
        Assert.Equal(2, tabs.TabPages.Count)

        Dim unit = designer.AddEllipse()
        unit.IsSelected = True
        unit.IsSelected = False
        ' Each selection event appends its name, the unit's name, a space and a newline.
        Assert.EndsWith("UnitSelected Ellipse " & vbNewLine & "UnitUnSelected Ellipse " & vbNewLine, DirectCast(Member(form, "txtOutput"), TextBox).Text)
        Dim debugger As ImagingProto.Debugger = Member(form, "debugger")
        Dim wait = Stopwatch.StartNew()
        ' The debugger fills DebugLine1 later, not during the click, so messages are pumped for up
        ' to two seconds until it appears.
        While debugger.DebugLine1 Is Nothing AndAlso wait.ElapsedMilliseconds < 2000
            Application.DoEvents()
        End While
        Assert.Equal("図形：1", debugger.DebugLine1)

        ' A second click turns debug mode off, collapsing the pane and removing the extra tab.
        Item("btnDebugMode").PerformClick()
        Assert.True(split.Panel2Collapsed)
        Assert.Equal(1, tabs.TabPages.Count)
    End Sub
End Class
