Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

''' <summary>
''' Main window that wires the Designer's events to the unit list, the property grid, the status
''' labels and the debug panel, and handles file and clipboard commands. The SuppressEvent flag
''' guards the selection and feedback handlers against re-entry.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive the Designer's UnitAdded,
    ''' UnitSelected, FeedBackRequested, DrawingModeChanged and Command events.
    ''' </summary>
    Private WithEvents designer As Designer
    Private WithEvents debugger As Debugger
    ''' <summary>
    ''' Empty until the first SaveAs picks a file; mnuFileOpen_Click uses its folder as the dialog's
    ''' starting directory.
    ''' </summary>
    Private WorkFileName As String

    ''' <summary>
    ''' The designer and debugger must exist before the property grid and lstUnits are bound to
    ''' them, because both read from the designer.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DebugOutput.Initialize(txtOutput)
        designer = New Designer(mainPanel)
        debugger = New Debugger(debugPanel)
        SplitContainer1.Panel2Collapsed = False

        ' Shows the designer's own properties while nothing is selected, the same object
        ' RefreshPropertyGrid and designer_UnitUnSelected fall back to.
        PropertyGrid1.SelectedObject = designer.PropertyBinder

        lstUnits.Initialize(designer)

        ' Sets Checked first and then raises Click, so btnDebugMode_Click reads that state to show
        ' or hide the debug panel and the second tab page.
        If System.Diagnostics.Debugger.IsAttached = False Then
            btnDebugMode.Checked = True
            btnDebugMode.PerformClick()
        Else
            btnDebugMode.Checked = False
            btnDebugMode.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Tallies units by status, with selection counted separately, so a unit can add to two lines.
    ''' Example: three units, two selected and Dragging and one idle, give None 1, Select 2,
    ''' Dragging 2.
    ''' </summary>
    Private Sub debugger_Tick(sender As Object, e As EventArgs) Handles debugger.Tick
        debugger.DebugLine1 = "図形：" & designer.Units.Count
        Dim noneCount As Integer = 0
        Dim selectCount As Integer = 0
        Dim gazeCount As Integer = 0
        Dim dragCount As Integer = 0
        Dim resizeCount As Integer = 0
        Dim rotateCount As Integer = 0
        For Each u As Unit In designer.Units
            Select Case u.Status
                Case UnitStatus.None
                    noneCount += 1
                Case UnitStatus.Gazing
                    gazeCount += 1
                Case UnitStatus.Dragging
                    dragCount += 1
                Case UnitStatus.Resizing
                    resizeCount += 1
                Case UnitStatus.Rotating
                    rotateCount += 1
            End Select
            If u.IsSelected Then
                selectCount += 1
            End If
        Next

        debugger.DebugLine2 = "None:     " & noneCount.ToString
        debugger.DebugLine3 = "Select:   " & selectCount.ToString
        debugger.DebugLine4 = "Gazing:   " & gazeCount.ToString
        debugger.DebugLine5 = "Dragging: " & dragCount.ToString
        debugger.DebugLine6 = "Resize:   " & resizeCount.ToString
        debugger.DebugLine7 = "Rotating:   " & rotateCount.ToString
        debugger.DebugLine8 = "Captured: " & designer.CapturedUnits.Count.ToString
    End Sub

    ''' <summary>
    ''' The list is refreshed only when at least one added unit is not a support unit. An event with
    ''' only support units, or with no units, leaves newSupportUnit True and the list untouched.
    ''' </summary>
    Private Sub designer_UnitAdded(sender As Object, e As UnitEventArgs) Handles designer.UnitAdded
        Dim newSupportUnit As Boolean = True
        For Each unit As Unit In e.Units
            If unit.IsSupportUnit = False Then
                newSupportUnit = False
                Exit For
            End If
        Next

        If newSupportUnit = False Then
            'サポートツールは順番入れ替えが目立つのでリストを変更しない
            lstUnits.ShowUnitList()
            lstUnits.SortUnitList()
        End If
    End Sub

    Private Sub designer_UnitRemoved(sender As Object, e As UnitEventArgs) Handles designer.UnitRemoved
        lstUnits.ShowUnitList()
    End Sub

    ''' <summary>
    ''' Re-entry guard for the selection and feedback handlers. Reading ORs in
    ''' lstUnits.SuppressEvent, so suppression on either side blocks them, but setting writes only
    ''' this form's own flag.
    ''' </summary>
    Public Property SuppressEvent As Boolean
        Get
            Return suppressEventValue Or lstUnits.SuppressEvent
        End Get
        Set(value As Boolean)
            suppressEventValue = value
        End Set
    End Property
    Private suppressEventValue As Boolean

    ''' <summary>
    ''' Raising the flag before lstUnits.SelectMulti means any handler that comes back through
    ''' SuppressEvent during the list update sees True and does nothing.
    ''' </summary>
    Private Sub designer_UnitSelected(sender As Object, e As UnitEventArgs) Handles designer.UnitSelected
        DebugOutput.WriteLine("UnitSelected " & DebugUnitNames(e.Units))
        If SuppressEvent = False Then
            SuppressEvent = True
            btnBringToFront.Enabled = True
            btnBringToBack.Enabled = True

            ' The list is given the designer's whole current selection, while the property grid
            ' gets only the units carried by this event.
            lstUnits.SelectMulti(designer.SelectedUnits)

            RefreshPropertyGrid(e.Units)

            SuppressEvent = False
        End If
    End Sub

    ''' <summary>
    ''' Zero units show the designer's binder, one unit shows its own binder, and two or more are
    ''' passed as an array so the grid edits the properties they share.
    ''' </summary>
    Public Sub RefreshPropertyGrid(units As UnitCollection)
        If units.Count = 0 Then
            PropertyGrid1.SelectedObject = designer.PropertyBinder
        ElseIf units.Count = 1 Then
            PropertyGrid1.SelectedObject = units(0).PropertyBinder
        Else
            Dim pbs As New List(Of PropertyBinder)
            For Each unit As Unit In units
                pbs.Add(unit.PropertyBinder)
            Next
            PropertyGrid1.SelectedObjects = pbs.ToArray
        End If
    End Sub

    ''' <summary>
    ''' Prefers the first captured unit, then the first selected unit in Units order. If neither
    ''' exists, the labels keep their previous text. The grid is refreshed only on the selected-unit
    ''' path.
    ''' </summary>
    Private Sub designer_FeedBack(sender As Object, e As UnitEventArgs) Handles designer.FeedBackRequested
        If SuppressEvent = False Then
            SuppressEvent = True

            If designer.CapturedUnits.Count > 0 Then
                Dim u As Unit = designer.CapturedUnits(0)
                lblLocation.Text = "位置:" & u.Location.X & ", " & u.Location.Y
                lblSize.Text = "サイズ:" & u.Size.Width & " x " & u.Size.Height
            Else
                For Each u As Unit In designer.Units
                    If u.IsSelected Then
                        lblLocation.Text = "位置:" & u.Location.X & ", " & u.Location.Y
                        lblSize.Text = "サイズ:" & u.Size.Width & " x " & u.Size.Height
                        PropertyGrid1.Refresh()
                        Exit For
                    End If
                Next
            End If

            SuppressEvent = False
        End If
    End Sub

    Private Sub mnuEditDeleteAll_Click(sender As Object, e As EventArgs) Handles mnuEditDeleteAll.Click
        ' DefaultButton2 makes No the default answer, so pressing Enter does not clear the
        ' drawing.
        If vbYes = MsgBox("すべての図形を削除します。実行しますか？", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, "削除の確認") Then
            designer.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Clicking the checked tool again unchecks it and returns to Select mode. The other tool
    ''' buttons below follow the same pattern.
    ''' </summary>
    Private Sub btnToolRect_Click(sender As Object, e As EventArgs) Handles btnToolRect.Click
        If btnToolRect.Checked = True Then
            SetDrawingMode(DrawingMode.Rectangle)
        Else
            SetDrawingMode(DrawingMode.Select)
        End If
    End Sub

    Private Sub btnToolEllipse_Click(sender As Object, e As EventArgs) Handles btnToolEllipse.Click
        If btnToolEllipse.Checked = True Then
            SetDrawingMode(DrawingMode.Ellipse)
        Else
            SetDrawingMode(DrawingMode.Select)
        End If
    End Sub

    Private Sub btnToolLine_Click(sender As Object, e As EventArgs) Handles btnToolLine.Click
        If btnToolLine.Checked = True Then
            SetDrawingMode(DrawingMode.Line)
        Else
            SetDrawingMode(DrawingMode.Select)
        End If
    End Sub

    ''' <summary>
    ''' Unchecks all five tool buttons and then checks the one matching the mode. Select checks
    ''' none. DrawingModeChanged also routes here so the toolbar follows mode changes made inside
    ''' the designer.
    ''' </summary>
    Private Sub SetDrawingMode(mode As DrawingMode)
        btnToolRect.Checked = False
        btnToolEllipse.Checked = False
        btnToolLine.Checked = False
        btnToolPath.Checked = False
        btnToolString.Checked = False
        Select Case mode
            Case DrawingMode.Rectangle : btnToolRect.Checked = True
            Case DrawingMode.Ellipse : btnToolEllipse.Checked = True
            Case DrawingMode.Line : btnToolLine.Checked = True
            Case DrawingMode.Path : btnToolPath.Checked = True
            Case DrawingMode.String : btnToolString.Checked = True
        End Select
        designer.DrawingMode = mode
        If mode <> DrawingMode.Select Then
            '選択モードではない場合はすべての選択を解除する
            '解除しないと、DrawingModeがSelectでなくなった時点で選択したUnitがDraggingのステータスへ移行してしまう
            designer.UnselectAllUnit(Nothing)
        End If
    End Sub

    Private Sub designer_DrawingModeChanged(sender As Object, e As EventArgs) Handles designer.DrawingModeChanged
        SetDrawingMode(designer.DrawingMode)
    End Sub

    Private Sub btnBringToFront_Click(sender As Object, e As EventArgs) Handles btnBringToFront.Click
        designer.MoveSelectedUnitTop()
    End Sub

    Private Sub btnBringToBack_Click(sender As Object, e As EventArgs) Handles btnBringToBack.Click
        designer.MoveSelectedUnitBottom()
    End Sub

    ''' <summary>
    ''' Arrow keys move units only while the canvas has focus. The unit list forwards its own keys
    ''' through lstUnits_KeyDown.
    ''' </summary>
    Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If mainPanel.Focused Then
            MoveSelectedUnits(e)
        End If
    End Sub

    ''' <summary>
    ''' Each key press moves every selected unit by one pixel. Example: Left on a unit at (10, 5)
    ''' moves it to (9, 5). Any other key returns without moving anything.
    ''' </summary>
    Private Sub MoveSelectedUnits(e As KeyEventArgs)
        Dim pnt As Point
        If e.KeyCode = Keys.Right Then
            pnt = New Point(1, 0)
        ElseIf e.KeyCode = Keys.Left Then
            pnt = New Point(-1, 0)
        ElseIf e.KeyCode = Keys.Up Then
            pnt = New Point(0, -1)
        ElseIf e.KeyCode = Keys.Down Then
            pnt = New Point(0, 1)
        Else
            Return
        End If

        For Each u As Unit In designer.Units
            If u.IsSelected Then
                u.Move(New Point(u.Location.X + pnt.X, u.Location.Y + pnt.Y))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletion runs on KeyUp. It iterates a copy of Units so that designer.Remove can change the
    ''' real collection during the loop, and then repaints once after all removals.
    ''' </summary>
    Private Sub frmMain_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        If mainPanel.Focused AndAlso e.KeyCode = Keys.Delete Then
            Dim units As New List(Of Unit)(designer.Units)
            For Each unit As Unit In units
                If unit.IsSelected Then
                    designer.Remove(unit)
                End If
            Next
            designer.Invalidate()
        End If
    End Sub

    Private Sub mnuFileSaveAs_Click(sender As Object, e As EventArgs) Handles mnuFileSaveAs.Click
        SaveAs()
    End Sub

    ''' <summary>
    ''' Extensions are matched case-insensitively through ToUpper, so "Pic.Png" is saved as PNG. An
    ''' extension outside the five cases writes no file, but WorkFileName is still updated.
    ''' </summary>
    Private Sub SaveAs()
        Using dlg As New SaveFileDialog
            dlg.Filter = "後で作業を再開できる独自形式(*.wig)|*.wig|png(*.png)|*.png|gif(*.gif)|*.gif|bmp(*.bmp)|*.bmp|SVG(*.svg) (Preview機能)|*.svg"
            If dlg.ShowDialog = DialogResult.Cancel Then
                Return
            End If
            ' The canvas is rendered to a bitmap at the designer's current size for every format,
            ' but only the GIF, PNG and BMP branches use it.
            Dim bmp As New Bitmap(designer.Size.Width, designer.Size.Height)
            Dim gr As Graphics = Graphics.FromImage(bmp)
            designer.DrawPermanent(gr)

            Select Case Path.GetExtension(dlg.FileName).ToUpper
                Case ".GIF" : GraphicUtility.SaveGIF(bmp, dlg.FileName)
                Case ".PNG" : GraphicUtility.SavePng(bmp, dlg.FileName)
                Case ".BMP" : GraphicUtility.SaveBmp(bmp, dlg.FileName)
                Case ".WIG" : SaveAsWig(dlg.FileName)
                Case ".SVG" : SaveAsSvg(dlg.FileName)
            End Select
            gr.Dispose()
            bmp.Dispose()
            WorkFileName = dlg.FileName
        End Using
    End Sub

    ''' <summary>
    ''' Buttons are disabled and the grid reset only when no captured units remain, so unselecting
    ''' part of a group keeps them active.
    ''' </summary>
    Private Sub designer_UnitUnSelected(sender As Object, e As UnitEventArgs) Handles designer.UnitUnSelected
        DebugOutput.WriteLine("UnitUnSelected " & DebugUnitNames(e.Units))
        lstUnits.UnSelectMulti(e.Units)
        If designer.CapturedUnits.Count = 0 Then
            btnBringToFront.Enabled = False
            btnBringToBack.Enabled = False
            PropertyGrid1.SelectedObject = designer.PropertyBinder
        End If
    End Sub

    ''' <summary>
    ''' Joins names with a trailing space, for example "A B ". An empty list gives an empty string.
    ''' </summary>
    Private Function DebugUnitNames(units As List(Of Unit)) As String
        Dim builder As String = ""
        For Each u As Unit In units
            builder &= u.Name & " "
        Next
        Return builder
    End Function

    ''' <summary>
    ''' Shrinks the workspace to the designer's minimum size, then refreshes the grid because the
    ''' designer's size is shown there.
    ''' </summary>
    Private Sub mnuEditAutoFit_Click(sender As Object, e As EventArgs) Handles mnuEditAutoFit.Click
        designer.FitWorkspaceSize(designer.MinimumSize())
        PropertyGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' The designer is cleared only after a file is chosen, so cancelling keeps the drawing. A file
    ''' from the all-files filter with another extension still clears it and adds nothing.
    ''' </summary>
    Private Sub mnuFileOpen_Click(sender As Object, e As EventArgs) Handles mnuFileOpen.Click
        Using dlg As New OpenFileDialog
            If Len(WorkFileName) > 0 Then
                dlg.InitialDirectory = Path.GetDirectoryName(WorkFileName)
            End If
            dlg.Filter = "対応している形式|*.wig;*.png;*.gif;*.bmp;*.jpg;*.jpeg|すべてのファイル|*.*|Web Image Generator(*.wig)|*.wig|png(*.png)|*.png|gif(*.gif)|*.gif|bmp(*.bmp)|*.bmp"
            If dlg.ShowDialog() = DialogResult.Cancel Then
                Return
            End If
            designer.Clear()
            Select Case Path.GetExtension(dlg.FileName).ToUpper
                Case ".GIF", ".PNG", ".BMP", ".JPG", ".JPEG" : designer.AddImage(dlg.FileName)
                Case ".WIG" : LoadFromWig(dlg.FileName)
            End Select
            designer.FitWorkspaceSize(designer.MinimumSize)
        End Using

    End Sub

    Private Sub lstUnits_KeyDown(sender As Object, e As KeyEventArgs) Handles lstUnits.KeyDown
        MoveSelectedUnits(e)
    End Sub

    ''' <summary>
    ''' Paste is enabled only when the clipboard holds an image or unit data in the format written
    ''' by mnuEditCopy_Click.
    ''' </summary>
    Private Sub mnuEdit_DropDownOpening(sender As Object, e As EventArgs) Handles mnuEdit.DropDownOpening
        mnuEditPaste.Enabled = Clipboard.ContainsImage Or Clipboard.ContainsData("ImagingUnitCollection")
        mnuEditDeleteAll.Enabled = designer.Units.Count > 0
    End Sub

    Private Sub mnuEdit_DropDownClosed(sender As Object, e As EventArgs) Handles mnuEdit.DropDownClosed
        'ショートカットキーやツールバーからの貼り付けは閉じたメニューの状態に左右されない
        mnuEditPaste.Enabled = True
    End Sub

    ''' <summary>
    ''' Copies only selected non-support units. They are serialized to bytes and stored under a
    ''' custom clipboard format, and paste checks for that same format name.
    ''' </summary>
    Private Sub mnuEditCopy_Click(sender As Object, e As EventArgs) Handles mnuEditCopy.Click
        Dim cloneObject As New UnitCollection
        For Each unit As Unit In designer.Units
            If unit.IsSupportUnit = False AndAlso unit.IsSelected = True Then
                cloneObject.Add(unit)
            End If
        Next

        Dim b As Byte() = SerializeUtility.Serialize(cloneObject)
        Clipboard.SetData("ImagingUnitCollection", b)
    End Sub

    ''' <summary>
    ''' Pasted units are shifted so the smallest X and Y become 0, keeping their relative layout.
    ''' Example: (30,40) and (50,20) give a minimum of (30,20), so they move to (0,20) and (20,0).
    ''' An empty collection adds and selects nothing.
    ''' </summary>
    Private Sub mnuEditPaste_Click(sender As Object, e As EventArgs) Handles mnuEditPaste.Click
        If Clipboard.ContainsData("ImagingUnitCollection") Then
            Dim collection As UnitCollection = SerializeUtility.Deserialize(Of UnitCollection)(CType(Clipboard.GetData("ImagingUnitCollection"), Byte()))
            Dim minX, minY As Integer
            minX = Integer.MaxValue
            minY = Integer.MaxValue
            For Each unit As Unit In collection
                minX = Math.Min(minX, unit.Location.X)
                minY = Math.Min(minY, unit.Location.Y)
            Next
            For Each unit As Unit In collection
                unit.Location = New Point(unit.Location.X - minX, unit.Location.Y - minY)
            Next
            designer.UnselectAllUnit(Nothing)
            For Each unit As Unit In collection
                designer.Add(unit)
            Next
            If collection.Count > 0 Then
                designer.SelectUnits(collection)
            End If

        Else
            ' Without unit data, a plain clipboard image is added as a unit. If the clipboard has
            ' neither, nothing happens.
            Dim bmp As Bitmap = Clipboard.GetImage
            If bmp IsNot Nothing Then
                designer.AddImage(bmp)
            End If
        End If
    End Sub

    ''' <summary>
    ''' With AutoFit on, the workspace is fitted first so the copied bitmap is sized to the content.
    ''' </summary>
    Private Sub mnuEditCopyAsImage_Click(sender As Object, e As EventArgs) Handles mnuEditCopyAsImage.Click
        If designer.AutoFit Then
            designer.FitWorkspaceSize(designer.MinimumSize)
        End If


        Dim bmp As New Bitmap(designer.Size.Width, designer.Size.Height)
        Using gr As Graphics = Graphics.FromImage(bmp)
            designer.DrawPermanent(gr)
            Clipboard.SetImage(bmp)
        End Using


    End Sub

    Private Sub btnToolSave_Click(sender As Object, e As EventArgs) Handles btnToolSave.Click
        SaveAs()
    End Sub

    ''' <summary>
    ''' XmlSerializeによる文字列化
    ''' </summary>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks>http://www.atmarkit.co.jp/ait/articles/0808/08/news120.html</remarks>
    Public Function Serialize(ByVal target As Object) As String
        ' The serializer is built from the runtime type of target, so a null target fails at
        ' GetType. The stream bytes are decoded as UTF-8 into the returned string.
        Dim xml As String

        Using ms As New MemoryStream()
            ' XmlSerializerオブジェクトを作成
            ' シリアル化したいオブジェクトの型を指定する
            Dim xs As New XmlSerializer(target.GetType)

            ' シリアル化し、XMLとしてメモリに書き込む
            xs.Serialize(ms, target)
            xml = Encoding.UTF8.GetString(ms.ToArray())
        End Using

        Return xml
    End Function


    ''' <summary>
    ''' XmlSerializeによる直列化解除
    ''' </summary>
    ''' <param name="xml"></param>
    ''' <returns></returns>
    ''' <remarks>http://www.atmarkit.co.jp/ait/articles/0808/08/news120.html</remarks>
    Public Function Deserialize(Of T)(ByVal xml As String) As T
        ' Reverses Serialize: the string is re-encoded as UTF-8 and read by a serializer built for
        ' T, so the XML must match T's layout.
        Dim target As T

        ' XmlSerializerオブジェクトを作成
        ' オブジェクトの型を指定する
        Dim xs As New XmlSerializer(GetType(T))

        Using ms As New MemoryStream(Encoding.UTF8.GetBytes(xml))
            ' XML文字列から読み込み、逆シリアル化する
            target = CType(xs.Deserialize(ms), T)
        End Using

        Return target
    End Function

    ''' <summary>
    ''' Uses the byte serializer from SerializeUtility, not the XML functions above. Support units
    ''' are left out, as in copy.
    ''' </summary>
    Private Sub SaveAsWig(fileName As String)
        Dim units As New List(Of Unit)
        units.AddRange(designer.Units.Where(Function(unit) unit.IsSupportUnit = False))
        Dim b As Byte() = SerializeUtility.Serialize(units)
        File.WriteAllBytes(fileName, b)
    End Sub

    ''' <summary>
    ''' Units are written from the last index to the first. In SVG, later elements are painted on
    ''' top, so Units(0) ends up uppermost.
    ''' </summary>
    Private Sub SaveAsSvg(fileName As String)
        If designer.AutoFit Then
            designer.FitWorkspaceSize(designer.MinimumSize)
        End If

        Using sw As New StreamWriter(fileName)
            sw.WriteLine("<?xml version=""1.0"" standalone=""no""?>")
            sw.WriteLine("<!DOCTYPE svg PUBLIC ""-//W3C//DTD SVG 1.1//EN"" ""http://www.w3.org/Graphics/SVG/1.1/DTD/svg11.dtd"">")
            ' Width, height and viewBox use the same numbers, so one SVG unit equals one pixel of
            ' the designer.
            sw.WriteLine($"<svg width=""{designer.Size.Width}"" height=""{designer.Size.Height}"" viewBox=""0 0 {designer.Size.Width} {designer.Size.Height}"" xmlns=""http://www.w3.org/2000/svg"" version=""1.1"">")
            For i As Integer = designer.Units.Count - 1 To 0 Step -1
                designer.Units(i).RenderSvg(sw)
            Next
            sw.Write("</svg>")
        End Using
    End Sub

    ''' <summary>
    ''' The loaded list is reversed before units are added one by one, so the last saved unit is
    ''' added first.
    ''' </summary>
    Private Sub LoadFromWig(fileName As String)
        Dim list As List(Of Unit) = SerializeUtility.Deserialize(Of List(Of Unit))(File.ReadAllBytes(fileName))
        list.Reverse()
        For Each unit As Unit In list
            designer.Add(unit)
        Next
    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        mnuFileOpen.PerformClick()
    End Sub

    Private Sub btnPaste_Click(sender As Object, e As EventArgs) Handles btnPaste.Click
        mnuEditPaste.PerformClick()
    End Sub

    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        mnuEditCopy.PerformClick()
    End Sub

    ''' <summary>
    ''' A checked button shows the debug panel and restores the tab page kept in TabControl1.Tag. An
    ''' unchecked button collapses the panel and moves the second tab page into Tag, which needs at
    ''' least two pages.
    ''' </summary>
    Private Sub btnDebugMode_Click(sender As Object, e As EventArgs) Handles btnDebugMode.Click
        Dim visible As Boolean = btnDebugMode.Checked
        SplitContainer1.Panel2Collapsed = visible = False
        If visible Then
            Dim v As Object = TabControl1.Tag
            If v IsNot Nothing Then
                TabControl1.TabPages.Add(CType(v, TabPage))
            End If
        Else
            TabControl1.Tag = TabControl1.TabPages.Item(1)
            TabControl1.TabPages.Remove(TabControl1.TabPages.Item(1))
        End If
    End Sub

    ''' <summary>
    ''' Named commands from the designer are routed through the menu items, so they run the same
    ''' copy and paste code as the menu.
    ''' </summary>
    Private Sub designer_Command(sender As Object, e As Designer.CommandEventArgs) Handles designer.Command
        Select Case e.CommandName
            Case "COPY" : mnuEditCopy.PerformClick()
            Case "PASTE" : mnuEditPaste.PerformClick()
        End Select
    End Sub

    Private Sub btnToolPath_Click(sender As Object, e As EventArgs) Handles btnToolPath.Click
        If btnToolPath.Checked = True Then
            SetDrawingMode(DrawingMode.Path)
        Else
            SetDrawingMode(DrawingMode.Select)
        End If
    End Sub

    Private Sub btnToolString_Click(sender As Object, e As EventArgs) Handles btnToolString.Click
        If btnToolString.Checked = True Then
            SetDrawingMode(DrawingMode.String)
        Else
            SetDrawingMode(DrawingMode.Select)
        End If
    End Sub

    ''' <summary>
    ''' Produces the same markup as SaveAsSvg but without the XML declaration and DOCTYPE.
    ''' </summary>
    Private Sub mnuEditCopyAsSVG_Click(sender As Object, e As EventArgs) Handles mnuEditCopyAsSVG.Click
        If designer.AutoFit Then
            designer.FitWorkspaceSize(designer.MinimumSize)
        End If

        Dim svg As String
        Using ms As New MemoryStream
            Using sw As New StreamWriter(ms)
                sw.WriteLine($"<svg width=""{designer.Size.Width}"" height=""{designer.Size.Height}"" viewBox=""0 0 {designer.Size.Width} {designer.Size.Height}"" xmlns=""http://www.w3.org/2000/svg"" version=""1.1"">")
                For i As Integer = designer.Units.Count - 1 To 0 Step -1
                    designer.Units(i).RenderSvg(sw)
                Next
                sw.Write("</svg>")
            End Using
            ' ToArray runs after the StreamWriter is disposed, so its buffered text has been
            ' flushed into the MemoryStream. ToArray still works on the closed stream.
            svg = Encoding.UTF8.GetString(ms.ToArray())
        End Using
        Clipboard.SetText(svg)
    End Sub

    Private Sub mnuHelpVersionInfo_Click(sender As Object, e As EventArgs) Handles mnuHelpVersionInfo.Click
        ' The version shown is the FileVersion resource of the running assembly's file.
        Dim version As String = System.Diagnostics.FileVersionInfo.GetVersionInfo(Me.GetType.Assembly.Location).FileVersion
        MsgBox("Web Image Generator " & vbCrLf &
               "Version " & version & vbCrLf &
               vbCrLf &
               "http://tools.example/main/DownLoad/Index_dl.htm#ImageGen",
               MsgBoxStyle.OkOnly, "Web Image Generator")
    End Sub

End Class
