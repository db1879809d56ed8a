Namespace Model.Providers
    ''' <summary>
    ''' This is a base class for all providers dependent on the specific storage location they represent.
    ''' This allows the same methodology to be used in different storage locations, each location providing the function in its own way.
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class ProviderBase(Of O)
        Inherits ProviderBaseClass

        ''' <summary>
        ''' Set once in the constructor and exposed read-only; subclasses pass it into the model's
        ''' FromXml.
        ''' </summary>
        Private _Provider As Provider

        ''' <summary>
        ''' Filled lazily by CacheProvider; stays Nothing while no matching cache provider is found.
        ''' </summary>
        Private _CacheProvider As ProviderBase(Of O)

        ''' <summary>
        ''' Protected Friend, so only subclasses and code in the same assembly can construct it.
        ''' </summary>
        Protected Friend Sub New(ByVal provider As Provider)
            Me._Provider = provider
        End Sub

        Public ReadOnly Property Provider() As Provider
            Get
                Return _Provider
            End Get
        End Property

        ''' <summary>
        ''' Process-wide shared providers, independent of the Provider given to this instance.
        ''' </summary>
        Protected ReadOnly Property SharedOfflineProvider() As Provider
            Get
                Return Model.Provider.SharedOfflineProvider
            End Get
        End Property

        Protected ReadOnly Property SharedOnlineProvider() As Provider
            Get
                Return Model.Provider.SharedOnlineProvider
            End Get
        End Property

        Public ReadOnly Property CacheProvider() As ProviderBase(Of O)
            Get
                ' Only a found result is stored, so while no cache provider matches, every read
                ' repeats the lookup.
                If _CacheProvider Is Nothing Then
                    Dim co As ProviderBaseClass = Model.Provider.GetCacheProviderByNodeType(NodeType)
                    ' A provider registered for this NodeType but built for another object type is
                    ' ignored, leaving Nothing.
                    If co IsNot Nothing AndAlso TypeOf co Is ProviderBase(Of O) Then
                        _CacheProvider = DirectCast(co, ProviderBase(Of O))
                    End If
                End If
                Return _CacheProvider
            End Get
        End Property

        Public ReadOnly Property CacheExists() As Boolean
            Get
                ' False when no cache provider matches; otherwise the cache provider decides.
                If CacheProvider IsNot Nothing Then
                    Return CacheProvider.IsOfflineExists()
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' This function must be overrided in inherited class. 
        ''' The inherited class is completely dependent on its implementation and property order in the XMLElement.
        ''' <para>Given an xml element parameter, the function will sychronize that element with the persistence storage inherited class represent.</para>
        ''' <para>The return element can either be equal to the parameter or replaced with a new persistent element.</para>
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Function FromXml(ByVal currentElement As System.Xml.XmlElement) As O
            ' The element name must equal the simple type name of O, without namespace; for O =
            ' Model.Permission.Role the element must be <Role>.
            If currentElement.Name <> GetType(O).Name Then Throw New Exception(String.Format("The object {0} was called with a xml element that was not valid", Me.GetType.Name))
            Dim result As O
            ' Some code overridden in the subclass
            Return result
        End Function

        ''' <summary>
        ''' An alternative option to pre-load some of the objects properties with less code if the objects properties reside in the root(cpr, name, etc.)
        ''' </summary>
        ''' <param name="currentElement">The XmlElement containing the data for the object to be created</param>
        ''' <returns>A created object of the type needing initialization, but it will only have some properties pre-loaded</returns>
        ''' <remarks></remarks>
        Public Overridable Function FromXml_Basic(currentElement As System.Xml.XmlElement) As O
            If currentElement.Name <> GetType(O).Name Then Throw New Exception(String.Format("The object {0} was called with a xml element that was not valid", Me.GetType.Name))
            Dim result As O
            ' Some code overridden in the subclass
            Return result
        End Function

        ''' <summary>
        ''' The default ignores version and reads the element as ordinary XML.
        ''' </summary>
        Public Overridable Function FromUserFriendlyXml(ByVal currentElement As System.Xml.XmlElement, version As String) As O
            Return FromXml(currentElement)
        End Function

        ''' <summary>
        ''' This function must be overrided in inherited class. 
        ''' The inherited class is completely dependent on its implementation and property order in the XMLElement.
        ''' <para>Given an object, the function will sychronize the parameter object with the persistent storage inherited class represent.</para>
        ''' <para>The parent element parameter represent the storage location, the function will add the object information to the location. The function does not save.</para>
        ''' <para>The return element will contain the objects information in the persisence storage.</para>
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Function ToXml(ByVal [object] As O, ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' Uses the same simple type name that FromXml checks, so output of ToXml passes that
            ' check.
            Dim currentElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(GetType(O).Name)
            parentElement.AppendChild(currentElement)
            Return currentElement
        End Function

        Public Function ToXmlString([object] As O) As String
            ' For O = Role this gives "<object><Role>...</Role></object>".
            Return ToXmlDocument([object]).OuterXml
        End Function

        Public Function FromXmlString(xml As String) As O
            Dim xmlDocument As Xml.XmlDocument = New Xml.XmlDocument
            ' LoadXml throws XmlException on malformed text; nothing is caught here.
            xmlDocument.LoadXml(xml)
            Return FromXmlDocument(xmlDocument)
        End Function

        Public Function FromUserFriendlyXmlString(xml As String, version As String) As O
            Dim xmlDocument As Xml.XmlDocument = New Xml.XmlDocument
            xmlDocument.LoadXml(xml)
            Return FromUserFriendlyXmlDocument(xmlDocument, version)
        End Function

        Public Overridable Function ToXmlDocument([object] As O) As Xml.XmlDocument
            Dim xmlDocument As Xml.XmlDocument = New Xml.XmlDocument
            ' Fixed wrapper root "object"; the FromXmlDocument members read from beneath it, so
            ' the two names must stay in step.
            Dim parentElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            xmlDocument.AppendChild(parentElement)
            ToXml([object], parentElement)
            Return xmlDocument
        End Function

        Public Overridable Function FromXmlDocument(xmlDocument As Xml.XmlDocument) As O
            ' Only the first element under the root is read and further siblings are ignored;
            ' without such an element currentElement is Nothing.
            Dim currentElement = TryCast(xmlDocument.SelectSingleNode("/object/*"), System.Xml.XmlElement)
            Return FromXml(currentElement)
        End Function

        Public Overridable Function FromUserFriendlyXmlDocument(xmlDocument As Xml.XmlDocument, version As String) As O
            Dim currentElement = TryCast(xmlDocument.SelectSingleNode("/object/*"), System.Xml.XmlElement)
            Return FromUserFriendlyXml(currentElement, version)
        End Function

        Public Overridable Function ListFromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNiaObjectList(Of O)
            ' The default list name is the type name plus "List", e.g. "RoleList", matching what
            ' ListToXml writes.
            Return ListFromXml(currentElement, GetType(O).Name & "List")
        End Function

        Public Overridable Function ListFromXml(ByVal currentElement As System.Xml.XmlElement, ByVal name As String) As GartaNiaObjectList(Of O)
            Dim list As GartaNiaObjectList(Of O) = New GartaNiaObjectList(Of O)
            ' A mismatched name yields an empty list rather than an exception, unlike FromXml.
            If currentElement.Name = name Then
                ' Every child must be an element because the loop variable is typed XmlElement;
                ' each child then goes through FromXml.
                For Each c As System.Xml.XmlElement In currentElement.ChildNodes
                    list.Add(FromXml(c))
                Next
            End If
            Return list
        End Function

        Public Overridable Function ListToXml(ByVal list As GartaNiaObjectList(Of O), ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' One wrapper element with one child per item in list order; an empty list gives an
            ' empty wrapper.
            Dim currentElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(GetType(O).Name & "List")
            parentElement.AppendChild(currentElement)
            For Each item As O In list
                ToXml(item, currentElement)
            Next
            Return currentElement
        End Function

        Public Function ListToXmlString(list As GartaNiaObjectList(Of O)) As String
            Return ListToXmlDocument(list).OuterXml
        End Function

        Public Function ListFromXmlString(xml As String) As GartaNiaObjectList(Of O)
            Dim xmlDocument As Xml.XmlDocument = New Xml.XmlDocument
            xmlDocument.LoadXml(xml)
            Return ListFromXmlDocument(xmlDocument)
        End Function

        Public Overridable Function ListToXmlDocument(list As GartaNiaObjectList(Of O)) As Xml.XmlDocument
            Dim xmlDocument As Xml.XmlDocument = New Xml.XmlDocument
            Dim parentElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            xmlDocument.AppendChild(parentElement)
            ListToXml(list, parentElement)
            Return xmlDocument
        End Function

        Public Overridable Function ListFromXmlDocument(xmlDocument As Xml.XmlDocument) As GartaNiaObjectList(Of O)
            ' Reads with the default list name, so a list written under a custom name comes back
            ' empty.
            Dim currentElement = TryCast(xmlDocument.SelectSingleNode("/object/*"), System.Xml.XmlElement)
            Return ListFromXml(currentElement)
        End Function

    End Class
End Namespace
