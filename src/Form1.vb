' Main form that attaches a Designer to Panel1 and a Debugger to Panel2 when it loads, then drives
' the designer from buttons that add shapes, reorder the selected unit, clear the canvas and
' export it to a file. Each debugger Tick recounts the designer's units by status for display. The
' designer's DebugMessage events are appended to ListBox1. Every handler uses the designer field,
' which is only set in Load.
Imports System.IO

Public Class Form1
    Private WithEvents designer As Designer
    Private WithEvents debugger As Debugger

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Creating both objects here means the panels already exist and the handlers below have
        ' non-null fields.
        designer = New Designer(Panel1)
        debugger = New Debugger(Panel2)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim path = "C:\Users\norravo\Pictures\無題の画像.png"
        designer.AddImage(path)
    End Sub

    '長方形追加ボタン
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim rect = designer.AddRectangle()
        ' The size is set after the unit has been added, so the following Invalidate is what
        ' repaints it at 100 by 100.
        rect.Size = New Size(100, 100)
        designer.Invalidate()
    End Sub


    Private Sub debugger_Tick(sender As Object, e As EventArgs) Handles debugger.Tick
        debugger.DebugLine1 = "図形：" & designer.Units.Count
        Dim noneCount As Integer = 0
        Dim selectCount As Integer = 0
        Dim gazeCount As Integer = 0
        Dim dragCount As Integer = 0
        Dim resizeCount As Integer = 0
        ' Selection is counted separately from status, so a selected unit that is being dragged
        ' adds one to both Select and Dragging. A Status outside the four listed cases is not
        ' counted.
        For Each u In designer.Units
            Select Case u.Status
                Case UnitStatus.None
                    noneCount += 1
                Case UnitStatus.Gazing
                    gazeCount += 1
                Case UnitStatus.Dragging
                    dragCount += 1
                Case UnitStatus.Resizing
                    resizeCount += 1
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
        debugger.DebugLine7 = "Captured: " & designer.CapturedUnits.Count.ToString
    End Sub

    Private Sub btnTopSelectedUnit_Click(sender As Object, e As EventArgs) Handles btnTopSelectedUnit.Click
        designer.MoveSelectedUnitTop()
    End Sub

    Private Sub btnLastSelectedUnit_Click(sender As Object, e As EventArgs) Handles btnLastSelectedUnit.Click
        designer.MoveSelectedUnitBottom()
    End Sub


    Private Sub designer_DebugMessage(sender As Object, e As DebugMessageEventArgs) Handles designer.DebugMessage
        ListBox1.Items.Add(e.Message)
    End Sub

    'ダイアログ出して保存
    Private Sub btnSaveAsGif_Click(sender As Object, e As EventArgs) Handles btnSaveAsGif.Click
        Using dialog = New SaveFileDialog
            dialog.Filter = "png(*.png)|*.png|gif(*.gif)|*.gif"
            Dim result = dialog.ShowDialog()
            If result = DialogResult.Cancel Then
                Return
            End If
            ' The bitmap takes the PictureBox's size, so the exported image covers the same area
            ' as the on-screen canvas.
            Dim bitmap = New Bitmap(designer.PictureBox.Size.Width, designer.PictureBox.Size.Height)
            Dim g = Graphics.FromImage(bitmap)

            'ここでDrawする
            designer.Draw(g)

            ' ToUpper makes the comparison case-insensitive, so ".png" and ".PNG" both match. Any
            ' other extension matches neither case, and no file is written.
            Dim ext = Path.GetExtension(dialog.FileName).ToUpper

            Select Case ext
                Case ".GIF"
                    GraphicUtility.SaveGIF(bitmap, dialog.FileName)

                Case ".PNG"
                    GraphicUtility.SavePng(bitmap, dialog.FileName)

            End Select
            ' The Graphics object is disposed before the bitmap it draws on.
            g.Dispose()
            bitmap.Dispose()

        End Using


    End Sub


    'クリア
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        designer.Clear()

    End Sub


    Private Sub ListBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles ListBox1.KeyDown
    End Sub
End Class
