''' <summary>
''' A fixed 10-by-10 square handle tied to a parent Unit, placed at one of eight edge or corner
''' points or at a rotation point. RecalcLocation works out its location from the parent's location
''' and size, offset so that the square's center sits on the anchor point. Draw paints a white
''' square with a black border, but skips the permanentOnly pass and hidden handles. The handle
''' itself is not selectable. While the pointer is over it, MouseOn and MouseOff switch the
''' designer's cursor. EndDrag applies the last drag position, runs the base drag end and then calls
''' the parent's RetachBoxes.
''' </summary>
Public Class Box
    Inherits Unit

    ''' <summary>
    ''' Side length of the square handle in pixels; half of it is the Diff offset used in
    ''' RecalcLocation.
    ''' </summary>
    Private Const BoxWidth As Integer = 10

    Property Direction As BoxDirection

    Public Sub New(parent As Unit, direction As BoxDirection)
        Me.Parent = parent
        Me.Direction = direction
        ' RecalcLocation reads only the parent's geometry and the fixed offset, so it can run
        ' before this handle's Size is set.
        Me.RecalcLocation()
        Me.Size = New Size(BoxWidth, BoxWidth)
        Me.Resizable = False
        Me.IsSupportUnit = True
    End Sub

    Public Sub RecalcLocation()
        ' Diff is half of BoxWidth, so the square's center lands on the anchor. For example, a
        ' parent at (100,50) with size 80x40 puts TopRight at (175,45), whose center is (180,50).
        Dim Diff As Integer = 5
        Select Case Me.Direction
            Case BoxDirection.TopLeft
                Me.Location = Parent.Location + New Size(-Diff, -Diff)
            Case BoxDirection.TopCenter
                Me.Location = Parent.Location + New Size(Parent.Size.Width \ 2 - Diff, -Diff)
            Case BoxDirection.TopRight
                Me.Location = Parent.Location + New Size(Parent.Size.Width - Diff, -Diff)
            Case BoxDirection.MiddleLeft
                Me.Location = Parent.Location + New Size(-Diff, Parent.Size.Height \ 2 - Diff)
            Case BoxDirection.MiddleRight
                Me.Location = Parent.Location + New Size(Parent.Size.Width - Diff, Parent.Size.Height \ 2 - Diff)
            Case BoxDirection.BottomLeft
                Me.Location = Parent.Location + New Size(-Diff, Parent.Size.Height - Diff)
            Case BoxDirection.BottomCenter
                Me.Location = Parent.Location + New Size(Parent.Size.Width \ 2 - Diff, Parent.Size.Height - Diff)
            Case BoxDirection.BottomRight
                Me.Location = Parent.Location + New Size(Parent.Size.Width - Diff, Parent.Size.Height - Diff)
            ' The test uses half the parent's height, but the offset below uses a third. For a
            ' parent at Y=100 with height 60, 100-5-30=65 is greater than 0, so the handle goes to
            ' Y=100-5-20=75.
            Case BoxDirection.Rotation
                ' 回転ハンドルは、ユニットがDesignerの上端に達したら、下側に作る
                If Parent.Location.Y - Diff - Parent.Size.Height \ 2 > 0 Then
                    ' 回転ハンドルは、できるだけ親の近くにする。（傾く場合も想定して回転したバウンディングボックスは考慮しない）
                    Me.Location = Parent.Location + New Size(Parent.Size.Width \ 2 - Diff, -Diff - Parent.Size.Height \ 3)
                Else
                    ' This is the mirrored placement, a third of the height below the bottom edge.
                    ' For a parent at Y=20 with height 40, the test gives 20-5-20=-5, so
                    ' Y=20+40-5+13=68.
                    Me.Location = Parent.Location + New Size(Parent.Size.Width \ 2 - Diff, Parent.Size.Height - Diff + Parent.Size.Height \ 3)
                End If
        End Select
    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics, permanentOnly As Boolean)
        ' Handles appear only in the non-permanent drawing pass and only while Visible is set.
        If permanentOnly OrElse Not Me.Visible Then Return
        g.FillRectangle(Brushes.White, Me.Rectangle)
        g.DrawRectangle(Pens.Black, Me.Rectangle)
    End Sub

    ''' <summary>
    ''' マウスイベントは親ユニットで受ける
    ''' </summary>
    Public Overrides ReadOnly Property Selectable As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overloads Overrides Sub MouseOn(ByVal position As Point)
        ' The cursor follows the resize axis. Opposite corners share a diagonal cursor (TopLeft
        ' and BottomRight use NWSE), edges use NS or WE, and Rotation uses Hand.
        Select Case Me.Direction
            Case BoxDirection.TopLeft
                Designer.PictureBox.Cursor = Cursors.SizeNWSE
            Case BoxDirection.TopCenter
                Designer.PictureBox.Cursor = Cursors.SizeNS
            Case BoxDirection.TopRight
                Designer.PictureBox.Cursor = Cursors.SizeNESW
            Case BoxDirection.MiddleLeft
                Designer.PictureBox.Cursor = Cursors.SizeWE
            Case BoxDirection.MiddleRight
                Designer.PictureBox.Cursor = Cursors.SizeWE
            Case BoxDirection.BottomLeft
                Designer.PictureBox.Cursor = Cursors.SizeNESW
            Case BoxDirection.BottomCenter
                Designer.PictureBox.Cursor = Cursors.SizeNS
            Case BoxDirection.BottomRight
                Designer.PictureBox.Cursor = Cursors.SizeNWSE
            Case BoxDirection.Rotation
                Designer.PictureBox.Cursor = Cursors.Hand
        End Select
    End Sub

    Public Overloads Overrides Sub MouseOff(ByVal position As Point)
        ' The cursor returns to Default whatever the handle's direction.
        Me.Designer.PictureBox.Cursor = Cursors.Default
    End Sub

    Public Overrides Sub EndDrag(position As Point)
        ' The final pointer position is applied through Drag before the base EndDrag runs. The
        ' parent's RetachBoxes call comes last.
        Me.Drag(position)
        MyBase.EndDrag(position)
        Me.Parent.RetachBoxes(Nothing)
    End Sub

End Class
