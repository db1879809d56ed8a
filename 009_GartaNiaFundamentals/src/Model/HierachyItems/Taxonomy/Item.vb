' Defines the shared base for taxonomy entries, which are either topics or folders, and gathers
' static entry points that check their arguments and then forward loading, saving, deleting,
' checking and searching to provider.Item. An entry's kind depends only on its runtime type:
' SelectionAllowed is true only for Topic. ToXml writes that value as the selectionAllowed
' attribute, and FromXml reads it back to decide whether to build a Topic or a Folder. XML import
' first walks the whole document through CheckTaxonomyXmlIntegrity and GetPropertiesFromNode,
' collecting alias problems in one error string and tracking seen aliases in one shared list. It
' hands the text to the provider only when no error was recorded.
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.SerializableObject
Imports System.Xml

Namespace Model.HierachyItems.Taxonomy

    ''' <summary>
    ''' Abstract base; the concrete entries built in this code are Topic and Folder. The constructor
    ''' fixes Type and ParentType to the taxonomy node type.
    ''' </summary>
    Public MustInherit Class Item
        Inherits HierarchyItem

        Public Const SYNCHRONIZE_GROUP As String = "Kundegruppe"

#Region "Properties"

        ''' <summary>
        ''' Nothing in this class fills these child lists, and the conversion and XML methods do not
        ''' carry them over.
        ''' </summary>
        Public Property Folders As GartaNiaObjectList(Of Folder)
        Public Property Topics As GartaNiaObjectList(Of Topic)

        ''' <summary>
        ''' Not serialized and not copied by ConvertToTopic or ConvertToFolder; ParentId is the
        ''' value that Save sends and ToXml writes.
        ''' </summary>
        Public Property Parent As Item

        ''' <summary>
        ''' This class does not enforce the limit itself; neither Save nor FromXml checks alias
        ''' length.
        ''' </summary>
        Public Const AliasMaxlength As Integer = 20
        Public Property [Alias] As String
        Public Property Description As String

        ''' <summary>
        ''' True exactly when the runtime type is Topic. Save passes it to the provider and ToXml
        ''' writes it, so it stands for the item kind in both storage and XML.
        ''' </summary>
        Public ReadOnly Property SelectionAllowed As Boolean
            Get
                If TypeOf Me Is Topic Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        Public Property Path As String
        Public Property ParentId As Integer
        Public Property SynchronizeSource As Integer
        Public Property SynchronizeIdentifier As String

        ''' <summary>
        ''' True when SynchronizeIdentifier holds any text. Topic.Create sets it to an empty string,
        ''' so new topics start unsynchronized.
        ''' </summary>
        Public ReadOnly Property IsSynchronized As Boolean
            Get
                Return Not String.IsNullOrEmpty(SynchronizeIdentifier)
            End Get
        End Property

        ''' <summary>
        ''' Returning Nothing from a DateTime property gives DateTime.MinValue; the name property
        ''' below returns Nothing as a null string.
        ''' </summary>
        Public Overrides ReadOnly Property Published_Time As DateTime
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property Published_Name As String
            Get
                Return Nothing
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Friend constructor, so outside code gets instances through Topic.Create, Folder.Create
        ''' or the static loaders and FromXml.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.Type = Enums.NodeType.Taxonomy
            Me.ParentType = Enums.NodeType.Taxonomy
        End Sub

        ''' <summary>
        ''' The DirectCast throws InvalidCastException if the base clone is not an Item.
        ''' </summary>
        Public Function Clone() As Item
            Return DirectCast(MyBase.Clone(), Item)
        End Function

        Public Overrides Function ToString() As String
            Return Me.DisplayName
        End Function

        ''' <summary>
        ''' Empty body, so Reload leaves every property as it is.
        ''' </summary>
        Public Overrides Sub Reload()

        End Sub

        ''' <summary>
        ''' Selects which children the provider's LoadByParentId returns; LoadFoldersByParentId
        ''' passes Folders and LoadTopicsByParentId passes Topics.
        ''' </summary>
        Public Enum ItemLoadType
            Topics
            Folders
            All
        End Enum


        ''' <summary>
        ''' Compares by Id only, so a different instance with the same Id counts as present. A null
        ''' or empty list gives False, because the literal 0 converts to False. A null taxonomy with
        ''' a non-empty list throws NullReferenceException when taxonomy.Id is read.
        ''' </summary>
        Public Shared Function IsTaxonomyInList(ByVal taxonomyList As GartaNiaObjectList(Of Item), ByVal taxonomy As Item) As Boolean
            If taxonomyList Is Nothing OrElse taxonomyList.Count = 0 Then
                Return 0
            End If

            For Each t As Item In taxonomyList
                If t.Id = taxonomy.Id Then
                    Return True
                End If
            Next

            Return False
        End Function


        ''' <summary>
        ''' recordId must be 1 or higher. For example, 0 throws ArgumentOutOfRangeException before
        ''' the provider is touched.
        ''' </summary>
        Public Shared Function LoadSelection(ByVal provider As Provider, ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of Item)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            ElseIf (recordId <= 0) Then
                Throw New ArgumentOutOfRangeException("recordId", recordId, "The parameter have a value above 0")
            End If

            Return provider.Item.LoadSelection(tableId, recordId)
        End Function

        ''' <summary>
        ''' ItemId is passed on unchecked, so 0 or negative values reach the provider as they are.
        ''' </summary>
        Public Shared Function LoadFoldersByParentId(ByVal provider As Provider, ByVal ItemId As Integer) As GartaNiaObjectList(Of Item)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Item.LoadByParentId(ItemId, ItemLoadType.Folders)
        End Function

        Public Shared Function LoadTopicsByParentId(ByVal provider As Provider, ByVal ItemId As Integer) As GartaNiaObjectList(Of Item)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Item.LoadByParentId(ItemId, ItemLoadType.Topics)
        End Function

        Public Shared Sub RemoveItemSelection(ByVal provider As Provider, ByVal itemId As Integer, ByVal tableId As Enums.TableId, ByVal recordId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.Item.RemoveItemSelection(itemId, tableId, recordId)
        End Sub

        ''' <summary>
        ''' An ItemId of 0 returns Nothing before the provider check, so LoadById(Nothing, 0)
        ''' returns Nothing instead of throwing. Negative ids still reach the provider.
        ''' TaxonomyType.Taxonomy relies on this to yield Nothing when no taxonomy id is set.
        ''' </summary>
        Public Shared Function LoadById(ByVal provider As Provider, ByVal ItemId As Integer) As Item
            If ItemId = 0 Then
                Return Nothing
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Item.LoadById(ItemId)
        End Function

        ''' <summary>
        ''' A null or empty alias returns Nothing before the provider check, just as LoadById treats
        ''' an id of 0.
        ''' </summary>
        Public Shared Function LoadByAlias(ByVal provider As Provider, ByVal [alias] As String) As Item
            If String.IsNullOrEmpty([alias]) Then
                Return Nothing
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Item.LoadByAlias([alias])
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of Item)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Item.LoadAll()
        End Function

        ''' <summary>
        ''' Sends the current values to the provider. SelectionAllowed comes from the runtime type,
        ''' so a Topic is saved as selectable and a Folder as not. Path, Parent and the child lists
        ''' are not passed.
        ''' </summary>
        Public Sub Save()
            Me.Provider.Item.Save(Me.Id, Me.ParentId, Me.Alias, Me.DisplayName, Me.Description, Me.SelectionAllowed, Me.SynchronizeSource, Me.SynchronizeIdentifier)
        End Sub

        ''' <summary>
        ''' Static overload with a different parameter set; it forwards the journal item id, record
        ''' id and table id to the provider's matching Save.
        ''' </summary>
        Public Shared Sub Save(ByVal provider As Provider, ByVal journalItemId As Integer, ByVal recordId As Integer, ByVal tableId As Enums.TableId)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.Item.Save(journalItemId, recordId, tableId)
        End Sub

        ''' <summary>
        ''' Ids of 0 or below throw before the provider call.
        ''' </summary>
        Public Shared Sub Delete(ByVal provider As Provider, ByVal itemId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            ElseIf (itemId <= 0) Then
                Throw New ArgumentOutOfRangeException("itemId", itemId, "The parameter has the value of 0 or below")
            End If

            provider.Item.[Delete](itemId)
        End Sub

        Public Shared Sub DeleteList(provider As Provider, itemList As GartaNiaObjectList(Of Item))
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            ' A null or empty list returns without calling the provider, but only after the
            ' provider null check, so a null provider still throws.
            If (itemList Is Nothing) OrElse (itemList.Count = 0) Then
                Exit Sub
            End If

            provider.Item.DeleteList(itemList)
        End Sub

        ''' <summary>
        ''' Tjekker om en gruppe er tilknyttet en enhed (firma/kunde/maskine/censor).
        ''' </summary>
        Public Shared Function InUse(ByVal provider As Provider, ByVal itemId As Integer) As Boolean
            ' Returning Nothing from a Boolean function yields False, so an id of 0 is reported as
            ' not in use without a provider call.
            If itemId = 0 Then
                Return Nothing
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Item.InUse(itemId)
        End Function

        ''' <summary>
        ''' searchText is passed unchanged, including null or empty values.
        ''' </summary>
        Public Shared Function Search(ByVal provider As Provider, ByVal searchText As String) As GartaNiaObjectList(Of Item)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Item.Search(searchText)
        End Function

        ''' <summary>
        ''' Importere hele strukturen, fra en xml streng med det passende format.
        ''' </summary>
        Public Shared Function ImportFromXMLFile(provider As Provider, XMLString As String, ByRef errors As String) As GartaNiaObjectList(Of Item)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            ' Null or empty input leaves the function with its default result, Nothing. errors is
            ' not assigned on this path, so it keeps whatever the caller passed in.
            If String.IsNullOrEmpty(XMLString) Then
                Exit Function
            End If

            ' Holds the aliases seen so far across the whole tree. Every recursive
            ' CheckTaxonomyXmlIntegrity call shares it, so duplicates are caught across levels and
            ' not just among siblings.
            Dim checkedList As New GartaNiaObjectList(Of String)
            errors = ""

            Dim xDoc As New XmlDocument
            ' With XmlResolver set to Nothing, XmlDocument does not resolve external resources
            ' such as DTDs or external entities while loading. LoadXml throws XmlException on
            ' malformed text before any check runs.
            xDoc.XmlResolver = Nothing
            xDoc.LoadXml(XMLString)

            'Sjekker at filen har struktur som GartaNia kan tolke. 

            For Each xnlTaxonomy As XmlNode In xDoc.DocumentElement.ChildNodes
                ' Each direct child of the root element is checked as a top-level group, and
                ' errors accumulate in the ByRef string.
                CheckTaxonomyXmlIntegrity(xnlTaxonomy, checkedList, errors)
            Next

            ' Any recorded error aborts the import, so the provider never receives a document with
            ' a missing id attribute or a repeated alias. The caller reads the reasons from
            ' errors.
            If String.IsNullOrEmpty(errors) = False Then
                Return Nothing
            End If

            Return provider.Item.ImportFromXMLFile(XMLString)
        End Function

        ''' <summary>
        ''' Copies identity and data fields into a new Topic that keeps the same Id, so the result
        ''' stands for the same stored entry as the other kind. A later Save sends SelectionAllowed
        ''' True for that Id. Folders, Topics and Parent are not copied, and a null folder throws
        ''' NullReferenceException.
        ''' </summary>
        Public Shared Function ConvertToTopic(provider As Provider, folder As Item) As Topic
            Dim t As Topic = Topic.Create(provider)
            t.Alias = folder.Alias
            t.Description = folder.Description
            t.DisplayName = folder.DisplayName
            t.Id = folder.Id
            t.ParentId = folder.ParentId
            t.ParentType = folder.ParentType
            t.Path = folder.Path
            t.SynchronizeIdentifier = folder.SynchronizeIdentifier
            t.SynchronizeSource = folder.SynchronizeSource
            t.Type = folder.Type

            Return t
        End Function

        ''' <summary>
        ''' Mirrors ConvertToTopic: the new Folder keeps the source Id, and a later Save sends
        ''' SelectionAllowed False.
        ''' </summary>
        Public Shared Function ConvertToFolder(provider As Provider, topic As Item) As Folder
            Dim f As Folder = Folder.Create(provider)
            f.Alias = topic.Alias
            f.Description = topic.Description
            f.DisplayName = topic.DisplayName
            f.Id = topic.Id
            f.ParentId = topic.ParentId
            f.ParentType = topic.ParentType
            f.Path = topic.Path
            f.SynchronizeIdentifier = topic.SynchronizeIdentifier
            f.SynchronizeSource = topic.SynchronizeSource
            f.Type = topic.Type

            Return f
        End Function

#Region "Check methods"

        ''' <summary>
        ''' Unlike Delete, CheckDependence and DeleteDependence, this check accepts an itemId of 0;
        ''' only negative ids throw.
        ''' </summary>
        Public Shared Function CheckName(provider As Provider, itemId As Integer, Name As String, [alias] As String, ParentId As Integer) As Boolean
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            ElseIf (itemId < 0) Then
                Throw New ArgumentOutOfRangeException("itemId", itemId, "The parameter has the value of 0 or below")
            End If

            Return provider.Item.CheckName(itemId, Name, [alias], ParentId)
        End Function

        ''' <summary>
        ''' Ids of 0 or below throw before the call; the provider's Integer result is returned
        ''' unchanged.
        ''' </summary>
        Public Shared Function CheckDependence(provider As Provider, itemId As Integer) As Integer
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            ElseIf (itemId <= 0) Then
                Throw New ArgumentOutOfRangeException("itemId", itemId, "The parameter has the value of 0 or below")
            End If

            Return provider.Item.CheckDependence(itemId)
        End Function

        Public Shared Function DeleteDependence(provider As Provider, itemId As Integer) As Boolean
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            ElseIf (itemId <= 0) Then
                Throw New ArgumentOutOfRangeException("itemId", itemId, "The parameter has the value of 0 or below")
            End If
            Return provider.Item.DeleteDependence(itemId)
        End Function

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Writes this item as a new child element with the given name; TaxonomyType.ToXml uses it
        ''' to nest its loaded taxonomy. type and parentType are always written as the taxonomy node
        ''' type rather than read from the properties.
        ''' </summary>
        Public Overloads Sub ToXml(ByVal parentElement As XmlElement, ByVal name As String)
            Dim nde As XmlElement = parentElement.OwnerDocument.CreateElement(name)

            SetAttribute(nde, "alias", Me.Alias)
            SetAttribute(nde, "description", Me.Description)
            SetAttribute(nde, "id", Me.Id)
            SetAttribute(nde, "displayName", Me.DisplayName)
            SetAttribute(nde, "path", Me.Path)
            SetAttribute(nde, "selectionAllowed", Me.SelectionAllowed)
            SetAttribute(nde, "type", Enums.NodeType.Taxonomy)
            SetAttribute(nde, "parentId", Me.ParentId)
            SetAttribute(nde, "parentType", Enums.NodeType.Taxonomy)
            SetAttribute(nde, "synchronizeIdentifier", Me.SynchronizeIdentifier)
            SetAttribute(nde, "synchronizeSource", Me.SynchronizeSource)

            parentElement.AppendChild(nde)
        End Sub

        ''' <summary>
        ''' Writes the same attribute set as the named overload, but onto the element the base class
        ''' creates. Keep both attribute lists in step so that either output reads back through
        ''' FromXml.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "alias", Me.Alias)
            SetAttribute(currentElement, "description", Me.Description)
            SetAttribute(currentElement, "id", Me.Id)
            SetAttribute(currentElement, "displayName", Me.DisplayName)
            SetAttribute(currentElement, "path", Me.Path)
            SetAttribute(currentElement, "selectionAllowed", Me.SelectionAllowed)
            SetAttribute(currentElement, "type", Enums.NodeType.Taxonomy)
            SetAttribute(currentElement, "parentId", Me.ParentId)
            SetAttribute(currentElement, "parentType", Enums.NodeType.Taxonomy)
            SetAttribute(currentElement, "synchronizeIdentifier", Me.SynchronizeIdentifier)
            SetAttribute(currentElement, "synchronizeSource", Me.SynchronizeSource)

            Return currentElement
        End Function

        ''' <summary>
        ''' The version 1.0 user-friendly output is the plain ToXml form, matching
        ''' FromUserFriendlyXmlVersion1_0, which reads it with FromXml.
        ''' </summary>
        Protected Overloads Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As XmlElement) As XmlElement
            Return ToXml(parentElement)
        End Function


        ''' <summary>
        ''' A true selectionAllowed attribute builds a Topic, otherwise a Folder. The type and
        ''' parentType attributes are not read, because the constructor already sets both.
        ''' </summary>
        Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As Item
            If currentElement Is Nothing Then
                Return Nothing
            End If

            Dim item As Item

            If SerializableObject.GetBoolean(currentElement, "selectionAllowed") Then
                item = New Topic(provider)
            Else
                item = New Folder(provider)
            End If

            item.Alias = SerializableObject.GetString(currentElement, "alias")
            item.Description = SerializableObject.GetString(currentElement, "description")
            item.Id = SerializableObject.GetInteger(currentElement, "id")
            item.DisplayName = SerializableObject.GetString(currentElement, "displayName")
            item.Path = SerializableObject.GetString(currentElement, "path")
            item.ParentId = SerializableObject.GetInteger(currentElement, "parentId")
            item.SynchronizeIdentifier = SerializableObject.GetString(currentElement, "synchronizeIdentifier")
            item.SynchronizeSource = SerializableObject.GetInteger(currentElement, "synchronizeSource")

            Return item
        End Function

        ''' <summary>
        ''' Bruges til for at hente en celle fra Xml version 1.0 stringen.
        ''' </summary>
        Public Overloads Shared Function FromXml(provider As Provider, parentElement As XmlElement, name As String) As Item
            ' Returns the item read from the first child element whose name equals name, skipping
            ' non-element nodes with that name. parentElement must not be Nothing, since
            ' HasChildNodes is called on it directly.
            If (parentElement.HasChildNodes) Then
                For Each xNode As XmlNode In parentElement.ChildNodes
                    If xNode.Name = name Then
                        Dim currentElement As XmlElement = TryCast(xNode, XmlElement)

                        If (currentElement IsNot Nothing) Then
                            Return Item.FromXml(provider, currentElement)
                        End If
                    End If
                Next
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Only version "1.0" is handled. Any other string, including Nothing, throws
        ''' NotImplementedException naming the type and the version.
        ''' </summary>
        Public Shared Shadows Function FromUserFriendlyXml(provider As Provider, currentElement As XmlElement, version As String) As Item
            Select Case version
                Case "1.0"
                    Return FromUserFriendlyXmlVersion1_0(provider, currentElement)

                Case Else
                    Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(Item).Name & """ in  version " & version)
            End Select
        End Function

        Protected Shared Shadows Function FromUserFriendlyXmlVersion1_0(provider As Provider, currentElement As XmlElement) As Item
            Return FromXml(provider, currentElement)
        End Function

        ''' <summary>
        ''' Validates one group node and then recurses into its child nodes named group. A groupName
        ''' without an id attribute appends the name, a line break and ';' to errors. An alias
        ''' already in checkedCollection appends the alias, a space, the name, a line break and ';';
        ''' otherwise the alias is recorded. Example: two groups both with id A, named X and Y, add
        ''' "A Y" plus a line break and ';' for the second.
        ''' </summary>
        Private Shared Sub CheckTaxonomyXmlIntegrity(node As XmlNode, ByRef checkedCollection As GartaNiaObjectList(Of String), ByRef errors As String)
            Dim sAlias As String = String.Empty
            Dim groupName As String = String.Empty
            Dim groupNote As String = String.Empty
            Dim selectionAllowed As Boolean = False

            ' sAlias starts as an empty string rather than Nothing. A node with no groupName child
            ' is therefore recorded under the empty alias, and a second such node is reported as a
            ' duplicate.
            GetPropertiesFromNode(node, sAlias, groupName, groupNote, selectionAllowed)

            If sAlias Is Nothing Then
                errors = errors & groupName & vbCrLf & ";"
            ElseIf (checkedCollection.Contains(sAlias)) Then
                errors = errors & sAlias & " " & groupName & vbCrLf & ";"
            Else
                checkedCollection.Add(sAlias)
            End If

            If (node.HasChildNodes) Then
                For Each nNode As XmlNode In node.ChildNodes
                    If nNode.Name = "group" Then
                        CheckTaxonomyXmlIntegrity(nNode, checkedCollection, errors)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Reads the alias (the id attribute of groupName), the name and the note from the direct
        ''' children. Bit flags track which children were seen: 1 for groupName, 2 for groupNote, 4
        ''' for a nested group.
        ''' </summary>
        Private Shared Sub GetPropertiesFromNode(parentNode As XmlNode, ByRef sAlias As String, ByRef groupName As String, ByRef groupNote As String, ByRef selectionAllowed As Boolean)

            If parentNode Is Nothing Then Throw New Exception("Wrong parameter ""parentNode"" cannot be nothing")

            Dim flags As Integer = 0

            For Each nNode As XmlNode In parentNode.ChildNodes
                Select Case nNode.Name()
                    Case "groupName"
                        Dim idAttribute As XmlAttribute = nNode.Attributes.Item("id")
                        ' A missing id attribute sets sAlias to Nothing, which
                        ' CheckTaxonomyXmlIntegrity reports as an error. If several groupName
                        ' children exist, the last one wins.
                        sAlias = If(idAttribute Is Nothing, Nothing, idAttribute.Value)
                        groupName = nNode.InnerText
                        flags = flags Or 1
                    Case "groupNote"
                        groupNote = nNode.InnerText
                        flags = flags Or 2
                    Case "group"
                        flags = flags Or 4
                End Select
                ' Once all three kinds have been found, the loop stops early. selectionAllowed
                ' then keeps the caller's value, which CheckTaxonomyXmlIntegrity initializes to
                ' False.
                If flags = 7 Then Exit Sub
            Next
            ' Otherwise a node is selectable only when it has no nested group. Example: groupName
            ' then groupNote gives flags 3, and 3 And 4 is 0, so True. groupName then group gives
            ' 5, and 5 And 4 is 4, so False.
            selectionAllowed = ((flags And 4) <> 4)
        End Sub

#End Region

    End Class

End Namespace
