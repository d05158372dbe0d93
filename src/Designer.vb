' Turns a Panel into a drawing canvas where image, shape, text and path units can be added,
' selected, moved, resized, rotated and restacked with the mouse. Units holds the units in
' stacking order. Add and Remove wire each unit's request and selection events to the designer,
' and those events are passed on as designer events. Mouse down decides what a gesture will do and
' fills CapturedUnits. Mouse move advances each captured unit according to its Status. Mouse up
' finishes each gesture and releases the finished units. Paint draws everything in reverse list
' order, so index 0 appears on top.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Public Class Designer

    Inherits ImagingProto.Unit

    ''' <summary>
    ''' Index 0 is the topmost unit: Add inserts there, and Draw paints from the last index back to
    ''' 0, so the item at index 0 is painted last.
    ''' </summary>
    Public Units As New UnitCollection

#Region "イベント"
    Public Event DebugMessage(ByVal sender As Object, ByVal e As DebugMessageEventArgs)
    Public Event UnitAdded(ByVal sender As Object, ByVal e As UnitEventArgs)
    Public Event UnitRemoved(ByVal sender As Object, ByVal e As UnitEventArgs)
    Public Event UnitSelected(ByVal sender As Object, ByVal e As UnitEventArgs)
    Public Event UnitUnSelected(ByVal sender As Object, ByVal e As UnitEventArgs)
    Public Event DrawingModeChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event FeedBackRequested(ByVal sender As Object, ByVal e As UnitEventArgs)

    ''' <summary>
    ''' Designerの動作命令を送信。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Event Command(ByVal sender As Object, ByVal e As CommandEventArgs)
    ''' <summary>
    ''' Carries only a command name. It is passed out unchanged through OnCommand and the Command
    ''' event.
    ''' </summary>
    Public Class CommandEventArgs
        Inherits EventArgs

        Public Sub New()
            MyBase.New()
        End Sub
        Public Property CommandName As String
    End Class

#End Region

#Region "描写属性"

    ''' <summary>
    ''' The panel becomes the drawing surface: the designer handles its paint, mouse, drag-and-drop
    ''' and key events through the WithEvents field behind PictureBox.
    ''' </summary>
    Public Sub New(ByVal pictureBox As Panel)
        MyBase.New()
        Me.Size = New Size(640, 480)
        Me.SelectedBorderPen = New Pen(Brushes.Red, 2)
        Me.SelectedBorderPen.DashStyle = Drawing2D.DashStyle.Dot
        pictureBox.AllowDrop = True
        ' PictureBox has to be assigned before BackColor, because the BackColor setter calls
        ' Invalidate, which goes through PictureBox. The same setter creates backBrush, which Draw
        ' uses to fill the workspace.
        Me.PictureBox = pictureBox
        Me.BackColor = Color.White
        Me.PropertyBinder = New DesignerPropertyBinder(Me)

        ' SetStyle is protected on Control, so it is reached through reflection. Double buffering
        ' with user and WM_PAINT-only painting lets the Paint handler redraw the whole canvas
        ' without flicker. Selectable lets the panel take focus.
        Dim pSetStyle As Reflection.MethodInfo

        'ResizeRedrawプロパティを取得する
        pSetStyle = pictureBox.GetType().GetMethod(
            "SetStyle",
        Reflection.BindingFlags.Instance Or
        Reflection.BindingFlags.NonPublic)
        'SetStyleメソッドを呼び出し再描画する
        pSetStyle.Invoke(pictureBox, New Object() {ControlStyles.ResizeRedraw, True})
        'ちらつきを抑える
        pSetStyle.Invoke(pictureBox, New Object() {ControlStyles.DoubleBuffer, True})
        pSetStyle.Invoke(pictureBox, New Object() {ControlStyles.UserPaint, True})
        pSetStyle.Invoke(pictureBox, New Object() {ControlStyles.AllPaintingInWmPaint, True})
        pSetStyle.Invoke(pictureBox, New Object() {ControlStyles.Selectable, True})

        ' FindForm goes through the panel, so the panel must already be on a form when the
        ' designer is built. KeyPreview then lets the form see key presses before the panel does.
        Me.FindForm.KeyPreview = True

    End Sub
#End Region

#Region "形状追加プロパティ"

    Private drawingModeValue As DrawingMode = DrawingMode.Select
    ''' <summary>
    ''' DrawingModeChanged is raised only when the value actually changes, so assigning the current
    ''' mode again raises nothing.
    ''' </summary>
    Public Property DrawingMode As DrawingMode
        Get
            Return drawingModeValue
        End Get
        Set(ByVal value As DrawingMode)
            If value <> drawingModeValue Then
                drawingModeValue = value
                OnDrawingModeChanged(EventArgs.Empty)
            End If
        End Set
    End Property
    Protected Overridable Sub OnDrawingModeChanged(ByVal e As EventArgs)
        RaiseEvent DrawingModeChanged(Me, e)
    End Sub
    ''' <summary>
    ''' The containing form of the canvas panel.
    ''' </summary>
    Public Function FindForm() As Form
        Return Me.PictureBox.FindForm
    End Function
#End Region

#Region "追加/削除"


#Region "Image追加"

    ''' <summary>
    ''' イメージファイルを読み込む
    ''' </summary>
    ''' <param name="fileName"></param>
    Public Sub AddImage(ByVal fileName As String)
        ' Both AddImage overloads give the unit the same name and go through Add, so the unit
        ' becomes the topmost one and autofit applies to it.
        Dim newUnit As New PictureUnit(fileName)
        newUnit.Name = "Image"
        Me.Add(newUnit)
    End Sub
    ''' <summary>
    ''' 外からBitmapをぶち込める
    ''' </summary>
    ''' <param name="source"></param>
    ''' <remarks></remarks>
    Public Sub AddImage(ByVal source As Bitmap)
        Dim newUnit As New PictureUnit(source)
        newUnit.Name = "Image"
        Me.Add(newUnit)
    End Sub
#End Region

