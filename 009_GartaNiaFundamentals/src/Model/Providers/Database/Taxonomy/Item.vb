' Loads, saves, links and imports taxonomy items in SQL Server, each operation running one stored
' procedure on a fresh connection built from the provider's connection string. Readers come from
' the private *_DR functions and are wrapped in nested classes that resolve column ordinals. A
' FillProperties overload copies each row into a Topic when Allowed is set, or into a Folder
' otherwise. SaveList reconciles the stored links of a document or file with its current list and
' logs the change. ImportFromXMLFile saves a nested group XML through Save and returns the stored
' items whose aliases the XML never mentions.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.Taxonomy
Imports GartaNia.Fundamentals.Model.HierachyItems.Taxonomy
Imports Microsoft.Data.SqlClient
Imports System.Data
Imports System.Xml
Imports GartaNiaDB

Namespace Model.Providers.Database.Taxonomy

  ''' <summary>
  ''' Database-backed taxonomy item provider. Every public method here overrides a base member,
  ''' except the constructor and SaveList, which is an overload.
  ''' </summary>
  Public Class Item
    Inherits GartaNia.Fundamentals.Model.Providers.Taxonomy.Item

    ''' <summary>
    ''' Narrows the inherited Provider to the database provider so that its ConnectionString can be
    ''' reached. Every stored-procedure call below opens its own connection from that string, and
    ''' every new Topic or Folder is given this same provider.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
      Get
        Return CType(Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' Cached id of the taxonomy root, where -1 means it has not been looked up yet. RootItemId
    ''' fills it on first use and then keeps it for the life of this instance.
    ''' </summary>
    Private _RootItemId As Integer = -1

    Sub New(provider As GartaNia.Fundamentals.Model.Providers.Database.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Runs JournalItem_Search with the text and turns every returned row into a Topic (Allowed
    ''' set) or a Folder (Allowed clear). The list is created before reading, so an empty result
    ''' gives an empty list rather than Nothing.
    ''' </summary>
    Public Overrides Function Search(searchText As String) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)

      Dim Taxonomy_Items As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)
      Dim dr As SearchByText

      Try
        ' The reader from SearchByText_DR was opened with CommandBehavior.CloseConnection. The
        ' dr.Close call in Finally is the release point, and it runs even if FillProperties throws
        ' partway through the rows.
        dr = New SearchByText(SearchByText_DR(searchText))
        While dr.Read
          Dim Taxonomy_Item As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item
          ' Allowed decides the concrete type: a row that may be selected becomes a Topic, and any
          ' other row becomes a Folder. Both then receive the same properties.
          If dr.Allowed Then
            Taxonomy_Item = New Fundamentals.Model.HierachyItems.Taxonomy.Topic(DatabaseProvider)
          Else
            Taxonomy_Item = New Fundamentals.Model.HierachyItems.Taxonomy.Folder(DatabaseProvider)
          End If
          ' Resolves to the SearchByText overload, which copies Path and both synchronize fields
          ' as well as alias, name, description, id and parent.
          FillProperties(Taxonomy_Item, dr)
          Taxonomy_Items.Add(Taxonomy_Item)
        End While
      Finally

        If Not dr Is Nothing Then dr.Close()

      End Try

      Return Taxonomy_Items

    End Function

    ''' <summary>
    ''' Loads at most one item by alias through JournalItem_SelectByAlias. When no row comes back,
    ''' Taxonomy_Item is never assigned and Nothing is returned.
    ''' </summary>
    Public Overrides Function LoadByAlias([alias] As String) As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item

      Dim Taxonomy_Item As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item
      Dim dr As GetByAlias

      Try
        dr = New GetByAlias(GetByAlias_DR([alias]))
        ' If is used rather than While, so only the first row counts and any further rows returned
        ' by the procedure are ignored.
        If dr.Read Then
          If dr.Allowed Then
            Taxonomy_Item = New Fundamentals.Model.HierachyItems.Taxonomy.Topic(DatabaseProvider)
          Else
            Taxonomy_Item = New Fundamentals.Model.HierachyItems.Taxonomy.Folder(DatabaseProvider)
          End If
          FillProperties(Taxonomy_Item, dr)
        End If
      Finally

        If Not dr Is Nothing Then dr.Close()

      End Try

      Return Taxonomy_Item

    End Function

    ''' <summary>
    ''' Same shape as LoadByAlias but keyed on the id, and it also returns Nothing when the
    ''' procedure yields no row. RootItem uses it to load the cached root.
    ''' </summary>
    Public Overrides Function LoadById(ItemId As Integer) As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item

      Dim Taxonomy_Item As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item
      Dim dr As GetById

      Try
        dr = New GetById(GetById_DR(ItemId))
        If dr.Read Then
          If dr.Allowed Then
            Taxonomy_Item = New Fundamentals.Model.HierachyItems.Taxonomy.Topic(DatabaseProvider)
          Else
            Taxonomy_Item = New Fundamentals.Model.HierachyItems.Taxonomy.Folder(DatabaseProvider)
          End If
          FillProperties(Taxonomy_Item, dr)
        End If
      Finally

        If Not dr Is Nothing Then dr.Close()

      End Try

      Return Taxonomy_Item

    End Function

    ''' <summary>
    ''' Reads one row by id like LoadById, but always builds a Folder whatever the row's Allowed
    ''' value is.
    ''' </summary>
    Private Function LoadByParentIdId(parentId As Integer) As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item

      Dim Taxonomy_Item As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item
      Dim dr As GetById

      Try
        dr = New GetById(GetById_DR(parentId))
        If dr.Read Then
          Taxonomy_Item = New Fundamentals.Model.HierachyItems.Taxonomy.Folder(DatabaseProvider)
          FillProperties(Taxonomy_Item, dr)
        End If
      Finally

        If Not dr Is Nothing Then dr.Close()

      End Try

      Return Taxonomy_Item

    End Function

    ''' <summary>
    ''' Runs Journal_CheckDependence for the item and converts the procedure's integer return value
    ''' to Boolean. Any nonzero result reads as True, and zero reads as False.
    ''' </summary>
    Public Overrides Function InUse(itemId As Integer) As Boolean

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Journal_CheckDependence", cn)

      Try

        cm.Parameters.Add("@journalId", SqlDbType.Int).Value = itemId

        ' A ReturnValue parameter captures the procedure's RETURN status. Its value is filled when
        ' ExecuteNonQuery completes, so it can still be read after Finally has closed the
        ' connection.
        cm.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        cm.CommandType = CommandType.StoredProcedure

        cn.Open()
        cm.ExecuteNonQuery()

      Finally

        ' Closing in Finally releases the connection even when the procedure fails. The command
        ' and its parameter collection stay readable afterwards.
        cn.Close()

      End Try

      Return cm.Parameters("@ReturnResult").Value

    End Function

    ''' <summary>
    ''' Unlinks one taxonomy item from a record of the given table through
    ''' JournalItemSelection_Remove. The argument order here is item, table, record, whereas Save
    ''' takes item, record, table.
    ''' </summary>
    Public Overrides Sub RemoveItemSelection(itemId As Integer, tableId As TableId, recordId As Integer)

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItemSelection_Remove", cn)

      Try

        cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
        cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
        cm.Parameters.Add("@JournalItemId", SqlDbType.Int).Value = itemId
        cm.CommandType = CommandType.StoredProcedure

        cn.Open()
        cm.ExecuteNonQuery()

      Finally

        cn.Close()

      End Try

    End Sub

    ''' <summary>
    ''' Returns the items currently linked to one record of a table, read through
    ''' JournalItemSelection_SelectByTableIdRecordId. SaveList uses this as the stored before-state
    ''' when it reconciles a selection.
    ''' </summary>
    Public Overrides Function LoadSelection(tableId As TableId, recordId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)

      Dim Taxonomy_Items As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)
      Dim dr As GetSelection

      Try
        dr = New GetSelection(GetSelection_DR(tableId, recordId))
        While dr.Read
          Dim Taxonomy_Item As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item
          If dr.Allowed Then
            Taxonomy_Item = New Fundamentals.Model.HierachyItems.Taxonomy.Topic(DatabaseProvider)
          Else
            Taxonomy_Item = New Fundamentals.Model.HierachyItems.Taxonomy.Folder(DatabaseProvider)
          End If
          ' The GetSelection overload copies Path, but it leaves SynchronizeIdentifier and
          ' SynchronizeSource untouched on these items.
          FillProperties(Taxonomy_Item, dr)
          Taxonomy_Items.Add(Taxonomy_Item)
        End While
      Finally

        If Not dr Is Nothing Then dr.Close()

      End Try

      Return Taxonomy_Items

    End Function

    ''' <summary>
    ''' Links an item to a record by running JournalItemSelection_Add with the item's Id. The
    ''' parameters are filled before the Try, so only opening and executing are covered by the
    ''' closing Finally.
    ''' </summary>
    Public Overrides Sub Save(item As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item, recordId As Integer, tableId As TableId)

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItemSelection_Add", cn)

      cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      cm.Parameters.Add("@JournalItemId", SqlDbType.Int).Value = item.Id

      cm.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        cm.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try

    End Sub

    ''' <summary>
    ''' Makes the same link as the overload above, but takes the item id directly instead of an item
    ''' object. The record and table arguments follow the same order.
    ''' </summary>
    Public Overrides Sub Save(journalItemId As Integer, recordId As Integer, tableId As TableId)

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItemSelection_Add", cn)

      cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      cm.Parameters.Add("@JournalItemId", SqlDbType.Int).Value = journalItemId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()
      cn.Close()

    End Sub

    ''' <summary>
    ''' Copies a selection row. Unlike the other row overloads, it sets no synchronize fields even
    ''' though GetSelection exposes both columns.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item, ByVal dr As GetSelection)
      With ObjectData
        .Alias = dr.Alias
        .Description = dr.Description
        .Id = dr.JournalId
        .DisplayName = dr.Name
        .Path = dr.Path
        .ParentId = dr.ParentId
      End With
    End Sub

    ''' <summary>
    ''' Runs JournalItem_SelectByParentId with the item id and the load type, which is sent as its
    ''' integer value; what that type filters is decided by the procedure. Rows become Topics or
    ''' Folders by Allowed, and an empty result yields an empty list.
    ''' </summary>
    Public Overrides Function LoadByParentId(itemId As Integer, type As HierachyItems.Taxonomy.Item.ItemLoadType) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)

      Dim taxonomyItems As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)
      Dim dr As GetByParentId

      Try
        dr = New GetByParentId(GetByParentId_DR(itemId, type))
        While dr.Read
          Dim taxonomyItem As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item
          If dr.Allowed Then
            taxonomyItem = New Fundamentals.Model.HierachyItems.Taxonomy.Topic(DatabaseProvider)
          Else
            taxonomyItem = New Fundamentals.Model.HierachyItems.Taxonomy.Folder(DatabaseProvider)
          End If
          ' Uses the GetByParentId overload, so children carry Path and both synchronize fields.
          FillProperties(taxonomyItem, dr)
          taxonomyItems.Add(taxonomyItem)
        End While
      Finally

        If Not dr Is Nothing Then dr.Close()

      End Try

      Return taxonomyItems

    End Function

    ''' <summary>
    ''' Copies a row from JournalItem_SelectByParentId, including Path and both synchronize fields.
    ''' The GetById, SearchByText and GetByAlias overloads copy the same eight fields.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item, ByVal dr As GetByParentId)
      With ObjectData
        .Alias = dr.Alias
        .Description = dr.Description
        .Id = dr.JournalId
        .DisplayName = dr.Name
        .Path = dr.Path
        .ParentId = dr.ParentId
        .SynchronizeIdentifier = dr.SynchronizeIdentifier
        .SynchronizeSource = dr.SynchronizeSource
      End With
    End Sub

    ''' <summary>
    ''' The overload is chosen at compile time by the wrapper type, which is why each reader wrapper
    ''' needs its own copy. This one serves LoadById and LoadByParentIdId.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item, ByVal dr As GetById)
      With ObjectData
        .Alias = dr.Alias
        .Description = dr.Description
        .Id = dr.JournalId
        .DisplayName = dr.Name
        .Path = dr.Path
        .ParentId = dr.ParentId
        .SynchronizeIdentifier = dr.SynchronizeIdentifier
        .SynchronizeSource = dr.SynchronizeSource
      End With
    End Sub

    ''' <summary>
    ''' The SelectItemsByParentId and SelectAll results have no Path column, so items from
    ''' LoadItemsByParentId and LoadAll are not given a Path here.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item, ByVal dr As SelectItemsByParentId)
      With ObjectData
        .Alias = dr.Alias
        .Description = dr.Description
        .Id = dr.JournalId
        .DisplayName = dr.Name
        .ParentId = dr.ParentId
        .SynchronizeIdentifier = dr.SynchronizeIdentifier
        .SynchronizeSource = dr.SynchronizeSource
      End With
    End Sub

    ''' <summary>
    ''' Fills items for LoadAll, which feeds the alias dictionary in ImportFromXMLFile. Alias, Id
    ''' and ParentId are the fields that the import reads back.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item, ByVal dr As SelectAll)
      With ObjectData
        .Alias = dr.Alias
        .Description = dr.Description
        .Id = dr.JournalId
        .DisplayName = dr.Name
        .ParentId = dr.ParentId
        .SynchronizeIdentifier = dr.SynchronizeIdentifier
        .SynchronizeSource = dr.SynchronizeSource
      End With
    End Sub

    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item, ByVal dr As SearchByText)
      With ObjectData
        .Alias = dr.Alias
        .Description = dr.Description
        .Id = dr.JournalId
        .DisplayName = dr.Name
        .Path = dr.Path
        .ParentId = dr.ParentId
        .SynchronizeIdentifier = dr.SynchronizeIdentifier
        .SynchronizeSource = dr.SynchronizeSource
      End With
    End Sub

    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item, ByVal dr As GetByAlias)
      With ObjectData
        .Alias = dr.Alias
        .Description = dr.Description
        .Id = dr.JournalId
        .DisplayName = dr.Name
        .Path = dr.Path
        .ParentId = dr.ParentId
        .SynchronizeIdentifier = dr.SynchronizeIdentifier
        .SynchronizeSource = dr.SynchronizeSource
      End With
    End Sub

    Private Function GetDifferencesFromTaxonomyPickers(prevTaxonomyItemList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item), currTaxonomyItemList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)) As String
      Dim differenceString As String = ""
      Dim prevValue As String = ""
      Dim currValue As String = ""
      Dim taxonomyItemFound As Boolean

      ' Example: previous {3, 5} and current {5} differ in count, so the difference is logged at
      ' once without comparing any Ids.
      If prevTaxonomyItemList.Count <> currTaxonomyItemList.Count Then
        prevValue = GetTaxonomyItemsNamesAsString(prevTaxonomyItemList)
        currValue = GetTaxonomyItemsNamesAsString(currTaxonomyItemList)
        differenceString = GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString(GartaNia.Fundamentals.Label.GetLabel("@journal_items", DatabaseProvider), prevValue, currValue)
      Else
        ' With equal counts, each previous Id is searched for in the current list. Previous {3, 5}
        ' against current {5, 7} finds 3 missing and logs both lists, while {3, 5} against {5, 3}
        ' finds both and logs nothing, because order is ignored.
        For Each tipi As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item In prevTaxonomyItemList
          taxonomyItemFound = False
          For Each tic As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item In currTaxonomyItemList
            If tipi.Id = tic.Id Then
              taxonomyItemFound = True
              Exit For
            End If
          Next

          If Not taxonomyItemFound Then
            prevValue = GetTaxonomyItemsNamesAsString(prevTaxonomyItemList)
            currValue = GetTaxonomyItemsNamesAsString(currTaxonomyItemList)
            differenceString = GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString(GartaNia.Fundamentals.Label.GetLabel("@journal_items", DatabaseProvider), prevValue, currValue)
            ' One missing Id is enough, since the whole before and after lists are logged, so the
            ' outer scan stops here.
            Exit For
          End If
        Next
      End If

      Return differenceString
    End Function

    ''' <summary>
    ''' Renders a list as alias-and-name pairs joined by a comma and space. For example, aliases A1
    ''' and B2 named Alpha and Beta give "A1 Alpha, B2 Beta", and an empty list gives an empty
    ''' string.
    ''' </summary>
    Private Function GetTaxonomyItemsNamesAsString(taxonomyItemList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)) As String
      Dim result As String = ""

      For Each taxonomyItem As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item In taxonomyItemList
        ' The separator goes before every pair except the first, so the text never starts or ends
        ' with a comma.
        If result.Length > 0 Then result &= ", "
        result &= String.Format("{0} {1}", taxonomyItem.Alias, taxonomyItem.DisplayName)
      Next

      Return result
    End Function

    ''' <summary>
    ''' Reconciles the stored links of a Document or File with its in-memory JournalItems. It loads
    ''' the stored selection, writes the difference into log entry entryDataId, adds a link for
    ''' every current item, then removes links for stored items that are no longer present. Objects
    ''' of any other type are ignored without error.
    ''' </summary>
    Public Overloads Sub SaveList(ByVal [object] As GartaNia.Fundamentals.Model.GartaNiaObject, Optional entryDataId As Integer = 0)

      Dim toBeSaved As Boolean
      Dim taxonomyItem As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item

      If TypeOf [object] Is GartaNia.Fundamentals.Model.Document Then

        Dim doc As GartaNia.Fundamentals.Model.Document = CType([object], GartaNia.Fundamentals.Model.Document)
        ' The stored selection is read before anything is written, so it is the true before-state
        ' both for the log text and for deciding what to remove.
        Dim currItemList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item) = DatabaseProvider.Item.LoadSelection(TableId.DOCUMENT, doc.Id)
        'Get the different-string
        Dim diffString As String = GetDifferencesFromTaxonomyPickers(currItemList, doc.JournalItems)

        'Update the entrydata-entry with the differences
        If diffString <> "" Then Model.Log.LogEntry.Update(DatabaseProvider, entryDataId, diffString)

        'Save the new list
        For Each taxonomyItem In doc.JournalItems
          ' Every current item is sent to JournalItemSelection_Add, including items that are
          ' already linked; how repeats are handled is up to the procedure.
          DatabaseProvider.Item.Save(taxonomyItem, doc.Id, TableId.DOCUMENT)
        Next

        ' Worked example: stored {3, 5} and current {5, 7} give adds for 5 and 7 above, and here a
        ' removal only for 3, because 5 is found in the current list.
        For Each item0 In currItemList
          toBeSaved = False
          For Each item1 In doc.JournalItems
            If item1.Id = item0.Id Then
              toBeSaved = True
              Exit For
            End If
          Next
          ' RemoveItemSelection takes the table before the record, the reverse of Save's order,
          ' which is why the arguments here are in a different sequence from the Save call above.
          If Not toBeSaved Then DatabaseProvider.Item.RemoveItemSelection(item0.Id, TableId.DOCUMENT, doc.Id)
        Next

      ElseIf TypeOf [object] Is GartaNia.Fundamentals.Model.File Then

        ' Same reconciliation for a File, using TableId.FILE in place of TableId.DOCUMENT.
        Dim fileObject As GartaNia.Fundamentals.Model.File = CType([object], GartaNia.Fundamentals.Model.File)
        Dim currItemList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item) = DatabaseProvider.Item.LoadSelection(TableId.FILE, fileObject.Id)

        'Get the different-string
        Dim diffString As String = GetDifferencesFromTaxonomyPickers(currItemList, fileObject.JournalItems)

        'Update the entrydata-entry with the differences
        If diffString <> "" Then Model.Log.LogEntry.Update(DatabaseProvider, entryDataId, diffString)

        'Save the new list
        For Each taxonomyItem In fileObject.JournalItems
          DatabaseProvider.Item.Save(taxonomyItem, fileObject.Id, TableId.FILE)
        Next

        For Each item0 In currItemList
          toBeSaved = False
          ' The removal check reads fileObject.JournalItems(True), while the diff and the add loop
          ' use the parameterless JournalItems. What the True argument changes is defined on File.
          For Each item1 In fileObject.JournalItems(True)
            If item1.Id = item0.Id Then
              toBeSaved = True
              Exit For
            End If
          Next
          If Not toBeSaved Then DatabaseProvider.Item.RemoveItemSelection(item0.Id, TableId.FILE, fileObject.Id)
        Next

      End If

    End Sub

    ''' <summary>
    ''' Imports a taxonomy tree from XML text. Every group element is saved through JournalItem_Save
    ''' under its parent, and existing items are matched by alias. Stored items whose aliases never
    ''' appear in the XML are returned, and none are deleted here. The method returns Nothing when
    ''' every stored alias was matched, or when the input string is null or empty.
    ''' </summary>
    Public Overrides Function ImportFromXMLFile(xmlString As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)

      If Not String.IsNullOrEmpty(xmlString) Then

        Dim xmlFile As New XmlDocument
        ' Setting XmlResolver to Nothing stops the parser from resolving external resources, such
        ' as external entities, while the text is loaded.
        xmlFile.XmlResolver = Nothing

        Try
          xmlFile.LoadXml(xmlString)
        Catch ex As Exception
          ' Parse errors are rethrown wrapped in a new exception, with the original exception kept
          ' as the inner exception.
          Throw New Exception("Error in load XMLDocument from string", ex)
        End Try

        'load entirely of taxonomy 
        Dim allTaxonomy As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)
        ' Every stored item is loaded up front, and the result immediately replaces the list
        ' created on the previous line.
        allTaxonomy = LoadAll()

        'add taxonomy items to dictionary with key string alias, to quick identify 
        Dim itemsDictionary As New GartaNiaDictionary(Of String, GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)
        ' Keyed by alias, the dictionary does two jobs. It maps an XML alias to an existing Id and
        ' ParentId, and it is the running set of stored items not yet seen, because ProcessItem
        ' removes each alias it saves.
        For Each taxonomyItem As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item In allTaxonomy
          itemsDictionary.Add(taxonomyItem.Alias, taxonomyItem)
        Next

        'go throw a collection of all goups for processing
        For Each groupNode As XmlNode In xmlFile.DocumentElement.ChildNodes
          Dim sAlias As String = String.Empty
          Dim parentId As Integer = -1
          ' Only the alias is wanted at this level. The other ByRef arguments receive literals,
          ' and whatever is written back to them is discarded.
          GetPropertiesFromNode(groupNode, sAlias, String.Empty, String.Empty, False)
          If String.IsNullOrEmpty(sAlias) Then Throw New Exception("XML contains nodes with emtpy aliases. Please correct")
          ' An alias already in the database keeps its stored parent. The Id is not needed at this
          ' level, so 0 is passed for it.
          GetPropertyByAlias(sAlias, itemsDictionary, 0, parentId)
          ' A top-level alias the database does not know still has parentId -1, so it goes under
          ' the root item, which RootItemId finds on first use.
          If parentId = -1 Then parentId = RootItemId
          ' Either path must yield a positive parent id, so a stored parent of 0 or less stops the
          ' import here.
          If parentId <= 0 Then Throw New Exception("ParentId cannot be less 1.")
          ' Example: a top-level group with alias X that is unknown to the database is saved under
          ' the root id. Each group nested in it is then saved under the id returned for X.
          ProcessItem(groupNode, parentId, itemsDictionary)
        Next

        'removing absent items
        If itemsDictionary.Count > 0 Then
          Dim absentItems As GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item) = New GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
          For Each sKey As String In itemsDictionary.Keys
            absentItems.Add(itemsDictionary(sKey))
          Next
          Return absentItems
        Else
          Return Nothing
        End If

      End If

    End Function

    ''' <summary>
    ''' Looks up the root only once. The first item returned for parent 0 by
    ''' JournalItem_SelectItemsByParentId is taken as the root, and its Id is cached in _RootItemId
    ''' for later imports on this instance.
    ''' </summary>
    Private ReadOnly Property RootItemId As Integer
      Get
        If _RootItemId = -1 Then
          Dim rootItem As Model.HierachyItems.Taxonomy.Item = LoadItemsByParentId(0).Item(0)
          ' A Nothing first entry leaves new top-level groups with no place to go, so the lookup
          ' fails with an exception instead.
          If rootItem Is Nothing Then Throw New Exception("Not find root node!")
          _RootItemId = rootItem.Id
        End If
        Return _RootItemId
      End Get
    End Property

    ''' <summary>
    ''' Loads the full root item through LoadById, using the id cached by RootItemId.
    ''' </summary>
    Private ReadOnly Property RootItem As Model.HierachyItems.Taxonomy.Item
      Get
        If RootItemId <> -1 Then Return LoadById(RootItemId)
      End Get
    End Property

    ''' <summary>
    ''' Saves one group element and then, recursively, its group children, so the XML nesting
    ''' becomes the stored parent chain. Elements not named group are ignored. A group missing
    ''' either its alias or its name is skipped together with its whole subtree.
    ''' </summary>
    Private Sub ProcessItem(groupNode As XmlNode, parentId As Integer, ByRef oldItemDictionary As GartaNiaDictionary(Of String, GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item))
      If Not groupNode Is Nothing Then
        Select Case groupNode.Name
          Case "group"
            'get properties of node
            Dim sAlias As String = String.Empty
            Dim groupName As String = String.Empty
            Dim groupNote As String = String.Empty
            Dim journalId As Integer = 0
            Dim selectionAllowed As Boolean = False
            ' selectionAllowed comes back True only for a group with no child group. Leaf groups
            ' therefore become selectable Topics on reload, and groups with children become
            ' Folders.
            GetPropertiesFromNode(groupNode, sAlias, groupName, groupNote, selectionAllowed)
            'gou throw childs node to processing
            If Not String.IsNullOrEmpty(sAlias) AndAlso Not String.IsNullOrEmpty(groupName) Then
              ' Fills journalId with the stored Id for this alias, or leaves it 0 for an alias the
              ' database does not have yet. The parent argument is a literal and is discarded,
              ' because the XML position decides the parent.
              GetPropertyByAlias(sAlias, oldItemDictionary, journalId, 0)
              ' Removing the alias marks the stored item as present in the XML, so it is not
              ' returned as absent. If the same alias appears again later in the XML, that later
              ' occurrence finds no entry and is saved with Id 0.
              If oldItemDictionary.ContainsKey(sAlias) Then oldItemDictionary.Remove(sAlias)

              ' Imported groups are always sent with synchronize source 0 and an empty identifier.
              ' The id returned by Save becomes the parent of this group's child groups.
              Dim item1id = Save(journalId, parentId, sAlias, groupName, groupNote, selectionAllowed, 0, "")

              If groupNode.HasChildNodes Then
                For Each childNode2 As XmlNode In groupNode.ChildNodes
                  ' Only children named group recurse. The groupName and groupNote children were
                  ' already read by GetPropertiesFromNode.
                  If childNode2.Name = "group" Then ProcessItem(childNode2, item1id, oldItemDictionary)
                Next
              End If
            End If
        End Select
      End If

    End Sub

    ''' <summary>
    ''' Scans a group's direct children once and records bit flags: 1 when a groupName is seen,
    ''' whose id attribute gives the alias and whose text gives the name; 2 for a groupNote; and 4
    ''' for a nested group.
    ''' </summary>
    Private Sub GetPropertiesFromNode(parentNode As XmlNode, ByRef sAlias As String, ByRef groupName As String, ByRef groupNote As String, ByRef selectionAllowed As Boolean)
      If parentNode Is Nothing Then Throw New Exception("Wrong parameter ""parentNode"" cannot be nothing")
      Dim iFlag As Integer = 0
      For Each node As XmlNode In parentNode.ChildNodes
        Select Case node.Name
          Case "groupName"
            ' A groupName element without an id attribute makes Attributes.Item return Nothing, so
            ' reading Value throws.
            sAlias = node.Attributes.Item("id").Value
            groupName = node.InnerText
            iFlag = iFlag Or 1
          Case "groupNote"
            groupNote = node.InnerText
            iFlag = iFlag Or 2
          Case "group"
            iFlag = iFlag Or 4
        End Select
        ' Once all three flags are set (1 Or 2 Or 4 = 7), nothing more can change, so the scan
        ' stops early. selectionAllowed then keeps the caller's value, which is False at both call
        ' sites.
        If iFlag = 7 Then Return
      Next
      ' Comparison binds tighter than Not, so this reads Not ((iFlag And 4) = 4). With groupName
      ' and groupNote only, iFlag is 3, 3 And 4 is 0, and selectionAllowed is True. With groupName
      ' plus a child group, iFlag is 5, 5 And 4 is 4, and it is False.
      selectionAllowed = Not (iFlag And 4) = 4
    End Sub

    ''' <summary>
    ''' Copies the Id and ParentId of the stored item with this alias into the ByRef arguments. For
    ''' an unknown alias or a Nothing entry, both keep the values the caller set, which is how
    ''' callers tell that an alias is new.
    ''' </summary>
    Private Sub GetPropertyByAlias(sAlias As String, itemsCollection As GartaNiaDictionary(Of String, GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item), ByRef journalId As Integer, ByRef parentId As Integer)
      If String.IsNullOrEmpty(sAlias) Then Throw New Exception("Parameter sAlias cannot be empty.")
      If itemsCollection.ContainsKey(sAlias) Then
        Dim itemID As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item = itemsCollection.Item(sAlias)
        If Not itemID Is Nothing Then
          journalId = itemID.Id
          parentId = itemID.ParentId
        End If
      End If
    End Sub

    ''' <summary>
    ''' Inserts or updates one item through JournalItem_Save and returns the procedure's RETURN
    ''' value, which ProcessItem uses as the saved item's id. The alias is sent as NVarChar(20) and
    ''' the name as NVarChar(255).
    ''' </summary>
    Public Overrides Function Save(id As Integer, parentId As Integer, sAlias As String, displayName As String, description As String, selectionAllowed As Boolean, synchronizeSource As Integer, synchronizeIdentifier As String) As Integer
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItem_Save", cn)

      Try

        cm.Parameters.Add("@Id", SqlDbType.Int).Value = id
        cm.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
        cm.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = displayName
        cm.Parameters.Add("@Alias", SqlDbType.NVarChar, 20).Value = sAlias
        cm.Parameters.Add("@Description", SqlDbType.NVarChar).Value = description
        cm.Parameters.Add("@Allowed", SqlDbType.Bit).Value = selectionAllowed
        cm.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = synchronizeSource
        cm.Parameters.Add("@SynchronizeIdentifier", SqlDbType.NVarChar).Value = synchronizeIdentifier

        cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        cm.CommandType = CommandType.StoredProcedure

        cn.Open()
        cm.ExecuteNonQuery()

      Finally

        ' Closes only a connection that actually opened, so a failed Open leaves nothing to close
        ' here.
        If cn.State = ConnectionState.Open Then cn.Close()

      End Try

      ' The return value is read after the connection is closed, and the Object is converted to
      ' Integer implicitly.
      Return cm.Parameters("@ReturnId").Value

    End Function

    ''' <summary>
    ''' Lists the direct children of a parent through JournalItem_SelectItemsByParentId. RootItemId
    ''' calls it with 0 to find the root.
    ''' </summary>
    Private Function LoadItemsByParentId(parentId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)

      Dim dataList As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)
      Dim dr As SelectItemsByParentId

      Try
        dr = New SelectItemsByParentId(SelectItemsByParentId_DR(parentId))
        While dr.Read
          Dim taxonomyItem As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item
          If dr.Allowed Then
            taxonomyItem = New Fundamentals.Model.HierachyItems.Taxonomy.Topic(DatabaseProvider)
          Else
            taxonomyItem = New Fundamentals.Model.HierachyItems.Taxonomy.Folder(DatabaseProvider)
          End If
          ' Resolves to the SelectItemsByParentId overload, which sets no Path.
          FillProperties(taxonomyItem, dr)
          dataList.Add(taxonomyItem)
        End While
      Finally

        If Not dr Is Nothing Then dr.Close()

      End Try

      Return dataList

    End Function

    ''' <summary>
    ''' Reads every stored item through JournalTree_SelectAll. ImportFromXMLFile builds its alias
    ''' dictionary from this list.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
      Dim dataList As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)
      Dim dr As SelectAll

      Try
        dr = New SelectAll(SelectAll_DR())
        While dr.Read
          Dim taxonomyItem As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item
          If dr.Allowed Then
            taxonomyItem = New Fundamentals.Model.HierachyItems.Taxonomy.Topic(DatabaseProvider)
          Else
            taxonomyItem = New Fundamentals.Model.HierachyItems.Taxonomy.Folder(DatabaseProvider)
          End If
          FillProperties(taxonomyItem, dr)
          dataList.Add(taxonomyItem)
        End While
      Finally

        If Not dr Is Nothing Then dr.Close()

      End Try

      Return dataList
    End Function

