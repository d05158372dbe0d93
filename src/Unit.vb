' Unit is the base for shapes placed on a designer surface. It keeps location, size, rotation,
' visibility and selection state, and talks to its designer only through events. Those events ask
' to add or remove the nine Box handles, to redraw, and report selection changes. Moving a unit
' follows BeginDrag, Drag, EndDrag; resizing follows BeginResize, Resize, EndResize; rotating
' follows BeginRotating, EndRotate. Serialization goes through GetObjectData into Save, and the
' deserialization constructor runs Load then Restore, so the keys in Save and Load must match.
' UnitCollection returns the first unit in list order whose area contains a point.
Option Strict On
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The debugger shows each unit by its Name.
''' </summary>
<Serializable()>
<DebuggerDisplay("{Name}")>
Public Class Unit
    Implements ISerializable

    ''' <summary>
    ''' Both the add and the remove request carry a RequestAddUnitEventArgs that wraps the handle
    ''' being added or removed.
    ''' </summary>
    Public Event RequestAddUnit(sender As Object, e As RequestAddUnitEventArgs)
    Public Event RequestRemoveUnit(sender As Object, e As RequestAddUnitEventArgs)
    Public Event RequestRedraw(sender As Object, e As EventArgs)
    Public Event Selected(sender As Object, e As EventArgs)
    Public Event UnSelected(sender As Object, e As EventArgs)

    'Revision for ISerializable
    Public Property Revision As Integer = 1

    'Name
    Public Property Name As String

    'Parent
    Public Property Parent As Unit

    'Designer
    <XmlIgnore>
    Public Property Designer As Designer

    ' PropertyBinder
    ' 1unit for 1 PropertyBinder
    <XmlIgnore>
    Public Property PropertyBinder As PropertyBinder

    '可視かどうか
    Public Property Visible As Boolean = True

    ''' <summary>
    ''' Only the Selected event is held back by this flag; UnSelected is still raised.
    ''' </summary>
    Public Property SuppressSelectedEvent As Boolean = False

    Public Sub New()

    End Sub

    '選択状態かどうか
    Private isSelectedValue As Boolean
    ''' <summary>
    ''' The setter does nothing when the value does not change, so setting True on a selected unit
    ''' neither reattaches handles nor raises Selected again.
    ''' </summary>
    Public Property IsSelected As Boolean
        Get
            Return isSelectedValue
        End Get
        Set(value As Boolean)
            If value <> isSelectedValue Then
                isSelectedValue = value
                If value = False Then
                    ' Handles are attached and removed only for resizable units; for a unit that
                    ' is not resizable, selection only raises the event.
                    If Resizable Then
                        DetachBoxes()
                    End If
                    OnUnSelected(EventArgs.Empty)
                    Return
                End If
                If value Then
                    If Resizable Then
                        AttachBoxes()
                    End If
                    OnSelected(EventArgs.Empty)
                End If
            End If
        End Set
    End Property

    Private fixAspectRatioValue As Boolean = False

    Public Property FixAspectRatio As Boolean
        Get
            Return fixAspectRatioValue
        End Get
        Set
            ' For example, a 0 by 40 unit gives a ratio of 1 / 40 = 0.025. Switching on while
            ' already on keeps the ratio captured earlier.
            If Value AndAlso Not fixAspectRatioValue Then
                ' The ratio is captured only when switching from off to on. Each side counts as at
                ' least 1, as in Designer.CalcNewResize, so a flat unit gives a finite ratio.
                OriginalAspectRatio = CDbl(Math.Max(Size.Width, 1)) / CDbl(Math.Max(Size.Height, 1))
            End If
            fixAspectRatioValue = Value
        End Set
    End Property

    'Original aspect ratio for keeping aspect ratio
    'width / height
    Public Property OriginalAspectRatio As Double = 1.0

    '位置やサイズを変化させるかどうか
    Public Property Resizable As Boolean = True

    'Location
    'Current drawing position
    Public Overridable Property Location As Point
    'Size
    Public Overridable Property Size As Size

    'Draw routine
    Public Sub Draw(g As Graphics)
        Draw(g, False)
    End Sub

    '固定的な要素だけ描いて下さい。
    Public Overridable Sub Draw(g As Graphics, permanentOnly As Boolean)
    End Sub

    'SVG
    Public Overridable Sub RenderSvg(writer As StreamWriter)
    End Sub

    'Drawing position without any temporary state
    Public Sub DrawPermanent(g As Graphics)
        Draw(g, True)
    End Sub

    '選択されたポイント（ゴムひも用）
    Public ReadOnly Property Rectangle As Rectangle
        Get
            Return New Rectangle(Location, Size)
        End Get
    End Property

    ''' <summary>
    ''' Both are captured by BeginDrag, and Drag measures every move against them, so the unit moves
    ''' relative to where the press began.
    ''' </summary>
    Public Property DragStartPosition As Point
    Public Property DragStartMousePosition As Point

    Public Sub BeginDrag(position As Point)

        Status = UnitStatus.Dragging
        DragStartPosition = Location
        DragStartMousePosition = position

        'Hide all boxes
        For Each box As Box In Boxes
            box.Visible = False
        Next

    End Sub

    Public Overridable Sub Drag(position As Point)

        If Status <> UnitStatus.Dragging Then
            ' Drag is valid only after BeginDrag has set Status to Dragging; a later status
            ' change, such as EndSelect setting None, makes further Drag calls throw.
            Throw New InvalidOperationException("ドラッグ操作を開始していないのにDraggingが呼ばれました。")
        End If

        ' New location is start location plus mouse offset: start (100,50), press at (10,10),
        ' mouse now at (15,30) gives (105,70).
        Location = DragStartPosition + New Size(position - New Size(DragStartMousePosition))

    End Sub

    Public Overridable Sub EndDrag(position As Point)
        ' The final position is applied through Drag, so Status must still be Dragging here.
        Drag(position)
        IsSelected = True

        'Show all boxes
        For Each box As Box In Boxes
            box.Visible = True
        Next
        ' Handles were hidden during the drag and may sit at the old spot, so they are placed
        ' again around the new location.
        RetachBoxes()
    End Sub

    Public Sub BeginSelect()
        IsSelected = True
        ' Attaches handles even when not Resizable or already selected. Any handles that the
        ' selection has just attached are removed first, so no old set stays in the designer.
        DetachBoxes()
        AttachBoxes()
    End Sub

    Public Sub EndSelect()
        ' The setter has already removed handles for resizable units; the explicit DetachBoxes
        ' below also removes those that BeginSelect attached to a unit that is not resizable.
        IsSelected = False
        Status = UnitStatus.None
        DetachBoxes()
    End Sub

    Public Overridable ReadOnly Property Selectable As Boolean
        Get
            Return True
        End Get
    End Property

    ' Selected box object list
    <XmlIgnore>
    Public Property Boxes As List(Of Box) = New List(Of Box)

    ' Attach Box to Selected Unit
    Protected Overridable Sub AttachBoxes()

        'Attaches children boxes to drag and resize.

        'Draw boxes to drag a unit
        If TypeOf Me Is Box Then Return
        ' The old handles are dropped from the list without a remove request; callers run
        ' DetachBoxes first when the old set must leave the designer.
        Boxes.Clear()
        'Make boxes at the corners, at the edge centers and for rotation
        Boxes.Add(New Box(Me, BoxDirection.TopLeft))
        ' The fixed order gives the handle names their numbers; TopLeft becomes Box1 and Rotation
        ' becomes Box9.
        Boxes.Add(New Box(Me, BoxDirection.TopCenter))
        Boxes.Add(New Box(Me, BoxDirection.TopRight))
        Boxes.Add(New Box(Me, BoxDirection.MiddleLeft))
        Boxes.Add(New Box(Me, BoxDirection.MiddleRight))
        Boxes.Add(New Box(Me, BoxDirection.BottomLeft))
        Boxes.Add(New Box(Me, BoxDirection.BottomCenter))
        Boxes.Add(New Box(Me, BoxDirection.BottomRight))
        Boxes.Add(New Box(Me, BoxDirection.Rotation))

        'Set names to child units
        Dim count As Integer = 0
        For Each chbox As Box In Boxes

            count += 1
            ' For a unit named "Rect1", the handles are named "Rect1Box1" to "Rect1Box9".
            chbox.Name = Name & "Box" & count.ToString()
            ' Add to designer object list for managing zOrder
            RaiseEvent RequestAddUnit(Me, New RequestAddUnitEventArgs(chbox))

        Next

    End Sub

    ''' <summary>
    ''' The handle given as exceptionBox keeps its place, so the handle under the mouse can be left
    ''' untouched; with Nothing, every handle is recalculated.
    ''' </summary>
    Public Sub RetachBoxes(Optional exceptionBox As Box = Nothing)
        For Each box As Box In Boxes
            If box IsNot exceptionBox Then
                box.RecalcLocation()
            End If
        Next
    End Sub

    ' Detach Box from Selected Unit
    Public Overridable Sub DetachBoxes()

        ' Only the removal request is raised; the Boxes list keeps its items, so RetachBoxes and
        ' Move still reposition them afterwards.
        For Each box As Box In Boxes
            RaiseEvent RequestRemoveUnit(Me, New RequestAddUnitEventArgs(box))
        Next
    End Sub

    ''' <summary>
    ''' The cursor is set on the designer's PictureBox, so Designer must be set before mouse
    ''' tracking begins.
    ''' </summary>
    Public Overridable Sub MouseOn(position As Point)
        'Unitと頂点の間に隙間がある場合は抽象メソッドではなく仮想メソッドにする
        'Boxがオーバーライドすることを考えて仮想メソッドしておく
        Designer.PictureBox.Cursor = Cursors.SizeAll
    End Sub

    Public Overridable Sub MouseOff(position As Point)
        'Unitと頂点の間に隙間がある場合は抽象メソッドではなく仮想メソッドにする
        'Boxがオーバーライドすることを考えて仮想メソッドしておく
        Designer.PictureBox.Cursor = Cursors.Default
    End Sub

    Public Overridable Function Contains(position As Point) As Boolean

        ' The test uses the unrotated bounding rectangle, whatever Rotation is.
        Return Rectangle.Contains(position)

    End Function

    Public Overridable Function CalcNewSize(newSize As Size, Optional fixedDirection As FixedDirection = FixedDirection.None) As Size

        ' Without a fixed ratio the requested size is returned unchanged.
        If Not FixAspectRatio Then
            Return newSize
        End If

        Dim fixWidth As Boolean

        If fixedDirection = FixedDirection.EW Then
            fixWidth = True
        ElseIf fixedDirection = FixedDirection.NS Then
            fixWidth = False
        Else
            ' The side that is large compared to the ratio drives the result: ratio 2.0 and a
            ' request of 300 by 100 gives 3.0 > 2.0, so the width is kept and the height becomes
            ' 150.
            If CDbl(newSize.Width) / CDbl(newSize.Height) > OriginalAspectRatio Then
                fixWidth = True
            Else
                fixWidth = False
            End If
        End If

        If fixWidth Then 'Height is the variable.
            Dim height As Integer = CInt(CDbl(newSize.Width) / OriginalAspectRatio)
            newSize.Height = height
        Else
            ' With ratio 2.0 and a request of 100 by 100, 1.0 is not above 2.0, so the height is
            ' kept and the width becomes 200. CInt rounds halves to even, so 50.5 becomes 50.
            Dim width As Integer = CInt(CDbl(newSize.Height) * OriginalAspectRatio)
            newSize.Width = width
        End If

        Return newSize

    End Function

    Public ReadOnly Property Right As Integer
        Get
            ' Location plus width, so this is the first column past the unit, as in
            ' Rectangle.Right.
            Return Location.X + Size.Width
        End Get
    End Property

    Public ReadOnly Property Bottom As Integer
        Get
            Return Location.Y + Size.Height
        End Get
    End Property

    Public Property RSPosition As Point
        Get
            Return Location + Size
        End Get
        Set(value As Point)

            ' The new size is the point minus Location: Location (10,20) and a point (50,80) give
            ' 40 by 60; a point above or left of Location gives a negative size.
            Dim newSize As Size = New Size(value - New Size(Location))
            Size = newSize

        End Set
    End Property

    Public Overridable ReadOnly Property RSPositionWithBorder As Point
        Get
            ' By default the border adds nothing, so this equals RSPosition.
            Return RSPosition
        End Get
    End Property

    Private statusValue As UnitStatus

    Public Property Status As UnitStatus
        Get
            Return statusValue
        End Get
        Set(value As UnitStatus)
            If value <> statusValue Then
                statusValue = value
            End If
        End Set
    End Property

    '移動又はリサイズ中の方向
    Public Property ResizeDirection As BoxDirection
    Public Property BeforeResizeRect As Rectangle

    Public Overridable Sub BeginResize(direction As BoxDirection)
        ' BeforeResizeRect keeps the bounds from before the gesture, so later steps can measure
        ' against them.
        Status = UnitStatus.Resizing
        ResizeDirection = direction
        BeforeResizeRect = Rectangle
    End Sub

    'Rotate Angle
    Public Property Rotation As Integer
    'Begin Rotate Mouse Point
    Public Property BeforeRotateMousePosition As Point
    'Begin Rotate Angle
    Public Property BeforeRotateRotation As Integer

    Public Overridable Sub BeginRotating()
        Status = UnitStatus.Rotating
        ' Control.MousePosition is in screen coordinates, not the control coordinates that
        ' BeginDrag and Drag receive.
        BeforeRotateMousePosition = Control.MousePosition
        BeforeRotateRotation = Rotation
    End Sub

    'Center point of the unit
    Public ReadOnly Property CenterPosition As Point
        Get
            ' Integer division rounds down: Location (10,10) and size 5 by 5 give the center
            ' (12,12).
            Return New Point(Location.X + Size.Width \ 2, Location.Y + Size.Height \ 2)
        End Get
    End Property

    ' Increase or decrease the size of the selected unit
    Public Overridable Sub Resize(newSize As Size)
        ' No aspect ratio check is made here; only the FixedDirection overload applies
        ' CalcNewSize.
        Size = newSize
        RetachBoxes()
    End Sub

    ' Increase or decrease the size of the selected unit
    Public Overridable Sub Resize(newSize As Size, fixDirection As FixedDirection)

        newSize = CalcNewSize(newSize, fixDirection)
        Resize(newSize)

    End Sub

    ' Increase or decrease the size of the selected unit
    Public Overridable Sub Resize(rsPosition As Point)
        ' Like the RSPosition setter, the size is the bottom-right point minus Location, and the
        ' aspect ratio is not applied.
        Dim newSize As Size = New Size(rsPosition - New Size(Location))
        Resize(newSize)
    End Sub

    Public Overridable Sub EndResize()
        Status = UnitStatus.None
        IsSelected = True
        ' Handles are attached only when none exist, which is the case when the unit was never
        ' selected while resizable.
        If Boxes.Count = 0 Then
            AttachBoxes()
        End If
        If FixAspectRatio Then
            ' The ratio is captured again from the finished size, so the next resize keeps this
            ' shape; each side counts as at least 1.
            OriginalAspectRatio = CDbl(Math.Max(Size.Width, 1)) / CDbl(Math.Max(Size.Height, 1))
        End If
    End Sub

    Public Overridable Sub EndRotate()
        ' Ending a rotation does the same cleanup as ending a resize, including capturing the
        ' aspect ratio again.
        EndResize()
    End Sub

    '頂点の一つの位置を移動する
    Public Overridable Sub Move(location As Point)
        Me.Location = location
        ' Handles are repositioned only when some exist; Redraw and Feedback always follow, and
        ' Feedback needs Designer to be set.
        If Boxes.Count > 0 Then
            RetachBoxes()
        End If
        Redraw()
        Feedback()
    End Sub

    '書式設定サポートパネルへフィードバック
    Public Overridable Sub Feedback()

        Designer.RequestFeedBack(Me)

    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Protected Overridable Sub OnRequestRedraw(ByVal e As EventArgs)
        RaiseEvent RequestRedraw(Me, e)
    End Sub

    Public Overridable Sub Redraw()
        OnRequestRedraw(EventArgs.Empty)
    End Sub

    '選択されたことを通知する
    Protected Overridable Sub OnSelected(ByVal e As System.EventArgs)
        If SuppressSelectedEvent Then Return
        RaiseEvent Selected(Me, e)
    End Sub

    Protected Overridable Sub OnUnSelected(ByVal e As System.EventArgs)
        RaiseEvent UnSelected(Me, e)
    End Sub

    'ISerializable support
    Public Overridable Sub Save(info As SerializationInfo)

        info.AddValue("Revision", Revision)
        info.AddValue("Name", Name)
        info.AddValue("Visible", Visible)
        ' The backing field is stored rather than the property, and Load writes it directly, so
        ' the setter's ratio capture does not run while loading.
        info.AddValue("fixAspectRatioValue", fixAspectRatioValue)
        info.AddValue("OriginalAspectRatio", OriginalAspectRatio)
        info.AddValue("Resizable", Resizable)
        info.AddValue("Location", Location)
        info.AddValue("Size", Size)
        info.AddValue("Rotation", Rotation)

    End Sub

    Public Overridable Sub Load(info As SerializationInfo)

        ' Keys and read methods must match the names and types written by Save, or deserialization
        ' fails.
        Revision = info.GetInt32("Revision")
        Name = info.GetString("Name")
        Visible = info.GetBoolean("Visible")
        fixAspectRatioValue = info.GetBoolean("fixAspectRatioValue")
        OriginalAspectRatio = info.GetDouble("OriginalAspectRatio")
        Resizable = info.GetBoolean("Resizable")
        Location = CType(info.GetValue("Location", GetType(Point)), Point)
        Size = CType(info.GetValue("Size", GetType(Size)), Size)
        Rotation = info.GetInt32("Rotation")

        Select Case Revision

            Case 1
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' The deserialization constructor calls this after Load, with Revision already read from the
    ''' stream.
    ''' </summary>
    Public Overridable Sub Restore()
        Select Case Revision

            Case 1
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Parent, Designer, PropertyBinder, IsSupportUnit, selection and Status are not in the stream,
    ''' so a loaded unit keeps their defaults until the caller sets them.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Load(info)
        Restore()
    End Sub

    Public Property IsSupportUnit As Boolean = False

    ''' <summary>
    ''' Subclasses extend what is stored by overriding Save and Load rather than this method.
    ''' </summary>
    Public Overridable Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
        Save(info)
    End Sub

 
End Class

Public Class RequestAddUnitEventArgs

    Public Property Unit As Unit

    Public Sub New(unit As Unit)
        Me.Unit = unit
    End Sub

End Class

<Serializable()>
Public Class UnitCollection
    Inherits List(Of Unit)

    Private Sub SelectFromPosition(position As Point)

        GetTopUnitFromPosition(position).IsSelected = True

    End Sub

    Public Function GetTopUnitFromPosition(position As Point) As Unit
        ' Index 0 is treated as the top unit, so the first match in list order wins; Nothing is
        ' returned when no unit contains the point.
        For Index As Integer = 0 To Count - 1
            If Item(Index).Contains(position) Then
                Return Item(Index)
            End If
        Next
        Return Nothing
    End Function

    Public Function GetTopSelectedUnitFromPosition(position As Point) As Unit
        For Index As Integer = 0 To Count - 1
            ' Only selected units are tested, so an unselected unit lying over a selected one is
            ' passed over.
            If Item(Index).IsSelected Then
                If Item(Index).Contains(position) Then
                    Return Item(Index)
                End If
            End If
        Next
        Return Nothing
    End Function

End Class
