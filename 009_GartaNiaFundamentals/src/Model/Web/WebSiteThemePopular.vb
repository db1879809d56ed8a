' Holds one preset colour theme: fourteen colour strings, two font ids and audit fields, stored
' and fetched through the provider's WebSiteThemePopular store. The shared methods check the
' provider for Nothing and then hand the work to that store. The colours become a CSS variable
' dictionary in two steps: GenerateCssVariables writes them as "name,#value" lines, and FromCsv
' parses those lines back into pairs. ToXml and FromXml copy every stored field to and from XML
' attributes of the same names. Font family names are looked up by id through
' WebSiteThemeFontFamily on first read and then cached on the instance.
Imports System.Text
Imports System.Xml

Namespace Model.Web
''' <summary>
''' Preset colour theme with body and heading font ids. The colours become name/value pairs used as
''' CSS variables.
''' </summary>
Public Class WebSiteThemePopular
    Inherits GartaNiaObject

    ''' <summary>
    ''' Key of the record, carried through XML as "webSiteThemePopularId" and passed by the shared
    ''' LoadById and Delete methods.
    ''' </summary>
    Private _WebSiteThemePopularId As Integer
    Public Property WebSiteThemePopularId As Integer
        Get
            Return Me._WebSiteThemePopularId
        End Get
        Set(value As Integer)
            Me._WebSiteThemePopularId = value
        End Set
    End Property

    ''' <summary>
    ''' All colour values are limited to six characters and stored without the '#', which
    ''' GenerateCssVariables adds.
    ''' </summary>
    Public Const BodyTextMaxLength As Integer = 6
    ''' <summary>
    ''' The setter stores the value as given, so BodyTextMaxLength is published for callers and is
    ''' not checked here.
    ''' </summary>
    Private _BodyText As String
    Public Property BodyText As String
        Get
            Return Me._BodyText
        End Get
        Set(value As String)
            Me._BodyText = value
        End Set
    End Property

    ''' <summary>
    ''' A value of "ffffff" appears in the generated CSS text as "Background,#ffffff".
    ''' </summary>
    Public Const BackgroundMaxLength As Integer = 6
    Private _Background As String
    Public Property Background As String
        Get
            Return Me._Background
        End Get
        Set(value As String)
            Me._Background = value
        End Set
    End Property

    ''' <summary>
    ''' The web part colours follow the same six-character, no-'#' convention as the other colours.
    ''' </summary>
    Public Const WebPartHeaderMaxLength As Integer = 6
    Private _WebPartHeader As String
    Public Property WebPartHeader As String
        Get
            Return Me._WebPartHeader
        End Get
        Set(value As String)
            Me._WebPartHeader = value
        End Set
    End Property

    Public Const WebPartMaxLength As Integer = 6
    Private _WebPart As String
    Public Property WebPart As String
        Get
            Return Me._WebPart
        End Get
        Set(value As String)
            Me._WebPart = value
        End Set
    End Property

    ''' <summary>
    ''' Header1 to Header6 each become their own CSS variable, named after the property, for example
    ''' "Header3,#112233".
    ''' </summary>
    Public Const Header1MaxLength As Integer = 6
    Private _Header1 As String
    Public Property Header1 As String
        Get
            Return Me._Header1
        End Get
        Set(value As String)
            Me._Header1 = value
        End Set
    End Property

    Public Const Header2MaxLength As Integer = 6
    Private _Header2 As String
    Public Property Header2 As String
        Get
            Return Me._Header2
        End Get
        Set(value As String)
            Me._Header2 = value
        End Set
    End Property

    Public Const Header3MaxLength As Integer = 6
    Private _Header3 As String
    Public Property Header3 As String
        Get
            Return Me._Header3
        End Get
        Set(value As String)
            Me._Header3 = value
        End Set
    End Property

    Public Const Header4MaxLength As Integer = 6
    Private _Header4 As String
    Public Property Header4 As String
        Get
            Return Me._Header4
        End Get
        Set(value As String)
            Me._Header4 = value
        End Set
    End Property

    Public Const Header5MaxLength As Integer = 6
    Private _Header5 As String
    Public Property Header5 As String
        Get
            Return Me._Header5
        End Get
        Set(value As String)
            Me._Header5 = value
        End Set
    End Property

    Public Const Header6MaxLength As Integer = 6
    Private _Header6 As String
    Public Property Header6 As String
        Get
            Return Me._Header6
        End Get
        Set(value As String)
            Me._Header6 = value
        End Set
    End Property

    ''' <summary>
    ''' WebPartRow and WebPartEvenRow are stored separately, so each gets its own variable.
    ''' </summary>
    Public Const WebPartRowMaxLength As Integer = 6
    Private _WebPartRow As String
    Public Property WebPartRow As String
        Get
            Return Me._WebPartRow
        End Get
        Set(value As String)
            Me._WebPartRow = value
        End Set
    End Property

    Public Const WebPartEvenRowMaxLength As Integer = 6
    Private _WebPartEvenRow As String
    Public Property WebPartEvenRow As String
        Get
            Return Me._WebPartEvenRow
        End Get
        Set(value As String)
            Me._WebPartEvenRow = value
        End Set
    End Property

    ''' <summary>
    ''' Hyperlink and HyperlinkFollowed are the last two entries in the fixed order that
    ''' GenerateCssVariables writes.
    ''' </summary>
    Public Const HyperlinkMaxLength As Integer = 6
    Private _Hyperlink As String
    Public Property Hyperlink As String
        Get
            Return Me._Hyperlink
        End Get
        Set(value As String)
            Me._Hyperlink = value
        End Set
    End Property

    Public Const HyperlinkFollowedMaxLength As Integer = 6
    Private _HyperlinkFollowed As String
    Public Property HyperlinkFollowed As String
        Get
            Return Me._HyperlinkFollowed
        End Get
        Set(value As String)
            Me._HyperlinkFollowed = value
        End Set
    End Property

    ''' <summary>
    ''' Id of a WebSiteThemeFontFamily record; FontBodyValue turns it into the family name, and the
    ''' CSS text never includes it.
    ''' </summary>
    Private _FontBody As Integer
    Public Property FontBody As Integer
        Get
            Return Me._FontBody
        End Get
        Set(value As Integer)
            Me._FontBody = value
        End Set
    End Property
    ''' <summary>
    ''' Loaded on first read and then cached, including an empty string when the font id has no
    ''' match. Changing FontBody afterwards does not refresh it.
    ''' </summary>
    Private _FontBodyValue As String
    Public ReadOnly Property FontBodyValue As String
        Get
            ' Nothing means not yet looked up, while an empty string records a failed lookup, so
            ' each instance asks the provider at most once.
            If _FontBodyValue Is Nothing Then
                ' Uses the object's Provider, so an instance built without a provider cannot
                ' resolve its font.
                Dim getFont As WebSiteThemeFontFamily = WebSiteThemeFontFamily.LoadById(Provider, FontBody)
                _FontBodyValue = If(getFont Is Nothing, "", getFont.FontFamily)
            End If
            Return _FontBodyValue
        End Get
    End Property
    ''' <summary>
    ''' Id of the heading font family, resolved the same way as FontBody.
    ''' </summary>
    Private _FontHeading As Integer
    Public Property FontHeading As Integer
        Get
            Return Me._FontHeading
        End Get
        Set(value As Integer)
            Me._FontHeading = value
        End Set
    End Property
    ''' <summary>
    ''' Cached like FontBodyValue; changing FontHeading afterwards does not refresh it.
    ''' </summary>
    Private _FontHeadingValue As String
    Public ReadOnly Property FontHeadingValue As String
        Get
            If _FontHeadingValue Is Nothing Then
                Dim getFont As WebSiteThemeFontFamily = WebSiteThemeFontFamily.LoadById(Provider, FontHeading)
                _FontHeadingValue = If(getFont Is Nothing, "", getFont.FontFamily)
            End If
            Return _FontHeadingValue
        End Get
    End Property

    ''' <summary>
    ''' Stays Nothing until CssVariables is first read; FromXml and Create leave it unset.
    ''' </summary>
    Private _CssVariables As Dictionary(Of String, String)
    Public ReadOnly Property CssVariables As Dictionary(Of String, String)
        Get
            ' Built once and only rebuilt while empty, so colour changes after the first read are
            ' not reflected.
            If _CssVariables Is Nothing OrElse _CssVariables.Count < 1 Then
                ' After this line the dictionary always holds fourteen entries, because
                ' GenerateCssVariables writes fourteen distinct names and each line has a comma.
                ' The getter returns this cached instance itself, so a caller that edits it
                ' changes what later reads see, and clearing it forces a rebuild.
                _CssVariables = FromCsv(GenerateCssVariables(Me))
            End If
            Return _CssVariables
        End Get
    End Property

