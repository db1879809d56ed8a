' Reads organization-hierarchy rows from database readers and turns them into hierarchy items
' (documents, files, file folders, organizational units, form folders and form data) for
' explorer-style views. Each loader wraps a *_DR call in a typed reader, reads it row by row,
' creates a new item bound to DatabaseProvider, copies the row's columns through an overloaded
' FillProperties, and closes the reader in a Finally block. Several loaders then fill custom
' explorer column values and sort the list, either by the caller's sorting columns or by
' DisplayName. When the parent is a file, the DisplayName sort uses that file's own direction. The
' Document overload of FillProperties also resolves user names and the linked agenda item through
' Provider, so a single row can start further loads. CanViewParent skips the reader wrappers and
' runs a stored procedure directly, reading back its return value.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Providers.SQL
Imports System.ComponentModel

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy
        Inherits Fundamentals.Model.Providers.OrganizationHierachy

        ''' <summary>
        ''' Copies one agenda-item reader row onto a Document. Most columns are taken as they are. A
        ''' few are derived: the display name is made free of '#', the offline state depends on the
        ''' offline flag, and the summary falls back between two columns. Related objects are also
        ''' loaded here: creator, last editor, checked-out user, publisher and agenda item, each
        ''' through its own LoadById call. A long list therefore costs several extra lookups per
        ''' row.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal item As HierachyItems.Organization.Document, ByVal OUDR As OrganizationHierachy.OrganizationHierachy_LoadAgendaItemById)
            With item
                .Id = OUDR.id
                .Type = NodeType.Document
                .DisplayName = OUDR.DisplayName
                ' Every '#' in the name becomes '_'. For example, "Plan#2#final" turns into
                ' "Plan_2_final". Names without '#' are left untouched.
                If .DisplayName.Contains("#") Then
                    .DisplayName = .DisplayName.Replace("#", "_")
                End If
                .ParentType = OUDR.parenttype
                .ParentId = OUDR.parentid
                .Created = OUDR.Created
                ' The row's stored creator name is passed together with the id. Only the
                ' DisplayName of the returned user is kept, while the raw id is kept separately in
                ' CreatedBy_Id.
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, OUDR.CreatedBy, OUDR.CreatedBy_Name).DisplayName
                .CreatedBy_Id = OUDR.CreatedBy
                .LastEdited = OUDR.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, OUDR.LastEditedBy, OUDR.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = OUDR.LastEditedBy
                .CheckedOutToId = OUDR.CheckOutTo
                ' Unlike the creator and editor lookups, this one passes no stored name. It also
                ' keeps the whole user object rather than just its display name.
                .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, OUDR.CheckOutTo)

                .FileId = OUDR.fileId
                .PathToPreview = OUDR.PathToPreview
                .PathToThumbnail = OUDR.PathToThumbnail
                .ImageSize = OUDR.ImageSize

                .Link = OUDR.Link
                .LinkType = CType(OUDR.LinkType, LinkType)
                .MajorVersion = OUDR.MajorVersion
                .MinorVersion = OUDR.MinorVersion
                .Extension = OUDR.Extension

                ' IsOffline is stored as a number, and any nonzero value counts as offline. When
                ' the row is online, FullOffline is ignored and the state is forced to NotSet. For
                ' example, IsOffline = 0 with FullOffline = 2 still gives NotSet.
                .IsOffline = OUDR.IsOffline <> 0
                If .IsOffline Then
                    ' CType from an integer to an enum does not check range. A FullOffline value
                    ' with no matching OfflineState member is stored as that raw number.
                    .OfflineState = CType(OUDR.FullOffline, OfflineState)
                Else
                    .OfflineState = OfflineState.NotSet
                End If

                .FileStatusId = OUDR.Status
                .TasksCount = OUDR.tasksCount
                .HasNotes = OUDR.hasNotes
                .Locked = OUDR.Locked
                .ParentFileIsLocked = OUDR.ParentFileIsLocked

                ' Description wins when it is non-empty, and Summary is only used as a fallback.
                ' For example, Description "" with Summary "Q3 notes" gives "Q3 notes".
                ' Description "Draft" gives "Draft" whatever Summary holds.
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
                ' The publisher's name is resolved only for a positive id. For 0 or a negative
                ' value, PublishedBy_Name is not assigned here, while the raw PublishedBy id is
                ' still copied above.
                If OUDR.PublishedBy > 0 Then
                    .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, OUDR.PublishedBy, OUDR.PublishedBy_Name).DisplayName
                End If


                .Description = OUDR.Description
                .CheckOutDate = OUDR.CheckOutDate

                ' A FileId of exactly -1 marks the document as a custom template. Every other
                ' value, including 0, gives a normal Document usage type.
                If .FileId = -1 Then
                    .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
                Else
                    .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
                End If
                ' The enum conversions here and for DocumentDirection below are unchecked integer
                ' casts, so values from the row go through even if no enum member matches.
                .DocumentType = CType(OUDR.DocumentType, Enums.DocumentType)
                .HasShortcut = OUDR.HasShortcut
                .IsPublishedOnExternalSite = OUDR.IsPublishedOnExternalSite
                .PermissionRootRecordId = OUDR.PermissionRootRecordId
                .PermissionRootTableId = OUDR.PermissionRootTableId
                .PermissionsDisconnected = OUDR.PermissionsDisconnected
                .TypeName = OUDR.DocumentTypeName
                .TemplateVersion = OUDR.TemplateVersion
                .Attachments = Math.Abs(If(OUDR.HasChildDocuments, 1, 0))

                .IdentityValue = OUDR.IdentityValue

                .ArchivingAction = OUDR.ArchivingAction

                .DocumentTypeId = OUDR.DocumentTypeId
                .LatestActiveVersion_Description = OUDR.LatestActiveVersion_Description
                .AgendaItemId = OUDR.AgendaItemId
                ' The agenda item is loaded only when the id is positive, so rows with 0 or a
                ' negative id leave the AgendaItem property unset.
                If .AgendaItemId > 0 Then
                    .AgendaItem(False) = Fundamentals.Model.Agenda.AgendaItem.LoadById(Provider, .AgendaItemId)
                End If

                .DocumentDirection = CType(OUDR.DocumentDirection, Enums.DocumentDirection)
                ' This assignment comes after the HasChildDocuments-based one, so Attachments ends
                ' up holding the row's Attachments column.
                .Attachments = OUDR.Attachments


            End With
        End Sub
        Public Overrides Function LoadByIdList(ByVal idList As String, ByVal type As NodeType, ByVal searchResultViewId As Integer, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal dateFormat As String, ByVal timeFormat As String, ByVal cultureName As String) As GartaNiaObjectList(Of OrganizationItem)
            Throw New Exception("Not implemented")
        End Function


        ''' <code1>UserClasses.BaseUser</code1>
        ''' <code3>Fundamentals.Database</code3>	
        Private Function LoadDailyMail() As GartaNiaObjectList(Of HierarchyItem)
            ' Every row of the daily-mail reader becomes a Document marked as not a shortcut, and
            ' rows are added in reader order without sorting.
            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)
            Dim OUDR As OrganizationHierachy_LoadDailyMail
            Try
                OUDR = New OrganizationHierachy_LoadDailyMail(OrganizationHierachy_LoadDailyMail_DR())
                While OUDR.Read
                    Dim rec As HierachyItems.Organization.Document
                    rec = New HierachyItems.Organization.Document(DatabaseProvider)
                    FillProperties(rec, OUDR)
                    rec.IsShortCut = False
                    returnList.Add(rec)
                End While
                ' Returning from inside the Try still runs the Finally block, so the reader is
                ' closed before the caller gets the list.
                Return returnList
            Finally
                ' OUDR stays Nothing if the *_DR call or the wrapper constructor throws, which is
                ' why it is checked before Close.
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try
        End Function
        ''' <summary>
        ''' Asks the CanViewParent stored procedure whether the current DatabaseProvider.UserId may
        ''' see the given parent. Its RETURN value is read through a ReturnValue parameter, and a
        ''' new connection is opened and closed for every call.
        ''' </summary>
        Private Function CanViewParent(parentId As Integer, parentType As NodeType) As Boolean
            Dim conn = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd = New SqlCommand("CanViewParent", conn)

            Try
                cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
                cmd.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
                cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
                ' A ReturnValue parameter receives the procedure's RETURN status rather than a
                ' result set, which is why ExecuteNonQuery is enough.
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                ' The connection is closed even when execution throws, and the exception then
                ' propagates to the caller.
                conn.Close()
            End Try

            ' Parameter values stay on the command after the connection is closed, so reading here
            ' is valid. CBool turns any nonzero return into True and 0 into False. For example, a
            ' procedure returning 1 means the parent is viewable.
            Return CBool(cmd.Parameters("@ReturnResult").Value)
        End Function
        ''' <summary>
        ''' Builds the list of files shown in the DNWE cases folder. Each item is flagged as online,
        ''' as not a shortcut, and as being in that folder. The list is then sorted by DisplayName,
        ''' ascending.
        ''' </summary>
        Public Function LoadDNWECases() As GartaNiaObjectList(Of HierarchyItem)

            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)
            Dim OUDR As OrganizationHierachy_LoadDNWECases
            Try
                OUDR = New OrganizationHierachy_LoadDNWECases(OrganizationHierachy_LoadDNWECases_DR())
                While OUDR.Read
                    ' Only the first row for a given FileID is kept. A later row carrying the same
                    ' id as an item already in the list is skipped, so joins that return a file
                    ' several times still give one entry.
                    If returnList.Where(Function(x) x.Id = OUDR.FileID).Count <= 0 Then
                        Dim rec As Organization.File = New Organization.File(DatabaseProvider)
                        FillProperties(rec, OUDR)
                        rec.IsShortCut = False
                        rec.IsOffline = False
                        rec.IsInDNWECasesFolder = True
                        ' This check runs after FillProperties, so it compares the filled display
                        ' name against the localized general-archive label. A matching item is
                        ' dropped by moving on to the next row before it is added.
                        If rec.DisplayName = Label.GetLabel("@general_generalarchive", DatabaseProvider) Then
                            Continue While
                        End If
                        returnList.Add(rec)
                    End If

                End While

            Finally
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try
            ' The provider's SortingType is copied onto the list before sorting, so the
            ' DisplayName sort follows the provider's sorting setting.
            returnList.SortingType = SortingType
            returnList.Sort("DisplayName", ListSortDirection.Ascending)
            Return returnList
        End Function

        ''' <code1>UserClasses.BaseUser</code1>
        ''' <code3>Fundamentals.Database</code3>	
        Private Function LoadFormsByParent(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of HierarchyItem)
            ' Reads form folders first and form data second from two separate readers. In the
            ' result all folders come before all data entries, each group in its own reader order,
            ' and the list is not sorted.
            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)
            Dim OUDR As OrganizationHierachy_LoadFormFoldersByParent
            Try
                OUDR = New OrganizationHierachy_LoadFormFoldersByParent(OrganizationHierachy_LoadFormFoldersByParent_DR(parentId, parentType))
                While OUDR.Read
                    Dim rec As HierachyItems.Organization.FormFolder = New HierachyItems.Organization.FormFolder(DatabaseProvider)
                    FillProperties(rec, OUDR)
                    returnList.Add(rec)
                End While
            Finally
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try
            ' The second reader is opened only after the first one has been closed in its Finally
            ' block, so the two never stay open at the same time.
            Dim OUDR2 As OrganizationHierachy_LoadFormDatasByParent
            Try
                OUDR2 = New OrganizationHierachy_LoadFormDatasByParent(OrganizationHierachy_LoadFormDatasByParent_DR(parentId, parentType))
                While OUDR2.Read
                    Dim rec As HierachyItems.Organization.FormData = New HierachyItems.Organization.FormData(DatabaseProvider)
                    FillProperties(rec, OUDR2)
                    returnList.Add(rec)
                End While
            Finally
                If OUDR2 IsNot Nothing Then OUDR2.Close()
            End Try

            Return returnList
        End Function

        ''' <code1>UserClasses.BaseUser</code1>
        ''' <code3>Fundamentals.Database</code3>	
        Private Function LoadArchieveByParent(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal pageNumber As Integer) As GartaNiaObjectList(Of HierarchyItem)
            ' Loads one page of archive documents for the parent, with pageNumber passed straight
            ' to the reader call.
            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)

            Dim OUDR As OrganizationHierachy_LoadArchiveDocumentsByParent
            Try
                OUDR = New OrganizationHierachy_LoadArchiveDocumentsByParent(OrganizationHierachy_LoadArchiveDocumentsByParent_DR(parentId, parentType, pageNumber))
                ' The extra FillProperties argument is True for the first row only and False for
                ' every later row. For example, three rows get True, False, False.
                Dim first = True
                While OUDR.Read
                    Dim rec As HierachyItems.Organization.Document
                    rec = New HierachyItems.Organization.Document(DatabaseProvider)
                    FillProperties(rec, OUDR, first)
                    If first Then
                        first = False
                    End If
                    rec.IsShortCut = False
                    returnList.Add(rec)
                End While
            Finally
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try

            Return returnList
        End Function
        ''' <summary>
        ''' Loads files for automatic discarding under the given parent. Unlike the folder and
        ''' document variants below, it marks each item as not a shortcut.
        ''' </summary>
        Private Function LoadAutomaticDiscardingArchieveFilesByParent(ByVal parentId As Integer) As GartaNiaObjectList(Of HierarchyItem)
            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)
            Dim OUDR As OrganizationHierachy_LoadAutomaticDiscardingArchieveFilesByParent
            Try
                OUDR = New OrganizationHierachy_LoadAutomaticDiscardingArchieveFilesByParent(OrganizationHierachy_LoadAutomaticDiscardingArchieveFilesByParent_DR(parentId))
                While OUDR.Read
                    Dim rec As Organization.File = New Organization.File(DatabaseProvider)
                    FillProperties(rec, OUDR)
                    rec.IsShortCut = False
                    returnList.Add(rec)
                End While
            Finally
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try
            Return returnList
        End Function

        ''' <summary>
        ''' Loads the folders for automatic discarding under the parent as FileFolder items, in
        ''' reader order and without sorting.
        ''' </summary>
        Private Function LoadAutomaticDiscardingArchieveFoldersByParent(ByVal parentId As Integer) As GartaNiaObjectList(Of HierarchyItem)
            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)
            Dim OUDR As OrganizationHierachy_LoadAutomaticDiscardingArchieveFoldersByParent
            Try
                OUDR = New OrganizationHierachy_LoadAutomaticDiscardingArchieveFoldersByParent(OrganizationHierachy_LoadAutomaticDiscardingArchieveFoldersByParent_DR(parentId))
                While OUDR.Read
                    Dim rec As Organization.FileFolder = New Organization.FileFolder(DatabaseProvider)
                    FillProperties(rec, OUDR)
                    returnList.Add(rec)
                End While
            Finally
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try
            Return returnList
        End Function

        ''' <summary>
        ''' Loads the documents for automatic discarding under the parent as Document items.
        ''' IsShortCut is not touched, so it keeps whatever FillProperties or the constructor set.
        ''' </summary>
        Private Function LoadAutomaticDiscardingArchieveDocumentsByParent(ByVal parentId As Integer) As GartaNiaObjectList(Of HierarchyItem)
            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)
            Dim OUDR As OrganizationHierachy_LoadAutomaticDiscardingArchieveDocumentsByParent
            Try
                OUDR = New OrganizationHierachy_LoadAutomaticDiscardingArchieveDocumentsByParent(OrganizationHierachy_LoadAutomaticDiscardingArchieveDocumentsByParent_DR(parentId))
                While OUDR.Read
                    Dim rec As HierachyItems.Organization.Document
                    rec = New HierachyItems.Organization.Document(DatabaseProvider)
                    FillProperties(rec, OUDR)
                    returnList.Add(rec)
                End While
            Finally
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try
            Return returnList
        End Function

        ''' <summary>
        ''' Loads one page of mixed items for automatic discarding, identified by parent id and page
        ''' number only, with no node type.
        ''' </summary>
        Private Function LoadAutomaticDiscardingArchieveItemsByParent(ByVal parentId As Integer, ByVal pageNumber As Integer) As GartaNiaObjectList(Of HierarchyItem)
            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)
            Dim OUDR As OrganizationHierachy_LoadAutomaticDiscardingArchieveItemsByParent
            Try
                OUDR = New OrganizationHierachy_LoadAutomaticDiscardingArchieveItemsByParent(OrganizationHierachy_LoadAutomaticDiscardingArchieveItemsByParent_DR(parentId, pageNumber))
                ' As in LoadArchieveByParent, the first-row flag is True for the first row only
                ' and is reset after it.
                Dim first As Boolean = True
                While OUDR.Read
                    Dim item As HierarchyItem
                    FillProperties(item, OUDR, first)
                    If first Then
                        first = False
                    End If
                    returnList.Add(item)
                End While
            Finally
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try
            Return returnList
        End Function

        ''' <summary>
        ''' Loads template archive documents under the parent, each marked as not a shortcut, in
        ''' reader order.
        ''' </summary>
        Private Function LoadTemplateArchieveByParent(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of HierarchyItem)
            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)

            Dim OUDR As OrganizationHierachy_LoadTemplateArchiveDocumentsByParent
            Try
                OUDR = New OrganizationHierachy_LoadTemplateArchiveDocumentsByParent(OrganizationHierachy_LoadTemplateArchiveDocumentsByParent_DR(parentId, parentType))
                While OUDR.Read
                    Dim rec As HierachyItems.Organization.Document
                    rec = New HierachyItems.Organization.Document(DatabaseProvider)
                    FillProperties(rec, OUDR)
                    rec.IsShortCut = False
                    returnList.Add(rec)
                End While
            Finally
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try

            Return returnList
        End Function
        ''' <summary>
        ''' Loads organizational units under the parent. For each row, the base properties are
        ''' filled first and the requested explorer columns second, so column values can rely on the
        ''' filled base data.
        ''' </summary>
        Private Function LoadOusByParent(ByVal parentId As Integer, ByVal parentType As NodeType, columns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor), fieldNameTypes As Dictionary(Of String, Enums.Designer.BaseFieldType), dateFormat As String, timeFormat As String, explorerViewRowCount As Integer, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, sortingColumns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor)) As GartaNiaObjectList(Of HierarchyItem)
            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)
            Dim OUDR As OrganizationHierachy_LoadOUsByParent

            Try
                OUDR = New OrganizationHierachy_LoadOUsByParent(OrganizationHierachy_LoadOUsByParent_DR(parentId, parentType))
                While OUDR.Read
                    Dim rec As HierachyItems.Organization.OrganizationalUnit = New HierachyItems.Organization.OrganizationalUnit(DatabaseProvider)
                    FillProperties(rec, OUDR)
                    FillCustomColumnProperties(rec, columns, fieldNameTypes, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter)
                    returnList.Add(rec)
                End While
            Finally
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try
            ' The direction defaults to ascending and is replaced by the parent file's own order
            ' only when the parent is a file. It only matters for the DisplayName fallback,
            ' because explicit sorting columns carry their own ordering.
            Dim sortKind = ListSortDirection.Ascending
            If parentType = NodeType.File Then sortKind = Model.File.GetSortingOrder(DatabaseProvider, parentId)
            returnList.SortingType = SortingType
            ' Non-empty sortingColumns take priority. Nothing or an empty list falls back to
            ' sorting by DisplayName in sortKind's direction.
            If sortingColumns IsNot Nothing AndAlso sortingColumns.Count > 0 Then
                returnList.Sort(sortingColumns, False, "")
            Else
                returnList.Sort("DisplayName", sortKind)
            End If
            Return returnList
        End Function
        ''' <summary>
        ''' Works the same way as LoadOusByParent but for organizational unit folders. SortingType
        ''' is set before sortKind is resolved here, which has no effect on the result since both
        ''' are only used by the sort below.
        ''' </summary>
        Private Function LoadOuFoldersByParent(ByVal parentId As Integer, ByVal parentType As NodeType, columns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor), fieldNameTypes As Dictionary(Of String, Enums.Designer.BaseFieldType), dateFormat As String, timeFormat As String, explorerViewRowCount As Integer, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, sortingColumns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor)) As GartaNiaObjectList(Of HierarchyItem)
            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)
            Dim OUDR As OrganizationHierachy_LoadOUFoldersByParent
            Try
                OUDR = New OrganizationHierachy_LoadOUFoldersByParent(OrganizationHierachy_LoadOUFoldersByParent_DR(parentId, parentType))
                While OUDR.Read
                    Dim rec As HierachyItems.Organization.OrganizationalUnitFolder = New HierachyItems.Organization.OrganizationalUnitFolder(DatabaseProvider)
                    FillProperties(rec, OUDR)
                    FillCustomColumnProperties(rec, columns, fieldNameTypes, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter)
                    returnList.Add(rec)
                End While
            Finally
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try
            Dim sortKind = ListSortDirection.Ascending
            returnList.SortingType = SortingType
            If parentType = NodeType.File Then sortKind = Model.File.GetSortingOrder(DatabaseProvider, parentId)
            If sortingColumns IsNot Nothing AndAlso sortingColumns.Count > 0 Then
                returnList.Sort(sortingColumns, False, "")
            Else
                returnList.Sort("DisplayName", sortKind)
            End If
            Return returnList

        End Function
        ''' <summary>
        ''' Loads file folders under the parent. One FieldExtractorCache is created per call and
        ''' shared by every row's custom-column fill. isRootForOfflineFolder is forwarded to the
        ''' reader call.
        ''' </summary>
        Private Function LoadFileFoldersByParent(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal isRootForOfflineFolder As Boolean, columns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor), fieldNameTypes As Dictionary(Of String, Enums.Designer.BaseFieldType), onlyBuiltInFieldsPresent As Boolean, dateFormat As String, timeFormat As String, explorerViewRowCount As Integer, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, sortingColumns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor), metaFieldList As GartaNiaObjectList(Of Model.MetaForms.Field), builtInFieldList As GartaNiaObjectList(Of Enums.Designer.BuiltInField)) As GartaNiaObjectList(Of HierarchyItem)
            Dim fec As New FieldExtractorCache(DatabaseProvider)
            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)
            Dim OUDR As OrganizationHierachy_LoadFileFoldersByParent
            Try
                OUDR = New OrganizationHierachy_LoadFileFoldersByParent(OrganizationHierachy_LoadFileFoldersByParent_DR(parentId, parentType, isRootForOfflineFolder))
                While OUDR.Read
                    'the general archive might be at the root of the organization hierarchy: when the hierarchy is recursively build,
                    'the general archive should not recursively be shown once again in it's own general archive
                    If returnList.Where(Function(x) x.Id = OUDR.FolderID).Count <= 0 Then
                        Dim rec As HierachyItems.Organization.FileFolder = New HierachyItems.Organization.FileFolder(DatabaseProvider)
                        FillProperties(rec, OUDR, parentType)
                        ' The leading Nothing arguments and the closing False are passed the same
                        ' way for every row. Only rec and the cache change between rows.
                        FillCustomColumnsProperties(Nothing, Nothing, rec, Nothing, columns, fieldNameTypes, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, fec, DatabaseProvider, metaFieldList, builtInFieldList, False)
                        returnList.Add(rec)
                    End If
                End While
            Finally
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try
            ' Sorting follows the same rules as the organizational-unit loaders: explicit sorting
            ' columns first, otherwise DisplayName in the parent file's direction when the parent
            ' is a file, and ascending otherwise.
            Dim sortKind = ListSortDirection.Ascending
            If parentType = NodeType.File Then sortKind = Model.File.GetSortingOrder(DatabaseProvider, parentId)
            returnList.SortingType = SortingType

            If sortingColumns IsNot Nothing AndAlso sortingColumns.Count > 0 Then
                returnList.Sort(sortingColumns, False, "")
            Else
                returnList.Sort("DisplayName", sortKind)
            End If

            Return returnList
        End Function
        ''' <summary>
        ''' Loads form folders with custom column values, in reader order. Unlike the other explorer
        ''' loaders, it does not sort here.
        ''' </summary>
        Private Function LoadFormFoldersByParent(ByVal parentId As Integer, ByVal parentType As NodeType, columns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor), fieldNameTypes As Dictionary(Of String, Enums.Designer.BaseFieldType), dateFormat As String, timeFormat As String, explorerViewRowCount As Integer, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, sortingColumns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor)) As GartaNiaObjectList(Of HierarchyItem)
            Dim returnList As New GartaNiaObjectList(Of HierarchyItem)
            Dim OUDR As OrganizationHierachy_LoadFormFoldersByParent

            Try
                OUDR = New OrganizationHierachy_LoadFormFoldersByParent(OrganizationHierachy_LoadFormFoldersByParent_DR(parentId, parentType))
                While OUDR.Read
                    Dim rec As HierachyItems.Organization.FormFolder = New HierachyItems.Organization.FormFolder(DatabaseProvider)
                    FillProperties(rec, OUDR)
                    FillCustomColumnProperties(rec, columns, fieldNameTypes, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter)
                    ' The sorting columns are filled too, so values needed only for sorting are
                    ' present on each folder even when those columns are not among the displayed
                    ' ones.
                    If sortingColumns IsNot Nothing AndAlso sortingColumns.Count > 0 Then
                        FillCustomColumnProperties(rec, sortingColumns, fieldNameTypes, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter)
                    End If
                    returnList.Add(rec)
                End While
            Finally
                If OUDR IsNot Nothing Then OUDR.Close()
            End Try
            Return returnList
        End Function

        ''' <summary>
        ''' Picks a single sorting column. It returns Nothing for a Nothing list, an empty list, a
        ''' list with more than one column, or when the only column is a node-type sorting column.
        ''' For example, a list holding just one non-node-type column X returns X.
        ''' </summary>
        Private Function GetSortingColumn(ByVal sortingColumns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor)) As Model.Explorers.ExplorerColumnDescriptor
            If sortingColumns IsNot Nothing Then
                If sortingColumns.Count > 1 Then
                    Return Nothing
                Else
                    For Each column As Model.Explorers.ExplorerColumnDescriptor In sortingColumns
                        If Not column.IsNodeTypeSortingColumn Then
                            Return column
                        End If
                    Next
                End If
            End If
            Return Nothing
        End Function


    End Class
End Namespace
