' Describes a document format: its display name, search and recent-list flags, icon id, search
' template and explorer view settings, and its allowed extensions. It reads and writes these as
' XML attributes and sends every database operation to Provider.DocumentFormat. Extensions is a
' list of link objects that is loaded from the provider the first time it is read. ExtensionList
' holds the extension objects themselves, and it is the list that travels through XML. That list
' is filled either by FromXml or by FillExtensionList, which copies it from Extensions. The icon
' is also loaded on the first read, and only when DocumentFormatIconId is above zero.
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNia.Fundamentals.Model.Icon

Namespace Model

    ''' <summary>
    ''' Represents a format for a document.
    ''' </summary>
    Public Class DocumentFormat : Inherits GartaNiaObject
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
#Region "enum je"
        ''' <summary>
        ''' Every value is negative, so none of them passes the "above zero" test that
        ''' DocumentFormatIcon needs before it loads an icon by id.
        ''' </summary>
        Public Enum DefaultSearchTemplateIcon As Integer
            Office = -1
            Word = -2
            Excel = -3
            PowerPoint = -4
            PDF = -5
            Email = -6
        End Enum
#End Region
#Region "Properties"
        Private _DocumentFormatId As Integer
        Public Property DocumentFormatId() As Integer
            Get
                Return _DocumentFormatId
            End Get
            Set(ByVal value As Integer)
                _DocumentFormatId = value
            End Set
        End Property

        Public Const DisplayNameMaxLength As Integer = 50
        Private _DisplayName As String
        Public Property DisplayName() As String
            Get
                Return _DisplayName
            End Get
            Set(ByVal value As String)
                _DisplayName = value
            End Set
        End Property

        Private _ShowInSearchFilter As Boolean
        Public Property ShowInSearchFilter() As Boolean
            Get
                Return _ShowInSearchFilter
            End Get
            Set(ByVal value As Boolean)
                _ShowInSearchFilter = value
            End Set
        End Property

        Private _ShowOnMRU As Boolean
        Public Property ShowOnMRU() As Boolean
            Get
                Return _ShowOnMRU
            End Get
            Set(ByVal value As Boolean)
                _ShowOnMRU = value
            End Set
        End Property

        ''' <summary>
        ''' Holds link objects, which are separate from ExtensionList. If the provider returns
        ''' Nothing, the field stays Nothing and every later read asks the provider again. Setting
        ''' the property to Nothing makes the next read reload from the provider.
        ''' </summary>
        Private _Extensions As GartaNiaObjectList(Of DocumentFormatExtension)
        Public Property Extensions() As GartaNiaObjectList(Of DocumentFormatExtension)
            Get
                ' The first read calls Provider.DocumentFormatExtension.LoadByFormat(Me), so
                ' reading this property can hit the database. That includes the reads inside Clone
                ' and FillExtensionList.
                If _Extensions Is Nothing Then
                    _Extensions = Provider.DocumentFormatExtension.LoadByFormat(Me)
                End If
                Return _Extensions
            End Get
            Set(ByVal value As GartaNiaObjectList(Of DocumentFormatExtension))
                _Extensions = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing loads this list on demand. It stays Nothing until FromXml or FillExtensionList
        ''' assigns it, or until a caller sets it. ToXml writes it only when it holds at least one
        ''' item.
        ''' </summary>
        Private _ExtensionList As GartaNiaObjectList(Of DocumentExtension)
        Public Property ExtensionList() As GartaNiaObjectList(Of DocumentExtension)
            Get
                Return _ExtensionList
            End Get
            Set(ByVal value As GartaNiaObjectList(Of DocumentExtension))
                _ExtensionList = value
            End Set
        End Property

        ''' <summary>
        ''' Zero is the default and means no icon: DocumentFormatIcon returns Nothing for this value
        ''' and for any negative value.
        ''' </summary>
        Private _DocumentFormatIconId As Integer = 0
        Public Property DocumentFormatIconId() As Integer
            Get
                Return _DocumentFormatIconId
            End Get
            Set(ByVal value As Integer)
                _DocumentFormatIconId = value
            End Set
        End Property

        ''' <summary>
        ''' Once cached, the icon is never refreshed. Changing DocumentFormatIconId after the first
        ''' read still returns the icon loaded for the old id.
        ''' </summary>
        Private _DocumentFormatIcon As Icon.Icon
        Public ReadOnly Property DocumentFormatIcon() As Icon.Icon
            Get
                ' Example: id 7 with nothing cached calls LoadById for 7. If that returns Nothing,
                ' a fresh icon from Icon.Create is cached instead, so later reads return that
                ' fresh icon and do not query again. The TryCast gives Nothing when Provider is
                ' not the database provider type.
                If _DocumentFormatIcon Is Nothing AndAlso DocumentFormatIconId > 0 Then
                    _DocumentFormatIcon = Icon.Icon.LoadById(TryCast(Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider), DocumentFormatIconId, True)
                    If _DocumentFormatIcon Is Nothing Then
                        _DocumentFormatIcon = Icon.Icon.Create(Provider)
                    End If
                End If
                Return _DocumentFormatIcon
            End Get
        End Property

        Private _SearchTemplate As Integer
        Public Property SearchTemplate() As Integer
            Get
                Return _SearchTemplate
            End Get
            Set(ByVal value As Integer)
                _SearchTemplate = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as String.Empty. Neither ToXml nor FromXml carries this value, so it is lost in
        ''' an XML round trip.
        ''' </summary>
        Private _SearchTemplateName As String = String.Empty
        Public Property SearchTemplateName() As String
            Get
                Return _SearchTemplateName
            End Get
            Set(ByVal value As String)
                _SearchTemplateName = value
            End Set
        End Property


        Private _ExplorerViewToUseInSearch As Integer
        Public Property ExplorerViewToUseInSearch() As Integer
            Get
                Return _ExplorerViewToUseInSearch
            End Get
            Set(ByVal value As Integer)
                _ExplorerViewToUseInSearch = value
            End Set
        End Property

        ''' <summary>
        ''' Like SearchTemplateName, this is not written or read by the XML methods.
        ''' </summary>
        Private _ExplorerViewToUseInSearchName As String
        Public Property ExplorerViewToUseInSearchName() As String
            Get
                Return _ExplorerViewToUseInSearchName
            End Get
            Set(ByVal value As String)
                _ExplorerViewToUseInSearchName = value
            End Set
        End Property