#Region "Polygon追加"

    ''' <summary>
    ''' The Add* shape factories return the unit they added, so the mouse-move code can set its
    ''' position and start a resize on it. Each one differs only in its name, shape and default
    ''' look.
    ''' </summary>
    Public Function AddRectangle() As PolygonUnit
        Dim newUnit As New PolygonUnit
        newUnit.Name = "Rectangle"
        newUnit.Shape = PolygonShape.Rectangle
        newUnit.BorderColor = Color.Red
        newUnit.BorderWidth = 5
        Me.Add(newUnit)
        Return newUnit
    End Function
    Public Function AddEllipse() As PolygonUnit
        Dim newUnit As New PolygonUnit
        newUnit.Name = "Ellipse"
        newUnit.Shape = PolygonShape.Ellipse
        Me.Add(newUnit)
        Return newUnit
    End Function
    Public Function AddLine() As PolygonUnit
        Dim newUnit As New PolygonUnit()
        newUnit.Name = "Line"
        newUnit.Shape = PolygonShape.Line
        Me.Add(newUnit)
        Return newUnit
    End Function
    Public Function AddPath() As PathUnit
        Dim newUnit As New PathUnit
        newUnit.Name = "Path"
        newUnit.Shape = PolygonShape.Line
        Me.Add(newUnit)
        Return newUnit
    End Function
    ''' <summary>
    ''' A text unit is a rectangle with a transparent border. It keeps its default font family at
    ''' size 20 and starts with sample text.
    ''' </summary>
    Public Function AddString() As PolygonUnit
        Dim newUnit As New PolygonUnit()
        newUnit.Name = "String"
        newUnit.Shape = PolygonShape.Rectangle
        newUnit.BorderColor = Color.Transparent
        newUnit.ForeColor = Color.Red
        newUnit.Font = New Font(newUnit.Font.Name, 20)
        newUnit.Text = "あいうえお"
        Me.Add(newUnit)
        Return newUnit
    End Function
    ''' <summary>
    ''' その他Unitの追加
    ''' </summary>
    ''' <param name="unit"></param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal unit As Unit)
        ' These five handlers are the same ones Remove detaches. A unit can therefore ask the
        ' designer to add or remove units, to redraw, or to report a selection change.
        AddHandler unit.RequestAddUnit, AddressOf Unit_RequestAddUnit
        AddHandler unit.RequestRemoveUnit, AddressOf Unit_RequestRemoveUnit
        AddHandler unit.RequestRedraw, AddressOf Unit_RequestRedraw
        AddHandler unit.Selected, AddressOf Unit_Selected
        AddHandler unit.UnSelected, AddressOf Unit_UnSelected

        ' The back-reference is set before insertion, so the unit already knows its designer when
        ' it appears in Units.
        unit.Designer = Me
        ' Inserting at 0 makes the new unit the topmost one, both for drawing and for the hit
        ' tests that look for the top unit.
        Units.Insert(0, unit)
        ' Support units do not trigger a workspace fit when added. Other units do, and
        ' FitWorkspaceSize still scans every unit except Boxes.
        If Me.AutoFit AndAlso Not unit.IsSupportUnit Then
            FitWorkspaceSize(Me.MinimumSize)
        End If
        Me.Invalidate()
        OnUnitAdded(New UnitEventArgs(unit))
    End Sub


#End Region

#Region "Unit追加・削除・選択・非選択のイベント"
    ''' <summary>
    ''' Unitを追加した時に発生するイベント
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnUnitAdded(ByVal e As UnitEventArgs)
        RaiseEvent UnitAdded(Me, e)
    End Sub
    ''' <summary>
    ''' Unitを削除する時に発生するイベント
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnUnitRemoved(ByVal e As UnitEventArgs)
        RaiseEvent UnitRemoved(Me, e)
    End Sub

    ''' <summary>
    ''' A unit's requests are routed to the ordinary Add and Remove, so units it creates or drops
    ''' get the same event wiring and notifications as units added from outside.
    ''' </summary>
    Private Sub Unit_RequestAddUnit(ByVal sender As Object, ByVal e As RequestAddUnitEventArgs)
        Me.Add(e.Unit)
    End Sub

    Private Sub Unit_RequestRemoveUnit(ByVal sender As Object, ByVal e As RequestAddUnitEventArgs)
        Me.Remove(e.Unit)
    End Sub

    ''' <summary>
    ''' Undoes Add in reverse. The unit's boxes are detached, the five handlers are unhooked so the
    ''' unit's events no longer reach this designer, and then the unit leaves the list. After that
    ''' the workspace is refitted if needed, the canvas is redrawn and UnitRemoved is raised.
    ''' </summary>
    Public Sub Remove(ByVal unit As Unit)

        unit.DetachBoxes()
        RemoveHandler unit.RequestAddUnit, AddressOf Unit_RequestAddUnit
        RemoveHandler unit.RequestRemoveUnit, AddressOf Unit_RequestRemoveUnit
        RemoveHandler unit.RequestRedraw, AddressOf Unit_RequestRedraw
        RemoveHandler unit.Selected, AddressOf Unit_Selected
        RemoveHandler unit.UnSelected, AddressOf Unit_UnSelected
        Me.Units.Remove(unit)

        If Me.AutoFit AndAlso Not unit.IsSupportUnit Then
            FitWorkspaceSize(Me.MinimumSize)
        End If
        Me.Invalidate()
        OnUnitRemoved(New UnitEventArgs(unit))
    End Sub

    Private Sub Unit_RequestRedraw(ByVal sender As Object, ByVal e As EventArgs)
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Unit_Selectedは、Unitが選択された時に対応する処理です. 何らかの形状に付属する付属オブジェクトが
    ''' 選択された時に発生します．
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Unit_Selected(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The sender must be a Unit, because CType fails on anything else. The resulting event
        ' carries that one unit.
        OnUnitSelected(New UnitEventArgs(CType(sender, Unit)))
    End Sub

    Protected Overridable Sub OnUnitSelected(ByVal e As UnitEventArgs)
        RaiseEvent UnitSelected(Me, e)
    End Sub

    ''' <summary>
    ''' Unit_UnSelectedは、Unitが選択された時に対応する処理です．　何らかの形状に付属する付属オブジェクトが
    ''' 選択されている状態から非選択状態に変更された時に発生します．
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Unit_UnSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        OnUnitUnSelected(New UnitEventArgs(CType(sender, Unit)))
    End Sub

    Protected Overridable Sub OnUnitUnSelected(ByVal e As UnitEventArgs)
        RaiseEvent UnitUnSelected(Me, e)
    End Sub