#Region "Datareader functions"

    ''' <summary>
    ''' Unlike the other reader functions, this one closes the connection itself when ExecuteReader
    ''' throws, because no reader exists yet that could close it.
    ''' </summary>
    Private Function SelectItemsByParentId_DR(parentId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItem_SelectItemsByParentId", cn)
      cm.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId

      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Try
        ' With CloseConnection the reader owns the connection, so the connection is not closed on
        ' the success path here; it closes when the caller closes the reader.
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Opens a reader over every stored item, and the connection closes when that reader is closed.
    ''' </summary>
    Private Function SelectAll_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalTree_SelectAll", cn)
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Get selection of tableId and record
    ''' </summary>
    Private Function GetSelection_DR(tableId As TableId, recordId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItemSelection_SelectByTableIdRecordId", cn)

      ' The TableId enum is sent as its integer value, and together with the record id it
      ' identifies the record whose selection is read.
      cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId

      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Get all items with parent id
    ''' </summary>
    Private Function GetByParentId_DR(itemId As Integer, type As HierachyItems.Taxonomy.Item.ItemLoadType) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItem_SelectByParentId", cn)
      ' The load type enum is passed as an integer through @type, alongside the parent item id.
      cm.Parameters.Add("@itemId", SqlDbType.Int).Value = itemId
      cm.Parameters.Add("@type", SqlDbType.Int).Value = type

      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Get an item by Id
    ''' </summary>
    Private Function GetById_DR(itemId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItem_SelectById", cn)
      ' A single id parameter is used; LoadById and LoadByParentIdId both read only the first row
      ' of the result.
      cm.Parameters.Add("@Id", SqlDbType.Int).Value = itemId

      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Get an item by Alias
    ''' </summary>
    Private Function GetByAlias_DR([alias] As String) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItem_SelectByAlias", cn)
      ' The alias is sent as NVarChar(20), the same size that Save declares for the alias.
      cm.Parameters.Add("@Alias", SqlDbType.NVarChar, 20).Value = [alias]

      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Search item by Text
    ''' </summary>
    Private Function SearchByText_DR(searchText As String) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItem_Search", cn)
      ' The search text is passed as a parameter rather than built into the SQL text, declared as
      ' NVarChar(255).
      cm.Parameters.Add("@SearchText", SqlDbType.NVarChar, 255).Value = searchText

      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region

    ''' <summary>
    ''' Deletes each item with its own call and connection, in list order, with no shared
    ''' transaction. If one delete throws, the earlier deletes stay done and the rest are not
    ''' attempted. The absent-item list returned by ImportFromXMLFile has the type this method
    ''' accepts.
    ''' </summary>
    Public Overrides Sub DeleteList(ByVal itemList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item))

      For Each taxonomyItem As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item In itemList
        Delete(taxonomyItem.Id)
      Next

    End Sub

    ''' <summary>
    ''' Removes one item through JournalItem_Delete, and the Finally closes the connection whether
    ''' or not execution succeeds.
    ''' </summary>
    Public Overrides Sub Delete(id As Integer)

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItem_Delete", cn)

      cm.Parameters.Add("@Id", SqlDbType.Int).Value = id
      cm.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        cm.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try

    End Sub

    ''' <summary>
    ''' Runs Journal_CheckName with the id, name, alias and parent, and converts the procedure's
    ''' return value to Boolean: zero gives False and any other value True. The alias here is
    ''' declared NVarChar(255), wider than the 20 that Save uses.
    ''' </summary>
    Public Overrides Function CheckName(Id As Integer, Name As String, [alias] As String, ParentId As Integer) As Boolean

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Journal_CheckName", cn)

      cm.Parameters.Add("@Id", SqlDbType.Int).Value = Id
      cm.Parameters.Add("@name", SqlDbType.NVarChar, 255).Value = Name
      cm.Parameters.Add("@alias", SqlDbType.NVarChar, 255).Value = [alias]
      cm.Parameters.Add("@parentId", SqlDbType.Int).Value = ParentId

      cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      cm.CommandType = CommandType.StoredProcedure

      Try
        cn.Open()
        cm.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try
      ' Assigning to the function name sets the result without leaving the function, so the
      ' Dispose on the next line still runs.
      CheckName = cm.Parameters("@ReturnId").Value
      cn.Dispose()

    End Function

    ''' <summary>
    ''' Runs JournalItem_DeleteDependence and reports its return value as Boolean, with nonzero
    ''' meaning True.
    ''' </summary>
    Public Overrides Function DeleteDependence(ByVal journalId As Integer) As Boolean

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItem_DeleteDependence", cn)

      cm.Parameters.Add("@journalId", SqlDbType.Int).Value = journalId
      cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      cm.CommandType = CommandType.StoredProcedure

      Try
        cn.Open()
        cm.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try
      DeleteDependence = cm.Parameters("@ReturnId").Value
      cn.Dispose()

    End Function

    ''' <summary>
    ''' Unlike InUse, which calls Journal_CheckDependence and returns a Boolean, this calls
    ''' JournalItem_CheckDependence and returns the procedure's integer return value unchanged.
    ''' </summary>
    Public Overrides Function CheckDependence(ByVal journalId As Integer) As Integer

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("JournalItem_CheckDependence", cn)

      cm.Parameters.Add("@journalId", SqlDbType.Int).Value = journalId
      cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      cm.CommandType = CommandType.StoredProcedure

      Try
        cn.Open()
        cm.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try
      CheckDependence = cm.Parameters("@ReturnId").Value
      cn.Dispose()
    End Function

#Region "SelectByParentId_DR"

    ''' <summary>
    ''' Row wrapper for JournalItem_SelectItemsByParentId. Its private Integer fields hold column
    ''' ordinals, not values, and each property reads the current row at its ordinal. This result
    ''' has no Path column.
    ''' </summary>
    Private Class SelectItemsByParentId
      Inherits Provider.StoredProcedureWrapperBase

      Private _JournalId As Integer
      Private _ParentId As Integer
      Private _Alias As Integer
      Private _Name As Integer
      Private _Description As Integer
      Private _Allowed As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Looks up each column's ordinal by name, so these names must match the columns the
      ''' procedure returns; renaming a column in SQL requires the same change here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _JournalId = GartaNiaDB.SQLDataReader.GetOrdinal("JournalId")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Allowed = GartaNiaDB.SQLDataReader.GetOrdinal("Allowed")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
      End Sub

      ''' <summary>
      ''' Values come from the current row, so these properties only make sense after Read has
      ''' returned True.
      ''' </summary>
      Public ReadOnly Property JournalId As Integer
        Get
          Return GartaNiaDB.GetInteger(_JournalId)
        End Get
      End Property

      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property [Alias] As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      ''' <summary>
      ''' Drives the choice between Topic and Folder in every loader that uses this wrapper.
      ''' </summary>
      Public ReadOnly Property Allowed As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Allowed)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

    End Class

#End Region

#Region "SelectAll_DR"

    ''' <summary>
    ''' Row wrapper for JournalTree_SelectAll, with the same eight columns as SelectItemsByParentId
    ''' and likewise no Path.
    ''' </summary>
    Private Class SelectAll
      Inherits Provider.StoredProcedureWrapperBase

      Private _JournalId As Integer
      Private _ParentId As Integer
      Private _Alias As Integer
      Private _Name As Integer
      Private _Description As Integer
      Private _Allowed As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Same eight column lookups as SelectItemsByParentId, in the same order.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _JournalId = GartaNiaDB.SQLDataReader.GetOrdinal("JournalId")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Allowed = GartaNiaDB.SQLDataReader.GetOrdinal("Allowed")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
      End Sub

      Public ReadOnly Property JournalId As Integer
        Get
          Return GartaNiaDB.GetInteger(_JournalId)
        End Get
      End Property

      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property [Alias] As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property Allowed As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Allowed)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

    End Class

