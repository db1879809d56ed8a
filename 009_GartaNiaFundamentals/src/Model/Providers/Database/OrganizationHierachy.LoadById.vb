' Loads one organization hierarchy node from SQL Server by id and node type and returns it as the
' matching item subclass. LoadById first normalizes the type with FixNodeType and, for types that
' support column views, gathers the explorer view's columns, field types and row count. Document
' agenda items go to LoadAgendaItemById; every other node is read through the
' OrganizationHierachy_LoadById wrapper, filled by a type-specific FillProperties overload and
' then by the shared one, and finally given its custom column values. Each reader wrapper opened
' by the two load methods is closed in a Finally block.
Imports SqlClient = Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Agenda

Namespace Model.Providers.Database
  Partial Public Class OrganizationHierachy
    Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

    ''' <summary>
    ''' Runs the JournalTree_SelectByParentId stored procedure for one parent id and returns its
    ''' rows as a live reader rather than materialized objects.
    ''' </summary>
    Public Function SelectJournalItemsNyJournalId_DR(parentId As Integer) As SqlClient.SqlDataReader
      ' On success this method does not dispose the connection. Ownership passes to the reader
      ' returned below.
      Dim DBConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("JournalTree_SelectByParentId", DBConnection)
      ' The parameter is typed explicitly as Int, so the value is sent with that SQL type rather
      ' than one inferred from the .NET value.
      command.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId

      command.CommandType = CommandType.StoredProcedure
      ' ExecuteReader needs an open connection, so the connection is opened before the Try that
      ' hands it over to the reader.
      DBConnection.Open()
      ' CloseConnection hands the open connection to the returned reader: the caller must close or
      ' dispose the reader, or the connection stays open. If ExecuteReader throws, the command and
      ' connection are disposed here.
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        command.Dispose()
        DBConnection.Dispose()
        ' A bare Throw rethrows the original exception with its stack trace intact once the
        ' command and connection are disposed.
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when the query yields no row. The offset, format and culture arguments are
    ''' used only when custom column values are computed; explorerViewId selects the view whose
    ''' columns are computed.
    ''' </summary>
    Public Overrides Function LoadById(ByVal id As Integer, ByVal type As Enums.NodeType, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal explorerViewId As Integer, ByVal dateFormat As String, ByVal timeFormat As String, ByVal cultureName As String, ByVal isAgendaItem As Boolean) As HierachyItems.Organization.OrganizationItem
      ' The type is rewritten in place, so the Select, the agenda check and the assigned OU.Type
      ' all see the normalized value; for example FileImage is loaded and returned as File.
      FixNodeType(type)
      Dim OU As HierachyItems.Organization.OrganizationItem = Nothing
      ' These defaults remain when the type has no column view: explorerColumns stays empty, so
      ' every custom column branch below is skipped because its Count is zero, and
      ' builtInFieldList stays Nothing.
      Dim doOnlyBuiltInFieldsPresent As Boolean = False
      Dim fieldNameTypes As New Dictionary(Of String, BaseFieldType)
      Dim explorerColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)()
      Dim explorerSortingColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)()
      Dim explorerViewRowCount As Integer = 0
      Dim metaFieldList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
      Dim builtInFieldList As GartaNiaObjectList(Of BuiltInField) = Nothing
      ' The collections and flags are passed in so the view's columns, sorting columns, field
      ' types, row count and field lists can be gathered once and reused for this node.
      If Global.GartaNia.Fundamentals.Model.Explorers.ExplorerView.SupportsColumnView(type) Then
        'In this metod we detect if only builtInFields are present. If so, the fieldsExtractorCache object show be used to get information. Otherwise no extraction of information is needed.
        GetExplorerViewInformation(DatabaseProvider, explorerViewId, explorerColumns, explorerSortingColumns, fieldNameTypes, doOnlyBuiltInFieldsPresent, explorerViewRowCount, metaFieldList, builtInFieldList, False)
      End If

      ' Because FixNodeType maps the mail folder types to Document, those types also take the
      ' agenda path when isAgendaItem is set.
      If isAgendaItem AndAlso type = NodeType.Document Then
        Return LoadAgendaItemById(id, localOffsetHoursSummer, localOffsetHoursWinter, type, dateFormat, timeFormat, cultureName, Nothing, doOnlyBuiltInFieldsPresent, fieldNameTypes, explorerColumns, explorerSortingColumns, explorerViewRowCount, metaFieldList, builtInFieldList)
      End If
      Dim OUDR As OrganizationHierachy_LoadById = Nothing
      Try
        ' The wrapper reads the row produced for this id and type; the Finally below closes it
        ' whether or not filling succeeds.
        OUDR = New OrganizationHierachy_LoadById(OrganizationHierachy_LoadById_DR(id, type))

        ' With no row the Select is skipped, OU stays Nothing and Nothing is returned.
        If OUDR IsNot Nothing AndAlso OUDR.Read Then
          ' Each case creates the subclass and runs its type-specific fill first; the shared fill
          ' after the Select then sets id, display name, audit and permission fields for every
          ' type.
          Select Case type
            Case NodeType.Document
              OU = New HierachyItems.Organization.Document(Me.Provider)
              FillProperties(DirectCast(OU, HierachyItems.Organization.Document), OUDR)
            Case NodeType.File
              OU = New HierachyItems.Organization.File(Me.Provider)
              FillProperties(DirectCast(OU, HierachyItems.Organization.File), OUDR)
            Case NodeType.FileFolder
              OU = New HierachyItems.Organization.FileFolder(Me.Provider)
              FillProperties(DirectCast(OU, HierachyItems.Organization.FileFolder), OUDR)
            Case NodeType.FormFolder
              OU = New HierachyItems.Organization.FormFolder(Me.Provider)
              ' FormFolder has no dedicated overload, so the cast to OrganizationItem picks the
              ' shared overload, and its notes and parent lock flags are copied directly.
              FillProperties(DirectCast(OU, HierachyItems.Organization.OrganizationItem), OUDR)
              DirectCast(OU, HierachyItems.Organization.FormFolder).HasNotes = OUDR.hasNotes
              DirectCast(OU, HierachyItems.Organization.FormFolder).ParentFileIsLocked = OUDR.ParentFileIsLocked
            Case NodeType.FormData
              OU = New HierachyItems.Organization.FormData(Me.Provider)
              FillProperties(DirectCast(OU, HierachyItems.Organization.OrganizationItem), OUDR)
              DirectCast(OU, HierachyItems.Organization.FormData).HasNotes = OUDR.hasNotes
            ' OrganizationalUnit only takes its notes flag and description here; all other fields
            ' come from the shared fill.
            Case NodeType.OrganizationalUnit
              OU = New HierachyItems.Organization.OrganizationalUnit(Me.Provider)
              OU.HasNotes = OUDR.hasNotes
              DirectCast(OU, HierachyItems.Organization.OrganizationalUnit).Description = OUDR.Description
            Case NodeType.OrganizationalUnitFolder
              OU = New HierachyItems.Organization.OrganizationalUnitFolder(Me.Provider)
              FillProperties(DirectCast(OU, HierachyItems.Organization.OrganizationalUnitFolder), OUDR)
            ' Template folders of both kinds get only the shared fields.
            Case NodeType.TemplateFolder, NodeType.EFormTemplateFolder
              OU = New HierachyItems.Organization.TemplateFolder(Me.Provider)
            ' Any other type becomes a plain OrganizationItem carrying only the shared fields.
            Case Else
              OU = New HierachyItems.Organization.OrganizationItem(Me.Provider)
          End Select

          FillProperties(OU, OUDR)

          ' Stores the normalized type, not the type the caller passed in.
          OU.Type = type

          'Fill custom column properties
          If TypeOf OU Is HierachyItems.Organization.File Then
            If explorerColumns IsNot Nothing AndAlso explorerColumns.Count > 0 Then
              FillCustomColumnsProperties(Nothing, DirectCast(OU, HierachyItems.Organization.File), Nothing, Nothing, explorerColumns, fieldNameTypes, doOnlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, Nothing, Me.DatabaseProvider, metaFieldList, builtInFieldList, False)
            End If

          ElseIf TypeOf OU Is HierachyItems.Organization.Document Then
            If explorerColumns IsNot Nothing AndAlso explorerColumns.Count > 0 Then
              FillCustomColumnsProperties(DirectCast(OU, HierachyItems.Organization.Document), Nothing, Nothing, Nothing, explorerColumns, fieldNameTypes, doOnlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, Nothing, Me.DatabaseProvider, metaFieldList, builtInFieldList, False)
            End If
          ElseIf TypeOf OU Is HierachyItems.Organization.FileFolder Then
            If explorerColumns IsNot Nothing AndAlso explorerColumns.Count > 0 Then
              FillCustomColumnsProperties(Nothing, Nothing, DirectCast(OU, HierachyItems.Organization.FileFolder), Nothing, explorerColumns, fieldNameTypes, doOnlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, Nothing, Me.DatabaseProvider, metaFieldList, builtInFieldList, False)
            End If
          ElseIf TypeOf OU Is HierachyItems.Organization.FormFolder Then
            If explorerColumns IsNot Nothing AndAlso explorerColumns.Count > 0 Then
              ' Form folders use the local helper, which fills only built-in field values and
              ' leaves other fields empty.
              FillCustomColumnPropertiesForFormFolder(DirectCast(OU, HierachyItems.Organization.FormFolder), explorerColumns, fieldNameTypes, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter)
            End If
          ElseIf TypeOf OU Is HierachyItems.Organization.OrganizationalUnitFolder Then
            If explorerColumns IsNot Nothing AndAlso explorerColumns.Count > 0 Then
              FillCustomColumnsProperties(Nothing, Nothing, Nothing, DirectCast(OU, HierachyItems.Organization.OrganizationalUnitFolder), explorerColumns, fieldNameTypes, doOnlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, Nothing, Me.DatabaseProvider, metaFieldList, builtInFieldList, False)
            End If
          ElseIf TypeOf OU Is HierachyItems.Organization.OrganizationalUnit Then
            'This item also support custym columns
            If explorerColumns IsNot Nothing AndAlso explorerColumns.Count > 0 Then
              FillCustomColumnProperties(DirectCast(OU, HierachyItems.Organization.OrganizationalUnit), explorerColumns, fieldNameTypes, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter)
            End If
          End If

        End If


      Finally
        ' Closing in Finally releases the reader even when a fill throws; the exception still
        ' propagates to the caller.
        If OUDR IsNot Nothing Then
          OUDR.Close()
        End If
      End Try

      Return OU
    End Function


    ''' <summary>
    ''' For each column, builds a field name to value map: built-in fields get their system value
    ''' from the form folder, other fields known to the view get an empty string, and fields missing
    ''' from fieldNameType are left out. For example, Fields {"Created","Notes"} with types
    ''' {"created": BuiltInFieldValue, "notes": another type} yields {"Created": the system value,
    ''' "Notes": ""}. SetValue then derives the column value, a clone is kept and the value is
    ''' recorded under the descriptor id.
    ''' </summary>
    Private Sub FillCustomColumnPropertiesForFormFolder(ByVal formFolder As HierachyItems.Organization.FormFolder, ByVal columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), ByVal fieldNameType As Dictionary(Of String, BaseFieldType), ByVal dateFormat As String, ByVal timeFormat As String, ByVal explorerViewRowCount As Integer, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer)
      If columns IsNot Nothing Then
        Dim valueDictionary As GartaNiaDictionary(Of Integer, String) = New GartaNiaDictionary(Of Integer, String)()
        Dim filteredColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)()
        Dim fieldNameValueDictionary As Dictionary(Of String, String)
        Dim columnType As BaseFieldType


        ' The descriptors in columns are changed by SetValue, so after the loop they hold this
        ' folder's values.
        For Each column As GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor In columns
          'There is always atleeast one field supported.
          fieldNameValueDictionary = New Dictionary(Of String, String)
          For Each fieldName As String In column.Fields
            'We only want to read Builtin values for filtering. We dont want to change the data for filtering
            If fieldNameType.ContainsKey(fieldName.ToLower) Then
              Dim fieldValue As String
              columnType = fieldNameType.Item(fieldName.ToLower())
              If columnType = BaseFieldType.BuiltInFieldValue Then
                fieldValue = GetSystemFieldValue(Global.GartaNia.Fundamentals.Model.MetaForms.Field.GetBuiltInFieldEnumValueFromString(fieldName), formFolder, localOffsetHoursSummer, localOffsetHoursWinter, dateFormat, timeFormat)
              Else
                fieldValue = String.Empty
              End If

              ' If a column lists the same field name twice, the first value is kept and the
              ' duplicate is ignored.
              If Not fieldNameValueDictionary.ContainsKey(fieldName) Then
                fieldNameValueDictionary.Add(fieldName, fieldValue)
              End If
            End If
          Next

          column.SetValue(fieldNameValueDictionary, explorerViewRowCount, DatabaseProvider)
          ' The clone is taken after SetValue, so the copy is made once this folder's value has
          ' been set on the column.
          filteredColumns.Add(column.Clone(False))
          valueDictionary.Add(column.ExplorerColumnDescriptorId, column.Value)
        Next


        ' The clone list replaces any custom columns already on the folder, and the id to value
        ' map is handed over next.
        formFolder.CustomColumns = filteredColumns
        formFolder.AddExplorerColumnDescriptorResponse(valueDictionary)
      End If
    End Sub

    ''' <summary>
    ''' Same steps as FillCustomColumnPropertiesForFormFolder: built-in fields get system values,
    ''' other known fields get empty strings, and each column gets its value, a clone and an id
    ''' entry. Declared Overloads so it sits beside other FillCustomColumnProperties signatures.
    ''' </summary>
    Private Overloads Sub FillCustomColumnProperties(formFolder As HierachyItems.Organization.FormFolder, columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), fieldNameType As Dictionary(Of String, BaseFieldType), dateFormat As String, timeFormat As String, explorerViewRowCount As Integer, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer)
      If columns IsNot Nothing Then
        Dim valueDictionary As GartaNiaDictionary(Of Integer, String) = New GartaNiaDictionary(Of Integer, String)()
        Dim filteredColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)()
        Dim fieldNameValueDictionary As Dictionary(Of String, String)
        Dim columnType As BaseFieldType


        For Each column As GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor In columns
          'There is always atleeast one field supported.
          fieldNameValueDictionary = New Dictionary(Of String, String)
          For Each fieldName As String In column.Fields
            'We only want to read Builtin values for filtering. We dont want to change the data for filtering
            If fieldNameType.ContainsKey(fieldName.ToLower) Then
              Dim fieldValue As String
              columnType = fieldNameType.Item(fieldName.ToLower())
              If columnType = BaseFieldType.BuiltInFieldValue Then
                fieldValue = GetSystemFieldValue(Global.GartaNia.Fundamentals.Model.MetaForms.Field.GetBuiltInFieldEnumValueFromString(fieldName), formFolder, localOffsetHoursSummer, localOffsetHoursWinter, dateFormat, timeFormat)
              Else
                fieldValue = String.Empty
              End If

              If Not fieldNameValueDictionary.ContainsKey(fieldName) Then
                fieldNameValueDictionary.Add(fieldName, fieldValue)
              End If
            End If
          Next

          column.SetValue(fieldNameValueDictionary, explorerViewRowCount, DatabaseProvider)
          filteredColumns.Add(column.Clone(False))
          valueDictionary.Add(column.ExplorerColumnDescriptorId, column.Value)
        Next


        formFolder.CustomColumns = filteredColumns
        formFolder.AddExplorerColumnDescriptorResponse(valueDictionary)
      End If
    End Sub
    ''' <summary>
    ''' Loads a document that is an agenda item through its own reader wrapper and returns Nothing
    ''' when no row is read. Unlike LoadById, it makes one FillProperties call with the agenda
    ''' wrapper and does not set Type here.
    ''' </summary>
    Public Function LoadAgendaItemById(ByVal id As Integer, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal explorerViewId As Integer, ByVal dateFormat As String, ByVal timeFormat As String, ByVal cultureName As String, ByVal fieldExtractorCache As FieldExtractorCache, ByVal onlyBuiltInFieldsPresent As Boolean, fieldNameTypeDictionary As Dictionary(Of String, BaseFieldType), explorerColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), explorerSortingColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), explorerViewRowCount As Integer, metaFieldList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field), builtInFieldList As GartaNiaObjectList(Of Enums.Designer.BuiltInField)) As HierachyItems.Organization.OrganizationItem
      Dim document As HierachyItems.Organization.Document = Nothing
      Dim OUDR As OrganizationHierachy_LoadAgendaItemById = Nothing
      Try
        OUDR = New OrganizationHierachy_LoadAgendaItemById(OrganizationHierachy_LoadAgendaItemById_DR(id))

        If OUDR IsNot Nothing AndAlso OUDR.Read Then
          document = New HierachyItems.Organization.Document(Me.Provider)
          FillProperties(document, OUDR)
          'Load the custom columns values
          If explorerColumns IsNot Nothing AndAlso explorerColumns.Count > 0 Then
            ' The extractor cache is passed on here, while LoadById calls this method with Nothing
            ' for it.
            FillCustomColumnsProperties(document, Nothing, Nothing, Nothing, explorerColumns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, fieldExtractorCache, Me.DatabaseProvider, metaFieldList, builtInFieldList, False)
          End If
        End If
      Finally
        If OUDR IsNot Nothing Then
          ' Closed in Finally so the reader is released even if filling or the custom column step
          ' throws.
          OUDR.Close()
        End If
      End Try

      Return document
    End Function

    ''' <summary>
    ''' Maps alias node types onto the types the loader builds: FileImage to File, the three mail
    ''' folder types to Document and LinkedFolder to FileFolder; any other value is left unchanged.
    ''' Shadows hides a base member of the same name.
    ''' </summary>
    Private Shadows Sub FixNodeType(ByRef type As Enums.NodeType)
      If type = NodeType.FileImage Then
        type = NodeType.File
      ElseIf type = NodeType.GartaNiaMailFolder OrElse type = NodeType.GartaNiaMailSentFolder OrElse type = NodeType.GartaNiaMailDraftsFolder Then
        type = NodeType.Document
      ElseIf type = NodeType.LinkedFolder Then
        type = NodeType.FileFolder
      End If

    End Sub

    ''' <summary>
    ''' Sets the fields shared by every node type; LoadById runs it after the type-specific
    ''' overload, so its values are the final ones for fields both write.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal item As HierachyItems.Organization.OrganizationItem, ByVal OUDR As OrganizationHierachy_LoadById)
      With item
        .Id = OUDR.id
        If TypeOf item Is HierachyItems.Organization.File Then
          ' File names are composed by the formatter from the stored name, the file number and the
          ' display pattern; other types use the stored name as is.
          .DisplayName = HierachyItems.Organization.OUItemNameFormatter.GetFileName(OUDR.DisplayName, OUDR.Number, OUDR.DisplayNamePattern)
        Else
          .DisplayName = OUDR.DisplayName
        End If
        ' Every '#' becomes '_', for example "Report #3" becomes "Report _3", for all node types.
        If .DisplayName.Contains("#") Then
          .DisplayName = .DisplayName.Replace("#", "_")
        End If

        .ParentType = OUDR.parenttype
        .ParentId = OUDR.parentid
        .Created = OUDR.Created
        ' Each user name is resolved through UserInformation.LoadById with the stored name also
        ' passed in, so every load makes one lookup for the creator and one for the last editor.
        .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, OUDR.CreatedBy, OUDR.CreatedBy_Name).DisplayName
        .CreatedBy_Id = OUDR.CreatedBy
        .LastEdited = OUDR.LastEdited
        .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, OUDR.LastEditedBy, OUDR.LastEditedBy_Name).DisplayName
        .LastEditedBy_Id = OUDR.LastEditedBy
        .PermissionRootRecordId = OUDR.PermissionRootRecordId
        .PermissionRootTableId = CType(OUDR.PermissionRootTableId, Enums.TableId)
        .PermissionsDisconnected = OUDR.PermissionsDisconnected
        ' The favourites column is numeric: any non-zero value means True.
        .IsInFavourites = OUDR.IsInFavourites <> 0

      End With
    End Sub

    ''' <summary>
    ''' Copies the document columns. Name lookups, the publisher name and the agenda item each
    ''' trigger further loads, so one document load can reach several other sources.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal item As HierachyItems.Organization.Document, ByVal OUDR As OrganizationHierachy_LoadById)
      With item
        .CheckedOutToId = OUDR.CheckOutTo
        ' The checked-out user is kept as a full UserInformation object, loaded with only the id,
        ' next to the raw id.
        .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, OUDR.CheckOutTo)

        .FileId = OUDR.fileId
        .PathToPreview = OUDR.PathToPreview
        .PathToThumbnail = OUDR.PathToThumbnail
        .ImageSize = OUDR.ImageSize
        .Link = OUDR.Link
        .LinkType = OUDR.LinkType
        .MajorVersion = OUDR.MajorVersion
        .MinorVersion = OUDR.MinorVersion
        .Extension = OUDR.Extension
        .IsOffline = OUDR.IsOffline <> 0
        ' The offline state is read only when the item is offline; for example IsOffline 0 with
        ' FullOffline 2 still gives NotSet.
        If .IsOffline Then
          .OfflineState = DirectCast(OUDR.FullOffline, Enums.OfflineState)
        Else
          .OfflineState = Enums.OfflineState.NotSet
        End If
        ' StatusId and FileStatusId are both taken from the same Status column.
        .StatusId = OUDR.Status  'Archive
        .FileStatusId = OUDR.Status  'File
        .TasksCount = OUDR.tasksCount
        .HasNotes = OUDR.hasNotes
        .Locked = OUDR.Locked
        .ParentFileIsLocked = OUDR.ParentFileIsLocked
        ' A non-empty description wins over the summary column: Description "" with Summary "abc"
        ' gives "abc", while Description "x" gives "x".
        If String.IsNullOrEmpty(OUDR.Description) Then
          .Summary = OUDR.Summary
        Else
          .Summary = OUDR.Description
        End If
        .FileSize = OUDR.FileSize
        .DocumentTypeName = OUDR.DocumentTypeName
        .Status = OUDR.StatusName
        .CustomData = OUDR.CustomData
        .Number = OUDR.Number
        .Published = OUDR.Published
        .PublishedBy = OUDR.PublishedBy
        ' The publisher name is looked up only for a positive publisher id; otherwise
        ' PublishedBy_Name keeps its default.
        If OUDR.PublishedBy > 0 Then
          .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, OUDR.PublishedBy, OUDR.PublishedBy_Name).DisplayName
        End If
        .Description = OUDR.Description
        .CheckOutDate = OUDR.CheckOutDate
        ' A FileId of -1 marks a custom template; any other value marks an ordinary document.
        If .FileId = -1 Then
          .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
        Else
          .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.Document
        End If
        .DocumentType = OUDR.DocumentType
        .HasShortcut = OUDR.HasShortcut <> 0
        .IsInFavourites = OUDR.IsInFavourites <> 0
        .IsPublishedOnExternalSite = OUDR.IsPublishedOnExternalSite
        .PermissionRootRecordId = OUDR.PermissionRootRecordId
        .PermissionRootTableId = CType(OUDR.PermissionRootTableId, Enums.TableId)
        .PermissionsDisconnected = OUDR.PermissionsDisconnected
        .TypeName = OUDR.DocumentTypeName
        .TemplateVersion = OUDR.TemplateVersion

        ' CInt(True) is -1 in Visual Basic, so Math.Abs turns True into 1 and False into 0.
        .Attachments = Math.Abs(CInt(OUDR.HasChildDocuments))
        .IdentityValue = OUDR.IdentityValue
        .ArchivingAction = OUDR.ArchivingAction
        .DocumentTypeId = OUDR.DocumentTypeId

        .LatestActiveVersion_Description = OUDR.LatestActiveVersion_Description

        .AgendaItemId = OUDR.AgendaItemId
        ' The agenda item is loaded only for a positive id; otherwise the property is not set.
        If .AgendaItemId > 0 Then
          .AgendaItem(False) = AgendaItem.LoadById(Me.Provider, .AgendaItemId)
        End If
        .DocumentDirection = CType(OUDR.DocumentDirection, Enums.DocumentDirection)
        .UseAsSource = OUDR.UseAsSource
        .OutlookItemKind = CType(OUDR.OutlookItemKind, Enums.OutlookItemKind)
        .LatestActiveVersion_Approved = OUDR.LatestActiveVersion_Approved
        .HasAttachment = OUDR.HasAttachment

        .PACReferenceId = OUDR.PACReferenceId
        .IsInProcessSigning = OUDR.IsInProcessSigning
        .EnvelopesSubStatusesBitSum = OUDR.EnvelopesSubStatusesBitSum
        .CertifiedBySigning = CType(OUDR.CertifiedBySigning, SigningEnums.SigningType)
        .AutomaticDiscardingState = OUDR.AutomaticDiscardingState
        .ReadOnlyExtension = OUDR.ReadOnlyExtension

        .DateTaken = OUDR.DateTaken
        .OneDriveId = OUDR.OneDriveId
        .OneDrivePublishDate = OUDR.OneDrivePublishDate
        ' Visual Basic strings have no escapes, so this replaces two literal backslashes with one,
        ' for example "a\\b" becomes "a\b".
        .Path = OUDR.GartaNiaLocation.Replace("\\", "\")
        .MailListId = OUDR.MailListId
        .DocumentProjectNumber = OUDR.DocumentProjectNumber
        .DocumentProjectTitle = OUDR.DocumentProjectTitle
        .AutomaticDiscardingCodeId = OUDR.AutomaticDiscardingCodeId
        .AutomaticDiscardedDate = OUDR.AutomaticDiscardedDate
        .AutomaticDiscardingCodeName = OUDR.AutomaticDiscardingCodeName
      End With
    End Sub

    ''' <summary>
    ''' Copies the file columns; unlike the document fill, Summary comes straight from the summary
    ''' column and the Status column sets only StatusId.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal item As HierachyItems.Organization.File, ByVal OUDR As OrganizationHierachy_LoadById)
      With item

        .IsOffline = OUDR.IsOffline <> 0
        If .IsOffline Then
          .OfflineState = DirectCast(OUDR.FullOffline, Enums.OfflineState)
        Else
          .OfflineState = Enums.OfflineState.NotSet
        End If
        .StatusId = OUDR.Status  'Archive
        .TasksCount = OUDR.tasksCount
        .HasNotes = OUDR.hasNotes
        .Summary = OUDR.Summary
        .Status = OUDR.StatusName
        .CustomData = OUDR.CustomData
        .Number = OUDR.Number
        .Description = OUDR.Description
        .HasShortcut = OUDR.HasShortcut <> 0
        .IsInFavourites = OUDR.IsInFavourites <> 0
        .HasWebPage = OUDR.HasWebPage
        .PermissionRootRecordId = OUDR.PermissionRootRecordId
        .PermissionRootTableId = CType(OUDR.PermissionRootTableId, Enums.TableId)
        .PermissionsDisconnected = OUDR.PermissionsDisconnected
        .TypeName = OUDR.DocumentTypeName
        .IdentityValue = OUDR.IdentityValue
        .ArchivingAction = OUDR.ArchivingAction
        .FileTypeId = OUDR.FileTypeId
        .Locked = OUDR.Locked
        .PACReferenceId = OUDR.PACReferenceId
        .ParentFileNumber = OUDR.ParentFileNumber
        .ParentFileTitle = OUDR.ParentFileTitle

        .AutomaticDiscardingState = OUDR.AutomaticDiscardingState
        .AutomaticDiscardingCodeId = OUDR.AutomaticDiscardingCodeId
        .AutomaticDiscardedDate = OUDR.AutomaticDiscardedDate
        .AutomaticDiscardingCodeName = OUDR.AutomaticDiscardingCodeName
      End With
    End Sub

    ''' <summary>
    ''' Copies the file folder columns, including the owning file's number and title.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal item As HierachyItems.Organization.FileFolder, ByVal OUDR As OrganizationHierachy_LoadById)
      With item
        .FileId = OUDR.fileId
        ' The IsImageFolder column value is cast directly to the folder type enum, so its numbers
        ' must match that enum's values.
        .FolderType = CType(OUDR.IsImageFolder, Model.FileFolder.FolderTypes)
        .IsOffline = OUDR.IsOffline <> 0
        If .IsOffline Then
          .OfflineState = DirectCast(OUDR.FullOffline, Enums.OfflineState)
        Else
          .OfflineState = Enums.OfflineState.NotSet
        End If
        .FileStatusId = OUDR.Status  'File
        .TasksCount = OUDR.tasksCount
        .HasNotes = OUDR.hasNotes
        .Description = OUDR.Description
        ' The folder counts as having children if it holds either documents or document shortcuts.
        .HasChildDocuments = OUDR.HasChildDocuments OrElse OUDR.HasChildDocumentShortCuts
        .HasNotes = OUDR.hasNotes
        .IsInFavourites = OUDR.IsInFavourites <> 0
        .PermissionRootRecordId = OUDR.PermissionRootRecordId
        .PermissionRootTableId = CType(OUDR.PermissionRootTableId, Enums.TableId)
        .PermissionsDisconnected = OUDR.PermissionsDisconnected
        .ParentFileIsLocked = OUDR.ParentFileIsLocked
        .FileTitle = OUDR.ParentFileTitle
        .FileNumber = OUDR.ParentFileNumber

        .AutomaticDiscardingState = OUDR.AutomaticDiscardingState
        .AutomaticDiscardingCodeId = OUDR.AutomaticDiscardingCodeId
        .AutomaticDiscardedDate = OUDR.AutomaticDiscardedDate
        .AutomaticDiscardingCodeName = OUDR.AutomaticDiscardingCodeName
      End With
    End Sub

    ''' <summary>
    ''' Sets only the unit id, notes, description and favourites; the shared fill supplies the rest.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal item As HierachyItems.Organization.OrganizationalUnitFolder, ByVal OUDR As OrganizationHierachy_LoadById)
      With item
        .OUId = OUDR.OUId
        .HasNotes = OUDR.hasNotes
        .Description = OUDR.Description
        .IsInFavourites = OUDR.IsInFavourites <> 0
      End With
    End Sub


  End Class
End Namespace