#End Region
#End Region


#Region "マウス操作"

#Region "PictureBox"

#Region "PictureBox"

    ''' <summary>
    ''' ピクチャーボックスのイベントのデリゲート追加
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Private WithEvents pictureBoxValue As Panel
    ''' <summary>
    ''' ビットマップを表示するピクチャーボックスコントロール
    ''' </summary>
    ''' <value></value>
    ''' <returns>ビットマップを表示するピクチャーボックスコントロール</returns>
    ''' <remarks></remarks>
    Public Property PictureBox As Panel
        Get
            Return Me.pictureBoxValue
        End Get
        Set(ByVal value As Panel)
            Me.pictureBoxValue = value
        End Set
    End Property

#End Region

#Region "Drag & Drop"

    ''' <summary>
    ''' ドロップ時、対象イメージを追加する。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pictureBoxValue_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pictureBoxValue.DragDrop
        'イメージファイルのパスを取得する
        Dim fileName As String = CType(e.Data.GetData(DataFormats.FileDrop), String())(0)
        ' Only the first dropped path is used. DragEnter accepts only file drops, so the data here
        ' is an array of file paths.
        AddImage(fileName)
    End Sub

    ''' <summary>
    ''' ドラッグでファイルが来たら、コピー処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pictureBoxValue_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pictureBoxValue.DragEnter
        'ファイルのコピー?
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' For any other data the effect stays as it was, so non-file drags are not accepted.
            e.Effect = DragDropEffects.Copy
        End If

    End Sub

    ''' <summary>
    ''' PictureBoxが再描画されるとき
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pictureBoxValue_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pictureBoxValue.Paint
        Draw(e.Graphics)
    End Sub

    ''' <summary>
    ''' The units taking part in the current mouse gesture. One unit can appear more than once, for
    ''' example when it is both a handle's owner and selected. Mouse up removes every copy of a unit
    ''' at once.
    ''' </summary>
    Public Property CapturedUnits As New List(Of Unit)

#End Region

#Region "Mouse.Down"

    ''' <summary>
    ''' マウスでボタンを押したとき。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pictureBoxValue_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictureBoxValue.MouseDown
        ' Only the left button starts a gesture. The press point is kept for mouse move, which
        ' uses it to place newly drawn shapes and to start drags.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.pictureBoxValue.Focus()
            'マウスの開始
            ThisSystem.Mouse.NoticeDown(e.Location)

            Me.mouseDownPosition = e.Location
            '対象ユニットを取得する。
            Me.mouseDownUnit = Units.GetTopSelectedUnitFromPosition(e.Location)
            ' A selected unit under the cursor wins over an unselected one drawn above it. Without
            ' that, dragging a selection that lies under another unit would grab the other unit
            ' instead.
            If Me.mouseDownUnit Is Nothing Then
                Me.mouseDownUnit = Units.GetTopUnitFromPosition(e.Location)
            End If

            ' Outside Select mode the press only records its position. The shape is created on the
            ' first mouse move while the button is held.
            Select Case Me.DrawingMode
                Case ImagingProto.DrawingMode.Select
                    If Me.mouseDownUnit Is Nothing Then
                        ' No object
                        ' 1. Unselect all.
                        Me.UnselectAllUnit(Nothing)
                        ' 2. Create Selector.
                        Me.CapturedUnits.Clear()
                        ' Empty space starts a rubber-band Selector anchored at the press point.
                        ' It is resized from its bottom-right corner as the mouse moves, and on
                        ' mouse up it selects the units it encloses.
                        Dim newSelector As New Selector()
                        newSelector.Location = Me.mouseDownPosition
                        newSelector.BeginResize(BoxDirection.BottomRight)
                        Me.Add(newSelector)
                        Me.CapturedUnits.Add(newSelector)
                    ElseIf TypeOf (Me.mouseDownUnit) Is Box AndAlso
                            CType(Me.mouseDownUnit, Box).Direction = BoxDirection.Rotation Then
                        '回転
                        Dim targetBox As Box = CType(Me.mouseDownUnit, Box)
                        ' The rotation handle rotates its owner together with every selected unit.
                        ' The owner is added first, and it is added again if it is also selected.
                        Me.CapturedUnits.Add(targetBox.Parent)
                        Me.mouseDownUnit.Parent.BeginRotating()
                        For Each target As Unit In Me.Units.ToArray
                            If target.IsSelected Then
                                Me.CapturedUnits.Add(target)
                                target.BeginRotating()
                            End If
                        Next
                    ElseIf TypeOf (Me.mouseDownUnit) Is Box Then
                        'リサイズ
                        Dim targetBox As Box = CType(Me.mouseDownUnit, Box)
                        ' Any other handle resizes its owner and every selected unit from the same
                        ' handle direction. Mouse move then computes each new rectangle from its
                        ' own start rectangle.
                        Me.CapturedUnits.Add(targetBox.Parent)
                        Me.mouseDownUnit.Parent.BeginResize(targetBox.Direction)
                        For Each target As Unit In Me.Units.ToArray
                            If target.IsSelected Then
                                Me.CapturedUnits.Add(target)
                                target.BeginResize(targetBox.Direction)
                            End If
                        Next
                    Else
                        If Not Me.mouseDownUnit.IsSelected Then
                            ' The other units are cleared unless exactly Ctrl is held, which adds
                            ' the clicked unit to the current selection. With Ctrl plus another
                            ' modifier, the selection is still cleared.
                            If System.Windows.Forms.Control.ModifierKeys <> System.Windows.Forms.Keys.Control Then
                                Me.UnselectAllUnit(Nothing)
                            End If
                            Me.mouseDownUnit.IsSelected = True
                        End If
                        ' Gazing means pressed but not yet moved. On the first move it becomes a
                        ' drag. If the button is released without moving, it simply selects.
                        Me.mouseDownUnit.Status = UnitStatus.Gazing
                        Me.CapturedUnits.Add(Me.mouseDownUnit)
                        ' The selected units are collected before their Status is changed. This
                        ' includes the clicked unit, which is captured a second time.
                        Dim others As New List(Of Unit)
                        For Each target As Unit In Me.Units
                            If target.IsSelected Then
                                others.Add(target)
                            End If
                        Next
                        For Each target As Unit In others
                            target.Status = UnitStatus.Gazing
                            Me.CapturedUnits.Add(target)
                        Next
                    End If
            End Select
        End If
    End Sub

#End Region

#Region "Mouse.Move"

    ''' <summary>
    ''' These fields are set on mouse down and by hover tracking, and they are read by mouse move
    ''' and MouseOnOperation.
    ''' </summary>
    Private mouseDownPosition As Point
    Private mouseDownUnit As Unit
    Private mouseOnUnit As Unit

    ''' <summary>
    ''' With nothing captured, this either creates a new shape (left button held in a drawing mode)
    ''' or updates hover and cursor feedback. With units captured, it advances each one according to
    ''' its Status. The canvas is redrawn on every move.
    ''' </summary>
    Private Sub pictureBoxValue_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictureBoxValue.MouseMove

        If Me.CapturedUnits.Count = 0 Then
            'Unit未補足時
            If System.Windows.Forms.Control.MouseButtons.HasFlag(Windows.Forms.MouseButtons.Left) Then
                ''ボタンを押していた
                'New Unitの作成モード（Me.DrawingMode <> DrawingMode.Select）ならば、Unitを作成
                If Me.DrawingMode <> DrawingMode.Select Then
                    ' The Select Case covers the shape modes that have a factory. The new unit
                    ' goes through Add, so it becomes topmost and is wired like any other unit.
                    Dim createdUnit As PolygonUnit = Nothing
                    Select Case Me.DrawingMode
                        Case ImagingProto.DrawingMode.Rectangle
                            createdUnit = AddRectangle()
                        Case ImagingProto.DrawingMode.Ellipse
                            createdUnit = AddEllipse()
                        Case ImagingProto.DrawingMode.Line
                            createdUnit = AddLine()

                        Case ImagingProto.DrawingMode.Path
                            createdUnit = AddPath()
                        Case ImagingProto.DrawingMode.String
                            createdUnit = AddString()
                    End Select
                    ' The shape starts at the press point, not the current point, and grows from
                    ' its bottom-right corner. On following moves it is captured with Resizing
                    ' status.
                    createdUnit.Location = mouseDownPosition
                    createdUnit.BeginResize(BoxDirection.BottomRight)
                    Me.CapturedUnits.Add(createdUnit)
                End If
            Else
                'ボタン非押下
                '選択ボタン以外で位置指定モードのとき、
                If DrawingModeExtension.IsLocatingMode(Me.DrawingMode) Then
                    ' In a locating mode a crosshair cursor is shown and hover tracking is
                    ' skipped.
                    Me.PictureBox.Cursor = Cursors.Cross
                Else
                    'Unit非捕捉状態だけど
                    'マウスの動き中の動作
                    MouseOnOperation(e.Location)
                End If
            End If
        Else
            ' Each captured unit is advanced independently. Duplicate entries run the same step
            ' twice against the same current position.
            For Each captured As Unit In Me.CapturedUnits
                Select Case captured.Status
                    Case UnitStatus.Gazing
                        ' The drag starts from the press point rather than the current point, so
                        ' the movement made before the first move event is not lost.
                        captured.BeginDrag(mouseDownPosition)
                    Case UnitStatus.Dragging
                        ' The unit moves to the current point. Listeners get feedback, and the
                        ' workspace can grow as the unit moves past its edge.
                        captured.Drag(e.Location)
                        OnFeedBackRequested(captured)
                        If Me.AutoFit AndAlso Not captured.IsSupportUnit Then
                            FitWorkspaceSize(Me.MinimumSize)
                        End If
                    Case UnitStatus.Rotating
                        Dim horizontal As Integer = (Windows.Forms.Control.MousePosition.X - captured.BeforeRotateMousePosition.X)
                        Dim vertical As Integer = Math.Max(0, (Windows.Forms.Control.MousePosition.Y - captured.BeforeRotateMousePosition.Y))

                        ' A full turn takes twice the unit's height in mouse travel, or twice its
                        ' width when it has no height, such as a flat line. Example:
                        ' height 50 gives 100 px per turn, so 25 px to the right adds 90 degrees
                        ' to the start angle. Leftward travel makes the total negative. Upward
                        ' travel counts as 0, and travel is capped at one turn.
                        Dim oneRound As Integer = If(captured.Size.Height = 0, captured.Size.Width, captured.Size.Height) * 2
                        Dim totalDistance As Integer = Math.Min(oneRound, horizontal + vertical)
                        Dim degree As Integer = CInt(360 * (totalDistance / oneRound)) + captured.BeforeRotateRotation
                        ' Only totals above 360 are wrapped. For example, a start angle of 300
                        ' plus 90 gives 390, which becomes 30. A total of exactly 360 and negative
                        ' totals are kept as they are.
                        If degree > 360 Then
                            degree = degree Mod 360
                        End If
                        captured.Rotation = degree

                    Case UnitStatus.Resizing
                        ' The resize uses the distance since the button went down and each unit's
                        ' own start rectangle, so every unit resized together keeps its own
                        ' geometry. The new rectangle is applied as a location plus a bottom-right
                        ' point.
                        Dim newRect As Rectangle = CalcNewResize(captured, ThisSystem.Mouse.DragDistance, captured.ResizeDirection, captured.FixAspectRatio)
                        captured.Location = New Point(newRect.X, newRect.Y)
                        captured.Resize(New Point(newRect.Right, newRect.Bottom))
                        OnFeedBackRequested(captured)
                        If Me.AutoFit AndAlso Not captured.IsSupportUnit Then
                            FitWorkspaceSize(Me.MinimumSize)
                        End If
                    Case Else
                        MouseOnOperation(e.Location)
                End Select
            Next
        End If

        ' Redrawing after every move keeps the rubber band, hover feedback and moving units on
        ' screen in step with the cursor.
        Me.Invalidate()
    End Sub

