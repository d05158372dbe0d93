''' <summary>
''' A picture unit that keeps its loaded bitmap as OriginalImage and draws a scaled copy, Image, at
''' its Location, turned about its centre when Rotation is nonzero. Both public constructors funnel
''' into Initialize, which sizes the unit to the bitmap, fixes the aspect ratio and attaches a plain
''' PropertyBinder. Resize always rescales from OriginalImage, so repeated resizes do not build on
''' an earlier scaled copy. Save and Load carry both bitmaps as byte arrays, and Restore rebuilds
''' the binder afterwards.
''' </summary>
<Serializable>
Public Class PictureUnit
    Inherits Unit
    Property OriginalImage As Bitmap
    Property Image As Bitmap
    Sub New(fileName As String)
        Dim bmp As Bitmap
        bmp = Drawing.Bitmap.FromFile(fileName)
        Initialize(bmp)
    End Sub
    Sub New(source As Bitmap)
        Initialize(source)
    End Sub
    Protected Sub Initialize(source As Bitmap)
        OriginalImage = source
        Image = source
        Size = Image.Size
        FixAspectRatio = True
        ' Width / Height uses floating division here, so an 800×600 bitmap gives about 1.333
        ' rather than 1.
        OriginalAspectRatio = OriginalImage.Width / OriginalImage.Height
        PropertyBinder = New PropertyBinder(Me)
    End Sub


    Public Overrides Sub Draw(g As Graphics, permanentOnly As Boolean)
        If Me.Image IsNot Nothing Then
            '回転
            If Rotation <> 0 Then
                Dim m As New Drawing.Drawing2D.Matrix()
                ' The pivot is the unit's centre: half the size by integer division plus the
                ' location. For example, size 101×50 at (10,20) pivots at (60,45).
                m.RotateAt(Rotation, New PointF(Size.Width \ 2 + Location.X, Size.Height \ 2 + Location.Y))
                g.Transform = m
                m.Dispose()
            End If
            g.DrawImage(Image, Location)
            ' Clearing the transform keeps the rotation from carrying over to whatever draws next
            ' on the same Graphics.
            g.ResetTransform()
        End If
    End Sub
    Public Overrides Sub Resize(newSize As Size)
        MyBase.Resize(newSize)
        ' The base Resize can adjust Size, so that result is used rather than newSize. A zero side
        ' makes Magnify return Nothing, and Draw then skips the picture. The previous scaled copy
        ' is disposed, but never the original that Image starts as.
        If Image IsNot OriginalImage Then Image?.Dispose()
        Image = GraphicUtility.Magnify(OriginalImage, Size)
    End Sub
    Public Overrides Sub Save(info As Runtime.Serialization.SerializationInfo)
        MyBase.Save(info)
        Dim ObjectBytes As Byte()
        ObjectBytes = SerializeUtility.Serialize(OriginalImage)
        info.AddValue("OriginalImage", ObjectBytes)
        ObjectBytes = SerializeUtility.Serialize(Image)
        info.AddValue("Image", ObjectBytes)
    End Sub
    Public Overrides Sub Load(info As Runtime.Serialization.SerializationInfo)
        MyBase.Load(info)
        Dim ObjectBytes As Byte()
        ObjectBytes = info.GetValue("OriginalImage", GetType(Byte()))
        OriginalImage = SerializeUtility.Deserialize(Of Bitmap)(ObjectBytes)
        ObjectBytes = info.GetValue("Image", GetType(Byte()))
        Image = SerializeUtility.Deserialize(Of Bitmap)(ObjectBytes)
    End Sub
    Public Overrides Sub Restore()
        MyBase.Restore()
        PropertyBinder = New PropertyBinder(Me)
    End Sub

    Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
