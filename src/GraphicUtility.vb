' Shared image helpers. Magnify redraws an image onto a new bitmap of a requested size. The three
' Save methods write a GDI+ Bitmap to a file as GIF, PNG or BMP, creating or overwriting the file.
' Each Save method first encodes the bitmap as BMP into a memory stream. A WPF encoder then takes
' that stream as its single frame and writes the target format to the file.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Windows.Media.Imaging

Public Class GraphicUtility
    ''' <summary>
    ''' 画像を新しいサイズに伸縮します(連続処理可能)
    ''' 拡大か縮小の判定はありません。
    ''' </summary>
    ''' <param name="Source">元画像</param>
    ''' <param name="newSize">新しいサイズ</param>
    ''' <param name="Quality">品質</param>
    ''' <returns>新しいサイズになったBitmap</returns>
    Public Shared Function Magnify(Source As Image, newSize As Size, Optional Quality As Drawing2D.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic) As Image
        Dim newWidth As Integer
        Dim newHeight As Integer
        Dim CalculatedRect As Rectangle
        newWidth = newSize.Width
        newHeight = newSize.Height
        ' A zero or negative side returns Nothing instead of throwing, so callers must check for
        ' Nothing; for example, a size of 0×50 gives no bitmap.
        If newWidth <= 0 OrElse newHeight <= 0 Then
            Return Nothing
        Else
            CalculatedRect.Width = newWidth
            CalculatedRect.Height = newHeight
            Dim newBitmap As Bitmap
            newBitmap = New Bitmap(CalculatedRect.Width, CalculatedRect.Height)
            Dim Graphic As Graphics
            Graphic = Graphics.FromImage(newBitmap)
            Graphic.InterpolationMode = Quality
            ' Drawing into a rectangle at the origin stretches the whole source to fill the new
            ' bitmap, whatever the source's own aspect ratio.
            Graphic.DrawImage(Source, CalculatedRect)
            Graphic.Dispose()
            Return newBitmap
        End If
    End Function

    ''' <summary>
    ''' BitmapをGIF形式で保存します
    ''' </summary>
    ''' <param name="image">保存するBitmap</param>
    ''' <param name="fileName">ファイル名</param>
    Public Shared Sub SaveGIF(image As Bitmap, fileName As String)
        Dim m As New MemoryStream
        ' The BMP bytes in memory are the hand-off between GDI+ and the WPF encoders;
        ' BitmapFrame.Create reads its frame from this stream.
        image.Save(m, ImageFormat.Bmp)
        Using s As New FileStream(fileName, FileMode.Create)
            Dim e As New GifBitmapEncoder()
            e.Frames.Add(BitmapFrame.Create(m))
            e.Save(s)
        End Using
        m.Close()
    End Sub

    ''' <summary>
    ''' BitmapをPNG形式で保存します
    ''' </summary>
    ''' <param name="image">保存するBitmap</param>
    ''' <param name="fileName">ファイル名</param>
    Public Shared Sub SavePng(image As Bitmap, fileName As String)
        Dim m As New MemoryStream
        image.Save(m, ImageFormat.Bmp)
        Using s As New FileStream(fileName, FileMode.Create)
            Dim e As New PngBitmapEncoder()
            e.Frames.Add(BitmapFrame.Create(m))
            e.Save(s)
        End Using
        m.Close()
    End Sub

    ''' <summary>
    ''' BitmapをBMP形式で保存します
    ''' </summary>
    ''' <param name="image">保存するBitmap</param>
    ''' <param name="fileName">ファイル名</param>
    Public Shared Sub SaveBmp(image As Bitmap, fileName As String)
        Dim m As New MemoryStream
        image.Save(m, ImageFormat.Bmp)
        Using s As New FileStream(fileName, FileMode.Create)
            Dim e As New BmpBitmapEncoder()
            e.Frames.Add(BitmapFrame.Create(m))
            e.Save(s)
        End Using
        m.Close()
    End Sub


End Class
