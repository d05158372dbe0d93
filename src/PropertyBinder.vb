''' <summary>
''' Adapters for the property grid. Each binder wraps one parent, a unit or the designer, and
''' exposes chosen settings with display names, categories and defaults, forwarding every get and
''' set to that parent. Setters that change appearance then call the parent's Redraw, or Invalidate
''' for the designer, so an edit shows at once. The base PropertyBinder holds Note, Size, Location
''' and aspect-ratio settings shared by all units. The two subclasses add designer settings and
''' polygon styling on top.
''' </summary>
Public Class DesignerPropertyBinder
    Inherits PropertyBinder
    ''' <summary>
    ''' This constant hides the base one for the attributes in this class, so designer settings
    ''' group under their own category heading.
    ''' </summary>
    Public Const DefaultCategory As String = "編集領域"
    Public Sub New(parent As Designer)
        MyBase.New(parent)
    End Sub
    <ComponentModel.Browsable(False)>
    Public ReadOnly Property ParentAsDesigner As Designer
        Get
            ' Parent is typed as Unit; this returns it as a Designer, which relies on the
            ' constructor having been given one.
            Return Parent
        End Get
    End Property

    <ComponentModel.DefaultValue(GetType(Color), "White")>
    <ComponentModel.DisplayName("背景の色")>
    <ComponentModel.Category(DefaultCategory)>
    Public Overloads Property BackColor As Color
        Get
            Return ParentAsDesigner.BackColor
        End Get
        Set(value As Color)
            ParentAsDesigner.BackColor = value
        End Set
    End Property
    <ComponentModel.Category(DefaultCategory)>
    <ComponentModel.DisplayName("サイズ")>
    Public Overrides Property Size As Size
        Get
            Return Parent.Size
        End Get
        Set(value As Size)
            Parent.Size = value
            ' Unlike the base Size setter, this assigns Size directly and repaints the whole
            ' designer, without calling Resize or RetachBoxes.
            ParentAsDesigner.Invalidate()
        End Set
    End Property

    <ComponentModel.DefaultValue(GetType(Boolean), "True")>
    <ComponentModel.DisplayName("自動的サイズ調整")>
    <ComponentModel.Description("編集領域のサイズを自動的に調整します。")>
    <ComponentModel.Category(DefaultCategory)>
    Public Overloads Property AutoFit As Boolean
        Get
            Return ParentAsDesigner.AutoFit
        End Get
        Set(value As Boolean)
            ParentAsDesigner.AutoFit = value
        End Set
    End Property

End Class

Public Class PolygonUnitPropertyBinder
    Inherits PropertyBinder
    ''' <summary>
    ''' The properties here use the inherited DefaultCategory, so they share one category with Note,
    ''' Size and Location.
    ''' </summary>
    Sub New(parent As PolygonUnit)
        MyBase.New(parent)
    End Sub

    <ComponentModel.DefaultValue(GetType(Color), "Transparent")>
    <ComponentModel.DisplayName("背景の色")>
    <ComponentModel.Category(DefaultCategory)>
    Public Overloads Property BackColor As Color
        Get
            ' Every property in this class casts Parent to PolygonUnit, which the constructor's
            ' parameter type supplies, and calls Redraw after each set.
            Return CType(Parent, PolygonUnit).BackColor
        End Get
        Set(value As Color)
            CType(Parent, PolygonUnit).BackColor = value
            Parent.Redraw()
        End Set
    End Property

    <ComponentModel.DefaultValue(GetType(Color), "Blue")>
    <ComponentModel.DisplayName("枠線の色")>
    <ComponentModel.Category(DefaultCategory)>
    Public Property BorderColor As Color
        Get
            Return CType(Parent, PolygonUnit).BorderColor
        End Get
        Set(value As Color)
            CType(Parent, PolygonUnit).BorderColor = value
            Parent.Redraw()
        End Set
    End Property

    ''' <summary>
    ''' This default and the other DefaultValue attributes here match the values set in
    ''' PolygonUnit.Initialize, so the grid shows untouched values as defaults.
    ''' </summary>
    <ComponentModel.DefaultValue(2)>
    <ComponentModel.DisplayName("枠線の太さ")>
    <ComponentModel.Category(DefaultCategory)>
    <ComponentModel.Description("枠線の太さです。0にすると枠線は描画されません。")>
    Public Property BorderWidth As Integer
        Get
            Return CType(Parent, PolygonUnit).BorderWidth
        End Get
        Set(value As Integer)
            CType(Parent, PolygonUnit).BorderWidth = value
            Parent.Redraw()
        End Set
    End Property
    <ComponentModel.DisplayName("形")>
    <ComponentModel.Category(DefaultCategory)>
    Public Property Shape As PolygonShape
        Get
            Return CType(Parent, PolygonUnit).Shape
        End Get
        Set(value As PolygonShape)
            CType(Parent, PolygonUnit).Shape = value
            ' Changing Shape only switches which branch Draw and RenderSvg take; size, colours and
            ' text stay as they were.
            Parent.Redraw()
        End Set
    End Property
    <ComponentModel.DisplayName("文字")>
    <ComponentModel.Category(DefaultCategory)>
    Public Property Text As String
        Get
            Return CType(Parent, PolygonUnit).Text
        End Get
        Set(value As String)
            CType(Parent, PolygonUnit).Text = value
            Parent.Redraw()
        End Set
    End Property
    <ComponentModel.Category(DefaultCategory)>
    <ComponentModel.DisplayName("フォント")>
    Public Property Font As Font
        Get
            Return CType(Parent, PolygonUnit).Font
        End Get
        Set(value As Font)
            CType(Parent, PolygonUnit).Font = value
            Parent.Redraw()
        End Set
    End Property
    <ComponentModel.DefaultValue(GetType(Color), "Black")>
    <ComponentModel.DisplayName("文字の色")>
    <ComponentModel.Category(DefaultCategory)>
    Public Property ForeColor As Color
        Get
            Return CType(Parent, PolygonUnit).ForeColor
        End Get
        Set(value As Color)
            CType(Parent, PolygonUnit).ForeColor = value
            Parent.Redraw()
        End Set
    End Property
    <ComponentModel.DefaultValue(GetType(Integer), "0")>
    <ComponentModel.DisplayName("回転角度")>
    <ComponentModel.Category(DefaultCategory)>
    Public Overloads Property Rotation As Integer
        Get
            Return CType(Parent, PolygonUnit).Rotation
        End Get
        Set(value As Integer)
            CType(Parent, PolygonUnit).Rotation = value
            Parent.Redraw()
        End Set
    End Property
    <ComponentModel.DefaultValue(GetType(Byte), "255")>
    <ComponentModel.DisplayName("透明度")>
    <ComponentModel.Category(DefaultCategory)>
    <ComponentModel.Description("0～255の範囲で透明度を指定します。0は完全な透明、255は完全な不透明です。背景色にTransparentを指定した場合はOpacityの設定に関係なく完全な透明で描画されます。")>
    Public Property Opacity As Byte
        Get
            Return CType(Parent, PolygonUnit).Opacity
        End Get
        Set(value As Byte)
            CType(Parent, PolygonUnit).Opacity = value
            Parent.Redraw()
        End Set
    End Property
