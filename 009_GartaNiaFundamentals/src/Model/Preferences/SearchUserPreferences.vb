' Holds one user's saved search settings and turns them into and out of an XML string kept in the
' inherited Xml property. PackXml writes every setting as attributes and child nodes of an element
' named after the runtime type, inside an object element. UnPackXml reads them back from Xml, so
' Xml must be set first. The shared Create and LoadByUserId functions build or fetch instances
' through a Provider. LoadLocationHistory gathers start locations from a list of them, and
' ToSummaryArray turns one into labelled pairs for display. A second class holds one
' location-history entry and accepts only four node types.
Imports System.Text
Imports System.Xml
Imports GartaNia.Fundamentals.CodeDom
Imports GartaNia.Fundamentals.Model.SearchFilter

Namespace Model.Preferences
    ''' <summary>
    ''' Id, UserId, Xml, Provider, Type and SetAttribute are used through Me but not declared here,
    ''' so they come from UserPreferences.
    ''' </summary>
    Public Class SearchUserPreferences
        Inherits UserPreferences

#Region " Property Storage "

        ''' <summary>
        ''' Like the other enum fields, it is packed as its integer value and cast back from that
        ''' integer on unpack.
        ''' </summary>
        Private _ItemsPerPage As Enums.SearchItemsPerPage
        Private _Phonetic As Boolean
        Private _SearchSynonyms As Boolean
        Private _SearchFiles As Boolean
        Private _SearchDocuments As Boolean
        Private _SearchFileFolders As Boolean
        Private _SearchOuFolders As Boolean
        ''' <summary>
        ''' The three text terms start as empty strings, so ToSummaryArray's IsNullOrEmpty checks
        ''' skip them until they are set.
        ''' </summary>
        Private _SearchText As String = String.Empty
        Private _SearchTitle As String = String.Empty
        Private _SearchDescription As String = String.Empty
        Private _StartInNodeId As Integer
        Private _StartInNodeType As Enums.NodeType
        Private _Sorting As Enums.SearchSorting
        ''' <summary>
        ''' Not written by PackXml; only the inherited UserId is stored in the XML.
        ''' </summary>
        Private _User As Users.UserInformation
        Private _LookInFileNotes As Boolean
        Private _LookInDocumentNotes As Boolean
        Private _ProfileDocumentId As Integer
        ''' <summary>
        ''' Only the keys are read in this file, by PackXml, SearchFilterRemovable and
        ''' ToSummaryArray; the Boolean values are passed whole to the serializer. The field starts
        ''' as an empty dictionary, but Clear and UnPackXml can leave it Nothing, so every reader
        ''' checks for Nothing first.
        ''' </summary>
        Private _SearchFilters As GartaNiaDictionary(Of SearchFilterItem, Boolean)

        ''' <summary>
        ''' A lookup from filter name to that filter's Removable flag. It stays Nothing until the
        ''' first SearchFilterRemovable read and is filled only then, so it reflects SearchFilters
        ''' as they stood at that moment.
        ''' </summary>
        Private _SearchFilterRemovable As GartaNiaDictionary(Of String, Boolean)

        Private _TitleAdvancedSearch As AdvancedSearch
        Private _DescriptionAdvancedSearch As AdvancedSearch
        Private _TextAdvancedSearch As AdvancedSearch
        Private _UseDetailedSearch As Boolean
        ''' <summary>
        ''' Still packed and unpacked so stored XML keeps the value, even though the property is
        ''' marked obsolete.
        ''' </summary>
        Private _SearchResultViewId As Integer
        Private _ExplorerViewId As Integer

        ''' <summary>
        ''' The three format strings start as Nothing, and UnPackXml changes them only when the
        ''' matching attribute is present.
        ''' </summary>
        Private _DateFormat As String
        Private _TimeFormat As String
        Private _Culture As String

        Private _SearchDrafts As Boolean

        ''' <summary>
        ''' The same value that Clear restores; UnPackXml keeps it when the XML has no
        ''' searchCriteriaType attribute.
        ''' </summary>
        Private _SearchCriteriaType As Enums.SearchCriteriaType = Enums.SearchCriteriaType.CommonSearchTemplate
        Private _NumberOfSearchResults As Enums.SearchResultNumber