#End Region

#Region "GetSelection_DR"

    ''' <summary>
    ''' Row wrapper for the selection procedure. It adds a Path ordinal to the eight shared columns,
    ''' although the FillProperties overload for this type skips the synchronize columns.
    ''' </summary>
    Private Class GetSelection
      Inherits Provider.StoredProcedureWrapperBase

      Private _JournalId As Integer
      Private _ParentId As Integer
      Private _Alias As Integer
      Private _Name As Integer
      Private _Description As Integer
      Private _Allowed As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _Path As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _JournalId = GartaNiaDB.SQLDataReader.GetOrdinal("JournalId")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Allowed = GartaNiaDB.SQLDataReader.GetOrdinal("Allowed")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        ' Path appears only in the selection, parent, id, alias and search wrappers; the two
        ' wrappers for child and full-tree listing lack it.
        _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
      End Sub

      Public ReadOnly Property JournalId As Integer
        Get
          Return GartaNiaDB.GetInteger(_JournalId)
        End Get
      End Property

      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property [Alias] As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      ''' <summary>
      ''' Used by LoadSelection to decide whether each linked item is rebuilt as a Topic or a
      ''' Folder.
      ''' </summary>
      Public ReadOnly Property Allowed As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Allowed)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      Public ReadOnly Property Path As String
        Get
          Return GartaNiaDB.GetString(_Path)
        End Get
      End Property

    End Class