#End Region

#Region "Mouse.Up"
    ''' <summary>
    ''' マウスボタンが離された(up)時に発生するイベントに処理を追加する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pictureBoxValue_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictureBoxValue.MouseUp
        ' A right-button release opens the context menu at the screen cursor position. Any gesture
        ' stays captured until a later release of another button.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ''コンテキストメニューを表示する
            Dim menu As New DesignerMenu(Me)
            menu.Show(Windows.Forms.Control.MousePosition)
        Else
            'カーソルを元に戻す
            ThisSystem.Mouse.NoticeUp()
            ' A Gazing unit becomes selected, which turns a plain click into a selection. Drags,
            ' rotations and resizes are each finished with their own End call.
            Dim fixedUnits As New List(Of Unit)
            For Each captured As Unit In Me.CapturedUnits.ToArray
                Select Case captured.Status
                    Case UnitStatus.Gazing
                        '選択
                        captured.IsSelected = True
                        fixedUnits.Add(captured)
                    Case UnitStatus.Dragging
                        '移動完了
                        captured.EndDrag(e.Location)
                        fixedUnits.Add(captured)
                    Case UnitStatus.Rotating
                        '回転完了
                        captured.EndRotate()
                        fixedUnits.Add(captured)
                        ' Finishing a rotation or a resize returns to Select mode. So after a
                        ' shape is drawn in a drawing mode, the next press selects instead of
                        ' drawing another shape.
                        Me.DrawingMode = DrawingMode.Select
                    Case UnitStatus.Resizing
                        '変形完了
                        captured.EndResize()
                        fixedUnits.Add(captured)
                        Me.DrawingMode = DrawingMode.Select
                End Select
            Next

            ' Only units that completed a gesture are released, with every capture of each (a
            ' handle's unit is captured twice). A Selector picks the units it fully encloses and
            ' is then removed from the canvas.
            For Each fixedUnit As Unit In fixedUnits
                If TypeOf fixedUnit Is Selector Then
                    '選択
                    SelectFromRectangle(fixedUnit.Rectangle)
                    Me.Remove(fixedUnit)
                End If
                Me.CapturedUnits.RemoveAll(Function(captured) captured Is fixedUnit)
            Next
        End If
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' マウス操作時に補足されているUnitが無かったときのマウス操作
    ''' </summary>
    ''' <param name="position"></param>
    ''' <remarks></remarks>
    Private Sub MouseOnOperation(ByVal position As Point)

        ' Tracks which unit is under the cursor. The old unit gets MouseOff and the new one
        ' MouseOn only when they differ, so staying on the same unit calls neither.
        Dim discoveredUnit As Unit = Me.Units.GetTopUnitFromPosition(position)
        If discoveredUnit Is Nothing Then
            If Me.mouseOnUnit Is Nothing Then
            Else
                Me.mouseOnUnit.MouseOff(position)
                Me.mouseOnUnit = Nothing
            End If
        Else

            If Me.mouseOnUnit Is Nothing Then
                discoveredUnit.MouseOn(position)
                Me.mouseOnUnit = discoveredUnit
            ElseIf discoveredUnit Is Me.mouseOnUnit Then
            Else
                Me.mouseOnUnit.MouseOff(position)
                discoveredUnit.MouseOn(position)
                Me.mouseOnUnit = discoveredUnit
            End If
        End If

    End Sub
#End Region

    Public Property RulerVisible As Boolean = False
#Region "描画"
    ''' <summary>
    ''' The whole canvas is cleared, then the rulers are drawn, then the workspace, then the units
    ''' from bottom to top. Each selected or resizing ordinary unit gets a dotted red frame. When
    ''' permanentOnly is set, the rulers and the ruler offset are left out.
    ''' </summary>
    Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal permanentOnly As Boolean)

        If Me.AutoFit Then
            g.Clear(Me.BackColor)
        Else
            ' Without autofit, the area outside the workspace shows the system workspace color.
            ' The backBrush fill below then marks the workspace itself.
            g.Clear(Color.FromKnownColor(KnownColor.AppWorkspace))
        End If

        If Me.RulerVisible AndAlso Not permanentOnly Then
            Me.HorizontalRuler.Draw(g, permanentOnly)
            Me.VerticalRuler.Draw(g, permanentOnly)
            ' A pure translation by the ruler paddings, so everything drawn after this, the
            ' workspace included, is shifted clear of the rulers.
            Dim rulerTransform As New Matrix(1, 0, 0, 1, Me.HorizontalRuler.Padding, Me.VerticalRuler.Padding)
            g.Transform = rulerTransform
            rulerTransform.Dispose()
        End If
        ' The fill covers the workspace Size. With autofit, that size tracks the lower-right
        ' extent of the units, so they stay on the filled area.
        g.FillRectangle(Me.backBrush, 0, 0, Me.Size.Width, Me.Size.Height)
        ' Back to front: the last index is painted first and index 0 last, so the unit at index 0
        ' is drawn over the others.
        For count As Integer = Me.Units.Count - 1 To 0 Step -1
            Dim target As Unit = Me.Units(count)
            target.Draw(g, permanentOnly)

            ' A unit still being resized is framed even when it is not selected, for example a
            ' shape being drawn.
            If target.IsSelected OrElse target.Status = UnitStatus.Resizing Then
                If Not target.IsSupportUnit Then
                    g.DrawRectangle(SelectedBorderPen, target.Rectangle)
                End If
            End If

        Next

    End Sub


