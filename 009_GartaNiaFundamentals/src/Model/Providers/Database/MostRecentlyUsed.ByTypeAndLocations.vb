' Reads and records a user's most-recently-used lists through SQL Server stored procedures,
' turning each result row into a typed usage-list item. Each public load method gets a reader from
' a private helper ending in _DR. The helper opens its own connection, runs a procedure filtered
' by the provider's user id, and returns a reader that closes the connection when it is closed.
' The load method wraps that reader in a typed row accessor, maps each row through an overloaded
' FillProperties or inline assignments, and closes the wrapper in a Finally block. The LogUsage
' overloads and LogUsageByList write usage back through update procedures, stamping the time in
' UTC.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.UsageLists

Namespace Model.Providers.Database
Partial Public Class MostRecentlyUsed
	Inherits Providers.MostRecentlyUsed

#Region "LoadByType"


	''' <summary>
	''' Builds a mixed list: the class of each item is chosen from that row's MostRecentlyUsedId, so
	''' one call can return several subclasses side by side. Both type and number go to the
	''' procedure unchanged, and items keep the order in which the procedure returns rows.
	''' </summary>
	Public Overrides Function LoadMRUByTypeId(ByVal type As Int32, ByVal number As Int32) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
		Dim dl As New GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
		Dim dr As LoadByType = Nothing
		Dim ObjectData As MostRecentlyUsedBaseItem

		Try
			dr = New LoadByType(LoadByType_DR(type, number))
			Do While dr.Read()
				' Reset on each pass so that a row matching no case is caught by the Nothing check
				' below, instead of silently reusing the previous row's object.
				ObjectData = Nothing

				' Not every id gets its own subclass: KeywordAttachFile, KeywordAttachDocument and
				' WebApplicationParameter all become the plain base item.
				Select Case dr.MostRecentlyUsedId
					Case MostRecentlyUsedId.DocumentType
						ObjectData = New MostRecentlyUsedDocument(DatabaseProvider)
					Case MostRecentlyUsedId.FileType
						ObjectData = New MostRecentlyUsedFile(DatabaseProvider)
					Case MostRecentlyUsedId.Template
						ObjectData = New MostRecentlyUsedTemplate(DatabaseProvider)
					Case MostRecentlyUsedId.MetaField
						ObjectData = New MostRecentlyUsedMetaFields(DatabaseProvider)
					Case MostRecentlyUsedId.MailsImportlocation
						ObjectData = New MostRecentlyUsedFileOutlook(DatabaseProvider)
					Case MostRecentlyUsedId.MailsImportFolderLocation
						ObjectData = New MostRecentlyUsedFileFolderOutlook(DatabaseProvider)
					Case MostRecentlyUsedId.FileTypefilter
						ObjectData = New MostRecentlyUsedFileType(DatabaseProvider)
					Case MostRecentlyUsedId.SearchCriteria
						ObjectData = New MostRecentlyUsedSearchCriteria(DatabaseProvider)
					Case MostRecentlyUsedId.MoveFileLocation
						ObjectData = New MostRecentlyMoveFileDocumentFolderLocation(DatabaseProvider)
					Case MostRecentlyUsedId.MoveOULocation
						ObjectData = New MostRecentlyMoveOULocation(DatabaseProvider)
					Case MostRecentlyUsedId.AddressBookSearchMetaField
						ObjectData = New MostRecentlyUsedAddressBookSearchMetaFields(DatabaseProvider)
					Case MostRecentlyUsedId.KeywordAttachFile
						ObjectData = New MostRecentlyUsedBaseItem(DatabaseProvider)
					Case MostRecentlyUsedId.KeywordAttachDocument
						ObjectData = New MostRecentlyUsedBaseItem(DatabaseProvider)
					Case MostRecentlyUsedId.WebApplicationParameter
						ObjectData = New MostRecentlyUsedBaseItem(DatabaseProvider)
				End Select

				' Runs after the Select, so any id at or above FunctionIdTypeFilter ends up as a
				' plain base item, replacing whatever the Select chose even when that id also
				' matched a case.
				If dr.MostRecentlyUsedId >= MostRecentlyUsedId.FunctionIdTypeFilter Then
					ObjectData = New MostRecentlyUsedBaseItem(DatabaseProvider)
				End If

				' A row whose id matches no case and is below FunctionIdTypeFilter aborts the
				' whole load. The Finally still closes the reader, and the caller receives no
				' partial list.
				If ObjectData Is Nothing Then Throw New Exception("Unknown type")

				' Must run before the meta field lookup below, because that lookup reads RecordId,
				' which is set here.
				FillProperties(ObjectData, dr)

				' Meta field items, both kinds, get one extra field load per row keyed on
				' RecordId, so a list holding n such items costs n additional lookups.
				If TypeOf ObjectData Is MostRecentlyUsedMetaFields Then
					DirectCast(ObjectData, MostRecentlyUsedMetaFields).MetaField = Global.GartaNia.Fundamentals.Model.MetaForms.Field.LoadByFieldId(DatabaseProvider, ObjectData.RecordId)
				ElseIf TypeOf ObjectData Is MostRecentlyUsedAddressBookSearchMetaFields Then
					DirectCast(ObjectData, MostRecentlyUsedAddressBookSearchMetaFields).MetaField = Global.GartaNia.Fundamentals.Model.MetaForms.Field.LoadByFieldId(DatabaseProvider, ObjectData.RecordId)
				End If

				dl.Add(ObjectData)
			Loop
		Finally
			' dr stays Nothing when LoadByType_DR or the wrapper constructor throws. The guard
			' keeps the Finally from raising a second exception that would hide the first.
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return dl
	End Function

	''' <summary>
	''' Enum-typed entry point. It casts to the integer value and delegates, so both overloads share
	''' one row-to-class mapping.
	''' </summary>
	Public Overrides Function LoadMRUByType(ByVal type As Enums.MostRecentlyUsedId, ByVal number As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem)
		Return LoadMRUByTypeId(CInt(type), number)
	End Function
	''' <summary>
	''' Used for every row of LoadMRUByTypeId, whatever the subclass, and copies only the five
	''' common columns. The integer id is cast to the enum without a range check, so an id above the
	''' named values is kept as a raw enum value.
	''' </summary>
	Private Sub FillProperties(ByVal ObjectData As MostRecentlyUsedBaseItem, ByVal dr As LoadByType)
		ObjectData.MostRecentlyUsedType = DirectCast(dr.MostRecentlyUsedId, MostRecentlyUsedId)
		ObjectData.RecordId = dr.RecordId
		ObjectData.LastUsed = dr.LastUsed
		ObjectData.RecordString = dr.RecordString
		ObjectData.TimesUsed = dr.TimesUsed
	End Sub

	''' <summary>
	''' Records one use of recordId for the current user with a UTC timestamp. No count is sent, so
	''' any TimesUsed bookkeeping is left to MostRecentlyUsed_Update.
	''' </summary>
	Public Overrides Sub LogUsage(ByVal type As Enums.MostRecentlyUsedId, ByVal recordId As Int32)
		Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cm As New SqlCommand("MostRecentlyUsed_Update", cn)

		cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
		cm.Parameters.Add("@MostRecentlyUsedId", SqlDbType.Int).Value = CInt(type)
		cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
		cm.Parameters.Add("@LastUsed", SqlDbType.DateTime).Value = Date.Now.ToUniversalTime()
		cm.CommandType = CommandType.StoredProcedure

		' Open sits outside the Try, so a failed open skips the Close call, since no connection
		' was opened.
		cn.Open()
		Try
			cm.ExecuteNonQuery()
		Finally
			cn.Close()
		End Try
	End Sub

	''' <summary>
	''' Same as the two-argument overload, but it also sends a RecordString parameter declared as
	''' NVarChar with size 2000, using the same update procedure.
	''' </summary>
	Public Overrides Sub LogUsage(ByVal type As Enums.MostRecentlyUsedId, ByVal recordId As Int32, ByVal recordString As String)
		Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cm As New SqlCommand("MostRecentlyUsed_Update", cn)

		cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
		cm.Parameters.Add("@MostRecentlyUsedId", SqlDbType.Int).Value = CInt(type)
		cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
		cm.Parameters.Add("@LastUsed", SqlDbType.DateTime).Value = Date.Now.ToUniversalTime()
		cm.Parameters.Add("@RecordString", SqlDbType.NVarChar, 2000).Value = recordString
		cm.CommandType = CommandType.StoredProcedure

		cn.Open()
		Try
			cm.ExecuteNonQuery()
		Finally
			cn.Close()
		End Try
	End Sub

	''' <summary>
	''' Sends many records in one round trip as a single string. The format of that string is
	''' whatever MostRecentlyUsed_UpdateList parses, and no size is declared for it.
	''' </summary>
	Public Overrides Sub LogUsageByList(ByVal type As Enums.MostRecentlyUsedId, ByVal recordList As String)
		Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cm As New SqlCommand("MostRecentlyUsed_UpdateList", cn)

		cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
		cm.Parameters.Add("@MostRecentlyUsedId", SqlDbType.Int).Value = CInt(type)
		cm.Parameters.Add("@RecordList", SqlDbType.NVarChar).Value = recordList
		' Computed once, so every record in the list receives the same LastUsed value.
		cm.Parameters.Add("@LastUsed", SqlDbType.DateTime).Value = Date.Now.ToUniversalTime()
		cm.CommandType = CommandType.StoredProcedure

		cn.Open()
		Try
			cm.ExecuteNonQuery()
		Finally
			cn.Close()
		End Try
	End Sub

	''' <summary>
	''' Returns a still-open reader. CommandBehavior.CloseConnection ties the connection's lifetime
	''' to the reader, so the caller must close the reader to release the connection. Every load
	''' method here does this in a Finally block.
	''' </summary>
	Private Function LoadByType_DR(ByVal type As Int32, ByVal number As Int32) As SqlDataReader
		Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cm As New SqlCommand("MostRecentlyUsed_LoadByType", cn)

		With cm.Parameters
			.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
			.Add("@type", SqlDbType.Int).Value = type
			.Add("@number", SqlDbType.Int).Value = number
		End With

		cm.CommandType = CommandType.StoredProcedure

		cn.Open()
		Return cm.ExecuteReader(CommandBehavior.CloseConnection)
	End Function
#End Region


#Region "LoadMostRecentUsedFileTypes"

	''' <summary>
	''' Each row becomes a file type item, with its display name and icon id taken from the row's
	''' Name and IconId columns.
	''' </summary>
	Public Overrides Function LoadMostRecentlyUsedFileTypes() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of UsageLists.MostRecentlyUsedFileType)
		Dim dl As New GartaNiaObjectList(Of UsageLists.MostRecentlyUsedFileType)
		Dim dr As LoadFileTypes = Nothing
		Dim ObjectData As UsageLists.MostRecentlyUsedFileType

		Try
			dr = New LoadFileTypes(LoadFileTypes_DR())
			Do While dr.Read()
				ObjectData = New Usagelists.MostRecentlyUsedFileType(DatabaseProvider)

				' Set from the constant, not from the row, so every item in this list reports
				' FileType.
				ObjectData.MostRecentlyUsedType = MostRecentlyUsedId.FileType
				ObjectData.RecordId = dr.RecordId
				ObjectData.LastUsed = dr.LastUsed
				ObjectData.DisplayName = dr.Name
				ObjectData.IconId = dr.IconId

				dl.Add(ObjectData)
			Loop

		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return dl
	End Function

	''' <summary>
	''' Takes no count or filter beyond the user id, so the procedure alone decides how many rows
	''' come back.
	''' </summary>
	Private Function LoadFileTypes_DR() As SqlDataReader
		Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cm As New SqlCommand("MostRecentlyUsed_LoadFileTypes", cn)

		cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
		cm.CommandType = CommandType.StoredProcedure

		cn.Open()
		Return cm.ExecuteReader(CommandBehavior.CloseConnection)
	End Function

#End Region


#Region "LoadMostRecentUsedSearchCriterias"

	''' <summary>
	''' Same pattern as the file type loader. The type is forced to SearchCriteria and the display
	''' name comes from the Name column.
	''' </summary>
	Public Overrides Function LoadMostRecentlyUsedSearchCriterias() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of UsageLists.MostRecentlyUsedSearchCriteria)
		Dim dl As New GartaNiaObjectList(Of UsageLists.MostRecentlyUsedSearchCriteria)
		Dim dr As LoadSearchCriterias = Nothing
		Dim ObjectData As UsageLists.MostRecentlyUsedSearchCriteria

		Try
			dr = New LoadSearchCriterias(LoadSearchCriterias_DR())
			Do While dr.Read()
				ObjectData = New UsageLists.MostRecentlyUsedSearchCriteria(DatabaseProvider)

				ObjectData.MostRecentlyUsedType = MostRecentlyUsedId.SearchCriteria
				ObjectData.RecordId = dr.RecordId
				ObjectData.LastUsed = dr.LastUsed
				ObjectData.DisplayName = dr.Name

				dl.Add(ObjectData)
			Loop
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return dl
	End Function

	Private Function LoadSearchCriterias_DR() As SqlDataReader
		Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cm As New SqlCommand("MostRecentlyUsed_LoadSearchCriterias", cn)

		cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
		cm.CommandType = CommandType.StoredProcedure

		cn.Open()
		Return cm.ExecuteReader(CommandBehavior.CloseConnection)
	End Function

#End Region

#Region "Templates"
	''' <summary>
	''' numberOfTemplates and loadOnlyDocx are passed unchanged to the procedure, which does any
	''' limiting or filtering. Each row is mapped through the template FillProperties overload,
	''' which overload resolution selects by the reader wrapper's type.
	''' </summary>
	Public Overrides Function LoadMostRecentlyUsedTemplates(ByVal numberOfTemplates As Integer, ByVal loadOnlyDocx As Boolean) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of UsageLists.MostRecentlyUsedTemplate)
		Dim MRUs As New GartaNiaObjectList(Of UsageLists.MostRecentlyUsedTemplate)
		Dim dr As Load_MostRecentlyUsedTemplates = Nothing

		Try
			dr = New Load_MostRecentlyUsedTemplates(Load_MostRecentlyUsedTemplates_DR(numberOfTemplates, loadOnlyDocx))
			Do While dr.Read
				Dim ObjectData As New UsageLists.MostRecentlyUsedTemplate(DatabaseProvider)

				FillProperties(ObjectData, dr)
				MRUs.Add(ObjectData)
			Loop
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return MRUs
	End Function
	''' <summary>
	''' Copies common fields first, then template-specific ones. Per row it may make up to four user
	''' lookups (checked-out, creator, editor, publisher) plus one path lookup, so cost grows with
	''' the list size.
	''' </summary>
	Private Sub FillProperties(ByVal ObjectData As UsageLists.MostRecentlyUsedTemplate, ByVal dr As Load_MostRecentlyUsedTemplates)
		With ObjectData
			.LastUsed = dr.LastUsed
			.MostRecentlyUsedType = DirectCast(dr.MostRecentlyUsedType, MostRecentlyUsedId)


			' Only rows typed as File get a name built by OUItemNameFormatter from the name,
			' number and pattern. Other rows keep the raw DisplayName.
			If .MostRecentlyUsedType = MostRecentlyUsedId.File Then
				.DisplayName = HierachyItems.Organization.OUItemNameFormatter.GetFileName(dr.DisplayName, dr.Number, dr.DisplayNamePattern)
			Else
				.DisplayName = dr.DisplayName
			End If

			.RecordId = dr.recordid
			.ParentId = dr.ParentId
			.ParentType = DirectCast(dr.ParentType, NodeType)


			.IsOffline = dr.IsOffline
			' The FullOffline column is read only for offline rows. Online rows are always set to
			' NotSet, whatever that column holds.
			If .IsOffline Then
				.OfflineState = DirectCast(dr.FullOffline, OfflineState)
			Else
				.OfflineState = OfflineState.NotSet
			End If
			.TypeName = dr.TypeName
			.TypeId = dr.TypeId

		End With

		' The cast is to the parameter's own declared type, so this block works on the same object
		' as the one above.
		With DirectCast(ObjectData, UsageLists.MostRecentlyUsedTemplate)
			.CheckedOutToUserId = dr.CheckedOutToUserId
			.Description = dr.Description
			' Summary prefers Description and falls back to the summary column. For example, an
			' empty Description with summary "Q3 plan" gives Summary "Q3 plan", while Description
			' "Draft" gives Summary "Draft".
			If String.IsNullOrEmpty(dr.Description) Then
				.Summary = dr.summary
			Else
				.Summary = dr.Description
			End If
			.FileId = dr.FileId
			.FileSize = dr.FileSize
			.Extension = dr.Extension
			.MajorVersion = dr.MajorVersion
			.MinorVersion = dr.MinorVersion
			.AttachmentCount = dr.AttachmentCount

			' A value of 0 means the template is not checked out, and CheckedOutTo is then left
			' untouched.
			If dr.CheckedOutToUserId <> 0 Then .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckedOutToUserId)

			.ReadOnlyExtension = dr.ReadOnlyExtension
			.Link = dr.Link
			.LinkType = DirectCast(dr.LinkType, LinkType)
			.Number = dr.Number

			.PathToPreview = dr.PathToPreview
			.PathToThumbnail = dr.PathToThumbnail

			' The path is always built with NodeType.Template from the record id, regardless of
			' the row's MostRecentlyUsedType.
			.TemplatePath = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, dr.recordid, NodeType.Template, False, False)

			.Created = dr.Created
			.CreatedBy = dr.CreatedBy
			Dim userInfo As GartaNia.Fundamentals.Model.Users.UserInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy)
			' When the lookup returns Nothing, the name becomes an empty string rather than
			' failing. The user lookups here go through Provider, while the rest of the method
			' uses DatabaseProvider.
			.CreatedBy_Name = If(userInfo IsNot Nothing, userInfo.DisplayName, String.Empty).ToString
			.LastEdited = dr.LastEdited
			.LastEditedBy = dr.LastEditedBy
			userInfo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy)
			.LastEditedBy_Name = If(userInfo IsNot Nothing, userInfo.DisplayName, String.Empty).ToString
			.Published = dr.Published
			.PublishedBy = dr.PublishedBy
			userInfo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy)
			.PublishedBy_Name = If(userInfo IsNot Nothing, userInfo.DisplayName, String.Empty).ToString

			.DefaultNameFormat = dr.DefaultNameFormat
			.CreationPath = dr.CreationPath

			.ParentFileIsLocked = dr.ParentFileIsLocked

			.AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
		End With
	End Sub
	Private Function Load_MostRecentlyUsedTemplates_DR(ByVal numberOfTemplates As Integer, ByVal loadOnlyDocx As Boolean) As SqlDataReader
		Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cm As New SqlCommand("MostRecentlyUsed_SelectMRUTemplates", cn)

		cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
		cm.Parameters.Add("@numberOfTemplates", SqlDbType.Int).Value = numberOfTemplates
		cm.Parameters.Add("@LoadOnlyDocx", SqlDbType.Bit).Value = loadOnlyDocx
		cm.CommandType = CommandType.StoredProcedure

		cn.Open()
		Return cm.ExecuteReader(CommandBehavior.CloseConnection)
	End Function


#End Region

#Region "GetMRU"

#Region "FileDocumentFolderLocation"

	Public Overrides Function LoadMostRecentlyMoveFileDocumentFolderLocation(ByVal numberOfLocations As Integer) As GartaNiaObjectList(Of MostRecentlyMoveFileDocumentFolderLocation)
		Dim MRUs As New GartaNiaObjectList(Of UsageLists.MostRecentlyMoveFileDocumentFolderLocation)
		Dim dr As Load_MostRecentlyMoveFileDocumentFolderLocation = Nothing

		Try
			dr = New Load_MostRecentlyMoveFileDocumentFolderLocation(Load_MostRecentlyMoveFileDocumentFolderLocation_DR(numberOfLocations))
			Do While dr.Read
				Dim ObjectData As New UsageLists.MostRecentlyMoveFileDocumentFolderLocation(DatabaseProvider)

				FillProperties(ObjectData, dr)
				MRUs.Add(ObjectData)
			Loop
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return MRUs
	End Function
	''' <summary>
	''' Fills a move-target location. Its display name follows a rule that depends on the MRU type
	''' and the parent.
	''' </summary>
	Private Sub FillProperties(ByVal ObjectData As UsageLists.MostRecentlyMoveFileDocumentFolderLocation, ByVal dr As Load_MostRecentlyMoveFileDocumentFolderLocation)
		With ObjectData
			.RecordId = dr.Recordid
			.LastUsed = dr.LastUsed
			.TableId = DirectCast(dr.TableId, TableId)

			.MostRecentlyUsedType = DirectCast(dr.MostRecentlyUsedType, MostRecentlyUsedId)

			' FolderType is cast directly from the IsImageFolder column, so that column's values
			' must line up with the FolderTypes enum values.
			.FolderType = DirectCast(dr.IsImageFolder, GartaNia.Fundamentals.Model.FileFolder.FolderTypes)

			.ParentId = dr.ParentId
			.ParentType = DirectCast(dr.ParentNodeType, NodeType)
			.FileId = dr.FileId

			If .MostRecentlyUsedType = MostRecentlyUsedId.MoveFileLocation Then
				' For a root web path (ParentId 0 and ParentType WebPath), the stored name is
				' passed through Label.GetLabel. Every other move location uses the stored name as
				' is.
				If .ParentId = 0 AndAlso .ParentType = NodeType.WebPath Then
					.DisplayName = Label.GetLabel(dr.DisplayName, DatabaseProvider)
				Else
					.DisplayName = dr.DisplayName
				End If

				' Formatting applies to either result above. For example, a root web path row is
				' first resolved through GetLabel, then formatted with its number and pattern.
				.DisplayName = HierachyItems.Organization.OUItemNameFormatter.GetFileName(.DisplayName, dr.Number, dr.DisplayNamePattern)
			Else
				.DisplayName = dr.DisplayName
			End If

			.Description = dr.Description

			.IsOffline = dr.IsOffline
			If .IsOffline Then
				.OfflineState = DirectCast(dr.OfflineState, OfflineState)
			Else
				.OfflineState = OfflineState.NotSet
			End If

			' True when the folder has either real child documents or child document shortcuts.
			.HasChildDocuments = dr.HasChildDocuments OrElse dr.HasChildDocumentShortCuts
			.HasWebPage = dr.HasWebPage

			.PermissionRootRecordId = dr.PermissionRootRecordId
			.PermissionRootTableId = DirectCast(dr.PermissionRootTableId, TableId)
			.StatusId = dr.Status
			.Locked = dr.Locked
			.ParentFileIsLocked = dr.ParentFileIsLocked
		End With
	End Sub
	Private Function Load_MostRecentlyMoveFileDocumentFolderLocation_DR(ByVal numberOfRecords As Integer) As SqlDataReader
		' GartaniaCR-528.All recently used should be specific to the user

		Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cm As New SqlCommand("MostRecentlyUsed_SelectMoveFileLocations", cn)

		' The user id comes from Provider, not DatabaseProvider, as in the OU location loader.
		cm.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId
		cm.Parameters.Add("@numberOfRecords", SqlDbType.Int).Value = numberOfRecords
		cm.CommandType = CommandType.StoredProcedure

		cn.Open()
		Return cm.ExecuteReader(CommandBehavior.CloseConnection)
	End Function


#End Region

#Region "OULocation"
	Public Overrides Function LoadMostRecentlyMoveOULocation(ByVal numberOfLocations As Integer) As GartaNiaObjectList(Of MostRecentlyMoveOULocation)
		Dim MRUs As New GartaNiaObjectList(Of MostRecentlyMoveOULocation)
		Dim dr As Load_MostRecentlyMoveOULocation = Nothing

		Try
			dr = New Load_MostRecentlyMoveOULocation(Load_MostRecentlyMoveOULocation_DR(numberOfLocations))
			Do While dr.Read
				Dim ObjectData As New MostRecentlyMoveOULocation(DatabaseProvider)

				FillProperties(ObjectData, dr)
				MRUs.Add(ObjectData)
			Loop
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return MRUs
	End Function
	Private Sub FillProperties(ByVal ObjectData As MostRecentlyMoveOULocation, ByVal dr As Load_MostRecentlyMoveOULocation)
		With ObjectData
			.RecordId = dr.Recordid
			.LastUsed = dr.LastUsed
			.TableId = DirectCast(dr.TableId, TableId)

			.MostRecentlyUsedType = DirectCast(dr.MostRecentlyUsedType, MostRecentlyUsedId)
			.DisplayName = dr.DisplayName

			.Description = dr.Description


			.OUId = dr.OUId
			' OU locations are always reported as online (IsOffline False and OfflineState
			' NotSet); these states are not read from the row.
			.IsOffline = False
			.OfflineState = OfflineState.NotSet

			.PermissionRootRecordId = dr.PermissionRootRecordId
			.PermissionRootTableId = DirectCast(dr.PermissionRootTableId, TableId)
			.PermissionsDisconnected = dr.PermissionsDisconnected
		End With
	End Sub
	Private Function Load_MostRecentlyMoveOULocation_DR(ByVal numberOfRecords As Integer) As SqlDataReader
		Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cm As New SqlCommand("MostRecentlyUsed_SelectMoveOULocations", cn)

		cm.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId
		cm.Parameters.Add("@numberOfRecords", SqlDbType.Int).Value = numberOfRecords
		cm.CommandType = CommandType.StoredProcedure

		cn.Open()
		Return cm.ExecuteReader(CommandBehavior.CloseConnection)
	End Function
#End Region

#Region "FavouriteFolder"

	''' <summary>
	''' tableId is passed to the reader helper. Each item's type is forced to FavouriteFolder, while
	''' its TableId is taken from the row and cast to the enum.
	''' </summary>
	Public Overrides Function LoadMostRecentlyUsedFavouriteFolders(ByVal tableId As TableId) As GartaNiaObjectList(Of UsageLists.MostRecentlyUsedFavouriteFolder)
		Dim MRUs As New GartaNiaObjectList(Of UsageLists.MostRecentlyUsedFavouriteFolder)
		Dim dr As LoadFavouriteFolders = Nothing

		Try
			dr = New LoadFavouriteFolders(LoadFavouriteFolders_DR(tableId))
			Do While dr.Read
				Dim ObjectData As New UsageLists.MostRecentlyUsedFavouriteFolder(DatabaseProvider)

				ObjectData.MostRecentlyUsedType = MostRecentlyUsedId.FavouriteFolder
				ObjectData.RecordId = dr.RecordId
				ObjectData.LastUsed = dr.LastUsed
				ObjectData.DisplayName = dr.Name
				ObjectData.TableId = DirectCast(dr.TableId, Enums.TableId)

				MRUs.Add(ObjectData)
			Loop
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return MRUs
	End Function

#End Region

#End Region

#Region "KeywordAttach"

	''' <summary>
	''' The class of each item is chosen from the row's TableId: File rows become file items and
	''' Document rows become document items. Properties are then copied by the FillProperties
	''' overload for this reader type.
	''' </summary>
	Public Overrides Function LoadMostRecentlyKeywordAttachFileDocument(ByVal numberOfRecords As Integer) As GartaNiaObjectList(Of UsageLists.MostRecentlyUsedKeywordAttach)
		Dim dl As New GartaNiaObjectList(Of UsageLists.MostRecentlyUsedKeywordAttach)
		Dim dr As MostRecentlyUsed_KeywordAttachObjectsSelect = Nothing
		Dim ObjectData As UsageLists.MostRecentlyUsedKeywordAttach
		Dim tableId As Enums.TableId

		Try
			dr = New MostRecentlyUsed_KeywordAttachObjectsSelect(MostRecentlyUsed_KeywordAttachObjectsSelect_DR(numberOfRecords))
			Do While dr.Read()
				' Converts the integer column to the enum so it can be matched against the named
				' TableId values below.
				tableId = CType(dr.TableId, Enums.TableId)

				Select Case tableId
					Case Enums.TableId.File
						ObjectData = New UsageLists.MostRecentlyUsedKeywordAttachFile(DatabaseProvider)
					Case Enums.TableId.Document
						ObjectData = New UsageLists.MostRecentlyUsedKeywordAttachDocument(DatabaseProvider)
				End Select

				FillProperties(ObjectData, dr)
				dl.Add(ObjectData)
			Loop
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return dl
	End Function

#End Region
End Class
End Namespace