#End Region

#Region "GetByParentId_DR"

    ''' <summary>
    ''' Row wrapper for JournalItem_SelectByParentId, with nine columns including Path.
    ''' </summary>
    Private Class GetByParentId
      Inherits Provider.StoredProcedureWrapperBase

      Private _JournalId As Integer
      Private _ParentId As Integer
      Private _Alias As Integer
      Private _Name As Integer
      Private _Description As Integer
      Private _Allowed As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _Path As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _JournalId = GartaNiaDB.SQLDataReader.GetOrdinal("JournalId")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Allowed = GartaNiaDB.SQLDataReader.GetOrdinal("Allowed")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
      End Sub

      Public ReadOnly Property JournalId As Integer
        Get
          Return GartaNiaDB.GetInteger(_JournalId)
        End Get
      End Property

      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property [Alias] As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      ''' <summary>
      ''' Decides Topic versus Folder for each child returned by LoadByParentId.
      ''' </summary>
      Public ReadOnly Property Allowed As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Allowed)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      Public ReadOnly Property Path As String
        Get
          Return GartaNiaDB.GetString(_Path)
        End Get
      End Property

    End Class

#End Region

#Region "GetById_DR"

    ''' <summary>
    ''' Row wrapper for JournalItem_SelectById, shared by LoadById and LoadByParentIdId; the latter
    ''' ignores Allowed.
    ''' </summary>
    Private Class GetById
      Inherits Provider.StoredProcedureWrapperBase

      Private _JournalId As Integer
      Private _ParentId As Integer
      Private _Alias As Integer
      Private _Name As Integer
      Private _Description As Integer
      Private _Allowed As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _Path As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _JournalId = GartaNiaDB.SQLDataReader.GetOrdinal("JournalId")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Allowed = GartaNiaDB.SQLDataReader.GetOrdinal("Allowed")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
      End Sub

      Public ReadOnly Property JournalId As Integer
        Get
          Return GartaNiaDB.GetInteger(_JournalId)
        End Get
      End Property

      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property [Alias] As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property Allowed As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Allowed)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      Public ReadOnly Property Path As String
        Get
          Return GartaNiaDB.GetString(_Path)
        End Get
      End Property

    End Class