#Region "描画スタイル"

    Public Property SelectedBorderPen As Pen

#End Region

#Region "Color"

    ''' <summary>
    ''' Each change builds a new brush for the workspace fill and redraws the canvas.
    ''' </summary>
    Public Property BackColor As Color
        Get
            Return Me.backColorValue
        End Get
        Set(ByVal value As Color)
            Me.backBrush = New SolidBrush(value)
            Me.backColorValue = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 描いた実体を保管するようのBrush
    ''' </summary>
    ''' <remarks></remarks>
    Private backBrush As Brush
    ''' <summary>
    ''' ワークスペースの色
    ''' </summary>
    ''' <remarks></remarks>
    Private backColorValue As Color


#End Region

#End Region

#Region "選択範囲"


    ''' <summary>
    ''' Clears the current selection, then selects every non-support unit whose rectangle lies
    ''' entirely inside rect. A unit that only overlaps the band is not selected.
    ''' </summary>
    Private Sub SelectFromRectangle(ByVal rect As Rectangle, Optional ByVal fullInternal As Boolean = True)
        UnselectAllUnit(Nothing)
        Dim selectedUnits As New UnitCollection
        For Each target As Unit In Me.Units
            If target.IsSupportUnit = False AndAlso rect.Contains(target.Rectangle) Then
                selectedUnits.Add(target)
            End If
        Next
        ' SelectUnits rejects an empty collection, so an empty band just leaves everything
        ' unselected.
        If selectedUnits.Count > 0 Then
            SelectUnits(selectedUnits)
        End If
    End Sub
    ''' <summary>
    ''' 対象のオブジェクトを選択する
    ''' </summary>
    ''' <param name="units"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SelectUnits(ByVal units As UnitCollection)
        ' The check comes first, so nothing is selected when the collection is empty.
        If units.Count = 0 Then Throw New ArgumentException("対象の図形が１つもありません。引数unitsには少なくとも１つの要素を含む必要があります。")
        For Each target As Unit In units
            ' Each unit's own Selected event is muted while it is selected. Listeners then get one
            ' UnitSelected with the whole collection instead of one event per unit.
            target.SuppressSelectedEvent = True
            target.IsSelected = True
            target.SuppressSelectedEvent = False
        Next
        Dim e As New UnitEventArgs()
        e.Units = units
        OnUnitSelected(e)
    End Sub


#End Region

#Region "全選択解除"
    ''' <summary>
    ''' Ends the selection of every unit except exceptUnit and its parent. This keeps a handle and
    ''' the unit it belongs to selected. Each affected unit is also dropped from CapturedUnits.
    ''' Passing Nothing ends the selection of all units.
    ''' </summary>
    Public Sub UnselectAllUnit(ByVal exceptUnit As Unit)
        Dim selectList As New List(Of Unit)
        For Each target As Unit In Me.Units
            If target IsNot exceptUnit Then

                If exceptUnit Is Nothing Then
                    selectList.Add(target)
                Else
                    ' Only the direct parent is spared. Other ancestors and siblings of exceptUnit
                    ' still end their selection.
                    If target IsNot exceptUnit.Parent Then
                        '選択除外Unitの子孫が除外されないための対策
                        selectList.Add(target)
                    End If
                End If
                ' Releasing the capture here stops a later mouse move from continuing a gesture on
                ' a unit that was just deselected.
                If Me.CapturedUnits.Contains(target) Then
                    Me.CapturedUnits.Remove(target)
                End If
            End If
        Next
        ' Units with a parent are put first, so they end their selection before the parents.
        SortByChild(selectList)

        For Each target As Unit In selectList
            target.EndSelect()
        Next
    End Sub
    ''' <summary>
    ''' Moves every unit that has a parent to the front, in reverse order. For example, [A, b1, B,
    ''' b2], where b1 and b2 have parents, becomes [A, B] and then [b2, b1, A, B].
    ''' </summary>
    Private Sub SortByChild(ByVal targetUnits As List(Of Unit))

        Dim childUnits As New List(Of Unit)
        For Each target As Unit In targetUnits
            If target.Parent IsNot Nothing Then
                childUnits.Add(target)
            End If
        Next
        For Each target As Unit In childUnits
            targetUnits.Remove(target)
        Next
        For Each target As Unit In childUnits
            targetUnits.Insert(0, target)
        Next

    End Sub

#End Region

#Region "選択解除"
    ''' <summary>
    ''' Works on a copy of Units. Every unit ends its selection and raises UnitUnSelected, even if
    ''' it was not selected.
    ''' </summary>
    Private Sub ClearAllSelected()
        Dim all As New List(Of Unit)
        For Each u As Unit In Me.Units
            all.Add(u)
        Next
        For Each u As Unit In all
            u.EndSelect()
            OnUnitUnSelected(New UnitEventArgs(u))
        Next
    End Sub


#End Region

#Region "Unit取得"
    ''' <summary>
    ''' 指定座標に存在するUnitを取得する。
    ''' </summary>
    ''' <param name="position"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>071102 メニューに応じるUnit-Unitの取得方法を追加</history>
    Private Function GetUnitsFromPosition(ByVal position As Point) As List(Of Unit)
        ' Returns every unit whose Contains accepts the point, in stacking order, with the topmost
        ' first.
        Dim hitItems As New List(Of Unit)
        For Each target As Unit In Me.Units
            If target.Contains(position) Then
                hitItems.Add(target)
            End If
        Next
        Return hitItems
    End Function

#Region "最前面へ移動"
    ''' <summary>
    ''' Takes the targets out, then inserts them at the front in list order, so their relative order
    ''' is kept. For example, with Units [A, B, C, D] and targets [C, A], the result is [C, A, B,
    ''' D].
    ''' </summary>
    Public Sub MoveUnitTop(ByVal targets As List(Of Unit))
        For Each target As Unit In targets
            Me.Units.Remove(target)
        Next

        For i As Integer = 0 To targets.Count - 1
            Me.Units.Insert(i, targets(i))
        Next
        Invalidate()
    End Sub

#End Region

#Region "最背面へ移動"
    ''' <summary>
    ''' Appends the targets in list order after removing them. For example, with [A, B, C, D] and
    ''' targets [A, C], the result is [B, D, A, C], so C ends up bottom-most.
    ''' </summary>
    Public Sub MoveUnitBottom(ByVal targets As List(Of Unit))
        For Each target As Unit In targets
            Me.Units.Remove(target)
        Next
        For i As Integer = 0 To targets.Count - 1
            Me.Units.Add(targets(i))
        Next
        Invalidate()

    End Sub
#End Region

    ''' <summary>
    ''' The selected units are collected in stacking order, so they keep their order among
    ''' themselves after the move.
    ''' </summary>
    Public Sub MoveSelectedUnitTop()
        Dim targets As New List(Of Unit)
        For Each u As Unit In Me.Units
            If u.IsSelected Then
                targets.Add(u)
            End If
        Next
        MoveUnitTop(targets)
    End Sub


    Public Sub MoveSelectedUnitBottom()
        Dim targets As New List(Of Unit)
        For Each u As Unit In Me.Units
            If u.IsSelected Then
                targets.Add(u)
            End If
        Next
        MoveUnitBottom(targets)
    End Sub
#End Region


    ''' <summary>
    ''' All redraws go through the panel, and the Paint handler then calls Draw.
    ''' </summary>
    Public Sub Invalidate()
        Me.PictureBox.Invalidate()
    End Sub

