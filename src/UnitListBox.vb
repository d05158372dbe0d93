''' <summary>
''' A ListBox that lists the Designer's units as its items and keeps them in step with the canvas.
''' ShowUnitList adds missing non-support units and drops units no longer in Designer.Units, and
''' SortUnitList reorders the items to Designer order. SelectMulti and UnSelectMulti copy canvas
''' selections into the list. When the selection changes, OnSelectedIndexChanged writes IsSelected
''' back to every unit and refreshes the form's property grid; SuppressEvent on either this control
''' or the parent form stops that write-back. Initialize must run before the methods that read
''' Designer.
''' </summary>
Public Class UnitListBox
    Inherits ListBox

    Property Designer As Designer

    Public Sub Initialize(designer As ImagingProto.Designer)
        Me.Designer = designer
    End Sub

    Public Overridable ReadOnly Property ParentForm As frmMain
        Get
            ' The control expects to sit on a frmMain, since OnSelectedIndexChanged reads that
            ' form's SuppressEvent and calls its RefreshPropertyGrid.
            Return CType(Me.FindForm(), frmMain)
        End Get
    End Property

    Property SuppressEvent As Boolean

    ''' <summary>
    ''' キー操作（上、下）をUnitごとにするための再定義
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' すべての項目を選択する動作(Ctrl + A)は不要
        e.SuppressKeyPress = True
        ' SuppressKeyPress is set for every key, not only Ctrl+A, before the base KeyDown handling
        ' runs.
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        ' Selection changes made while this list or the form is suppressed are not written back to
        ' the units.
        If Me.SuppressEvent OrElse Me.ParentForm.SuppressEvent Then Exit Sub

        ' The flag blocks re-entry while the units and the property grid are being updated.
        SuppressEvent = True

        Dim units As New UnitCollection
        ' Every item is written: unselected items get IsSelected False, and units collects the
        ' selected ones in list order.
        For i = 0 To Me.Items.Count - 1
            Dim targetUnit As Unit = Me.Items(i)
            If Me.GetSelected(i) Then
                targetUnit.IsSelected = True
                units.Add(targetUnit)
            Else
                targetUnit.IsSelected = False
            End If
        Next

        Me.ParentForm.RefreshPropertyGrid(units)
        SuppressEvent = False
        ' The base event runs after the guard is cleared, and only for changes that were not
        ' suppressed.
        MyBase.OnSelectedIndexChanged(e)
    End Sub 'OnSelectedIndexChanged

    Public Sub ShowUnitList()
        ' 項目の検証
        For i = 0 To Me.Designer.Units.Count - 1
            Dim targetUnit = Me.Designer.Units.Item(i)
            ' 不足分の項目は追加する
            If Not Me.Items.Contains(targetUnit) AndAlso Not targetUnit.IsSupportUnit Then
                Me.Items.Add(Me.Designer.Units(i))
            End If
        Next

        ' 削除されるはずのUnitを認識
        Dim unitRemoveList As New List(Of Unit)
        ' Items to remove are collected first and removed in a second loop, because removing while
        ' indexing Items would shift the indices.
        For i = 0 To Me.Items.Count - 1
            Dim targetUnit As Unit = Me.Items(i)
            If Not Me.Designer.Units.Contains(targetUnit) Then
                unitRemoveList.Add(targetUnit)
            End If
        Next
        ' 削除する
        For Each targetUnit In unitRemoveList
            Me.Items.Remove(targetUnit)
        Next
    End Sub

    ''' <summary>
    ''' 表示順を、背景から並べる
    ''' </summary>
    Public Sub SortUnitList()
        ' Suppressed so that the RemoveAt, Insert and SetSelected calls below do not write
        ' selection back to the units.
        Me.SuppressEvent = True
        Dim count As Integer

        For i = 0 To Me.Designer.Units.Count - 1
            Dim targetUnit As Unit = Me.Designer.Units(i)
            ' count is the next slot in Designer order, and units missing from the list are
            ' skipped. For example, Designer order A, B (support), C with list C, A: A moves to
            ' slot 0, B is skipped, and C is already at slot 1.
            Dim index As Integer = Me.Items.IndexOf(targetUnit)
            If index >= 0 Then
                If count <> index Then
                    ' The selected state is read before RemoveAt and set again after Insert,
                    ' because the moved item loses it when removed.
                    Dim selected As Boolean = Me.GetSelected(index)
                    Me.Items.RemoveAt(index)
                    Me.Items.Insert(count, targetUnit)
                    Me.SetSelected(count, selected)
                End If
                count += 1
            End If
        Next
        Me.SuppressEvent = False
    End Sub

    ''' <summary>
    ''' キャンバス上の選択操作と同じ結果にする
    ''' </summary>
    Public Sub SelectMulti(ByVal selectUnits As List(Of Unit))
        ' Makes the list's selection exactly match selectUnits, calling SetSelected only where the
        ' state differs. These calls are not suppressed here.
        For i = 0 To Me.Items.Count - 1
            Dim selected As Boolean = Me.GetSelected(i)
            Dim targetUnit As Unit = Me.Items(i)
            If selectUnits.Contains(targetUnit) Then
                ' 追加選択
                If Not selected Then Me.SetSelected(i, True)
            Else
                ' 選択を外す
                If selected Then Me.SetSelected(i, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' キャンバス上の選択操作と同じ結果にする
    ''' </summary>
    Public Sub UnSelectMulti(ByVal unselectUnits As List(Of Unit))
        ' Only clears the given units; any other selections stay as they are.
        For i = 0 To Me.Items.Count - 1
            Dim selected As Boolean = Me.GetSelected(i)
            Dim targetUnit As Unit = Me.Items(i)
            If unselectUnits.Contains(targetUnit) Then
                ' 選択を外す
                If selected Then Me.SetSelected(i, False)
            End If
        Next
    End Sub

End Class
