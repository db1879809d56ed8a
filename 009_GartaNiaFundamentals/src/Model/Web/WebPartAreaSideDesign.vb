' Holds the style settings for one side of a web part area design (margin, padding, border style,
' size and color, and corner values) and moves them between the data provider, XML elements and
' export strings. Every load, save and delete goes through provider.WebPartAreaSideDesign, and the
' instance Save and Delete keep WebPartAreaSideDesignId in step with the stored row. ToXml writes
' one attribute per property, with enums as integers. FromXml and FromXmlWithDefault read the same
' attribute names back, so renaming an attribute means changing all three. ExportToXml and
' ImportFromXml wrap that pair and clear the database ids, so exported text carries no row
' references.
Namespace Model.Web
    Public Class WebPartAreaSideDesign
        Inherits GartaNiaObject

        Private _WebPartAreaSideDesignId As Integer
        Private _WebPartAreaDesignId As Integer
        Private _SideType As SideType
        Private _Margin As Integer
        ''' <summary>
        ''' Only this field has a non-default starting value: a new instance has a Solid border,
        ''' while every numeric field starts at 0, the string at Nothing and the Guid at Guid.Empty.
        ''' </summary>
        Private _BorderStyle As BorderStyle = BorderStyle.Solid
        Private _BorderSize As Integer
        ''' <summary>
        ''' Upper bound for BorderColor's length; the BorderColor setter does not check it, so code
        ''' that stores the value has to respect it.
        ''' </summary>
        Public Const BorderColorMaxLength As Integer = 50
        Private _BorderColor As String
        Private _Padding As Integer
        Private _HorizontalCorner As Integer
        Private _VerticalCorner As Integer
        ''' <summary>
        ''' These three values travel with BorderColor; on export only borderColorTypeId is reset to
        ''' 0, while borderColorVariant and borderColorGuid are kept as written.
        ''' </summary>
        Private _BorderColorTypeId As Integer
        Private _BorderColorVariant As Integer
        Private _BorderColorGuid As Guid

#Region "Constuctor"
        ''' <summary>
        ''' Friend scope means code outside the assembly must go through Create, which rejects a
        ''' null provider; FromXml and FromXmlWithDefault call this constructor directly and so skip
        ''' that check.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As WebPartAreaSideDesign
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New WebPartAreaSideDesign(provider)
        End Function