End Class

''' <summary>
''' Base binder for any unit. Parent is hidden from the grid, so only the listed settings appear
''' there.
''' </summary>
Public Class PropertyBinder
    Public Const DefaultCategory As String = "図形"
    Private _Parent As Unit
    <ComponentModel.Browsable(False)>
    Public Property Parent As Unit
        Get
            Return _Parent
        End Get
        Set(value As Unit)
            _Parent = value
        End Set
    End Property
    Public Sub New(parent As Unit)
        Me.Parent = parent
    End Sub

    ''' <summary>
    ''' Note lives only on the binder, not on the unit. The Save overrides shown do not write it,
    ''' and Restore builds a new binder with it empty.
    ''' </summary>
    Private _Note As String = ""
    <ComponentModel.Category(DefaultCategory)>
    <ComponentModel.DisplayName("備考")>
    <ComponentModel.DefaultValue("")>
    <ComponentModel.Description("メモ書きです。表示には一切影響しません。")>
    Public Property Note As String
        Get
            Return _Note
        End Get
        Set(value As String)
            _Note = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the resize direction by which side changed: a new width uses FixedDirection.EW,
    ''' otherwise FixedDirection.NS. For example, 100×50 to 120×50 uses EW, and 100×50 to 100×80
    ''' uses NS; when both sides change, the EW branch is taken. RetachBoxes and Redraw follow
    ''' either branch.
    ''' </summary>
    <ComponentModel.Category(DefaultCategory)>
    <ComponentModel.DisplayName("サイズ")>
    Public Overridable Property Size As Size
        Get
            Return Parent.Size
        End Get
        Set(value As Size)
            If value.Width <> Me.Parent.Size.Width Then
                Parent.Resize(value, FixedDirection.EW)
            Else
                Parent.Resize(value, FixedDirection.NS)
            End If
            Parent.RetachBoxes(Nothing)
            Parent.Redraw()
        End Set
    End Property
    <ComponentModel.Category(DefaultCategory)>
    <ComponentModel.DisplayName("位置")>
    Public Property Location As Point
        Get
            Return Parent.Location
        End Get
        Set(value As Point)
            ' The location is assigned directly, then RetachBoxes and Redraw run, the same steps
            ' the Size setter ends with.
            Parent.Location = value
            Parent.RetachBoxes(Nothing)
            Parent.Redraw()
        End Set
    End Property
    <ComponentModel.Category(DefaultCategory)>
    <ComponentModel.DisplayName("縦横比を維持する")>
    Public Property FixAspectRatio As Boolean
        Get
            Return Parent.FixAspectRatio
        End Get
        Set(value As Boolean)
            ' Unlike Size and Location, setting this flag triggers no redraw.
            Parent.FixAspectRatio = value
        End Set
    End Property

End Class