#End Region

        ''' <summary>
        ''' Friend, so code outside the assembly goes through Create, which rejects a null provider
        ''' before this runs.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)

            ' Marks the instance as the search kind, the same kind LoadByUserId requests from the
            ' provider.
            Me.Type = UserPreferencesEnum.SearchPreferences

            ' Starts with an empty dictionary rather than Nothing, so a new instance packs an
            ' empty searchFilters node.
            Me._SearchFilters = New GartaNiaDictionary(Of SearchFilterItem, Boolean)
        End Sub

        ''' <summary>
        ''' Resets only what describes the query itself. ItemsPerPage, Phonetic, SearchSynonyms,
        ''' Sorting, StartInNodeType, the view ids, the formats, SearchDrafts and
        ''' NumberOfSearchResults keep their values. Passing False for clearFilters keeps the
        ''' current SearchFilters.
        ''' </summary>
        Public Sub Clear(Optional ByVal clearFilters As Boolean = True)
            ' With all four kind flags False, the *Effective properties report every kind as
            ' searched.
            Me.SearchFiles = False
            Me.SearchDocuments = False
            Me.SearchFileFolders = False
            Me.SearchOuFolders = False

            Me.SearchText = String.Empty
            Me.SearchTitle = String.Empty
            Me.SearchDescription = String.Empty

            Me.StartInNodeId = 0

            ' This sets SearchFilters to Nothing, not to an empty dictionary, so PackXml will then
            ' write no searchFilters node at all.
            If clearFilters Then Me.SearchFilters = Nothing
            Me.TitleAdvancedSearch = Nothing
            Me.TextAdvancedSearch = Nothing
            Me.DescriptionAdvancedSearch = Nothing

            Me.ProfileDocumentId = 0
            Me.SearchCriteriaType = Enums.SearchCriteriaType.CommonSearchTemplate
        End Sub

#Region " Property Definitions "

        Public Property ItemsPerPage() As Enums.SearchItemsPerPage
            Get
                Return _ItemsPerPage
            End Get
            Set(ByVal value As Enums.SearchItemsPerPage)
                _ItemsPerPage = value
            End Set
        End Property

        Public Property Phonetic() As Boolean
            Get
                Return _Phonetic
            End Get
            Set(ByVal value As Boolean)
                _Phonetic = value
            End Set
        End Property

        Public Property SearchSynonyms() As Boolean
            Get
                Return _SearchSynonyms
            End Get
            Set(ByVal value As Boolean)
                _SearchSynonyms = value
            End Set
        End Property

        Public Property SearchFiles() As Boolean
            Get
                Return _SearchFiles
            End Get
            Set(ByVal value As Boolean)
                _SearchFiles = value
            End Set
        End Property

        ''' <summary>
        ''' True when the flag is set, or when none of the four kind flags is set, since choosing
        ''' nothing means searching everything. Example: with only SearchDocuments True, this
        ''' returns False and SearchDocumentsEffective returns True. With all four False, all four
        ''' Effective properties return True.
        ''' </summary>
        Public ReadOnly Property SearchFilesEffective() As Boolean
            Get
                Return _SearchFiles OrElse ((_SearchDocuments = False) AndAlso (_SearchFiles = False) AndAlso (_SearchFileFolders = False) AndAlso (_SearchOuFolders = False))
            End Get
        End Property

        Public Property SearchDocuments() As Boolean
            Get
                Return _SearchDocuments
            End Get
            Set(ByVal value As Boolean)
                _SearchDocuments = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same rule as SearchFilesEffective: true when its own flag is set or when
        ''' none of the four flags is set.
        ''' </summary>
        Public ReadOnly Property SearchDocumentsEffective() As Boolean
            Get
                Return _SearchDocuments OrElse ((_SearchDocuments = False) AndAlso (_SearchFiles = False) AndAlso (_SearchFileFolders = False) AndAlso (_SearchOuFolders = False))
            End Get
        End Property

        Public Property SearchFileFolders() As Boolean
            Get
                Return _SearchFileFolders
            End Get
            Set(ByVal value As Boolean)
                _SearchFileFolders = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same rule: true when its own flag is set or when none of the four flags is
        ''' set.
        ''' </summary>
        Public ReadOnly Property SearchFileFoldersEffective() As Boolean
            Get
                Return _SearchFileFolders OrElse ((_SearchDocuments = False) AndAlso (_SearchFiles = False) AndAlso (_SearchFileFolders = False) AndAlso (_SearchOuFolders = False))
            End Get
        End Property

        Public Property SearchOuFolders() As Boolean
            Get
                Return _SearchOuFolders
            End Get
            Set(ByVal value As Boolean)
                _SearchOuFolders = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same rule: true when its own flag is set or when none of the four flags is
        ''' set.
        ''' </summary>
        Public ReadOnly Property SearchOuFoldersEffective() As Boolean
            Get
                Return _SearchOuFolders OrElse ((_SearchDocuments = False) AndAlso (_SearchFiles = False) AndAlso (_SearchFileFolders = False) AndAlso (_SearchOuFolders = False))
            End Get
        End Property

        Public Property SearchText() As String
            Get
                Return _SearchText
            End Get
            Set(ByVal value As String)
                _SearchText = value
            End Set
        End Property

        Public Property SearchTitle() As String
            Get
                Return _SearchTitle
            End Get
            Set(ByVal value As String)
                _SearchTitle = value
            End Set
        End Property

        Public Property SearchDescription() As String
            Get
                Return _SearchDescription
            End Get
            Set(ByVal value As String)
                _SearchDescription = value
            End Set
        End Property

        ''' <summary>
        ''' A value of 0 means no start location. ToSummaryArray looks the node up only when the
        ''' value is above 0, using StartInNodeType to choose the table.
        ''' </summary>
        Public Property StartInNodeId() As Integer
            Get
                Return _StartInNodeId
            End Get
            Set(ByVal value As Integer)
                _StartInNodeId = value
            End Set
        End Property

        ''' <summary>
        ''' Mainly used in user interface when presenting searched folders
        ''' </summary>
        Public Property StartInNodeType() As Enums.NodeType
            Get
                Return _StartInNodeType
            End Get
            Set(ByVal value As Enums.NodeType)
                _StartInNodeType = value
            End Set
        End Property

        Public Property Sorting() As Enums.SearchSorting
            Get
                Return _Sorting
            End Get
            Set(ByVal value As Enums.SearchSorting)
                _Sorting = value
            End Set
        End Property

        Public Property User() As Users.UserInformation
            Get
                Return _User
            End Get
            Set(ByVal value As Users.UserInformation)
                _User = value
            End Set
        End Property

        Public Property LookInFileNotes() As Boolean
            Get
                Return _LookInFileNotes
            End Get
            Set(ByVal value As Boolean)
                _LookInFileNotes = value
            End Set
        End Property

        Public Property LookInDocumentNotes() As Boolean
            Get
                Return _LookInDocumentNotes
            End Get
            Set(ByVal value As Boolean)
                _LookInDocumentNotes = value
            End Set
        End Property

        Public Property ProfileDocumentId() As Integer
            Get
                Return _ProfileDocumentId
            End Get
            Set(value As Integer)
                _ProfileDocumentId = value
            End Set
        End Property

        ''' <summary>
        ''' Replacing the dictionary does not refresh the lookup that SearchFilterRemovable has
        ''' already built.
        ''' </summary>
        Public Property SearchFilters() As GartaNiaDictionary(Of SearchFilterItem, Boolean)
            Get
                Return _SearchFilters
            End Get
            Set(value As GartaNiaDictionary(Of SearchFilterItem, Boolean))
                _SearchFilters = value
            End Set
        End Property

        ''' <summary>
        ''' Answers whether the filter with the given name may be removed. The name is matched
        ''' against each filter's runtime type name, or, for a SearchFilterMetaForms, against the
        ''' Name of the first field in its FieldDictionary. Any name not recorded returns True.
        ''' Example: if one filter's GetType.Name equals the argument and its Removable is False,
        ''' the result is False; an unknown name returns True.
        ''' </summary>
        Public ReadOnly Property SearchFilterRemovable(ByVal searchFilterClassName As String) As Boolean
            Get

                If _SearchFilterRemovable Is Nothing Then

                    _SearchFilterRemovable = New GartaNiaDictionary(Of String, Boolean)
                    If Not Me.SearchFilters Is Nothing Then

                        _SearchFilterRemovable.Clear()
                        For Each searchFilterItem As SearchFilterItem In Me.SearchFilters.Keys

                            ' MetaForms filters are keyed by their first field's name rather than
                            ' by class name, so callers pass that field name to reach them.
                            If TypeOf searchFilterItem Is SearchFilterMetaForms Then

                                Dim dic As GartaNiaDictionary(Of MetaForms.Field, Object) = CType(searchFilterItem, SearchFilterMetaForms).FieldDictionary
                                ' A MetaForms filter with no field dictionary, or an empty one, is
                                ' not recorded, so lookups for it fall through to the default of
                                ' True.
                                If Not dic Is Nothing AndAlso dic.Keys.Count > 0 Then
                                    _SearchFilterRemovable.Add(dic.Keys(0).Name, searchFilterItem.Removable)
                                End If
                            Else

                                _SearchFilterRemovable.Add(searchFilterItem.GetType.Name, searchFilterItem.Removable)
                            End If
                        Next
                    End If
                End If

                If _SearchFilterRemovable.ContainsKey(searchFilterClassName) Then
                    Return _SearchFilterRemovable(searchFilterClassName)
                Else
                    ' Anything not recorded counts as removable.
                    Return True
                End If
            End Get
        End Property

        Public Property TitleAdvancedSearch() As AdvancedSearch
            Get
                Return _TitleAdvancedSearch
            End Get
            Set(ByVal value As AdvancedSearch)
                _TitleAdvancedSearch = value
            End Set
        End Property

        Public Property DescriptionAdvancedSearch() As AdvancedSearch
            Get
                Return _DescriptionAdvancedSearch
            End Get
            Set(ByVal value As AdvancedSearch)
                _DescriptionAdvancedSearch = value
            End Set
        End Property

        Public Property TextAdvancedSearch() As AdvancedSearch
            Get
                Return _TextAdvancedSearch
            End Get
            Set(ByVal value As AdvancedSearch)
                _TextAdvancedSearch = value
            End Set
        End Property

        Public Property UseDetailedSearch() As Boolean
            Get
                Return _UseDetailedSearch
            End Get
            Set(ByVal value As Boolean)
                _UseDetailedSearch = value
            End Set
        End Property

        <Obsolete("Do not use it anymore. Use ExplorerViewId instead")>
        Public Property SearchResultViewId As Int32
            Get
                Return _SearchResultViewId
            End Get
            Set(value As Int32)
                _SearchResultViewId = value
            End Set
        End Property

        Public Property ExplorerViewId As Integer
            Get
                Return _ExplorerViewId
            End Get
            Set(value As Integer)
                _ExplorerViewId = value
            End Set
        End Property

        Public Property DateFormat() As String
            Get
                Return _DateFormat
            End Get
            Set(ByVal value As String)
                _DateFormat = value
            End Set
        End Property

        Public Property TimeFormat() As String
            Get
                Return _TimeFormat
            End Get
            Set(ByVal value As String)
                _TimeFormat = value
            End Set
        End Property

        Public Property Culture() As String
            Get
                Return _Culture
            End Get
            Set(ByVal value As String)
                _Culture = value
            End Set
        End Property

        Public Property SearchDrafts() As Boolean
            Get
                Return _SearchDrafts
            End Get
            Set(ByVal value As Boolean)
                _SearchDrafts = value
            End Set
        End Property

        Public Property SearchCriteriaType() As Enums.SearchCriteriaType
            Get
                Return _SearchCriteriaType
            End Get
            Set(ByVal value As Enums.SearchCriteriaType)
                _SearchCriteriaType = value
            End Set
        End Property

        Public Property NumberOfSearchResults() As Enums.SearchResultNumber
            Get
                Return _NumberOfSearchResults
            End Get
            Set(value As Enums.SearchResultNumber)
                _NumberOfSearchResults = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Builds the XML afresh on every call and overwrites Xml with it. Enums are written as
        ''' integers. The filter dictionary and the three advanced searches become child nodes only
        ''' when they are not Nothing, while every scalar attribute is always written.
        ''' </summary>
        Public Overrides Sub PackXml()
            '------------------------------------
            ' Create the new xml document object
            '------------------------------------
            Dim doc As New XmlDocument
            Dim oElm As XmlElement = doc.CreateElement("object")
            ' The element name is the runtime type name. UnPackXml does not check this name; it
            ' simply takes the first child of the object element.
            Dim typeElm As XmlElement = oElm.OwnerDocument.CreateElement(MyClass.GetType.Name)
            oElm.AppendChild(typeElm)
            doc.AppendChild(oElm)
            '-------------------------------
            ' Populate Object Properties...
            '-------------------------------
            Me.SetAttribute(typeElm, "id", Me.Id)

            Me.SetAttribute(typeElm, "itemsPerPage", CType(Me.ItemsPerPage, Integer))
            Me.SetAttribute(typeElm, "phonetic", Me.Phonetic)
            Me.SetAttribute(typeElm, "searchSynonyms", Me.SearchSynonyms)
            Me.SetAttribute(typeElm, "searchDocuments", Me.SearchDocuments)
            Me.SetAttribute(typeElm, "searchFiles", Me.SearchFiles)
            Me.SetAttribute(typeElm, "searchFileFolders", Me.SearchFileFolders)
            Me.SetAttribute(typeElm, "searchOuFolders", Me.SearchOuFolders)
            Me.SetAttribute(typeElm, "searchText", Me.SearchText)
            Me.SetAttribute(typeElm, "searchTitle", Me.SearchTitle)
            Me.SetAttribute(typeElm, "searchDescription", Me.SearchDescription)
            Me.SetAttribute(typeElm, "sorting", CType(Me.Sorting, Integer))
            Me.SetAttribute(typeElm, "startInNodeId", Me.StartInNodeId)
            Me.SetAttribute(typeElm, "startInNodeType", CType(Me.StartInNodeType, Integer))
            Me.SetAttribute(typeElm, "userid", Me.UserId)
            Me.SetAttribute(typeElm, "useDetailedSearch", Me.UseDetailedSearch)
            Me.SetAttribute(typeElm, "lookInDocumentNotes", Me.LookInDocumentNotes)
            Me.SetAttribute(typeElm, "lookInFileNotes", Me.LookInFileNotes)
            Me.SetAttribute(typeElm, "profileDocumentId", Me.ProfileDocumentId)

            If Not Me.SearchFilters Is Nothing Then
                ' The nil check uses the property, while the call passes the backing field; both
                ' refer to the same dictionary.
                SearchFilterItem.FromDictionaryToXml(typeElm, Me._SearchFilters, "searchFilters")
            End If

            ' A missing advanced search leaves no node, and on load AdvancedSearch.FromXml decides
            ' what is assigned for the missing name.
            If Not Me.TitleAdvancedSearch Is Nothing Then
                Me.TitleAdvancedSearch.ToXml(typeElm, "titleAdvancedSearch")
            End If
            If Not Me.TextAdvancedSearch Is Nothing Then
                Me.TextAdvancedSearch.ToXml(typeElm, "textAdvancedSearch")
            End If
            If Not Me.DescriptionAdvancedSearch Is Nothing Then
                Me.DescriptionAdvancedSearch.ToXml(typeElm, "descriptionAdvancedSearch")
            End If

            ' The obsolete view id is still written next to explorerViewId, so both are present in
            ' new XML.
            Me.SetAttribute(typeElm, "searchResultViewId", Me.SearchResultViewId)

            Me.SetAttribute(typeElm, "searchDrafts", Me.SearchDrafts)

            Me.SetAttribute(typeElm, "explorerViewId", Me.ExplorerViewId)
            Me.SetAttribute(typeElm, "dateFormat", Me.DateFormat)
            Me.SetAttribute(typeElm, "timeFormat", Me.TimeFormat)
            Me.SetAttribute(typeElm, "culture", Me.Culture)
            Me.SetAttribute(typeElm, "searchCriteriaType", CInt(Me.SearchCriteriaType))

            Me.SetAttribute(typeElm, "numberOfSearchResults", CInt(Me.NumberOfSearchResults))

            '-----------------------------
            ' Set the xml string property
            '-----------------------------
            Me.Xml = doc.OuterXml
        End Sub

        ''' <summary>
        ''' Parses Xml with LoadXml, which throws XmlException on malformed text. The settings
        ''' element is the first child of a root object element; otherwise the document root itself
        ''' is used, so both wrapped and bare layouts load. If neither gives an XmlElement, for
        ''' example when the first child is a text node, no property is changed.
        ''' </summary>
        Public Overrides Sub UnPackXml()
            '--------------------------------------------------
            ' Unpacks the xml to applicable data object fields
            '--------------------------------------------------
            Dim elm As XmlElement
            Dim typeElm As XmlElement
            Dim doc As New XmlDocument
            doc.LoadXml(Me.Xml)
            elm = TryCast(doc.SelectSingleNode("object"), XmlElement)
            If Not elm Is Nothing AndAlso elm.HasChildNodes AndAlso elm.ChildNodes.Count > 0 Then
                typeElm = TryCast(elm.ChildNodes(0), XmlElement)
            Else
                typeElm = TryCast(doc.SelectSingleNode("/*"), XmlElement)
            End If

            If Not typeElm Is Nothing Then
                '------------------------------------------
                ' Populate Object Property Fields...
                '------------------------------------------
                Me.ItemsPerPage = CType(SerializableObject.GetInteger(typeElm, "itemsPerPage"), Enums.SearchItemsPerPage)
                Me.Phonetic = SerializableObject.GetBoolean(typeElm, "phonetic")
                Me.SearchDocuments = SerializableObject.GetBoolean(typeElm, "searchDocuments")
                Me.SearchFiles = SerializableObject.GetBoolean(typeElm, "searchFiles")
                Me.SearchText = SerializableObject.GetString(typeElm, "searchText")
                Me.SearchTitle = SerializableObject.GetString(typeElm, "searchTitle")
                Me.SearchDescription = SerializableObject.GetString(typeElm, "searchDescription")
                Me.Sorting = CType(SerializableObject.GetInteger(typeElm, "sorting"), Enums.SearchSorting)
                Me.StartInNodeId = SerializableObject.GetInteger(typeElm, "startInNodeId")
                Me.StartInNodeType = CType(SerializableObject.GetInteger(typeElm, "startInNodeType"), Enums.NodeType)
                Me.UserId = SerializableObject.GetInteger(typeElm, "userid")
                Me.LookInDocumentNotes = SerializableObject.GetBoolean(typeElm, "lookInDocumentNotes")
                Me.LookInFileNotes = SerializableObject.GetBoolean(typeElm, "lookInFileNotes")
                Me.ProfileDocumentId = SerializableObject.GetInteger(typeElm, "profileDocumentId")
                ' A missing useDetailedSearch defaults to True, while the other checked Booleans
                ' below default to False.
                If Not typeElm.Attributes("useDetailedSearch") Is Nothing Then
                    Me.UseDetailedSearch = SerializableObject.GetBoolean(typeElm, "useDetailedSearch")
                Else
                    Me.UseDetailedSearch = True
                End If

                If Not typeElm.Attributes("searchFileFolders") Is Nothing Then
                    Me.SearchFileFolders = SerializableObject.GetBoolean(typeElm, "searchFileFolders")
                Else
                    Me.SearchFileFolders = False
                End If
                If Not typeElm.Attributes("searchOuFolders") Is Nothing Then
                    Me.SearchOuFolders = SerializableObject.GetBoolean(typeElm, "searchOuFolders")
                Else
                    Me.SearchOuFolders = False
                End If

                ' The filters and the three advanced searches are always reassigned from the XML,
                ' replacing whatever the instance held, even when their nodes are absent.
                Me.SearchFilters = SearchFilterItem.FromXmlToDictionary(Me.Provider, typeElm, "searchFilters")

                Me.TitleAdvancedSearch = AdvancedSearch.FromXml(Me.Provider, typeElm, "titleAdvancedSearch")
                Me.TextAdvancedSearch = AdvancedSearch.FromXml(Me.Provider, typeElm, "textAdvancedSearch")
                Me.DescriptionAdvancedSearch = AdvancedSearch.FromXml(Me.Provider, typeElm, "descriptionAdvancedSearch")

                If Not typeElm.Attributes("searchSynonyms") Is Nothing Then
                    Me.SearchSynonyms = SerializableObject.GetBoolean(typeElm, "searchSynonyms")
                Else
                    Me.SearchSynonyms = False
                End If

                If Not typeElm.Attributes("searchResultViewId") Is Nothing Then
                    Me.SearchResultViewId = SerializableObject.GetInteger(typeElm, "searchResultViewId")
                Else
                    Me.SearchResultViewId = 0
                End If

                If Not typeElm.Attributes("searchDrafts") Is Nothing Then
                    Me.SearchDrafts = SerializableObject.GetBoolean(typeElm, "searchDrafts")
                Else
                    Me.SearchDrafts = False
                End If

                ' From here on, a missing attribute leaves the current value untouched instead of
                ' resetting it. Example: with no explorerViewId attribute, a new instance keeps 0,
                ' and a reused instance keeps its earlier view id.
                If typeElm.HasAttribute("explorerViewId") Then
                    Me.ExplorerViewId = SerializableObject.GetInteger(typeElm, "explorerViewId")
                End If

                If typeElm.HasAttribute("dateFormat") Then
                    Me.DateFormat = SerializableObject.GetString(typeElm, "dateFormat")
                End If

                If typeElm.HasAttribute("timeFormat") Then
                    Me.TimeFormat = SerializableObject.GetString(typeElm, "timeFormat")
                End If

                If typeElm.HasAttribute("culture") Then
                    Me.Culture = SerializableObject.GetString(typeElm, "culture")
                End If

                If typeElm.HasAttribute("searchCriteriaType") Then
                    Me.SearchCriteriaType = CType(SerializableObject.GetInteger(typeElm, "searchCriteriaType"), Enums.SearchCriteriaType)
                End If

                If typeElm.HasAttribute("numberOfSearchResults") Then
                    Me.NumberOfSearchResults = CType(SerializableObject.GetInteger(typeElm, "numberOfSearchResults"), Enums.SearchResultNumber)
                End If
            End If
        End Sub

        ''' <summary>
        ''' The public way to get a new instance, since the constructor is Friend; a null provider
        ''' throws ArgumentNullException before anything is built.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As SearchUserPreferences
            '----------------------------------------------
            ' Create the new user preferences object
            '----------------------------------------------
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New SearchUserPreferences(provider)
        End Function

        ''' <summary>
        ''' Asks the provider's UserPreferences store for this user's entries of the search kind and
        ''' casts each one. An entry that is not a SearchUserPreferences makes CType throw
        ''' InvalidCastException. An empty result gives an empty list, and the order is the one the
        ''' provider returned.
        ''' </summary>
        Public Shared Function LoadByUserId(ByVal provider As Provider, userId As Integer) As GartaNiaObjectList(Of SearchUserPreferences)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim preferenceList As GartaNiaObjectList(Of UserPreferences)
            Dim preferences As New GartaNiaObjectList(Of SearchUserPreferences)
            preferenceList = provider.UserPreferences.LoadByUserIdNew(userId, UserPreferencesEnum.SearchPreferences)
            For Each item In preferenceList
                preferences.Add(CType(item, SearchUserPreferences))
            Next
            Return preferences
        End Function

        ''' <summary>
        ''' Only preferences whose SearchCriteriaType equals the argument contribute. Their start
        ''' locations are sent as two parallel semicolon lists, where the nth id pairs with the nth
        ''' node type integer. Example: matches with ids 12 and 40 give "12;40;", which becomes
        ''' "12;40". Entries with id 0 are included as "0", and no match sends two empty strings.
        ''' </summary>
        Public Shared Function LoadLocationHistory(ByVal provider As Provider, searchPreferenceList As GartaNiaObjectList(Of SearchUserPreferences), searchCriteriaType As Enums.SearchCriteriaType) As GartaNiaObjectList(Of Nodes.NodeBase)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim nodeIds As New StringBuilder
            Dim nodeTypeIds As New StringBuilder
            For Each searchUserPreference As SearchUserPreferences In searchPreferenceList.Where(Function(us) us.SearchCriteriaType = searchCriteriaType)

                nodeIds.Append(searchUserPreference.StartInNodeId.ToString & ";")
                nodeTypeIds.Append(CInt(searchUserPreference.StartInNodeType).ToString & ";")
            Next
            ' Trim with a character array strips every leading and trailing semicolon, which here
            ' removes only the final separator.
            Return provider.UserPreferences.LoadLocationHistory(nodeIds.ToString.Trim(";".ToCharArray()), nodeTypeIds.ToString.Trim(";".ToCharArray()))
        End Function

        ''' <summary>
        ''' Returns label/value pairs in a fixed order: the non-empty text terms, then the seven
        ''' flags as "True"/"False", then the location, then each filter's own pairs. It also
        ''' changes the object itself: when no kind flag is set, all four are switched on, and a
        ''' later PackXml will store them that way.
        ''' </summary>
        Public Function ToSummaryArray() As List(Of FilterItem)
            Dim summaryList As New List(Of FilterItem)

            If Not String.IsNullOrEmpty(Me.SearchText) Then summaryList.Add(New FilterItem(Label.GetLabel("@scan_freetext"), Me.SearchText))
            If Not String.IsNullOrEmpty(Me.SearchTitle) Then summaryList.Add(New FilterItem(Label.GetLabel("@GartaNiaControl_FormTitle"), Me.SearchTitle))
            If Not String.IsNullOrEmpty(Me.SearchDescription) Then summaryList.Add(New FilterItem(Label.GetLabel("@File_Description"), Me.SearchDescription))

            ' Or on Booleans evaluates all four operands but gives the same result as OrElse.
            ' Example: all four False makes the test true, so every kind flag becomes True,
            ' matching what the Effective properties would report.
            If Not (Me.SearchFiles Or Me.SearchFileFolders Or Me.SearchDocuments Or Me.SearchOuFolders) Then
                Me.SearchFiles = True
                Me.SearchFileFolders = True
                Me.SearchDocuments = True
                Me.SearchOuFolders = True
            End If

            summaryList.Add(New FilterItem(Label.GetLabel("@Search_Phonetic"), Me.Phonetic.ToString))
            summaryList.Add(New FilterItem(Label.GetLabel("@General_SearchSynonyms"), Me.SearchSynonyms.ToString))
            summaryList.Add(New FilterItem(Label.GetLabel("@General_SearchFiles"), Me.SearchFiles.ToString))
            summaryList.Add(New FilterItem(Label.GetLabel("@General_SearchFolders"), Me.SearchFileFolders.ToString))
            summaryList.Add(New FilterItem(Label.GetLabel("@General_SearchAC"), Me.SearchOuFolders.ToString))
            summaryList.Add(New FilterItem(Label.GetLabel("@General_SearchDocuments"), Me.SearchDocuments.ToString))
            summaryList.Add(New FilterItem(Label.GetLabel("@General_SearchDrafts"), Me.SearchDrafts.ToString))

            If Me.StartInNodeId > 0 Then
                ' The node is loaded by id from the table that StartInNodeType maps to; if nothing
                ' is found, no location pair is added.
                Dim node As GartaNiaObject = GartaNiaObject.LoadGartaniaObjectById(Me.Provider, Me.StartInNodeId, Enums.Convert.NodeTypeToTableId(Me.StartInNodeType, True))
                If Not node Is Nothing Then
                    summaryList.Add(New FilterItem(Label.GetLabel("@General_Location"), node.GetGartaNiaObjectDisplayName()))
                End If
            End If

            If Not Me.SearchFilters Is Nothing Then
                For Each searchFilterItem As SearchFilterItem In Me.SearchFilters.Keys
                    ' A filter may give Nothing or an empty list, and then it adds no pairs;
                    ' otherwise all of its pairs are appended in key order.
                    Dim filter As List(Of FilterItem) = searchFilterItem.ToUserFriendlyFilter
                    If Not filter Is Nothing AndAlso filter.Count > 0 Then
                        summaryList.AddRange(filter)
                    End If
                Next
            End If

            Return summaryList
        End Function

    End Class
    ''' <summary>
    ''' One entry of a location history. The constructor assigns through the properties, so the
    ''' NodeType check runs during construction, and an unsupported type throws before the object
    ''' exists.
    ''' </summary>
    Public Class SearchUserPreferences_LocationHistory

        Private _Id As Int32
        Private _NodeType As Enums.NodeType
        Private _Name As String
        Private _IsImageFolder As Boolean
        Private _FileId As Integer
        Public Sub New(ByVal id As Int32,
                       ByVal nodeType As Enums.NodeType,
                       ByVal name As String,
                       ByVal encryptContractId As Int32,
                       ByVal isImageFolder As Boolean,
                       ByVal fileId As Integer)

            Me.Id = id
            Me.NodeType = nodeType
            Me.Name = name
            Me.IsImageFolder = isImageFolder
            Me.FileId = fileId
        End Sub


        Public Property Id As Int32
            Get
                Return _Id
            End Get
            Set(value As Int32)
                _Id = value
            End Set
        End Property

        Public Property NodeType As Enums.NodeType
            Get
                Return _NodeType
            End Get
            Set(value As Enums.NodeType)
                ' Only Filecabinet, OU, Filecabinetfolder and OUFolder are accepted; any other
                ' value throws ArgumentException, and the stored type is left unchanged.
                If value <> Enums.NodeType.Filecabinet AndAlso value <> Enums.NodeType.OU AndAlso value <> Enums.NodeType.Filecabinetfolder AndAlso value <> Enums.NodeType.OUFolder Then
                    Throw New ArgumentException("Unsupported node type: " & value.ToString)
                End If

                _NodeType = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(value As String)
                _Name = value
            End Set
        End Property

        Public Property IsImageFolder As Boolean
            Get
                Return _IsImageFolder
            End Get
            Set(value As Boolean)
                _IsImageFolder = value
            End Set
        End Property

        Public Property FileId As Integer
            Get
                Return _FileId
            End Get
            Set(value As Integer)
                _FileId = value
            End Set
        End Property

    End Class
End Namespace
