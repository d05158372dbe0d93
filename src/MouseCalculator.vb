''' <summary>
''' Records mouse positions over one press and release. NoticeDown stores the picture point passed
''' in together with the screen position from Control.MousePosition, and NoticeUp stores the screen
''' position on release. DragDistance measures live screen movement since the press, so it depends
''' on NoticeDown having run first.
''' </summary>
Public Class MouseCalculator

    ''' <summary>
    ''' 現在のマウスの位置（Picture上）
    ''' </summary>
    Public Property Position As Point

    ''' <summary>
    ''' マウスダウンした時点のマウスの位置（絶対値）
    ''' </summary>
    Public Property AbsoluteDownPosition As Point

    ''' <summary>
    ''' マウスダウンした時点のマウスの位置
    ''' </summary>
    Public Property DownPosition As Point

    ''' <summary>
    ''' マウスアップした時点のマウスの位置
    ''' </summary>
    Public Property UpPosition As Point


    ''' <summary>
    ''' マウスダウンを検知する
    ''' </summary>
    Public Sub NoticeDown(ByVal position As Point)
        Me.AbsoluteDownPosition = Control.MousePosition
        Me.DownPosition = position
    End Sub

    ''' <summary>
    ''' マウスアップを検知する
    ''' </summary>
    Public Sub NoticeUp()
        ' UpPosition holds screen coordinates, unlike DownPosition, which keeps whatever point the
        ' caller passed.
        Me.UpPosition = Control.MousePosition
    End Sub

    Public ReadOnly Property DragDistance As Point
        Get
            Dim p As Point
            ' A press at screen (300,200) with the cursor now at (310,195) gives (10,-5). Before
            ' any NoticeDown, AbsoluteDownPosition is (0,0).
            p.X = Control.MousePosition.X - AbsoluteDownPosition.X
            p.Y = Control.MousePosition.Y - AbsoluteDownPosition.Y
            Return p
        End Get
    End Property

End Class
