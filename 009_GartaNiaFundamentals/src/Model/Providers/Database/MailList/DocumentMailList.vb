' Reads, searches, deletes and saves document mail lists in SQL Server through stored procedures,
' turning flat result rows into mail-list objects with their parts. Each load opens a reader
' through a _DR helper and wraps it in a nested class that resolves column ordinals by name and
' exposes typed properties. It then walks the rows: list-level fields are taken once per
' DocumentId, and part rows are gathered in a dictionary keyed by DocumentMailListPartKey, so
' repeated rows yield one part. The search load also reads explorer-view settings and turns each
' list into a hierarchy Document item with custom columns and optional sorting. Saving writes the
' list row first, then reconciles its parts against what the database holds and can log the
' change.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MailList
Imports GartaNia.Fundamentals.Model.Setting
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.MailList
    ''' <summary>
    ''' Database-backed implementation of the mail-list provider base class; its data methods reach
    ''' SQL Server through the Provider it was constructed with, via DatabaseProvider.
    ''' </summary>
    Public Class DocumentMailList
        Inherits GartaNia.Fundamentals.Model.Providers.MailList.DocumentMailList

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Typed view of the inherited Provider, used for ConnectionString, UserId and the part
        ''' provider. CType throws InvalidCastException when the inherited provider is not of this
        ''' Provider type, so every data method here depends on that holding.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Loads one document's mail list and its parts from a single stored-procedure result set,
        ''' and returns Nothing when the procedure yields no rows. List fields come from the first
        ''' row, and any row may add a part. Example: rows for document 7 with part keys (1,2,30),
        ''' (1,2,30) and (1,2,0) produce one list with a single part. The key dictionary catches the
        ''' repeat, and the row with a PartRecordId of 0 is skipped.
        ''' </summary>
        Public Overrides Function LoadByDocumentId(documentId As Integer) As GartaNia.Fundamentals.Model.MailList.DocumentMailList
            ' Stays Nothing until the first row is read. It serves as the first-row-seen flag for
            ' the loop below and as the return value for an empty result.
            Dim loadedMailList As GartaNia.Fundamentals.Model.MailList.DocumentMailList = Nothing
            ' Declared outside Try so the Finally block can close it even when the wrapper
            ' constructor or a read throws; it stays Nothing if the _DR call itself fails.
            Dim dr As DocumentMailListLoadByDocumentId = Nothing

            Try
                ' The _DR helper hands back an open reader that owns its connection; wrapping it
                ' gives typed access to the columns, resolved by name.
                dr = New DocumentMailListLoadByDocumentId(DocumentMailListLoadByDocumentId_DR(documentId))
                ' Keyed by the four-field key structure, so identical part rows collapse into one
                ' part; a structure key compares by field values, not by instance.
                Dim parts As New Dictionary(Of DocumentMailListPartKey, GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)()
                While dr.Read()
                    ' Header fields are copied once, from the first row; later rows for the same
                    ' document are not read for them, except ResponsibleUserName, which is handled
                    ' below.
                    If loadedMailList Is Nothing Then
                        loadedMailList = New GartaNia.Fundamentals.Model.MailList.DocumentMailList(DatabaseProvider) With {
                            .DocumentId = dr.DocumentId,
                            .MailListTypeId = dr.MailListTypeId,
                            .Sender = dr.Sender,
                            .Title = dr.Title,
                            .Created = dr.Created,
                            .Number = dr.Number,
                            .DocumentTypeName = dr.DocumentTypeName,
                            .ResponsibleUserName = dr.ResponsibleUserName,
                            .SendNotificationEmail = dr.SendNotificationEmail,
                            .Name = dr.Name
                        }
                    End If
                    ' The key is built for every row, including rows without a part, but it is
                    ' only used when PartRecordId is positive.
                    Dim partKey As DocumentMailListPartKey = FillPartKeyProperties(dr)
                    ' A PartRecordId of zero or less marks a row that carries list data but no
                    ' part, so such rows add nothing to the part collection.
                    If dr.PartRecordId > 0 AndAlso Not parts.ContainsKey(partKey) Then
                        ' A part is created only for the first row with a given key, and it gets
                        ' the same provider as the list.
                        Dim part As New GartaNia.Fundamentals.Model.MailList.DocumentMailListPart(DatabaseProvider)
                        FillProperties(part, dr)
                        parts.Add(partKey, part)
                    End If
                    ' When the first row's ResponsibleUserName was empty, it is filled from the
                    ' first later row that has one; once set, later rows never overwrite it.
                    ' Example: values '', '', 'x' end as 'x'; values 'a', 'b' end as 'a'.
                    If Not String.IsNullOrEmpty(dr.ResponsibleUserName) AndAlso String.IsNullOrEmpty(loadedMailList.ResponsibleUserName) Then
                        loadedMailList.ResponsibleUserName = dr.ResponsibleUserName
                    End If
                End While

                ' Parts are attached only after the loop, so the list header is complete before
                ' its collection is touched. They are added in the dictionary's enumeration order,
                ' and nothing is attached when no row had a positive PartRecordId.
                If loadedMailList IsNot Nothing AndAlso parts IsNot Nothing AndAlso parts.Count > 0 Then
                    For Each mailPart In parts.Values
                        loadedMailList.DocumentMailListParts.Add(mailPart)
                    Next
                End If
            Finally
                ' Runs on success and on failure. The reader was opened with
                ' CommandBehavior.CloseConnection, so its connection's lifetime is bound to the
                ' reader this wrapper holds.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return loadedMailList
        End Function

        ''' <summary>
        ''' Builds the deduplication key for the current row of the by-document reader; it stores
        ''' the raw integers, before FillProperties casts them to enums.
        ''' </summary>
        Private Function FillPartKeyProperties(dr As DocumentMailListLoadByDocumentId) As DocumentMailListPartKey
            Return New DocumentMailListPartKey() With {
                .DocumentId = dr.DocumentId,
                .PartMailListType = dr.PartMailListType,
                .PartTableId = dr.PartTableId,
                .PartRecordId = dr.PartRecordId
            }
        End Function

        ''' <summary>
        ''' Copies the part columns of the current row onto a new part. The integer type and table
        ''' values are cast to their enums with CType, which keeps any integer, including values
        ''' that no enum member names.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MailList.DocumentMailListPart, dr As DocumentMailListLoadByDocumentId)
            ObjectData.DocumentId = dr.DocumentId
            ObjectData.PartMailListType = CType(dr.PartMailListType, GartaNia.Fundamentals.Enums.PartMailListType)
            ObjectData.PartTableId = CType(dr.PartTableId, GartaNia.Fundamentals.Enums.TableId)
            ObjectData.PartRecordId = dr.PartRecordId
            ObjectData.DisplayName = dr.DisplayName
        End Sub

        ''' <summary>
        ''' Typed row view over the LoadByDocumentId result set. Each property reads the current row
        ''' through its cached ordinal, so values are only meaningful after Read has returned True,
        ''' and they change with every Read.
        ''' </summary>
        Private Class DocumentMailListLoadByDocumentId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' One cached ordinal per result column. Each is an Integer position whatever the
            ''' column's data type; the type is chosen by the GartaNiaDB getter in the matching
            ''' property.
            ''' </summary>
            Private _DocumentId, _MailListTypeId, _Sender, _PartMailListType, _PartTableId, _PartRecordId, _Title, _Created, _Number, _DocumentTypeName, _DisplayName, _ResponsibleUserName, _SendNotificationEmail, _Name As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves each of the fourteen columns by name once, so the procedure may reorder its
            ''' columns freely, but renaming or dropping any of these names breaks the lookup.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _MailListTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListTypeId")
                _Sender = GartaNiaDB.SQLDataReader.GetOrdinal("Sender")
                _PartMailListType = GartaNiaDB.SQLDataReader.GetOrdinal("PartMailListType")
                _PartTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PartTableId")
                _PartRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PartRecordId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _DocumentTypeName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeName")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _ResponsibleUserName = GartaNiaDB.SQLDataReader.GetOrdinal("ResponsibleUserName")
                _SendNotificationEmail = GartaNiaDB.SQLDataReader.GetOrdinal("SendNotificationEmail")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            End Sub

            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property MailListTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MailListTypeId)
                End Get
            End Property

            Public ReadOnly Property Sender As String
                Get
                    Return GartaNiaDB.GetString(_Sender)
                End Get
            End Property

            Public ReadOnly Property PartMailListType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartMailListType)
                End Get
            End Property

            Public ReadOnly Property PartTableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartTableId)
                End Get
            End Property

            Public ReadOnly Property PartRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartRecordId)
                End Get
            End Property

            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeName As String
                Get
                    Return GartaNiaDB.GetString(_DocumentTypeName)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property ResponsibleUserName As String
                Get
                    Return GartaNiaDB.GetString(_ResponsibleUserName)
                End Get
            End Property

            Public ReadOnly Property SendNotificationEmail As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_SendNotificationEmail)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Runs DocumentMailList_LoadByDocumentId and returns its open reader. The reader is
        ''' created with CommandBehavior.CloseConnection, so ownership of the connection passes to
        ''' the caller, who must close the reader to release it.
        ''' </summary>
        Private Function DocumentMailListLoadByDocumentId_DR(ByVal documentId As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)

            Dim cmd As New SqlCommand("DocumentMailList_LoadByDocumentId", conn)
            cmd.CommandType = CommandType.StoredProcedure

            ' The only input is the document id, sent as an Int parameter. Because CommandType is
            ' StoredProcedure, the command text must match the procedure name exactly.
            cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId

            ' Opened outside the Try: if Open throws, there is no open connection to clean up, and
            ' the exception propagates unchanged.
            conn.Open()
            Dim dr As SqlDataReader
            Try
                dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
            Return dr
        End Function

        ''' <summary>
        ''' Finds the mail lists in a date range for one mail-list type and returns them as
        ''' hierarchy Document items with explorer custom columns filled. The steps run in this
        ''' order: read the view and sorting settings, read and group rows, attach parts, wrap and
        ''' fill columns, then sort when the view defines sorting columns. Returns an empty list
        ''' when no rows match.
        ''' </summary>
        Public Overrides Function LoadBySearchArgs(dateFrom As Date, dateTo As Date, mailListTypeId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim resultItems As GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem) = New GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)

            Dim dr As DocumentMailListLoadBySearchArgs = Nothing
            Try
                ' These locals are handed to GetExplorerViewInformation and then passed unchanged
                ' to FillCustomColumnsProperties for every item. View information is therefore
                ' gathered once per search rather than once per item; builtInList starts as
                ' Nothing.
                Dim onlyBuiltInFieldsPresent As Boolean = False
                Dim dictionaryFieldNameToType As Dictionary(Of String, GartaNia.Fundamentals.Enums.Designer.BaseFieldType) = New Dictionary(Of String, GartaNia.Fundamentals.Enums.Designer.BaseFieldType)()
                Dim explorerColumns As New GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor)()
                Dim sortingColumns As New GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor)()
                Dim explorerViewRowCount As Integer = 0
                Dim fieldList As GartaNiaObjectList(Of Model.MetaForms.Field) = New GartaNiaObjectList(Of Model.MetaForms.Field)()
                Dim builtInList As GartaNiaObjectList(Of Enums.Designer.BuiltInField) = Nothing
                ' One cache instance is shared by the column fill of every item in this search.
                Dim fieldExtractorCache As FieldExtractorCache = New FieldExtractorCache(DatabaseProvider)

                ' The explorer view id comes from the admin-level value of its setting, while the
                ' sorting option on the next line comes from the user-level value. The view
                ' therefore follows the admin value and the sorting choice follows the user.
                Dim explorerViewId As Integer = Model.Setting.Value.GetValueNew(Provider, SettingEnum.Interface_Explorer_ExplorerView).Value(GartaNia.Fundamentals.Model.Setting.TypeSetting.AdminSetting)
                Dim settingDropDownItem As SettingDropDownItemNew = Model.Setting.Setting.LoadBySettingId(provider:=DatabaseProvider, settingId:=SettingEnum.Interface_Explorer_Search_SortingOption).Value(GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting)
                ' Must run before the items are built, because the column lists, field-type
                ' dictionary and flags it receives are what FillCustomColumnsProperties and the
                ' final sort consume.
                Global.GartaNia.Fundamentals.Model.Providers.Database.OrganizationHierachy.GetExplorerViewInformation(DatabaseProvider, explorerViewId, explorerColumns, sortingColumns, dictionaryFieldNameToType, onlyBuiltInFieldsPresent, explorerViewRowCount, fieldList, builtInList, True)

                ' The search reader is opened only after the settings work above, so its
                ' connection is not held while those lookups run.
                dr = New DocumentMailListLoadBySearchArgs(DocumentMailListLoadBySearchArgs_DR(dateFrom, dateTo, mailListTypeId))
                ' Groups rows by DocumentId: the first row of each document creates and fills the
                ' list, and later rows only add parts or a missing ResponsibleUserName.
                Dim documentMailLists As New Dictionary(Of Integer, GartaNia.Fundamentals.Model.MailList.DocumentMailList)
                ' A single part dictionary serves all documents; because the key includes
                ' DocumentId, equal parts of different documents stay separate.
                Dim mailListParts As New Dictionary(Of DocumentMailListPartKey, GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)()

                While dr.Read()
                    Dim currentMailList As GartaNia.Fundamentals.Model.MailList.DocumentMailList
                    ' Example: rows for documents 4, 4, 9 create two lists, 4 from its first row
                    ' and 9 from the third; the second row only reaches the Else branch.
                    If Not documentMailLists.ContainsKey(dr.DocumentId) Then
                        currentMailList = New GartaNia.Fundamentals.Model.MailList.DocumentMailList(DatabaseProvider)
                        FillProperties(currentMailList, dr)
                        documentMailLists.Add(currentMailList.DocumentId, currentMailList)
                    Else
                        currentMailList = documentMailLists(dr.DocumentId)
                        ' Only an empty ResponsibleUserName is filled from later rows, which keeps
                        ' the first non-empty value, the same rule LoadByDocumentId applies.
                        If String.IsNullOrEmpty(currentMailList.ResponsibleUserName) AndAlso Not String.IsNullOrEmpty(dr.ResponsibleUserName) Then
                            currentMailList.ResponsibleUserName = dr.ResponsibleUserName
                        End If
                    End If

                    Dim partKey As DocumentMailListPartKey = FillPartKeyProperties(dr)
                    ' As in LoadByDocumentId, rows with a PartRecordId of zero or less give no
                    ' part, and repeated part rows are dropped by the key check.
                    If dr.PartRecordId > 0 AndAlso Not mailListParts.ContainsKey(partKey) Then
                        Dim mailListPart As New GartaNia.Fundamentals.Model.MailList.DocumentMailListPart(DatabaseProvider)
                        FillDocumentMailListPartProperties(mailListPart, dr)
                        mailListParts.Add(partKey, mailListPart)
                    End If
                End While
                ' Parts are matched to their list by DocumentId in a nested loop, which costs
                ' lists times parts comparisons. Example: 3 lists and 10 parts make 30
                ' comparisons. Each part lands in exactly one list, because every row's DocumentId
                ' has a list entry and the part's key carries that one id.
                For Each mailListItem As GartaNia.Fundamentals.Model.MailList.DocumentMailList In documentMailLists.Values
                    For Each mailListPart As GartaNia.Fundamentals.Model.MailList.DocumentMailListPart In mailListParts.Values
                        If (mailListItem.DocumentId = mailListPart.DocumentId) Then
                            mailListItem.DocumentMailListParts.Add(mailListPart)
                        End If
                    Next
                Next
                ' Each list is wrapped in a Document hierarchy item and its custom columns are
                ' then filled. resultItems.Last() is the item just added, so the fill always
                ' targets the current list.
                For Each mailListItem As GartaNia.Fundamentals.Model.MailList.DocumentMailList In documentMailLists.Values
                    resultItems.Add(New Model.HierachyItems.Organization.Document(DatabaseProvider, mailListItem))
                    Global.GartaNia.Fundamentals.Model.Providers.Database.OrganizationHierachy.FillCustomColumnsProperties(CType(resultItems.Last(), Model.HierachyItems.Organization.Document),
                                                                                                Nothing,
                                                                                                Nothing,
                                                                                                Nothing,
                                                                                                explorerColumns,
                                                                                                dictionaryFieldNameToType,
                                                                                                onlyBuiltInFieldsPresent,
                                                                                                dateFormat,
                                                                                                timeFormat,
                                                                                                explorerViewRowCount,
                                                                                                localOffsetHoursSummer,
                                                                                                localOffsetHoursWinter,
                                                                                                cultureName,
                                                                                                fieldExtractorCache,
                                                                                                DatabaseProvider,
                                                                                               fieldList,
                                                                                               builtInList,
                                                                                               False
                                                                                               )
                Next
                resultItems.SortingType = settingDropDownItem

                ' A sort is applied only when the view has sorting columns. Otherwise
                ' items stay in the order the dictionary yields them, and SortingType is still set
                ' above.
                If sortingColumns IsNot Nothing AndAlso sortingColumns.Count > 0 Then
                    resultItems.Sort(sortingColumns, False, "")
                End If
            Finally
                ' Closes the search reader whether or not any step above threw. dr stays Nothing
                ' when a failure happens before the reader is opened, such as in the settings
                ' lookups.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return resultItems
        End Function

        ''' <summary>
        ''' Same key construction as the by-document overload; overload resolution picks it by the
        ''' type of the reader wrapper.
        ''' </summary>
        Private Function FillPartKeyProperties(dr As DocumentMailListLoadBySearchArgs) As DocumentMailListPartKey
            Return New DocumentMailListPartKey() With {
                .DocumentId = dr.DocumentId,
                .PartMailListType = dr.PartMailListType,
                .PartTableId = dr.PartTableId,
                .PartRecordId = dr.PartRecordId
            }
        End Function

        ''' <summary>
        ''' Copies every list-level column of the current search row onto a new mail list, including
        ''' the document fields used by the hierarchy item and its custom columns. It is called only
        ''' for the first row of each DocumentId.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MailList.DocumentMailList, dr As DocumentMailListLoadBySearchArgs)
            With ObjectData
                .DocumentId = dr.DocumentId
                .MailListTypeId = dr.MailListTypeId
                .Sender = dr.Sender
                .Title = dr.Title
                .Created = dr.Created
                .Number = dr.Number
                .DocumentTypeName = dr.DocumentTypeName
                .ResponsibleUserName = dr.ResponsibleUserName
                .HasNotes = dr.HasNotes
                .SendNotificationEmail = dr.SendNotificationEmail
                .FileId = dr.FileId
                ' OUTreePath is taken only for rows with a positive FileId; otherwise it is set to
                ' an empty string. The path may hold the '@General_GeneralArchive' token, which is
                ' replaced by the label text from Label.GetLabel. A stored path that starts with
                ' that token therefore shows the localized name followed by the rest of the path.
                If .FileId > 0 Then
                    .OUTreePath = dr.OUTreePath
                    .OUTreePath = .OUTreePath.Replace("@General_GeneralArchive", Label.GetLabel("@General_GeneralArchive", DatabaseProvider))
                Else
                    .OUTreePath = String.Empty
                End If
                .Extension = dr.Extension
                .StatusId = dr.StatusId
                .Status = dr.Status
                ' The integer is cast to the enum without a range check; a value no member names
                ' is kept as that integer.
                .Type = CType(dr.Type, GartaNia.Fundamentals.Enums.DocumentType)
                .Locked = dr.Locked
                .ParentFileIsLocked = dr.ParentFileIsLocked
                .AttachmentsNumber = dr.AttachmentsNumber
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                .CustomData = dr.CustomData
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_Name = dr.LastEditedBy_Name
                .Properties_LastEdited = dr.Properties_LastEdited
                .Properties_LastEditedBy = dr.Properties_LastEditedBy
                .Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = dr.PublishedBy_Name
                .RefNodeId = dr.RefNodeId
                ' Same unchecked enum cast as Type above.
                .NodeType = CType(dr.NodeType, GartaNia.Fundamentals.Enums.NodeType)
                .CheckOutPath = dr.CheckOutPath
                .CheckOutTo = dr.CheckOutTo
                .DocumentStoreId = dr.DocumentStoreId
                .Deleted = dr.Deleted
                .Name = dr.Name
                .DocumentTypeId = dr.DocumentTypeId
                .CreatedBy = dr.CreatedBy
                .CreatedBy_Name = dr.CreatedBy_Name
                .Summary = dr.Summary
                .IdentityValue = dr.IdentityValue
                .CaseNumber = dr.CaseNumber
                .CaseTitle = dr.CaseTitle
                .Description = dr.Description
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                ' The reader property is named PermissionsDisconnected and the target is
                ' PermissionDisconnected; the two names differ by one letter.
                .PermissionDisconnected = dr.PermissionsDisconnected
                .FileSize = dr.FileSize
            End With
        End Sub

        ''' <summary>
        ''' Part copy for search rows; it has the same effect as the by-document FillProperties
        ''' overload and differs only in the reader type it reads from.
        ''' </summary>
        Private Sub FillDocumentMailListPartProperties(ObjectData As GartaNia.Fundamentals.Model.MailList.DocumentMailListPart, dr As DocumentMailListLoadBySearchArgs)
            ObjectData.DocumentId = dr.DocumentId
            ObjectData.PartMailListType = CType(dr.PartMailListType, GartaNia.Fundamentals.Enums.PartMailListType)
            ObjectData.PartTableId = CType(dr.PartTableId, GartaNia.Fundamentals.Enums.TableId)
            ObjectData.PartRecordId = dr.PartRecordId
            ObjectData.DisplayName = dr.DisplayName
        End Sub

        ''' <summary>
        ''' Typed row view over the LoadBySearchArgs result set. It carries the same list and part
        ''' columns as the by-document set, plus the document, file, version, edit, publish,
        ''' checkout and permission columns that FillProperties needs.
        ''' </summary>
        Private Class DocumentMailListLoadBySearchArgs
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Cached ordinals, one per column; the declarations are split across lines only for
            ''' length, and their order has no link to the column order of the result set.
            ''' </summary>
            Private _DocumentId, _MailListTypeId, _Sender, _PartMailListType, _PartTableId, _PartRecordId, _Title, _Created, _Number, _Description, _DocumentTypeName, _DisplayName As Integer
            Private _ResponsibleUserName, _HasNotes, _SendNotificationEmail As Integer
            Private _FileId, _OUTreePath, _Extension, _StatusId, _Status, _Type, _Locked, _ParentFileIsLocked As Integer
            Private _AttachmentsNumber, _MajorVersion, _MinorVersion, _CustomData, _LastEdited, _LastEditedBy, _LastEditedBy_Name As Integer
            Private _Properties_LastEdited, _Properties_LastEditedBy, _Properties_LastEditedBy_Name, _Published, _PublishedBy, _PublishedBy_Name As Integer
            Private _RefNodeId, _NodeType, _CheckOutPath, _CheckOutTo, _DocumentStoreId, _Deleted, _Name, _DocumentTypeId, _CreatedBy, _CreatedBy_Name As Integer
            Private _Summary, _IdentityValue, _CaseNumber, _CaseTitle As Integer
            Private _PermissionRootRecordId, _PermissionRootTableId, _PermissionsDisconnected, _FileSize As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves each column by name. Every name here must exist in the search result set,
            ''' or this lookup breaks, even for columns that callers never read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _MailListTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListTypeId")
                _Sender = GartaNiaDB.SQLDataReader.GetOrdinal("Sender")
                _PartMailListType = GartaNiaDB.SQLDataReader.GetOrdinal("PartMailListType")
                _PartTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PartTableId")
                _PartRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PartRecordId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _DocumentTypeName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeName")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _ResponsibleUserName = GartaNiaDB.SQLDataReader.GetOrdinal("ResponsibleUserName")
                _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
                _SendNotificationEmail = GartaNiaDB.SQLDataReader.GetOrdinal("SendNotificationEmail")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _OUTreePath = GartaNiaDB.SQLDataReader.GetOrdinal("OUTreePath")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _StatusId = GartaNiaDB.SQLDataReader.GetOrdinal("StatusId")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _AttachmentsNumber = GartaNiaDB.SQLDataReader.GetOrdinal("AttachmentsNumber")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
                _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
                _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
                _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
                _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
                _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
                _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _CaseNumber = GartaNiaDB.SQLDataReader.GetOrdinal("CaseNumber")
                _CaseTitle = GartaNiaDB.SQLDataReader.GetOrdinal("CaseTitle")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
            End Sub

            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property MailListTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MailListTypeId)
                End Get
            End Property

            Public ReadOnly Property Sender As String
                Get
                    Return GartaNiaDB.GetString(_Sender)
                End Get
            End Property

            Public ReadOnly Property PartMailListType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartMailListType)
                End Get
            End Property

            Public ReadOnly Property PartTableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartTableId)
                End Get
            End Property

            Public ReadOnly Property PartRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartRecordId)
                End Get
            End Property

            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CaseNumber As String
                Get
                    Return GartaNiaDB.GetString(_CaseNumber)
                End Get
            End Property

            Public ReadOnly Property CaseTitle As String
                Get
                    Return GartaNiaDB.GetString(_CaseTitle)
                End Get
            End Property

            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeName As String
                Get
                    Return GartaNiaDB.GetString(_DocumentTypeName)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property ResponsibleUserName As String
                Get
                    Return GartaNiaDB.GetString(_ResponsibleUserName)
                End Get
            End Property

            Public ReadOnly Property HasNotes As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasNotes)
                End Get
            End Property

            Public ReadOnly Property SendNotificationEmail As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_SendNotificationEmail)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property OUTreePath As String
                Get
                    Return GartaNiaDB.GetString(_OUTreePath)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property StatusId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_StatusId)
                End Get
            End Property

            Public ReadOnly Property Status As String
                Get
                    Return GartaNiaDB.GetString(_Status)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

            Public ReadOnly Property AttachmentsNumber As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AttachmentsNumber)
                End Get
            End Property

            Public ReadOnly Property MajorVersion As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinorVersion)
                End Get
            End Property

            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property Properties_LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Properties_LastEdited)
                End Get
            End Property

            Public ReadOnly Property Properties_LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Properties_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property Properties_LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_Properties_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property Published As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property CheckOutPath As String
                Get
                    Return GartaNiaDB.GetString(_CheckOutPath)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property Deleted As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property Summary As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property IdentityValue As String
                Get
                    Return GartaNiaDB.GetString(_IdentityValue)
                End Get
            End Property

            Public ReadOnly Property PermissionRootRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootTableId)
                End Get
            End Property

            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

            ''' <summary>
            ''' FileSize is read as a 64-bit value through GetLong, unlike the other numeric
            ''' columns, which are read as Integer.
            ''' </summary>
            Public ReadOnly Property FileSize As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Runs DocumentMailList_LoadBySearchArgs for the date range and mail-list type and also
        ''' passes the provider's current user id, so the same arguments can return different rows
        ''' for different users. As in the by-document helper, ownership of the connection passes to
        ''' the returned reader.
        ''' </summary>
        Private Function DocumentMailListLoadBySearchArgs_DR(ByVal dateFrom As Date, ByVal dateTo As Date, ByVal mailListTypeId As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentMailList_LoadBySearchArgs", conn)

            cmd.Parameters.Add("@DateFrom", SqlDbType.DateTime).Value = dateFrom
            cmd.Parameters.Add("@DateTo", SqlDbType.DateTime).Value = dateTo
            cmd.Parameters.Add("@MailListTypeId", SqlDbType.Int).Value = mailListTypeId
            cmd.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            ' Setting CommandType after adding the parameters works, because it only has to be set
            ' before the command executes.
            cmd.CommandType = CommandType.StoredProcedure

            conn.Open()
            Dim dr As SqlDataReader
            Try
                dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
            Return dr
        End Function

        ''' <summary>
        ''' Runs DocumentMailList_Delete for the document, calling only that one procedure and
        ''' neither SaveListParts nor the part provider. The connection is closed in Finally whether
        ''' the call succeeds or throws, and Close on a connection that never opened has no effect.
        ''' </summary>
        Public Overrides Sub Delete(documentId As Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentMailList_Delete", conn)

            Try
                cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId

                cmd.CommandType = CommandType.StoredProcedure

                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Saves with entryDataId and logEntryId both 0. The list and its parts are written, but
        ''' the change-log step in SaveListParts is skipped, because it requires a positive
        ''' entryDataId.
        ''' </summary>
        Public Overrides Sub Save(documentMailList As GartaNia.Fundamentals.Model.MailList.DocumentMailList)
            Save(documentMailList, 0, 0)
        End Sub

        ''' <summary>
        ''' Writes the list row through DocumentMailList_Save, then reconciles its parts. The two
        ''' stages use separate connections with no transaction in this code, so if SaveListParts
        ''' throws, the list row written first remains. Only DocumentId, MailListTypeId and Sender
        ''' are sent with the list row.
        ''' </summary>
        Public Overloads Sub Save(documentMailList As GartaNia.Fundamentals.Model.MailList.DocumentMailList, entryDataId As Integer, logEntryId As Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentMailList_Save", conn)

            With cmd.Parameters
                .Add("@DocumentId", SqlDbType.Int).Value = documentMailList.DocumentId
                .Add("@MailListTypeId", SqlDbType.Int).Value = documentMailList.MailListTypeId
                ' Sender is sent as an NVarChar parameter sized to 50 characters.
                .Add("@Sender", SqlDbType.NVarChar, 50).Value = documentMailList.Sender
            End With

            cmd.CommandType = CommandType.StoredProcedure

            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

            ' Runs only after the list row's connection is closed; a failure in the list save
            ' throws before any part is touched.
            SaveListParts(documentMailList, entryDataId, logEntryId)

        End Sub

        ''' <summary>
        ''' Brings the stored parts of a list in line with its in-memory DocumentMailListParts by
        ''' comparing them against a fresh load from the part provider. It then writes deletions,
        ''' insertions and updates, in that order, and finally logs the differences when asked. A
        ''' Nothing list does nothing.
        ''' </summary>
        Private Sub SaveListParts(listToSave As GartaNia.Fundamentals.Model.MailList.DocumentMailList, Optional entryDataId As Integer = 0, Optional logEntryId As Integer = 0)

            If listToSave IsNot Nothing Then
                ' Every part is stamped with the list's DocumentId first, so the comparison, the
                ' saves and the log all see the parent's id, even for parts created before the
                ' list had one.
                For Each part As GartaNia.Fundamentals.Model.MailList.DocumentMailListPart In listToSave.DocumentMailListParts
                    part.DocumentId = listToSave.DocumentId
                Next

                ' The old set is read from the database at this point rather than from anything
                ' held on the list, so it reflects the stored state just before this save's part
                ' writes.
                Dim oldValues As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart) = DatabaseProvider.DocumentMailListPart.LoadByDocumentId(listToSave.DocumentId)
                Dim newValues As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart) = listToSave.DocumentMailListParts
                ' Output lists for CompareLists; each starts empty, and the code below acts only
                ' on what the comparison puts in them.
                Dim keysToBeDeleted As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)
                Dim keysToBeInserted As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)
                Dim keysToBeUpdated As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)
                GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart).CompareLists(oldValues, newValues, keysToBeDeleted, keysToBeInserted, keysToBeUpdated)
                If keysToBeDeleted.Count > 0 Then
                    For Each part As GartaNia.Fundamentals.Model.MailList.DocumentMailListPart In keysToBeDeleted
                        ' Deletes identify a part by its four key fields rather than by object.
                        DatabaseProvider.DocumentMailListPart.Delete(part.DocumentId, part.PartMailListType, part.PartTableId, part.PartRecordId)
                    Next
                End If

                If keysToBeInserted.Count > 0 Then
                    For Each part As GartaNia.Fundamentals.Model.MailList.DocumentMailListPart In keysToBeInserted
                        ' Inserted and updated parts both go through the same part Save call.
                        DatabaseProvider.DocumentMailListPart.Save(part)
                    Next
                End If

                If keysToBeUpdated.Count > 0 Then
                    For Each part As GartaNia.Fundamentals.Model.MailList.DocumentMailListPart In keysToBeUpdated
                        DatabaseProvider.DocumentMailListPart.Save(part)
                    Next
                End If

                ' Logging needs both a positive DocumentId and a positive entryDataId, and the
                ' one-argument Save passes 0, so it never logs. The description is built from the
                ' in-memory oldValues and newValues, so it still shows the change even though the
                ' database was already written above.
                If listToSave.DocumentId > 0 AndAlso entryDataId > 0 Then
                    Dim description As String = GartaNia.Fundamentals.Model.MailList.DocumentMailListPart.GetDifferencesFromMailParts(oldValues, newValues)
                    GartaNia.Fundamentals.Model.MailList.DocumentMailListPart.LogDailyMailChanges(DatabaseProvider, description, entryDataId, listToSave.DocumentId, GartaNia.Fundamentals.Enums.TableId.DocumentMailList, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.EditProperties, logEntryId)
                End If

            End If
        End Sub

        ''' <summary>
        ''' Value-type key for part deduplication. As a structure, its default equality compares all
        ''' four integer fields, so two rows with the same document, type, table and record id give
        ''' equal keys with equal hash codes.
        ''' </summary>
        Private Structure DocumentMailListPartKey
            Public DocumentId As Integer
            Public PartMailListType As Integer
            Public PartTableId As Integer
            Public PartRecordId As Integer
        End Structure

    End Class
End Namespace