#End Region
#Region "XML methods"
        ''' <summary>
        ''' The element itself must be the DocumentFormat element. The id, display name and search
        ''' filter flag are read every time. The other settings are read only when their attribute
        ''' exists; otherwise they keep their defaults of 0 or False. This parsing is repeated in
        ''' the named overload below, so a new attribute must be added to both.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As DocumentFormat
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' The expected tag is the class name, so renaming the class changes the XML this
            ' method accepts.
            If Not currentElement.Name = GetType(DocumentFormat).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentFormat).Name, currentElement.Name))
            End If

            Dim result As New Model.DocumentFormat(provider)
            result.DocumentFormatId = GetInteger(currentElement, "documentFormatId")
            result.DisplayName = GetString(currentElement, "displayName")
            result.ShowInSearchFilter = GetBoolean(currentElement, "showInSearchFilter")
            ' Example: an element with no documentFormatIconId attribute leaves the id at 0, and
            ' DocumentFormatIcon then returns Nothing.
            If currentElement.HasAttribute("documentFormatIconId") Then
                result.DocumentFormatIconId = GetInteger(currentElement, "documentFormatIconId")
            End If
            If currentElement.HasAttribute("searchTemplate") Then
                result.SearchTemplate = GetInteger(currentElement, "searchTemplate")
            End If
            If currentElement.HasAttribute("explorerViewToUseInSearch") Then
                result.ExplorerViewToUseInSearch = GetInteger(currentElement, "explorerViewToUseInSearch")
            End If
            If currentElement.HasAttribute("showOnMRU") Then
                result.ShowOnMRU = GetBoolean(currentElement, "showOnMRU")
            End If

            ' The indexer finds the first child element with this name. When there is none, an
            ' empty list is assigned, so ExtensionList is never Nothing after parsing.
            If currentElement("extensionList") IsNot Nothing Then
                result.ExtensionList = GartaNiaObjectList(Of DocumentExtension).FromXml(provider.DocumentExtension, currentElement, "extensionList")
            Else
                result.ExtensionList = New GartaNiaObjectList(Of DocumentExtension)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Scans only the direct children of parentElement and returns the first XmlElement whose
        ''' name matches. Returns Nothing when there are no children or no match. The tag name is
        ''' not checked against the class name, because the caller chooses the name. This is the
        ''' reader for the element that ToXml(parentElement, name) writes.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As DocumentFormat
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If parentElement.HasChildNodes Then
                Dim currentElement As System.Xml.XmlElement
                For Each currentNode As System.Xml.XmlNode In parentElement.ChildNodes
                    If currentNode.Name = name Then
                        ' The name test also matches non-element nodes. Those fail this cast and
                        ' are skipped, and the scan goes on to the next child.
                        currentElement = TryCast(currentNode, System.Xml.XmlElement)
                        If currentElement IsNot Nothing Then
                            Dim result As New Model.DocumentFormat(provider)
                            result.DocumentFormatId = GetInteger(currentElement, "documentFormatId")
                            result.DisplayName = GetString(currentElement, "displayName")
                            result.ShowInSearchFilter = GetBoolean(currentElement, "showInSearchFilter")
                            If currentElement.HasAttribute("documentFormatIconId") Then
                                result.DocumentFormatIconId = GetInteger(currentElement, "documentFormatIconId")
                            End If
                            If currentElement.HasAttribute("searchTemplate") Then
                                result.SearchTemplate = GetInteger(currentElement, "searchTemplate")
                            End If
                            If currentElement.HasAttribute("explorerViewToUseInSearch") Then
                                result.ExplorerViewToUseInSearch = GetInteger(currentElement, "explorerViewToUseInSearch")
                            End If
                            If currentElement.HasAttribute("showOnMRU") Then
                                result.ShowOnMRU = GetBoolean(currentElement, "showOnMRU")
                            End If
                            If currentElement("extensionList") IsNot Nothing Then
                                result.ExtensionList = GartaNiaObjectList(Of DocumentExtension).FromXml(provider.DocumentExtension, currentElement, "extensionList")
                            Else
                                result.ExtensionList = New GartaNiaObjectList(Of DocumentExtension)
                            End If
                            Return result
                        End If
                    End If
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds on the element from the base ToXml. All seven attributes are written even when
        ''' they are zero or False, so FromXml restores them exactly. The extension list is left out
        ''' when it is empty. FromXml turns a missing list back into an empty list, so the round
        ''' trip still matches.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim result As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(result, "documentFormatId", DocumentFormatId)
            SetAttribute(result, "displayName", DisplayName)
            SetAttribute(result, "showInSearchFilter", ShowInSearchFilter)
            SetAttribute(result, "searchTemplate", SearchTemplate)
            SetAttribute(result, "documentFormatIconId", DocumentFormatIconId)
            SetAttribute(result, "explorerViewToUseInSearch", ExplorerViewToUseInSearch)
            SetAttribute(result, "showOnMRU", ShowOnMRU)
            If (ExtensionList IsNot Nothing) AndAlso (ExtensionList.Count > 0) Then
                ExtensionList.ToXml(result, "extensionList")
            End If
            Return result
        End Function

        ''' <summary>
        ''' Writes the same attributes as the override, but on a new element whose name the caller
        ''' chooses, and appends it to parentElement. DocumentFormatExtension.ToXml uses this with
        ''' "documentFormat", and it is read back by the named FromXml overload. Keep the attribute
        ''' sets of the two writers in step.
        ''' </summary>
        Public Overloads Sub ToXml(ByVal parentElement As System.Xml.XmlElement, ByVal name As String)
            Dim currentElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(name)
            SetAttribute(currentElement, "documentFormatId", DocumentFormatId)
            SetAttribute(currentElement, "displayName", DisplayName)
            SetAttribute(currentElement, "showInSearchFilter", ShowInSearchFilter)
            SetAttribute(currentElement, "searchTemplate", SearchTemplate)
            SetAttribute(currentElement, "documentFormatIconId", DocumentFormatIconId)
            SetAttribute(currentElement, "explorerViewToUseInSearch", ExplorerViewToUseInSearch)
            SetAttribute(currentElement, "showOnMRU", ShowOnMRU)
            If (ExtensionList IsNot Nothing) AndAlso (ExtensionList.Count > 0) Then
                ExtensionList.ToXml(currentElement, "extensionList")
            End If
            parentElement.AppendChild(currentElement)
        End Sub

#End Region
#Region "Database related methods"

        ''' <summary>
        ''' Returns whatever integer Provider.DocumentFormat.Save gives back for this object.
        ''' </summary>
        Public Function Save() As Integer
            Return Provider.DocumentFormat.Save(Me)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, ByVal documentFormatId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.DocumentFormat.Delete(documentFormatId)
        End Sub

        ''' <summary>
        ''' Deletes by the current DocumentFormatId. It throws when this object has no provider.
        ''' </summary>
        Public Sub Delete()
            If Provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Provider.DocumentFormat.Delete(DocumentFormatId)
        End Sub

        Public Shared Function InUse(ByVal provider As Provider, ByVal displayName As String) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.DocumentFormat.InUse(displayName)
        End Function

        ''' <summary>
        ''' Passes the id and the name together to the provider's ChekName. The instance overload
        ''' passes this object's current values.
        ''' </summary>
        Public Shared Function CheckName(ByVal provider As Provider, ByVal documentFormatId As Integer, ByVal displayName As String) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.DocumentFormat.ChekName(documentFormatId, displayName)
        End Function

        Public Function CheckName() As Boolean
            If Provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return Provider.DocumentFormat.ChekName(DocumentFormatId, DisplayName)
        End Function

        ''' <summary>
        ''' Same as LoadAll(provider, False): the provider is told not to load extensions.
        ''' </summary>
        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of DocumentFormat)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.DocumentFormat.LoadAll(False)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider, ByVal loadExtensions As Boolean) As GartaNiaObjectList(Of DocumentFormat)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.DocumentFormat.LoadAll(loadExtensions)
        End Function

        ''' <summary>
        ''' The checks run in this order on purpose. Id 0 returns Nothing before the provider is
        ''' checked, so LoadById(Nothing, 0) gives Nothing rather than an exception. A negative id,
        ''' such as -3, throws ArgumentOutOfRangeException. Only positive ids reach the provider.
        ''' </summary>
        Public Shared Function LoadById(ByVal provider As Provider, ByVal documentFormatId As Integer) As DocumentFormat
            If documentFormatId = 0 Then
                Return Nothing
            End If
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If documentFormatId <= 0 Then
                Throw New ArgumentOutOfRangeException("documentFormatId", documentFormatId, "The parameter have a value above 0")
            End If
            Return provider.DocumentFormat.LoadById(documentFormatId)
        End Function

        ''' <summary>
        ''' When cloneLinkedObjects is True, the clone gets a new list that holds a clone of each
        ''' extension link. Reading Extensions here can first trigger the lazy load from the
        ''' provider. When it is False, the linked extensions are left as the base Clone produced
        ''' them.
        ''' </summary>
        Public Overloads Function Clone(Optional ByVal cloneLinkedObjects As Boolean = False) As DocumentFormat
            Dim result As DocumentFormat = DirectCast(MyBase.Clone, DocumentFormat)
            If cloneLinkedObjects Then
                result.Extensions = New GartaNiaObjectList(Of DocumentFormatExtension)
                For Each currentDocumentFormatExtension As DocumentFormatExtension In Extensions
                    result.Extensions.Add(currentDocumentFormatExtension.Clone)
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Replaces any existing ExtensionList with the Extension of each link, in the order of
        ''' Extensions. Reading Extensions may load the links from the provider first.
        ''' </summary>
        Public Sub FillExtensionList()
            ExtensionList = New GartaNiaObjectList(Of DocumentExtension)
            For Each currentDocumentFormatExtension As DocumentFormatExtension In Extensions
                ExtensionList.Add(currentDocumentFormatExtension.Extension)
            Next
        End Sub

        ''' <summary>
        ''' Gives code outside the assembly a way to construct this class, since the constructor is
        ''' Friend. It rejects a null provider.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As DocumentFormat
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New DocumentFormat(provider)
        End Function

        ''' <summary>
        ''' Does nothing, so a cached Extensions list and a cached icon stay as they are.
        ''' </summary>
        Public Overrides Sub Reload()
            ' no operation
        End Sub
#End Region
    End Class

End Namespace
