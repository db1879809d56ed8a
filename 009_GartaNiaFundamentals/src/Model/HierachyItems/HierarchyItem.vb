' Abstract base for the organisation-hierarchy items that an explorer lists, holding identity,
' parent link, display data, explorer column and formatting responses, sort keys and search
' timings. Subclasses supply the created, edited and published times and names, which the dynamic
' sort key reads. Response collections are created on first read, filled from outside through the
' Add methods, and one of them can be packed to and unpacked from an XML string. Searches and
' loads go through the provider's OrganizationHierachy. Shared helpers turn model Document and
' File objects into hierarchy items, and hierarchy items into tree nodes.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AuditTrails
Imports GartaNia.Fundamentals.Model.Folders
Imports GartaNia.Fundamentals.Model.Permissions
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Providers.Database.OrganizationalHierachy

Namespace Model.HierachyItems
    Partial Public MustInherit Class HierarchyItem
        Inherits GartaNiaObject
        Implements IObjectWithPermissions

        ''' <summary>
        ''' Each subclass maps these six members onto its own fields; DynamicSortValueInDnwe reads
        ''' them when the shared sort key names one of them.
        ''' </summary>
        Public MustOverride ReadOnly Property LastEdited_Time As Date
        Public MustOverride ReadOnly Property Created_Time As Date
        Public MustOverride ReadOnly Property Published_Time As Date
        Public MustOverride ReadOnly Property LastEdited_Name As String
        Public MustOverride ReadOnly Property Created_Name As String
        Public MustOverride ReadOnly Property Published_Name As String

        ''' <summary>
        ''' Backing fields for the lazily created response collections below; each stays Nothing
        ''' until its property is first read or set.
        ''' </summary>
        Private _ExplorerColumnDescriptorResponse As GartaNiaDictionary(Of Integer, String)
        Private _ExplorerCellFormattingRuleResponse As GartaNiaObjectList(Of Integer)
        Private _ExplorerColumnRuleDescriptorResponse As GartaNiaDictionary(Of Integer, String)
        ''' <summary>
        ''' Filled on first read from CustomColumns and then kept, so later changes to CustomColumns
        ''' are not seen unless this is set again.
        ''' </summary>
        Private _CustomColumnsDictionary As GartaNiaDictionary(Of Integer, Object)

        ''' <summary>
        ''' Friend, so only code in this assembly can construct subclasses through it.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property Id As Integer

        Public Property FileId As Integer

        Public Property Type As NodeType
        Public Const NameMaxLength As Integer = 255

        Public Overridable Property DisplayName As String

        Public Overridable Property Version As String

        ''' <summary>
        ''' A ParentId of 0 is what IsRoot treats as the top of the hierarchy.
        ''' </summary>
        Public Property ParentId As Integer

        Public Property ParentType As NodeType
        Public Property DefaultNameFormat As String

        Public Property CreationPath As String
        Public Property HasShortcut As Boolean

        Public Property HasChilds As Boolean

        Public Property SortingHash As Object
        Public Property AmountOfNewItems As Integer = 0

        'Time Monitoring
        Public Property SearchEngineTime As Long

        Public Property SQLServerTime As Long

        Public Property WebServerNetworkTime As Long

        Public Property UITime As Long

        Public Property CustomColumns As GartaNiaObjectList(Of ExplorerColumnDescriptor)

        ''' <summary>
        ''' The getter replaces a missing dictionary with an empty one, so reads never give Nothing,
        ''' even right after Nothing was assigned.
        ''' </summary>
        Public Property ExplorerColumnDescriptorResponse As GartaNiaDictionary(Of Integer, String)
            Get
                If _ExplorerColumnDescriptorResponse Is Nothing Then
                    _ExplorerColumnDescriptorResponse = New GartaNiaDictionary(Of Integer, String)
                End If
                Return _ExplorerColumnDescriptorResponse
            End Get
            Set(value As GartaNiaDictionary(Of Integer, String))
                _ExplorerColumnDescriptorResponse = value
            End Set
        End Property

        Public Property ExplorerColumnDescriptorResponseString As String

        ''' <summary>
        ''' Same lazy creation as above: reading after Nothing was assigned gives a new empty list.
        ''' </summary>
        Public Property ExplorerCellFormattingRuleResponse As GartaNiaObjectList(Of Integer)
            Get
                If _ExplorerCellFormattingRuleResponse Is Nothing Then
                    _ExplorerCellFormattingRuleResponse = New GartaNiaObjectList(Of Integer)
                End If
                Return _ExplorerCellFormattingRuleResponse
            End Get
            Set(value As GartaNiaObjectList(Of Integer))
                _ExplorerCellFormattingRuleResponse = value
            End Set
        End Property

        ''' <summary>
        ''' Same lazy creation as above: reading after Nothing was assigned gives a new empty
        ''' dictionary.
        ''' </summary>
        Public Property ExplorerColumnRuleDescriptorResponse As GartaNiaDictionary(Of Integer, String)
            Get
                If _ExplorerColumnRuleDescriptorResponse Is Nothing Then
                    _ExplorerColumnRuleDescriptorResponse = New GartaNiaDictionary(Of Integer, String)
                End If
                Return _ExplorerColumnRuleDescriptorResponse
            End Get
            Set(value As GartaNiaDictionary(Of Integer, String))
                _ExplorerColumnRuleDescriptorResponse = value
            End Set
        End Property

        Public Property ExplorerCellFormattingRuleResponseString As String

        ''' <summary>
        ''' Unlike the other response properties, this one gives Nothing while both the dictionary
        ''' and CustomColumns are unset, and it tries to build again on each later read.
        ''' </summary>
        Public Property CustomColumnsDictionary As GartaNiaDictionary(Of Integer, Object)
            Get
                'Ensure
                If (_CustomColumnsDictionary Is Nothing AndAlso CustomColumns IsNot Nothing) Then
                    _CustomColumnsDictionary = New GartaNiaDictionary(Of Integer, Object)
                    ' Keys are descriptor ids and the first value per id wins: ids 5, 7, 5 with
                    ' values "a", "b", "c" give {5: "a", 7: "b"}.
                    For Each ecd As ExplorerColumnDescriptor In CustomColumns
                        If (Not _CustomColumnsDictionary.ContainsKey(ecd.ExplorerColumnDescriptorId)) Then
                            _CustomColumnsDictionary.Add(ecd.ExplorerColumnDescriptorId, ecd.Value)
                        End If
                    Next
                End If
                'Response
                Return _CustomColumnsDictionary
            End Get
            Set(value As GartaNiaDictionary(Of Integer, Object))
                _CustomColumnsDictionary = value
            End Set
        End Property

        ''' <summary>
        ''' Ranks item types for the sort keys: Workspace 1, OrganizationalUnit 2, and so on up to
        ''' AgendaItemGroup 9, and every other type 10. Because the rank leads each key, items sort
        ''' by type before name or date.
        ''' </summary>
        Private ReadOnly Property OrderInDnwe As Integer
            Get
                Select Case Type
                    Case NodeType.Workspace
                        Return 1
                    Case NodeType.OrganizationalUnit
                        Return 2
                    Case NodeType.Contact
                        Return 3
                    Case NodeType.Collaborator
                        Return 4
                    Case NodeType.Person
                        Return 5
                    Case NodeType.File
                        Return 6
                    Case NodeType.DocumentSeries
                        Return 7
                    Case NodeType.Document
                        Return 8
                    Case NodeType.AgendaItemGroup
                        Return 9
                    Case Else
                        Return 10
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Builds rank, then "|", then the display name. Organizational units also put their
        ''' Sorting value before the "|", so a unit with Sorting 3 named "Sales" gives "23|Sales"
        ''' and a document named "Plan" gives "8|Plan".
        ''' </summary>
        Public ReadOnly Property SortValueInDnwe As String
            Get
                If (Type = NodeType.OrganizationalUnit) Then
                    ' The cast throws if an item whose Type is OrganizationalUnit is not actually
                    ' an OrganizationalUnit instance.
                    Dim ou As Organization.OrganizationalUnit = CType(Me, Organization.OrganizationalUnit)
                    Return OrderInDnwe.ToString & ou.Sorting.ToString & "|" & DisplayName
                Else
                    Return OrderInDnwe.ToString & "|" & DisplayName
                End If
            End Get
        End Property

        ''' <summary>
        ''' The shared PropertyNameToSortByInDnwe picks which field follows the type rank. The keys
        ''' are "Created", "LastEdited", "Published", "Description", and the names of Created_Name,
        ''' LastEdited_Name, Published_Name and Version. Any other value, including Nothing, sorts
        ''' by DisplayName, just as "Description" does. For example, a document with Version "2.1"
        ''' under the key "Version" gives "8|2.1".
        ''' </summary>
        Public ReadOnly Property DynamicSortValueInDnwe As String
            Get
                Select Case PropertyNameToSortByInDnwe
                    Case "Created"
                        ' Times are written as their OLE Automation number in text form, not as a
                        ' formatted date.
                        Return OrderInDnwe.ToString & "|" & Me.Created_Time.ToOADate
                    Case NameOf(Created_Name)
                        Return OrderInDnwe.ToString & "|" & Me.Created_Name
                    Case "LastEdited"
                        Return OrderInDnwe.ToString & "|" & Me.LastEdited_Time.ToOADate
                    Case NameOf(LastEdited_Name)
                        Return OrderInDnwe.ToString & "|" & Me.LastEdited_Name
                    Case "Published"
                        Return OrderInDnwe.ToString & "|" & Me.Published_Time.ToOADate
                    Case NameOf(Published_Name)
                        Return OrderInDnwe.ToString & "|" & Me.Published_Name
                    Case "Description"
                        Return OrderInDnwe.ToString & "|" & DisplayName
                    Case NameOf(Version)
                        Return OrderInDnwe.ToString & "|" & Version
                    Case Else
                        Return OrderInDnwe.ToString & "|" & DisplayName
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Shared, so one value drives DynamicSortValueInDnwe for every item. Set it before
        ''' sorting; changing it mid-sort mixes two kinds of key.
        ''' </summary>
        Public Shared Property PropertyNameToSortByInDnwe As String

        Public Property IsInFavourites As Boolean

        'Serialization
        Public Function PackExplorerColumnDescriptorResponse() As String
            ' Writes one ecdr element per entry under an object root, for example <object><ecdr
            ' id="3" value="x" /></object>. Because the getter creates an empty dictionary when
            ' none exists, an item with no entries still yields an empty object element.
            ' XmlDocument escapes special characters in the values.
            Dim doc As New Xml.XmlDocument
            Dim root As System.Xml.XmlElement
            root = doc.CreateElement("object")
            For Each st As KeyValuePair(Of Integer, String) In ExplorerColumnDescriptorResponse
                Dim curElem As System.Xml.XmlElement = doc.CreateElement("ecdr")
                curElem.Attributes.Append(doc.CreateAttribute("id")).Value = st.Key.ToString
                curElem.Attributes.Append(doc.CreateAttribute("value")).Value = st.Value
                root.AppendChild(curElem)
            Next
            doc.AppendChild(root)
            Return doc.OuterXml
        End Function

        ''' <summary>
        ''' Reverses PackExplorerColumnDescriptorResponse. A null or empty string gives Nothing, and
        ''' a root with no ecdr children gives an empty dictionary. Malformed XML makes LoadXml
        ''' throw, an ecdr without an id or value attribute fails when its attribute is read, and an
        ''' id that is not numeric fails in the conversion to Integer.
        ''' </summary>
        Public Shared Function UnPackExplorerColumnDescriptorResponse(responseString As String) As GartaNiaDictionary(Of Integer, String)
            If (Not String.IsNullOrEmpty(responseString)) Then
                Dim doc As New Xml.XmlDocument
                ' With no resolver, loading does not fetch external DTDs or entities named in the
                ' string.
                doc.XmlResolver = Nothing
                doc.LoadXml(responseString)
                ' The "ecdr" path matches only direct children of the root element.
                Dim fixedList As Xml.XmlNodeList = doc.DocumentElement.SelectNodes("ecdr")
                If (fixedList IsNot Nothing) Then
                    Dim value As New GartaNiaDictionary(Of Integer, String)
                    For Each nn As Xml.XmlNode In fixedList
                        value.Add(CType(nn.Attributes("id").Value, Integer), nn.Attributes("value").Value)
                    Next
                    Return value
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Merges incoming column descriptors. If nothing is held yet, the argument itself becomes
        ''' the response and its entries are not copied. Otherwise only new keys are added and
        ''' existing values are kept: {1: "a"} merged with {1: "b", 2: "c"} gives {1: "a", 2: "c"}.
        ''' </summary>
        Public Sub AddExplorerColumnDescriptorResponse(explorerColumnDescriptorResponse As GartaNiaDictionary(Of Integer, String))
            If (Me.ExplorerColumnDescriptorResponse.Count > 0) Then
                For Each kvp As KeyValuePair(Of Integer, String) In explorerColumnDescriptorResponse
                    If (Not Me.ExplorerColumnDescriptorResponse.ContainsKey(kvp.Key)) Then
                        Me.ExplorerColumnDescriptorResponse.Add(kvp.Key, kvp.Value)
                    End If
                Next
            Else
                Me.ExplorerColumnDescriptorResponse = explorerColumnDescriptorResponse
            End If
        End Sub

        ''' <summary>
        ''' Merges incoming formatting rule ids. Unlike the dictionary merges, this one appends
        ''' every incoming entry, so ids already present are added again.
        ''' </summary>
        Public Sub AddExplorerCellFormattingRuleResponse(explorerCellFormattingRuleResponse As GartaNiaObjectList(Of Integer))
            If (Me.ExplorerCellFormattingRuleResponse.Count > 0) Then
                Me.ExplorerCellFormattingRuleResponse.AddRange(explorerCellFormattingRuleResponse)
            Else
                Me.ExplorerCellFormattingRuleResponse = explorerCellFormattingRuleResponse
            End If
        End Sub

        ''' <summary>
        ''' Same merge rule as AddExplorerColumnDescriptorResponse: adopt the argument when nothing
        ''' is held yet, otherwise add only missing keys.
        ''' </summary>
        Public Sub AddExplorerColumnRuleDescriptorResponse(explorerColumnRuleDescriptorResponse As GartaNiaDictionary(Of Integer, String))
            If (Me.ExplorerColumnRuleDescriptorResponse.Count > 0) Then
                For Each kvp As KeyValuePair(Of Integer, String) In explorerColumnRuleDescriptorResponse
                    If (Not Me.ExplorerColumnRuleDescriptorResponse.ContainsKey(kvp.Key)) Then
                        Me.ExplorerColumnRuleDescriptorResponse.Add(kvp.Key, kvp.Value)
                    End If
                Next
            Else
                Me.ExplorerColumnRuleDescriptorResponse = explorerColumnRuleDescriptorResponse
            End If
        End Sub

        Public Function IsRoot() As Boolean
            ' Reads the backing field of ParentId, so a ParentId of 0 means root.
            Return _ParentId = 0
        End Function

        ''' <summary>
        ''' Fails fast on a missing provider; the loading itself is done by the provider's
        ''' OrganizationHierachy.
        ''' </summary>
        Public Shared Function LoadByItemId(provider As Provider, itemId As Integer) As GartaNiaObjectList(Of HierarchyItem)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            Return provider.OrganizationHierachy.LoadByItemId(itemId)
        End Function

        Public Shared Function PerformSearch(provider As Provider, search As Search, cultureName As String) As GartaNiaObjectList(Of HierarchyItem)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' The four empty strings fill the provider search's extra parameters with empty
            ' values.
            Dim item As GartaNiaObjectList(Of HierarchyItem) = provider.OrganizationHierachy.PerformSearch(search, cultureName, "", "", "", "")
            ' The provider's first element carries search metadata rather than a result, so it is
            ' dropped. The list must hold at least that one element.
            item.RemoveAt(0)
            Return item
        End Function

        ''' <summary>
        ''' Times the provider call on the local clock and reads the server and search-engine times
        ''' from the first element. Wall time minus those two gives the web server and network
        ''' share, after which the first element is removed from the results.
        ''' </summary>
        Public Function PerformSearch(search As Search, cultureName As String) As GartaNiaObjectList(Of HierarchyItem)

            Dim t1 As Date = Date.Now
            Dim item As GartaNiaObjectList(Of HierarchyItem) = Me.Provider.OrganizationHierachy.PerformSearch(search, cultureName, "", "", "", "")
            Dim t4 As Date = Date.Now

            ' Expects the list to hold at least the metadata element; its DisplayName carries
            ' "sqlTime,searchTime".
            Dim firstItem As HierarchyItem = item(0)
            If (Not String.IsNullOrEmpty(firstItem.DisplayName)) Then
                Dim times As String() = firstItem.DisplayName.Split(New String() {","}, StringSplitOptions.None)
                ' For example, "120,30" with a measured 200 ms gives SQLServerTime 120,
                ' SearchEngineTime 30 and WebServerNetworkTime 200 - 120 - 30 = 50. If the name
                ' does not split into exactly two parts, the earlier values of these two
                ' properties stay and are still subtracted. A part that is not a number makes
                ' Integer.Parse throw.
                If (times.Count = 2) Then
                    SQLServerTime = Integer.Parse(times(0))
                    SearchEngineTime = Integer.Parse(times(1))
                End If
            End If
            ' A tick is 100 ns, so integer division by 10000 gives whole milliseconds.
            WebServerNetworkTime = ((t4.Ticks - t1.Ticks) \ 10000) - SQLServerTime - SearchEngineTime

            item.RemoveAt(0)
            Return item

        End Function

        ''' <summary>
        ''' Builds an Organization.Document from a model Document, or an Organization.File from a
        ''' model File, by copying fields one by one. Any other object, including Nothing, gives
        ''' Nothing. A field added to either model must be copied here by hand or it will be missing
        ''' from the hierarchy item.
        ''' </summary>
        Public Shared Function ConvertOUObjectToHierarchyItem(provider As Provider, objectData As GartaNiaObject) As HierarchyItem
            If TypeOf (objectData) Is Document Then
                'Document
                Dim hierarchyDocument As New Organization.Document(provider)
                With (CType(objectData, Document))
                    hierarchyDocument.Id = .Id
                    hierarchyDocument.ParentId = .ParentId
                    hierarchyDocument.ParentType = .ParentType
                    hierarchyDocument.CheckedOutToId = .CheckOutToId
                    hierarchyDocument.Created = .Created
                    hierarchyDocument.CreatedBy_Id = .CreatedBy
                    hierarchyDocument.CreatedBy_Name = .CreatedBy_DisplayName
                    hierarchyDocument.Published = .Published
                    hierarchyDocument.PublishedBy = .PublishedBy
                    hierarchyDocument.PublishedBy_Name = .PublishedBy_DisplayName
                    hierarchyDocument.CustomData = .CustomData
                    hierarchyDocument.Deleted = .Deleted
                    hierarchyDocument.DeletedBy = .DeletedBy
                    hierarchyDocument.DeletedById = .DeletedById
                    hierarchyDocument.DeletedDate = .DeletedDate
                    hierarchyDocument.DeletedRefNodeId = .DeletedRefNodeId
                    hierarchyDocument.DeletedRefNodeType = .DeletedRefNodeType
                    hierarchyDocument.Description = .Description
                    ' For documents the shown name comes from Title; for files it comes from
                    ' DisplayTitle, and Title is copied separately.
                    hierarchyDocument.DisplayName = .Title
                    hierarchyDocument.HasAttachment = .HasAttachment
                    ' The source document object is also kept on the new item, in addition to the
                    ' copied fields.
                    hierarchyDocument.Document(True) = CType(objectData, Model.Document)
                    hierarchyDocument.DocumentTypeId = .DocumentTypeId
                    hierarchyDocument.Extension = .Extension
                    hierarchyDocument.FileId = .FileId
                    hierarchyDocument.FileStatusId = .FileStatus
                    hierarchyDocument.PathToPreview = .PathToPreview
                    hierarchyDocument.PreviewFileContent = .PreviewFileContent
                    hierarchyDocument.PathToThumbnail = .PathToThumbnail
                    hierarchyDocument.ThumbnailFileContent = .ThumbnailFileContent
                    hierarchyDocument.IsOffline = .IsOffline
                    hierarchyDocument.LastEdited = .LastEdited
                    hierarchyDocument.LastEditedBy_Id = .LastEditedBy
                    hierarchyDocument.LastEditedBy_Name = .LastEditedBy_DisplayName
                    hierarchyDocument.NearestOUName = .NearestOUName
                    hierarchyDocument.Link = .Link
                    hierarchyDocument.LinkType = .LinkType
                    hierarchyDocument.Summary = .Summary
                    hierarchyDocument.TemplatePath = .TemplatePath
                    ' The new item's Type is set explicitly so that the type-based logic in this
                    ' class, such as the sort rank and node conversion, treats it as a document.
                    hierarchyDocument.Type = NodeType.Document
                    hierarchyDocument.DefaultNameFormat = .DefaultNameFormat
                    hierarchyDocument.CreationPath = .CreationPath
                    hierarchyDocument.Number = .Number
                    hierarchyDocument.AgendaItemId = .AgendaItemId
                    hierarchyDocument.SigningRoleTypeId = .SigningRoleTypeId
                    hierarchyDocument.SkipRequestSigningForm = .SkipRequestSigningForm
                    hierarchyDocument.SkipSigningMarkerEditor = .SkipSigningMarkerEditor
                    hierarchyDocument.Version = .Version
                    hierarchyDocument.TemplateVersion = .TemplateVersion
                    hierarchyDocument.DateTaken = .DateTaken
                    hierarchyDocument.AutomaticDiscardingCodeId = .AutomaticDiscardingCodeId
                End With
                Return hierarchyDocument
            ElseIf TypeOf (objectData) Is File Then
                'File
                Dim hierarchyFile As New Organization.File(provider)
                With CType(objectData, File)
                    hierarchyFile.Id = .Id
                    ' A file's parent comes from its RefNodeId and NodeType.
                    hierarchyFile.ParentId = .RefNodeId
                    hierarchyFile.ParentType = .NodeType
                    hierarchyFile.Type = NodeType.File
                    ' Reads through FileType, so a file without one fails here.
                    hierarchyFile.TypeName = .FileType.Name
                    hierarchyFile.FileTypeId = .TypeId
                    hierarchyFile.DisplayName = .DisplayTitle
                    hierarchyFile.Title = .Title
                    hierarchyFile.Description = .Description
                    hierarchyFile.Summary = .Summary
                    hierarchyFile.Number = .Number
                    hierarchyFile.StatusId = .Status
                    hierarchyFile.IsOffline = .IsOffline
                    hierarchyFile.OfflineState = .OfflineState
                    hierarchyFile.Created_LocalTime = .Created_LocalTime
                    hierarchyFile.CreatedBy_Id = .CreatedById
                    hierarchyFile.CreatedBy_Name = .CreatedBy_DisplayName
                    hierarchyFile.LastEdited_LocalTime = .LastEdited_LocalTime
                    hierarchyFile.LastEditedBy_Id = .LastEditedById
                    hierarchyFile.LastEditedBy_Name = .LastEditedBy_DisplayName
                    hierarchyFile.HasNotes = .HasNotes
                    hierarchyFile.SynchronizeSource = CType(.SynchronizeSource, Integer)
                    hierarchyFile.HasWebPage = .HasWebPage
                    hierarchyFile.HasAgendaFolder = .HasAgendaFolder
                    hierarchyFile.Locked = .Locked
                    hierarchyFile.IsInFavourites = .IsInFavourities
                End With
                Return hierarchyFile
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The tree node of a document, file, folder, unit or unit folder item of the organisation
        ''' hierarchy, with the item's id, name, type and parent; Nothing for any other item.
        ''' </summary>
        Public Shared Function ConvertHierarchyItemToNodeBase(provider As Provider, hierarchyItem As HierarchyItem) As Model.Nodes.NodeBase
            If hierarchyItem Is Nothing Then Return Nothing
            Dim node As Model.Nodes.NodeBase
            ' Each shortcut type creates the same node class as its target, but the node keeps the
            ' item's own Type, so a shortcut stays recognisable.
            Select Case hierarchyItem.Type
                Case NodeType.Document, NodeType.DocumentShortCut
                    node = New Model.Nodes.Document(provider)
                Case NodeType.File, NodeType.FileShortCut
                    node = New Model.Nodes.File(provider)
                Case NodeType.FileFolder
                    node = New Model.Nodes.FileFolder(provider)
                Case NodeType.OU
                    node = New Model.Nodes.OU(provider)
                Case NodeType.OUFolder
                    node = New Model.Nodes.OUFolder(provider)
                Case Else
                    Return Nothing
            End Select
            ' Only id, name, type and parent id are copied; ParentNodeType is left unset here,
            ' unlike in the _V2 conversion.
            node.Id = hierarchyItem.Id
            node.Name = hierarchyItem.DisplayName
            node.NodeType = hierarchyItem.Type
            node.Parent = hierarchyItem.ParentId
            Return node
        End Function

        ''' <summary>
        ''' Returns the basic conversion whenever it yields a node. The Select below builds a
        ''' shortcut file node carrying offline, lock, web page and icon data, and returns Nothing
        ''' for every other type. Nodes from this path also receive ParentNodeType.
        ''' </summary>
        Public Shared Function ConvertHierarchyItemToNodeBase_V2(provider As Provider, hierarchyItem As HierarchyItem) As NodeBase
            Dim base As NodeBase = ConvertHierarchyItemToNodeBase(provider, hierarchyItem)
            If (base IsNot Nothing) Then
                Return base
            End If
            Select Case hierarchyItem.Type
                Case NodeType.File
                    Dim nFile As Global.GartaNia.Fundamentals.Model.Nodes.File = Global.GartaNia.Fundamentals.Model.Nodes.File.Create(provider)
                    base = nFile
                    ' The cast throws if an item typed as File is not an Organization.File
                    ' instance.
                    Dim hFile As Organization.File = CType(hierarchyItem, Global.GartaNia.Fundamentals.Model.HierachyItems.Organization.File)
                    nFile.IsShortCut = True
                    nFile.IsOffline = hFile.IsOffline
                    ' The offline state is copied only for offline files; otherwise the node gets
                    ' NotSet.
                    If (nFile.IsOffline) Then
                        nFile.OfflineState = hFile.OfflineState
                    Else
                        nFile.OfflineState = OfflineState.NotSet
                    End If
                    nFile.Description = hFile.Description
                    nFile.HasWebPage = hFile.HasWebPage
                    nFile.Locked = hFile.Locked
                    nFile.FileTypeIconId = hFile.FileTypeIconId
                    nFile.FileStatusIconId = hFile.FileStatusIconId

                Case Else
                    Return Nothing
            End Select
            base.Id = hierarchyItem.Id
            base.NodeType = hierarchyItem.Type
            base.Name = hierarchyItem.DisplayName
            base.Parent = hierarchyItem.ParentId
            base.ParentNodeType = hierarchyItem.ParentType
            Return base
        End Function

        Public Overrides Function ToNodeBase() As NodeBase
            ' Uses the basic conversion, so the node has no ParentNodeType and, for files, no
            ' shortcut details.
            Return ConvertHierarchyItemToNodeBase(Me.Provider, Me)
        End Function

        ''' <summary>
        ''' The three permission members are Overridable, so a subclass can compute them instead of
        ''' storing them.
        ''' </summary>
        Public Overridable Property PermissionRootRecordId As Integer Implements IObjectWithPermissions.PermissionRootRecordId

        Public Overridable Property PermissionRootTableId As TableId Implements IObjectWithPermissions.PermissionRootTableId

        Public Overridable Property PermissionsDisconnected As Boolean Implements IObjectWithPermissions.PermissionsDisconnected

    End Class

End Namespace
