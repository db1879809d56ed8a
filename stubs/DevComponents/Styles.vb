' Stand-in for the style classes of DevComponents.DotNetBar (ElementStyle, ItemStyle, ColorEx).
' They only keep the values the designers set; nothing is painted from them.
Namespace DevComponents.DotNetBar

    ''' <summary>Style of an element: values are kept as set.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ElementStyle
        Inherits Component
        Public Property Name As String = ""
        Public Property [Class] As String = ""
        Public Property CornerType As eCornerType = eCornerType.Inherit
        Public Property CornerDiameter As Integer
        Public Property BackColor As Color = Color.Empty
        Public Property BackColor2 As Color = Color.Empty
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BackColorGradientAngle As Integer
        Public Property BackgroundImageAlpha As Byte = 255
        Public Property BackgroundImagePosition As eStyleBackgroundImage
        Public Property BorderColor As Color = Color.Empty
        Public Property BorderColorSchemePart As eColorSchemePart
        Public Property BorderTopColor As Color = Color.Empty
        Public Property BorderBottomColor As Color = Color.Empty
        Public Property BorderRightColor As Color = Color.Empty
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderRight As eStyleBorderType
        Public Property BorderTop As eStyleBorderType
        Public Property BorderBottomWidth As Integer
        Public Property BorderLeftWidth As Integer
        Public Property BorderRightWidth As Integer
        Public Property BorderTopWidth As Integer
        Public Property PaddingBottom As Integer
        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer
        Public Property PaddingTop As Integer
        Public Property TextAlignment As eStyleTextAlignment
        Public Property TextLineAlignment As eStyleTextAlignment
        Public Property TextColor As Color = Color.Empty
        Public Property TextColorSchemePart As eColorSchemePart
        Public Property Font As Font
    End Class

    ''' <summary>A colour given either directly or by a part of the colour scheme.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ColorEx
        Public Property Color As Color = Color.Empty
        Public Property ColorSchemePart As eColorSchemePart
        Public Property Alpha As Integer = 255
    End Class

    ''' <summary>Style of a PanelEx-like panel (ItemStyle): values are kept as set.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ItemStyle
        Public Property Alignment As StringAlignment
        Public Property BackColor1 As New ColorEx
        Public Property BackColor2 As New ColorEx
        Public Property ForeColor As New ColorEx
        Public Property BorderColor As New ColorEx
        Public Property GradientAngle As Integer
        Public Property Border As eBorderType
        Public Property BorderSide As eBorderSide = eBorderSide.All
        Public Property BorderWidth As Integer = 1
        Public Property Font As Font
        Public Property MarginLeft As Integer
    End Class

End Namespace