#Region "クリア"
    Public Sub Clear()
        ' A copy is enumerated because Remove changes Units. Each unit goes through Remove, so it
        ' is unwired and UnitRemoved is raised for it.
        Dim ownUnits As New List(Of Unit)(Units)
        For Each target As Unit In ownUnits
            Me.Remove(target)
        Next
        Me.Invalidate()
    End Sub

#End Region

#Region "FeedBack"
    ''' <summary>
    ''' Lets a unit or outside code raise FeedBackRequested in the same way the mouse handlers do
    ''' during a drag or a resize.
    ''' </summary>
    Public Sub RequestFeedBack(ByVal unit As Unit)
        OnFeedBackRequested(unit)
    End Sub
#Region "論理キー対応"

    ''' <summary>
    ''' 形状編集ごとに呼び出され、フィードバック情報を生成する。
    ''' </summary>
    ''' <param name="unit"></param>
    ''' <remarks></remarks>
    Protected Sub OnFeedBackRequested(ByVal unit As Unit)
        RaiseEvent FeedBackRequested(Me, New UnitEventArgs(unit))
    End Sub

#Region "PictureBoxにFocusが来た時、タブが抜けないようにする"

    ''' <summary>
    ''' Every key pressed without Ctrl counts as an input key for the canvas, so Tab and the arrow
    ''' keys go to the panel instead of moving focus. Ctrl combinations keep their normal handling.
    ''' </summary>
    Private Sub pictureBoxValue_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles pictureBoxValue.PreviewKeyDown

        If Not e.Control Then
            e.IsInputKey = True
        End If
    End Sub

#End Region

    Private Sub pictureBoxValue_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles pictureBoxValue.KeyDown
    End Sub

#End Region
#End Region

#Region "ワークスペースの大きさを調整"


    ''' <summary>
    ''' キャンバスをフィットさせる。
    ''' </summary>
    ''' <param name="minimumSize"></param>
    ''' <remarks></remarks>
    Public Sub FitWorkspaceSize(ByVal minimumSize As Size)

        ' Boxes are skipped. The size is the largest corner position among the other units, never
        ' below minimumSize. With no such units the size is minimumSize.
        Dim maxWidth As Integer = minimumSize.Width, maxHeight As Integer = minimumSize.Height
        For Each target As Unit In Me.Units
            '付属品を走査対象から外す
            If Not TypeOf target Is Box Then
                Dim rsPos As Point = target.RSPositionWithBorder
                maxWidth = Math.Max(maxWidth, rsPos.X)
                maxHeight = Math.Max(maxHeight, rsPos.Y)
            End If
        Next
        Me.Size = New Size(maxWidth, maxHeight)
        ' The rulers are refitted to the new workspace size so they match the area drawn under
        ' them.
        Me.HorizontalRuler.FitWorkspaceSize(maxWidth, maxHeight)
        Me.VerticalRuler.FitWorkspaceSize(maxWidth, maxHeight)
        Invalidate()
    End Sub