#End Region

#Region "GetByAlias_DR"

    ''' <summary>
    ''' Row wrapper for JournalItem_SelectByAlias, of which LoadByAlias reads only the first row.
    ''' </summary>
    Private Class GetByAlias
      Inherits Provider.StoredProcedureWrapperBase

      Private _JournalId As Integer
      Private _ParentId As Integer
      Private _Alias As Integer
      Private _Name As Integer
      Private _Description As Integer
      Private _Allowed As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _Path As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _JournalId = GartaNiaDB.SQLDataReader.GetOrdinal("JournalId")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Allowed = GartaNiaDB.SQLDataReader.GetOrdinal("Allowed")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
      End Sub

      Public ReadOnly Property JournalId As Integer
        Get
          Return GartaNiaDB.GetInteger(_JournalId)
        End Get
      End Property

      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property [Alias] As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property Allowed As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Allowed)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      Public ReadOnly Property Path As String
        Get
          Return GartaNiaDB.GetString(_Path)
        End Get
      End Property

    End Class

#End Region

#Region "SearchByText_DR"

    ''' <summary>
    ''' Row wrapper for JournalItem_Search, which Search reads for every matching row.
    ''' </summary>
    Private Class SearchByText
      Inherits Provider.StoredProcedureWrapperBase

      Private _JournalId As Integer
      Private _ParentId As Integer
      Private _Alias As Integer
      Private _Name As Integer
      Private _Description As Integer
      Private _Allowed As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _Path As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _JournalId = GartaNiaDB.SQLDataReader.GetOrdinal("JournalId")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Allowed = GartaNiaDB.SQLDataReader.GetOrdinal("Allowed")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
      End Sub

      Public ReadOnly Property JournalId As Integer
        Get
          Return GartaNiaDB.GetInteger(_JournalId)
        End Get
      End Property

      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property [Alias] As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property Allowed As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Allowed)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      ''' <summary>
      ''' FillProperties copies this into every search result, so search hits carry the Path column
      ''' along with the other eight fields.
      ''' </summary>
      Public ReadOnly Property Path As String
        Get
          Return GartaNiaDB.GetString(_Path)
        End Get
      End Property

    End Class

#End Region

  End Class

End Namespace
