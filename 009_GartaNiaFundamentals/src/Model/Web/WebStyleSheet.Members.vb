Namespace Model.Web
    ''' <summary>
    ''' The colours, items and layout of a style sheet, each loaded on first read. Written from the
    ''' callers (WebSite's CSS generation and the web providers).
    ''' </summary>
    Partial Public Class WebStyleSheet

        Private _WebStyleSheetColors As GartaNiaObjectList(Of WebStyleSheetColor)
        Private _WebStyleSheetItems As GartaNiaObjectList(Of WebStyleSheetItem)
        Private _WebSiteThemeLayout As WebSiteThemeLayout

        Public Property WebStyleSheetColors As GartaNiaObjectList(Of WebStyleSheetColor)
            Get
                If _WebStyleSheetColors Is Nothing AndAlso Provider IsNot Nothing Then
                    _WebStyleSheetColors = If(WebStyleSheetId > 0, WebStyleSheetColor.LoadByWebStyleSheetId(Provider, WebStyleSheetId), New GartaNiaObjectList(Of WebStyleSheetColor))
                End If
                Return _WebStyleSheetColors
            End Get
            Set(value As GartaNiaObjectList(Of WebStyleSheetColor))
                _WebStyleSheetColors = value
            End Set
        End Property

        Public Property WebStyleSheetItems As GartaNiaObjectList(Of WebStyleSheetItem)
            Get
                If _WebStyleSheetItems Is Nothing AndAlso Provider IsNot Nothing Then
                    _WebStyleSheetItems = If(WebStyleSheetId > 0, WebStyleSheetItem.LoadByWebStyleSheetId(Provider, WebStyleSheetId), New GartaNiaObjectList(Of WebStyleSheetItem))
                End If
                Return _WebStyleSheetItems
            End Get
            Set(value As GartaNiaObjectList(Of WebStyleSheetItem))
                _WebStyleSheetItems = value
            End Set
        End Property

        ''' <summary>
        ''' The layout the style sheet uses (LayoutId), loaded on first read.
        ''' </summary>
        Public Property WebSiteThemeLayout As WebSiteThemeLayout
            Get
                If _WebSiteThemeLayout Is Nothing AndAlso LayoutId > 0 AndAlso Provider IsNot Nothing Then
                    _WebSiteThemeLayout = WebSiteThemeLayout.LoadById(Provider, LayoutId)
                End If
                Return _WebSiteThemeLayout
            End Get
            Set(value As WebSiteThemeLayout)
                _WebSiteThemeLayout = value
                If value IsNot Nothing Then LayoutId = value.WebSiteThemeLayoutId
            End Set
        End Property

    End Class

    Partial Public Class WebStyleSheetColor

        ''' <summary>
        ''' The colour of the given colour type in the given variant (normal, gradient, lighter or
        ''' darker), taken from colors; an empty text when the list has no such colour.
        ''' </summary>
        Public Shared Function GetColorValueByItsIdAndVariant(ByVal webColorTypeId As Integer, ByVal colorVariant As WebStyleSheetItemColorVariantType, ByVal colors As IEnumerable(Of WebStyleSheetColor)) As String
            If colors Is Nothing Then Return String.Empty
            Dim color As WebStyleSheetColor = colors.FirstOrDefault(Function(c) c IsNot Nothing AndAlso c.WebColorTypeId = webColorTypeId)
            If color Is Nothing Then Return String.Empty
            Select Case colorVariant
                Case WebStyleSheetItemColorVariantType.Gradient
                    Return color.GradientValue
                Case WebStyleSheetItemColorVariantType.Lighter
                    Return color.LighterValue
                Case WebStyleSheetItemColorVariantType.Darker
                    Return color.DarkerValue
                Case Else
                    Return color.NormalValue
            End Select
        End Function

        ''' <summary>
        ''' As GetColorValueByItsIdAndVariant, with a leading "#" added where the value has none.
        ''' </summary>
        Public Shared Function GetColorValueByItsIdAndVariantHex(ByVal webColorTypeId As Integer, ByVal colorVariant As WebStyleSheetItemColorVariantType, ByVal colors As IEnumerable(Of WebStyleSheetColor)) As String
            Dim value As String = GetColorValueByItsIdAndVariant(webColorTypeId, colorVariant, colors)
            If String.IsNullOrEmpty(value) OrElse value.StartsWith("#") Then Return value
            Return "#" & value
        End Function

    End Class

    Partial Public Class WebStyleSheetItem

        Private _BackgroundImages As GartaNiaObjectList(Of WebSiteThemeBackgroundImage)
        Private _WebPartAreaDesigns As GartaNiaObjectList(Of WebPartAreaDesign)
        Private _ListStyleImageWebFile As WebFile
        Private _FontFamily As WebSiteThemeFontFamily

        Public Property BackgroundImages As GartaNiaObjectList(Of WebSiteThemeBackgroundImage)
            Get
                If _BackgroundImages Is Nothing AndAlso Provider IsNot Nothing Then
                    _BackgroundImages = If(WebStyleSheetItemId > 0, WebSiteThemeBackgroundImage.LoadByParentId(Provider, CInt(NodeType.WebStyleSheetItem), WebStyleSheetItemId), New GartaNiaObjectList(Of WebSiteThemeBackgroundImage))
                End If
                Return _BackgroundImages
            End Get
            Set(value As GartaNiaObjectList(Of WebSiteThemeBackgroundImage))
                _BackgroundImages = value
            End Set
        End Property

        Public ReadOnly Property WebPartAreaDesigns As GartaNiaObjectList(Of WebPartAreaDesign)
            Get
                If _WebPartAreaDesigns Is Nothing AndAlso Provider IsNot Nothing Then
                    _WebPartAreaDesigns = If(WebStyleSheetItemId > 0, WebPartAreaDesign.LoadByParentId(Provider, WebStyleSheetItemId, NodeType.WebStyleSheetItem), New GartaNiaObjectList(Of WebPartAreaDesign))
                End If
                Return _WebPartAreaDesigns
            End Get
        End Property

        Public ReadOnly Property ListStyleImageWebFile As WebFile
            Get
                If _ListStyleImageWebFile Is Nothing AndAlso ListStyleImageWebFileId > 0 AndAlso Provider IsNot Nothing Then
                    _ListStyleImageWebFile = WebFile.LoadById(Provider, ListStyleImageWebFileId, False)
                End If
                Return _ListStyleImageWebFile
            End Get
        End Property

        Public ReadOnly Property FontFamily As WebSiteThemeFontFamily
            Get
                If _FontFamily Is Nothing AndAlso FontFamilyId > 0 AndAlso Provider IsNot Nothing Then
                    _FontFamily = WebSiteThemeFontFamily.LoadById(Provider, FontFamilyId)
                End If
                Return _FontFamily
            End Get
        End Property

    End Class
End Namespace