#End Region

        Public Property WebPartAreaSideDesignId() As Integer
            Get
                Return _WebPartAreaSideDesignId
            End Get
            Set(ByVal value As Integer)
                _WebPartAreaSideDesignId = value
            End Set
        End Property
        Public Property WebPartAreaDesignId() As Integer
            Get
                Return _WebPartAreaDesignId
            End Get
            Set(ByVal value As Integer)
                _WebPartAreaDesignId = value
            End Set
        End Property
        Public Property SideType() As SideType
            Get
                Return _SideType
            End Get
            Set(ByVal value As SideType)
                _SideType = value
            End Set
        End Property
        Public Property Margin() As Integer
            Get
                Return _Margin
            End Get
            Set(ByVal value As Integer)
                _Margin = value
            End Set
        End Property
        Public Property BorderStyle() As BorderStyle
            Get
                Return _BorderStyle
            End Get
            Set(ByVal value As BorderStyle)
                _BorderStyle = value
            End Set
        End Property
        Public Property BorderSize() As Integer
            Get
                Return _BorderSize
            End Get
            Set(ByVal value As Integer)
                _BorderSize = value
            End Set
        End Property
        Public Property BorderColor() As String
            Get
                Return _BorderColor
            End Get
            Set(ByVal value As String)
                _BorderColor = value
            End Set
        End Property
        Public Property Padding() As Integer
            Get
                Return _Padding
            End Get
            Set(ByVal value As Integer)
                _Padding = value
            End Set
        End Property
        Public Property HorizontalCorner() As Integer
            Get
                Return _HorizontalCorner
            End Get
            Set(ByVal value As Integer)
                _HorizontalCorner = value
            End Set
        End Property
        Public Property VerticalCorner() As Integer
            Get
                Return _VerticalCorner
            End Get
            Set(ByVal value As Integer)
                _VerticalCorner = value
            End Set
        End Property

        ''' <summary>
        ''' Maps the style to CSS text: None gives the lowercase "none", and every other value gives
        ''' its enum member name, so Solid yields "Solid".
        ''' </summary>
        Public ReadOnly Property BorderStyleToCss() As String
            Get
                If BorderStyle = Web.BorderStyle.None Then
                    Return "none"
                Else
                    Return BorderStyle.ToString
                End If
            End Get
        End Property

        Public Property BorderColorTypeId() As Integer
            Get
                Return _BorderColorTypeId
            End Get
            Set(ByVal value As Integer)
                _BorderColorTypeId = value
            End Set
        End Property

        Public Property BorderColorVariant() As Integer
            Get
                Return _BorderColorVariant
            End Get
            Set(ByVal value As Integer)
                _BorderColorVariant = value
            End Set
        End Property

        Public Property BorderColorGuid() As Guid
            Get
                Return _BorderColorGuid
            End Get
            Set(ByVal value As Guid)
                _BorderColorGuid = value
            End Set
        End Property

        Public Overrides Sub Reload()

        End Sub

        ''' <summary>
        ''' Adds every property as an attribute on the element produced by the base ToXml; SideType
        ''' and BorderStyle are written as CInt values rather than names, and FromXml casts those
        ''' integers back.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "webPartAreaSideDesignId", WebPartAreaSideDesignId)
            SetAttribute(currentElement, "webPartAreaDesignId", WebPartAreaDesignId)
            SetAttribute(currentElement, "sideType", CInt(SideType))
            SetAttribute(currentElement, "margin", Margin)
            SetAttribute(currentElement, "borderStyle", CInt(BorderStyle))
            SetAttribute(currentElement, "borderSize", BorderSize)
            SetAttribute(currentElement, "borderColor", BorderColor)
            SetAttribute(currentElement, "padding", Padding)
            SetAttribute(currentElement, "horizontalCorner", HorizontalCorner)
            SetAttribute(currentElement, "verticalCorner", VerticalCorner)
            SetAttribute(currentElement, "borderColorTypeId", BorderColorTypeId)
            SetAttribute(currentElement, "borderColorVariant", BorderColorVariant)
            SetAttribute(currentElement, "borderColorGuid", BorderColorGuid)

            Return currentElement
        End Function

        ''' <summary>
        ''' Rebuilds an instance from the attributes ToXml writes, using the static
        ''' SerializableObject readers and casting the integer codes back to SideType and
        ''' BorderStyle.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebPartAreaSideDesign
            ' The element's tag must equal the class name "WebPartAreaSideDesign"; any other tag
            ' raises ArgumentException before an object is built.
            If currentElement.Name <> GetType(WebPartAreaSideDesign).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebPartAreaSideDesign).Name, currentElement.Name))

            Dim obj As New WebPartAreaSideDesign(provider)

            obj.WebPartAreaSideDesignId = SerializableObject.GetInteger(currentElement, "webPartAreaSideDesignId")
            obj.WebPartAreaDesignId = SerializableObject.GetInteger(currentElement, "webPartAreaDesignId")
            obj.SideType = CType(SerializableObject.GetInteger(currentElement, "sideType"), SideType)
            obj.Margin = SerializableObject.GetInteger(currentElement, "margin")
            obj.BorderStyle = CType(SerializableObject.GetInteger(currentElement, "borderStyle"), BorderStyle)
            obj.BorderSize = SerializableObject.GetInteger(currentElement, "borderSize")
            obj.BorderColor = SerializableObject.GetString(currentElement, "borderColor")
            obj.Padding = SerializableObject.GetInteger(currentElement, "padding")
            obj.HorizontalCorner = SerializableObject.GetInteger(currentElement, "horizontalCorner")
            obj.VerticalCorner = SerializableObject.GetInteger(currentElement, "verticalCorner")
            obj.BorderColorTypeId = SerializableObject.GetInteger(currentElement, "borderColorTypeId")
            obj.BorderColorVariant = SerializableObject.GetInteger(currentElement, "borderColorVariant")
            obj.BorderColorGuid = SerializableObject.GetGuid(currentElement, "borderColorGuid")

            Return obj
        End Function

        ''' <summary>
        ''' Reads the same attribute names as FromXml, but through the supplied
        ''' WebSerializableObject's WithDefault helpers, and reads the enums by their type instead
        ''' of casting an integer; ImportFromXml passes its serializer in here.
        ''' </summary>
        Public Shared Function FromXmlWithDefault(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByRef webSerializableObject As WebSerializableObject) As WebPartAreaSideDesign
            If currentElement.Name <> GetType(WebPartAreaSideDesign).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebPartAreaSideDesign).Name, currentElement.Name))

            Dim obj As New WebPartAreaSideDesign(provider)

            obj.WebPartAreaSideDesignId = webSerializableObject.GetIntegerWithDefault(currentElement, "webPartAreaSideDesignId")
            obj.WebPartAreaDesignId = webSerializableObject.GetIntegerWithDefault(currentElement, "webPartAreaDesignId")
            obj.SideType = CType(webSerializableObject.GetEnumValueWithDefault(currentElement, "sideType", GetType(SideType)), SideType)
            obj.Margin = webSerializableObject.GetIntegerWithDefault(currentElement, "margin")
            obj.BorderStyle = CType(webSerializableObject.GetEnumValueWithDefault(currentElement, "borderStyle", GetType(BorderStyle)), BorderStyle)
            obj.BorderSize = webSerializableObject.GetIntegerWithDefault(currentElement, "borderSize")
            obj.BorderColor = webSerializableObject.GetColorWithDefault(currentElement, "borderColor")
            obj.Padding = webSerializableObject.GetIntegerWithDefault(currentElement, "padding")
            obj.HorizontalCorner = webSerializableObject.GetIntegerWithDefault(currentElement, "horizontalCorner")
            obj.VerticalCorner = webSerializableObject.GetIntegerWithDefault(currentElement, "verticalCorner")
            obj.BorderColorTypeId = webSerializableObject.GetIntegerWithDefault(currentElement, "borderColorTypeId")
            obj.BorderColorVariant = webSerializableObject.GetIntegerWithDefault(currentElement, "borderColorVariant")
            obj.BorderColorGuid = webSerializableObject.GetGuidWithDefault(currentElement, "borderColorGuid")

            Return obj
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, ByVal WebPartAreaSideDesignId As Integer) As WebPartAreaSideDesign
            ' Order matters: an id of 0 returns Nothing before the provider is checked, so a null
            ' provider with id 0 returns Nothing instead of throwing, while an id such as -3 with
            ' a provider throws ArgumentOutOfRangeException.
            If WebPartAreaSideDesignId = 0 Then Return Nothing
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If WebPartAreaSideDesignId <= 0 Then Throw New ArgumentOutOfRangeException("WebPartAreaSideDesignId", WebPartAreaSideDesignId, "The parameter have a value above 0")

            Dim p As WebPartAreaSideDesign = provider.WebPartAreaSideDesign.LoadById(WebPartAreaSideDesignId)

            Return p
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebPartAreaSideDesign)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.WebPartAreaSideDesign.LoadAll()
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, ByVal WebPartAreaSideDesignId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.WebPartAreaSideDesign.Delete(WebPartAreaSideDesignId)
        End Sub

        Public Sub Delete()
            Me.Provider.WebPartAreaSideDesign.Delete(WebPartAreaSideDesignId)

            ' Nothing is 0 for an Integer, so after deleting, the instance no longer refers to the
            ' removed row, and passing this id to LoadById returns Nothing.
            WebPartAreaSideDesignId = Nothing
        End Sub

        Public Function ExportToXml(ByVal provider As Provider, ByVal currentXmlDocument As Xml.XmlDocument) As String
            ' This element is created from the caller's document but never appended to it; only
            ' the OuterXml text of ToXml's result is returned.
            Dim currentElement As System.Xml.XmlElement = currentXmlDocument.CreateElement("WebPartAreaSideDesign")

            Dim workElement As System.Xml.XmlElement = ToXml(currentElement)

            ' Zero the row references: both design ids and borderColorTypeId become "0", while
            ' borderColorGuid and the style values stay as ToXml wrote them.
            If workElement.HasAttribute("webPartAreaSideDesignId") Then workElement.Attributes("webPartAreaSideDesignId").Value = "0"
            If workElement.HasAttribute("webPartAreaDesignId") Then workElement.Attributes("webPartAreaDesignId").Value = "0"
            If workElement.HasAttribute("borderColorTypeId") Then workElement.Attributes("borderColorTypeId").Value = "0"

            Return workElement.OuterXml
        End Function

        Public Shared Function ImportFromXml(ByVal provider As Provider, ByVal webPartAreaSideDesignXmlString As String, ByVal saveOperation As Boolean, ByRef webSerializableObject As WebSerializableObject) As WebPartAreaSideDesign
            Dim xmlDocument As New System.Xml.XmlDocument()
            ' With XmlResolver set to Nothing, LoadXml does not fetch external resources named in
            ' the text.
            xmlDocument.XmlResolver = Nothing
            xmlDocument.LoadXml(webPartAreaSideDesignXmlString)
            Dim currentElement As System.Xml.XmlElement = xmlDocument.DocumentElement

            Dim sideDesign As WebPartAreaSideDesign = FromXmlWithDefault(provider, currentElement, webSerializableObject)
            ' When saveOperation is False, both ids are cleared to 0, so the result refers to no
            ' stored row or parent area design; when True, they keep what the XML held, which is
            ' "0" for text produced by ExportToXml.
            If Not saveOperation Then
                sideDesign.WebPartAreaSideDesignId = Nothing
                sideDesign.WebPartAreaDesignId = Nothing
            End If

            Return sideDesign
        End Function

        Public Shared Function Save(ByVal provider As Provider, ByVal WebPartAreaSideDesign As WebPartAreaSideDesign) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.WebPartAreaSideDesign.Save(WebPartAreaSideDesign)
        End Function

        Public Sub Save()
            ' Keeps the id the provider returns, so a new instance carries its assigned id after
            ' the call and the instance Delete then targets it.
            WebPartAreaSideDesignId = Me.Provider.WebPartAreaSideDesign.Save(Me)
        End Sub

        Public Shared Function LoadByWebPartAreaDesignId(ByVal provider As Provider, webPartAreaDesignId As Integer) As GartaNiaObjectList(Of WebPartAreaSideDesign)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.WebPartAreaSideDesign.LoadByWebPartAreaDesignId(webPartAreaDesignId)
        End Function

        Public Shared Function GetWebPartAreaSideDesignObject(ByRef provider As Provider, ByVal sideType As SideType) As WebPartAreaSideDesign
            ' Create throws ArgumentNullException for a null provider; the returned object has
            ' only SideType set, and all other values are the field defaults (Solid border,
            ' zeros).
            Dim sideDesign As WebPartAreaSideDesign = Create(provider)
            sideDesign.SideType = sideType
            Return sideDesign
        End Function

    End Class
End Namespace