#Region "新しい大きさを求める"

    ''' <summary>
    ''' 新しい大きさを求める
    ''' </summary>
    ''' <param name="target">リサイズ対象となるユニット</param>
    ''' <param name="dragDistance">リサイズの幅（移動距離）</param>
    ''' <param name="direction">拡大するボックス</param>
    ''' <param name="fixRatio">縦横比を固定するか否か</param>
    ''' <returns>大きさの変化後の矩形</returns>
    ''' <remarks></remarks>
    Public Function CalcNewResize(ByVal target As Unit,
                                         ByVal dragDistance As Point,
                                         ByVal direction As BoxDirection,
                                         ByVal fixRatio As Boolean) As Rectangle

        ' Builds the new rectangle from the unit's start rectangle and the total drag distance,
        ' not from the last move. Repeated calls during one gesture therefore never build up
        ' rounding error. An edge whose handle passes the opposite edge flips to the other side,
        ' so the width and height stay positive unless the ratio is fixed.
        Dim beforeX, beforeY, beforeWidth, beforeHeight As Integer
        beforeX = target.BeforeResizeRect.Location.X
        beforeY = target.BeforeResizeRect.Location.Y
        beforeWidth = target.BeforeResizeRect.Size.Width
        beforeHeight = target.BeforeResizeRect.Size.Height

        Dim afterX As Integer = beforeX
        Dim afterY As Integer = beforeY
        Dim afterWidth As Integer = beforeWidth
        Dim afterHeight As Integer = beforeHeight

        '縦横幅固定
        Dim fixDirection As FixedDirection = FixedDirection.None

        ' True, False or Nothing. For left-side handles isEast is True and the left edge follows
        ' the drag. Nothing (a top or bottom center handle) leaves the horizontal size unchanged,
        ' because both the If and the ElseIf test count Nothing as false. isNorth works the same
        ' way for the vertical edges.
        Dim isEast As Boolean?
        Dim isNorth As Boolean?
        Dim oppositeDirection As BoxDirection
        Select Case direction
            Case BoxDirection.TopLeft
                isEast = True
                isNorth = True
                oppositeDirection = BoxDirection.BottomRight
            Case BoxDirection.TopCenter
                isEast = Nothing
                isNorth = True
                ' Edge handles always resize freely. Only corner handles set oppositeDirection,
                ' which the fixed-ratio block below needs.
                fixRatio = False
            Case BoxDirection.TopRight
                isEast = False
                isNorth = True
                oppositeDirection = BoxDirection.BottomLeft
            Case BoxDirection.MiddleLeft
                isEast = True
                isNorth = Nothing
                fixRatio = False
            Case BoxDirection.MiddleRight
                isEast = False
                isNorth = Nothing
                fixRatio = False
            Case BoxDirection.BottomLeft
                isEast = True
                isNorth = False
                oppositeDirection = BoxDirection.TopRight
            Case BoxDirection.BottomCenter
                isEast = Nothing
                isNorth = False
                fixRatio = False
            Case BoxDirection.BottomRight
                isEast = False
                isNorth = False
                oppositeDirection = BoxDirection.TopLeft
        End Select

        ' Left handle example: with X 100 and width 50, a drag of +20 gives X 120 and width 30. A
        ' drag of +70 passes the right edge, giving X 150 and width 20.
        If isEast.GetValueOrDefault Then
            If dragDistance.X < beforeWidth OrElse fixRatio Then
                '左に向かってドラッグしていたorRatio固定のため、すべてのの赤線が長くなった。
                afterX = beforeX + dragDistance.X
                afterWidth = beforeWidth - dragDistance.X
            Else
                '左に向かってドラッグした結果、右側に来た。
                afterX = beforeX + beforeWidth
                afterWidth = dragDistance.X - beforeWidth
            End If
        ElseIf Not isEast Then
            ' Right handle example: with X 100 and width 50, a drag of -80 passes the left edge,
            ' giving X 70 (100 + 50 - 80) and width 30 (80 - 50).
            If dragDistance.X > -beforeWidth OrElse fixRatio Then
                '右に向かってドラッグしていたorRatio固定のため、すべてのの赤線が長くなった。　
                afterWidth = beforeWidth + dragDistance.X
            Else
                ' 右に向かってドラッグした結果、右手が左に来た。
                '1. 左から、幅を戻した件をもう一度追加する。
                afterX = beforeX + beforeWidth - Math.Abs(dragDistance.X)
                '2. 右の赤線の長さをずらしてゆく
                afterWidth = Math.Abs(dragDistance.X) - beforeWidth
            End If
        End If

        ' The same rules for the top and bottom edges. For example, with Y 10 and height 40, a
        ' top-handle drag of +60 gives Y 50 and height 20.
        If isNorth.GetValueOrDefault Then
            If dragDistance.Y < beforeHeight OrElse fixRatio Then
                '上に向かってドラッグしていたorRatio固定のため、すべてのの赤線が長くなった。
                afterY = beforeY + dragDistance.Y
                afterHeight = beforeHeight - dragDistance.Y
            Else
                '上に向かってドラッグした結果、下に来た。
                afterY = beforeY + beforeHeight
                afterHeight = dragDistance.Y - beforeHeight
            End If
        ElseIf Not isNorth Then
            If dragDistance.Y > -beforeHeight OrElse fixRatio Then
                '下に向かってドラッグしていたorRatio固定のため、すべてのの赤線が長くなった。
                afterHeight = beforeHeight + dragDistance.Y
            Else
                '下に向かってドラッグした結果、下側が上に来た。
                '1. 下から、幅を戻した件をもう一度追加する。
                afterY = beforeY + beforeHeight - Math.Abs(dragDistance.Y)
                '2. 下の赤線の長さをずらしてゆく
                afterHeight = Math.Abs(dragDistance.Y) - beforeHeight
            End If
        End If


        ' With the ratio fixed there is no flip, so a size can drop to zero or below. It is raised
        ' to 1 before the division.
        If fixRatio Then
            afterWidth = Math.Max(afterWidth, 1)
            afterHeight = Math.Max(afterHeight, 1)

            Dim useWidth As Boolean
            If fixDirection = FixedDirection.EW Then
                useWidth = True
            ElseIf fixDirection = FixedDirection.NS Then
                useWidth = False
            Else
                ' fixDirection stays None in this method, so the larger relative side decides. For
                ' example, with a ratio of 2, a 120 by 40 box has 3 > 2, so the height becomes 60.
                ' A 60 by 40 box gives width 80.
                If afterWidth / afterHeight > target.OriginalAspectRatio Then
                    useWidth = True
                Else
                    useWidth = False
                End If
            End If
            If useWidth Then
                '幅を元に高さを決める
                afterHeight = CInt(afterWidth / target.OriginalAspectRatio)
            Else
                afterWidth = CInt(afterHeight * target.OriginalAspectRatio)
            End If

            '4隅のうち固定される点を定める
            Select Case oppositeDirection
                ' The corner opposite the dragged handle stays where it was. For example, for the
                ' top-left handle the right and bottom edges keep their start positions, so X and
                ' Y are worked back from the new size.
                Case BoxDirection.TopLeft
                Case BoxDirection.TopRight
                    afterX = beforeX + beforeWidth - afterWidth
                Case BoxDirection.BottomLeft
                    afterY = beforeY + beforeHeight - afterHeight
                Case BoxDirection.BottomRight
                    afterX = beforeX + beforeWidth - afterWidth
                    afterY = beforeY + beforeHeight - afterHeight
            End Select
        End If

        Return New Rectangle(afterX, afterY, afterWidth, afterHeight)
    End Function
#End Region

#End Region

#Region "選択オブジェクト（複数）"

    ''' <summary>
    ''' Builds a new collection on every read, in stacking order, so changes to the result do not
    ''' affect Units.
    ''' </summary>
    Public ReadOnly Property SelectedUnits As UnitCollection
        Get
            Dim selectedUnitCollection As New UnitCollection
            For Each target As Unit In Me.Units
                If target.IsSelected Then
                    selectedUnitCollection.Add(target)
                End If
            Next
            Return selectedUnitCollection
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The rulers follow every size change, whether it comes from the constructor, autofit or the
    ''' caller.
    ''' </summary>
    Public Overrides Property Size As System.Drawing.Size
        Get
            Return MyBase.Size
        End Get
        Set(ByVal value As System.Drawing.Size)
            MyBase.Size = value
            Me.HorizontalRuler.FitWorkspaceSize(Me.Size.Width, Me.Size.Height)
            Me.VerticalRuler.FitWorkspaceSize(Me.Size.Width, Me.Size.Height)
        End Set
    End Property

    Private HorizontalRuler As New Ruler(RulerDirection.Horizontal)
    Private VerticalRuler As New Ruler(RulerDirection.Vertical)
    ''' <summary>
    ''' When true, adding, removing, dragging or resizing a non-support unit refits the workspace to
    ''' the units, and Draw clears with BackColor instead of the workspace gray.
    ''' </summary>
    Public Property AutoFit As Boolean = True

    ''' <summary>
    ''' The lower bound autofit uses for the workspace width and height.
    ''' </summary>
    Public Property MinimumSize As System.Drawing.Size = New Size(1, 1)

    ''' <summary>
    ''' Passes the arguments straight to the Command event with this designer as the sender.
    ''' </summary>
    Public Overridable Sub OnCommand(ByVal args As CommandEventArgs)
        RaiseEvent Command(Me, args)
    End Sub
End Class