#Region "Audit Properties"
    ''' <summary>
    ''' Nothing in this class sets the audit fields; they come from the caller, the store or XML.
    ''' </summary>
    Private _Created As Date
    Public Property Created As Date
        Get
            Return Me._Created
        End Get
        Set(value As Date)
            Me._Created = value
        End Set
    End Property

    Private _CreatedBy As Integer
    Public Property CreatedBy As Integer
        Get
            Return Me._CreatedBy
        End Get
        Set(value As Integer)
            Me._CreatedBy = value
        End Set
    End Property

    Private _LastEdited As Date
    Public Property LastEdited As Date
        Get
            Return Me._LastEdited
        End Get
        Set(value As Date)
            Me._LastEdited = value
        End Set
    End Property

    Private _LastEditedBy As Integer
    Public Property LastEditedBy As Integer
        Get
            Return Me._LastEditedBy
        End Get
        Set(value As Integer)
            Me._LastEditedBy = value
        End Set
    End Property
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Code outside the assembly must go through Create, which rejects a Nothing provider. FromXml
    ''' calls this constructor directly, without that check.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns an unsaved instance with ids at 0 and every colour Nothing until the caller fills
    ''' them in.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As WebSiteThemePopular
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return New WebSiteThemePopular(provider)
    End Function

    ''' <summary>
    ''' What comes back for an unknown id is decided by the provider's store, not here.
    ''' </summary>
    Public Shared Function LoadById(ByVal provider As Provider, ByVal webSiteThemePopularId As Integer) As WebSiteThemePopular
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.WebSiteThemePopular.LoadById(webSiteThemePopularId)
    End Function

    ''' <summary>
    ''' Returns the store's list as given, with no filtering or ordering in this class.
    ''' </summary>
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebSiteThemePopular)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.WebSiteThemePopular.LoadAll()
    End Function

    ''' <summary>
    ''' The body is empty, so the fields and the cached font names and CSS dictionary stay as they
    ''' are.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' The base element comes first, and this method adds one attribute per stored field. Fonts are
    ''' written as ids, and the cached font names and CSS variables are not written.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(element, "webSiteThemePopularId", WebSiteThemePopularId)
        ' The attribute is "bodytext" in lower case, unlike the others; FromXml reads the same
        ' name, so both must change together.
        SetAttribute(element, "bodytext", BodyText)
        SetAttribute(element, "background", Background)
        SetAttribute(element, "webPartHeader", WebPartHeader)
        SetAttribute(element, "webPart", WebPart)
        SetAttribute(element, "header1", Header1)
        SetAttribute(element, "header2", Header2)
        SetAttribute(element, "header3", Header3)
        SetAttribute(element, "header4", Header4)
        SetAttribute(element, "header5", Header5)
        SetAttribute(element, "header6", Header6)
        SetAttribute(element, "webPartRow", WebPartRow)
        SetAttribute(element, "webPartEvenRow", WebPartEvenRow)
        SetAttribute(element, "hyperlink", Hyperlink)
        SetAttribute(element, "hyperlinkFollowed", HyperlinkFollowed)
        ' Written as the numeric id, which FromXml reads back with GetInteger.
        SetAttribute(element, "fontBody", FontBody)
        SetAttribute(element, "fontHeading", FontHeading)
        SetAttribute(element, "created", Created)
        SetAttribute(element, "createdBy", CreatedBy)
        SetAttribute(element, "lastEdited", LastEdited)
        SetAttribute(element, "lastEditedBy", LastEditedBy)

        Return element
    End Function

    ''' <summary>
    ''' The element's tag must equal "WebSiteThemePopular", otherwise this throws.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As WebSiteThemePopular
        ' The check compares against the type's name, so only an element named exactly
        ' WebSiteThemePopular is accepted, and the comparison is case-sensitive.
        If currentElement.Name <> GetType(WebSiteThemePopular).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebSiteThemePopular).Name, currentElement.Name))
        End If

        ' The caches are not set, so font names and CSS variables are derived afresh on first read
        ' from the loaded ids and colours.
        Return New WebSiteThemePopular(provider) With {
            .WebSiteThemePopularId = GetInteger(currentElement, "webSiteThemePopularId"),
            .BodyText = GetString(currentElement, "bodytext"),
            .Background = GetString(currentElement, "background"),
            .WebPartHeader = GetString(currentElement, "webPartHeader"),
            .WebPart = GetString(currentElement, "webPart"),
            .Header1 = GetString(currentElement, "header1"),
            .Header2 = GetString(currentElement, "header2"),
            .Header3 = GetString(currentElement, "header3"),
            .Header4 = GetString(currentElement, "header4"),
            .Header5 = GetString(currentElement, "header5"),
            .Header6 = GetString(currentElement, "header6"),
            .WebPartRow = GetString(currentElement, "webPartRow"),
            .WebPartEvenRow = GetString(currentElement, "webPartEvenRow"),
            .Hyperlink = GetString(currentElement, "hyperlink"),
            .HyperlinkFollowed = GetString(currentElement, "hyperlinkFollowed"),
            .FontBody = GetInteger(currentElement, "fontBody"),
            .FontHeading = GetInteger(currentElement, "fontHeading"),
            .Created = GetDate(currentElement, "created"),
            .CreatedBy = GetInteger(currentElement, "createdBy"),
            .LastEdited = GetDate(currentElement, "lastEdited"),
            .LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            }
    End Function

    ''' <summary>
    ''' Expects one "name,value" pair per line, each part trimmed; for example "BodyText,#abcdef"
    ''' gives key "BodyText" and value "#abcdef". Whitespace-only input returns Nothing. A line
    ''' without a comma or a repeated name throws, and anything after a second comma is dropped.
    ''' </summary>
    Public Shared Function FromCsv(strCSV As String) As Dictionary(Of String, String)
        ' A Nothing argument fails here at Trim, before any parsing.
        If String.IsNullOrEmpty(strCSV.Trim) Then Return Nothing
        Dim dicReturn As Dictionary(Of String, String) = New Dictionary(Of String, String)

        ' Trimming the whole text first removes the trailing line break that ToCsv and
        ' GenerateCssVariables append. Without it the last, empty line would have no second part,
        ' and the indexing below would throw.
        For Each line As String In strCSV.Trim.Split(Environment.NewLine)
            ' For " Header1 , #112233 " this adds key "Header1" with value "#112233". Trimming
            ' each part also removes any stray line-break characters left by the split. A missing
            ' comma throws IndexOutOfRangeException, and a repeated key throws ArgumentException
            ' from Add.
            dicReturn.Add(line.Split(",")(0).Trim, line.Split(",")(1).Trim)
        Next

        Return dicReturn
    End Function

    ''' <summary>
    ''' Writes one "key,value" line per pair, the reverse of FromCsv, with a trailing line break
    ''' that FromCsv trims away. Nothing gives an empty string.
    ''' </summary>
    Public Shared Function ToCsv(cssVariablesDic As Dictionary(Of String, String)) As String
        ' An empty result round-trips, since FromCsv returns Nothing for blank text.
        If cssVariablesDic Is Nothing Then Return String.Empty
        Dim strCsv As New StringBuilder

        For Each kvp As KeyValuePair(Of String, String) In cssVariablesDic
            ' Keys and values are trimmed, as FromCsv trims them, so a pair without commas comes
            ' back unchanged. A Nothing value fails at Trim.
            strCsv.AppendLine(kvp.Key.Trim + "," + kvp.Value.Trim)
        Next

        Return strCsv.ToString
    End Function

    ''' <summary>
    ''' Removal is handled by the provider's store; this method only guards the provider.
    ''' </summary>
    Public Shared Sub Delete(ByVal provider As Provider, ByVal webSiteThemePopularId As Integer)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        provider.WebSiteThemePopular.Delete(webSiteThemePopularId)
    End Sub

    ''' <summary>
    ''' Returns the store's integer result without changing the passed object here.
    ''' </summary>
    Public Shared Function Save(ByVal provider As Provider, ByVal webSiteThemePopular As WebSiteThemePopular) As Integer
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.WebSiteThemePopular.Save(webSiteThemePopular)
    End Function

    ''' <summary>
    ''' Writes the fourteen colours in a fixed order as "PropertyName,#value"; NameOf yields only
    ''' the property name, such as "BodyText". An empty colour yields just "#". Fonts are not
    ''' included. A colour containing a comma would be cut short by FromCsv.
    ''' </summary>
    Public Shared Function GenerateCssVariables(ByVal webSiteThemePopular As WebSiteThemePopular) As String
        ' A Nothing argument fails at the first property read below, because NameOf needs no
        ' instance but the interpolated value does.
        Dim oSb As New StringBuilder

        ' AppendLine ends each entry with Environment.NewLine, the same separator FromCsv splits
        ' on. For example, BodyText "333333" gives the line "BodyText,#333333".
        oSb.AppendLine($"{NameOf(webSiteThemePopular.BodyText)},#{webSiteThemePopular.BodyText}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.Background)},#{webSiteThemePopular.Background}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.WebPartHeader)},#{webSiteThemePopular.WebPartHeader}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.WebPart)},#{webSiteThemePopular.WebPart}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.Header1)},#{webSiteThemePopular.Header1}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.Header2)},#{webSiteThemePopular.Header2}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.Header3)},#{webSiteThemePopular.Header3}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.Header4)},#{webSiteThemePopular.Header4}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.Header5)},#{webSiteThemePopular.Header5}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.Header6)},#{webSiteThemePopular.Header6}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.WebPartRow)},#{webSiteThemePopular.WebPartRow}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.WebPartEvenRow)},#{webSiteThemePopular.WebPartEvenRow}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.Hyperlink)},#{webSiteThemePopular.Hyperlink}")
        oSb.AppendLine($"{NameOf(webSiteThemePopular.HyperlinkFollowed)},#{webSiteThemePopular.HyperlinkFollowed}")

        ' The text ends with a line break, which FromCsv trims before it splits.
        Return oSb.ToString
    End Function

#End Region

End Class
End Namespace
