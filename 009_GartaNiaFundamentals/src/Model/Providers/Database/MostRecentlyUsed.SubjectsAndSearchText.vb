' Stores and reads a user's recently and frequently used entries in the SQL Server database behind
' the provider. The public Load methods each pair with a private *_DR function, which opens a
' connection and runs a stored procedure with the current user id and a row limit. That function
' returns a data reader opened with CommandBehavior.CloseConnection. The Load method wraps the
' reader in a typed row class, turns each row into a new item bound to DatabaseProvider, and
' closes the wrapper in a Finally block. Writes go through LogUsageIntMRU, which opens and closes
' its own connection per call. The nested wrapper classes look up column positions by name in
' GetOrdinal and read values through those positions.
Imports Microsoft.Data
Imports GartaNia.Fundamentals.Label
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.UsageLists

Namespace Model.Providers.Database
Partial Public Class MostRecentlyUsed
    Inherits Providers.MostRecentlyUsed

#Region " Private "

    ''' <summary>
    ''' Copies one keyword-attach row into an existing item, and picks how the display name is built
    ''' from the row's table. For document rows the stored name is either resolved as a label or
    ''' formatted with the row's Number and DisplayNamePattern. Rows from any other table keep
    ''' DisplayName unchanged. Subtype fields are filled afterwards, each by its own independent
    ''' type test, so an item that is exactly MostRecentlyUsedKeywordAttach gets only the common
    ''' fields.
    ''' </summary>
    Private Sub FillProperties(ObjectData As MostRecentlyUsedKeywordAttach, dr As MostRecentlyUsed_KeywordAttachObjectsSelect)
        With ObjectData
            .RecordId = dr.RecordId
            .LastUsed = dr.LastUsed
            .TableId = dr.TableId
            .MostRecentlyUsedType = dr.MostRecentlyUsedType
            ' val is used only for the label test below; both branches still read dr.DisplayName
            ' directly.
            Dim val As String = dr.DisplayName
            If (.TableId = Enums.TableId.Document) Then
                ' Only the exact text "@general_generalarchive" takes the label route, through
                ' Label.GetLabel with DatabaseProvider. Any other document name, for example
                ' "Budget", is passed with Number and DisplayNamePattern to
                ' OUItemNameFormatter.GetFileName. A null or empty name fails the first test and
                ' also lands in the formatter branch.
                If Not String.IsNullOrEmpty(val) AndAlso val = "@general_generalarchive" Then
                    .DisplayName = Label.GetLabel(dr.DisplayName, DatabaseProvider)
                Else
                    .DisplayName = OUItemNameFormatter.GetFileName(dr.DisplayName, dr.Number, dr.DisplayNamePattern)
                End If
            Else
                .DisplayName = dr.DisplayName
            End If
            ' Description is copied for every table, with no document-specific handling.
            .Description = dr.Description
            ' Extension is copied only when the target is a document item; for every other item
            ' that column is ignored.
            If TypeOf (ObjectData) Is MostRecentlyUsedKeywordAttachDocument Then
                CType(ObjectData, MostRecentlyUsedKeywordAttachDocument).Extension = dr.Extension
            End If

            ' HasWebPage and StatusId are copied only for file items, and this test does not
            ' depend on the document test above.
            If TypeOf (ObjectData) Is MostRecentlyUsedKeywordAttachFile Then
                With CType(ObjectData, MostRecentlyUsedKeywordAttachFile)
                    .HasWebPage = dr.HasWebPage
                    .StatusId = dr.StatusId
                End With
            End If
        End With
    End Sub

    Private Function MostRecentlyUsed_KeywordAttachObjectsSelect_DR(numberOfRecords As Integer) As SqlClient.SqlDataReader
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim Command As New SqlClient.SqlCommand("MostRecentlyUsed_KeywordAttach", Connection)
        ' The user id here is read from Provider.UserId, whereas every other procedure call in
        ' this file reads DatabaseProvider.UserId.
        Command.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId
        Command.Parameters.Add("@NumberOfRecords", SqlDbType.Int).Value = numberOfRecords
        Command.CommandType = CommandType.StoredProcedure
        Connection.Open()
        ' CloseConnection ties the connection's lifetime to the returned reader; nothing else in
        ' this function closes it.
        Return Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Opens a reader over the favourite-folder procedure for the current user, filtered by the
    ''' given table id, which is sent as its integer enum value. As with the other readers, closing
    ''' the returned reader closes the connection.
    ''' </summary>
    Private Function LoadFavouriteFolders_DR(tableId As Enums.TableId) As SqlClient.SqlDataReader
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim Command As New SqlClient.SqlCommand("MostRecentlyUsed_LoadFavouriteFolders", Connection)
        Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        Command.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
        Command.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Return Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region

#Region " Public "

    ''' <summary>
    ''' Converts the enum to its integer value and delegates, so both overloads store through the
    ''' same procedure with the same parameters.
    ''' </summary>
    Public Overrides Sub LogUsageString(type As Enums.MostRecentlyUsedId, recordString As String)
        LogUsageIntMRU(CInt(type), recordString)
    End Sub

    ''' <summary>
    ''' Writes one usage entry for the current user through MostRecentlyUsed_Update, identified by a
    ''' string rather than a record id. No reader is returned, so the connection is opened and
    ''' closed here. Any exception from Open or ExecuteNonQuery reaches the caller after the Finally
    ''' block has closed the connection.
    ''' </summary>
    Public Overrides Sub LogUsageIntMRU(type As Integer, recordString As String)
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim Command As New SqlClient.SqlCommand("MostRecentlyUsed_Update", Connection)
        Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        Command.Parameters.Add("@MostRecentlyUsedId", SqlDbType.Int).Value = type
        ' RecordId is always 0 for these string-identified entries; RecordString is what tells one
        ' entry from another.
        Command.Parameters.Add("@RecordId", SqlDbType.Int).Value = 0
        ' The timestamp is taken in UTC on the application side at the moment of the call, not by
        ' the database.
        Command.Parameters.Add("@LastUsed", SqlDbType.DateTime).Value = DateTime.Now.ToUniversalTime
        ' RecordString is sent as NVarChar with a declared size of 2000.
        Command.Parameters.Add("@RecordString", SqlDbType.NVarChar, 2000).Value = recordString
        Command.CommandType = CommandType.StoredProcedure
        Try
            Connection.Open()
            Command.ExecuteNonQuery()
        Finally
            ' Close also runs when Open itself failed; closing a connection that never opened is
            ' allowed.
            Connection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the recent-subject list for the current user. The list is created before the query,
    ''' so a result with no rows gives an empty list rather than Nothing. Each row becomes a new
    ''' MostRecentlyUsedSubject with SubjectId, Subject and Description copied, in the order the
    ''' procedure returns them.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedSubject(numberOfRecords As Integer) As GartaNiaObjectList(Of MostRecentlyUsedSubject)
        Dim List As New GartaNiaObjectList(Of MostRecentlyUsedSubject)
        ' dr starts as Nothing so the Finally block can tell whether the wrapper was ever built.
        ' If LoadSubject_DR throws, there is nothing to close and the exception propagates.
        Dim dr As LoadSubject = Nothing
        Try
            ' The raw reader from LoadSubject_DR goes straight into the wrapper, which is from
            ' then on the only handle this method keeps to it.
            dr = New LoadSubject(LoadSubject_DR(numberOfRecords))
            While dr.Read
                Dim NewItem As New MostRecentlyUsedSubject(DatabaseProvider)
                NewItem.SubjectId = dr.SubjectId
                NewItem.Subject = dr.Subject
                NewItem.Description = dr.Description
                List.Add(NewItem)
            End While
        Finally
            If dr IsNot Nothing Then
                ' This is the only close call on this path. The reader from LoadSubject_DR was
                ' opened with CloseConnection, so its connection is released only once that reader
                ' is closed.
                dr.Close()
            End If
        End Try
        Return List
    End Function

    ''' <summary>
    ''' Runs MostRecentlyUsed_LoadSubject for the current user with numberOfRecords as the limit
    ''' parameter and hands back the open reader, which the caller must close.
    ''' </summary>
    Private Function LoadSubject_DR(numberOfRecords As Integer) As SqlClient.SqlDataReader
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim Command As New SqlClient.SqlCommand("MostRecentlyUsed_LoadSubject", Connection)
        Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        Command.Parameters.Add("@NumberOfRecords", SqlDbType.Int).Value = numberOfRecords
        Command.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Return Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Uses the same loop and cleanup as LoadMostRecentlyUsedSubject, but is fed from
    ''' MostRecentlyUsed_LoadSubjectMFU. The items are the same MostRecentlyUsedSubject type, so a
    ''' caller cannot tell the two lists apart by their items.
    ''' </summary>
    Public Overrides Function LoadMostFrequentlyUsedSubject(numberOfRecords As Integer) As GartaNiaObjectList(Of MostRecentlyUsedSubject)
        Dim List As New GartaNiaObjectList(Of MostRecentlyUsedSubject)
        Dim dr As LoadSubject = Nothing
        Try
            ' If LoadSubjectMFU_DR throws here, dr stays Nothing and the Finally block skips the
            ' close.
            dr = New LoadSubject(LoadSubjectMFU_DR(numberOfRecords))
            While dr.Read
                Dim NewItem As New MostRecentlyUsedSubject(DatabaseProvider)
                NewItem.SubjectId = dr.SubjectId
                NewItem.Subject = dr.Subject
                NewItem.Description = dr.Description
                List.Add(NewItem)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return List
    End Function

    ''' <summary>
    ''' Differs from LoadSubject_DR only in the procedure name; the parameters and reader ownership
    ''' are identical.
    ''' </summary>
    Private Function LoadSubjectMFU_DR(numberOfRecords As Integer) As SqlClient.SqlDataReader
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim Command As New SqlClient.SqlCommand("MostRecentlyUsed_LoadSubjectMFU", Connection)
        Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        Command.Parameters.Add("@NumberOfRecords", SqlDbType.Int).Value = numberOfRecords
        Command.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Return Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Reads recent search titles into a list, copying only Title from each row. An empty result
    ''' gives an empty list, and the wrapper is closed in Finally even if reading fails partway.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedSearchTitle(numberOfRecords As Integer) As GartaNiaObjectList(Of MostRecentlyUsedSearchTitle)
        Dim List As New GartaNiaObjectList(Of MostRecentlyUsedSearchTitle)
        Dim dr As LoadSearchTitle = Nothing
        Try
            dr = New LoadSearchTitle(LoadSearchTitle_DR(numberOfRecords))
            While dr.Read
                ' Each item is bound to DatabaseProvider when it is built, like the subject items
                ' above.
                Dim NewItem As New MostRecentlyUsedSearchTitle(DatabaseProvider)
                NewItem.Title = dr.Title
                List.Add(NewItem)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return List
    End Function

    ''' <summary>
    ''' Opens the search-title reader for the current user with numberOfRecords as the limit; the
    ''' caller is responsible for closing it.
    ''' </summary>
    Private Function LoadSearchTitle_DR(numberOfRecords As Integer) As SqlClient.SqlDataReader
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim Command As New SqlClient.SqlCommand("MostRecentlyUsed_LoadSearchTitle", Connection)
        Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        Command.Parameters.Add("@NumberOfRecords", SqlDbType.Int).Value = numberOfRecords
        Command.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Return Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Follows the same pattern for free-text searches: one MostRecentlyUsedSearchFreeText per row
    ''' with only FreeText set, returned in reader order, or an empty list when there are no rows.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedSearchFreeText(numberOfRecords As Integer) As GartaNiaObjectList(Of MostRecentlyUsedSearchFreeText)
        Dim List As New GartaNiaObjectList(Of MostRecentlyUsedSearchFreeText)
        Dim dr As LoadSearchFreeText = Nothing
        Try
            dr = New LoadSearchFreeText(LoadSearchFreeText_DR(numberOfRecords))
            While dr.Read
                Dim NewItem As New MostRecentlyUsedSearchFreeText(DatabaseProvider)
                NewItem.FreeText = dr.FreeText
                List.Add(NewItem)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return List
    End Function

    ''' <summary>
    ''' Opens the free-text reader for the current user; closing the returned reader also closes its
    ''' connection.
    ''' </summary>
    Private Function LoadSearchFreeText_DR(numberOfRecords As Integer) As SqlClient.SqlDataReader
        Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim Command As New SqlClient.SqlCommand("MostRecentlyUsed_LoadSearchFreeText", Connection)
        Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        Command.Parameters.Add("@NumberOfRecords", SqlDbType.Int).Value = numberOfRecords
        Command.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Return Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region

#Region " SPW "


#Region " LoadMostRecentlyUsedFileFoldersOutlookMRU "

    ''' <summary>
    ''' Typed view over rows that carry a file id alongside the usage columns. GetOrdinal is the
    ''' override point that fills the position fields. Each read-only property then passes its
    ''' stored position to a GartaNiaDB helper of the matching type.
    ''' </summary>
    Private Class LoadMostRecentlyUsedFileFoldersOutlookMRU
        Inherits Provider.StoredProcedureWrapperBase

#Region " Data Reader "

        Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Looks each column up by name once and keeps its position. These strings must match the
        ''' column names the procedure returns, so renaming a column there means changing the string
        ''' here.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
            _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
            _MostRecentlyUsedId = GartaNiaDB.SQLDataReader.GetOrdinal("MostRecentlyUsedId")
            _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The underscore fields hold column positions, not values, which is why each one is
        ''' Integer even when its property returns another type.
        ''' </summary>
        Private _RecordId As Integer
        ReadOnly Property RecordId As Integer
            Get
                Return GartaNiaDB.GetInteger(_RecordId)
            End Get
        End Property

        Private _UserId As Integer
        ReadOnly Property UserId As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserId)
            End Get
        End Property

        Private _MostRecentlyUsedId As Integer
        ReadOnly Property MostRecentlyUsedId As Integer
            Get
                Return GartaNiaDB.GetInteger(_MostRecentlyUsedId)
            End Get
        End Property

        ''' <summary>
        ''' This is Integer because it stores a column position; the DateTime value comes from
        ''' GetDateTime.
        ''' </summary>
        Private _LastUsed As Integer
        ReadOnly Property LastUsed As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastUsed)
            End Get
        End Property

        Private _FileId As Integer
        ReadOnly Property FileId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property

#End Region

    End Class

#End Region

#Region " LoadMRUDocumentsAndFiles "

    ''' <summary>
    ''' Typed view over the wide document-and-file result set. It follows the same scheme as the
    ''' wrapper above: positions are looked up once by name in GetOrdinal. Each column then has one
    ''' read-only property, read through a GartaNiaDB helper chosen by that column's type.
    ''' </summary>
    Private Class LoadMRUDocumentsAndFiles
        Inherits Provider.StoredProcedureWrapperBase

#Region " Public Methods "

        Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' There is one lookup per exposed column. Adding a column takes three pieces: a name here,
        ''' a position field and a property. The result set must supply every name listed.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' Some names here are lower-case (id, recordid, recordString, summary) and are passed
            ' exactly as written.
            _id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
            _recordid = GartaNiaDB.SQLDataReader.GetOrdinal("recordid")
            _recordString = GartaNiaDB.SQLDataReader.GetOrdinal("recordString")
            _MostRecentlyUsedType = GartaNiaDB.SQLDataReader.GetOrdinal("MostRecentlyUsedType")
            _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
            _CheckedOutToUserId = GartaNiaDB.SQLDataReader.GetOrdinal("CheckedOutToUserId")
            _summary = GartaNiaDB.SQLDataReader.GetOrdinal("summary")
            _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
            _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
            _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
            _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
            _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
            _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
            _EncryptContractId = GartaNiaDB.SQLDataReader.GetOrdinal("EncryptContractId")
            _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
            _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
            _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
            _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
            _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
            _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
            _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
            _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
            _AttachmentCount = GartaNiaDB.SQLDataReader.GetOrdinal("AttachmentCount")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
            _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildren")
            _HasDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocuments")
            _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
            _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
            _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
            _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
            _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
            _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
            _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
            _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
            _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
            _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
            _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
            _HasAttachments = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachments")
            _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
            _SigningRoleTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningRoleTypeId")
            _SkipRequestSigningForm = GartaNiaDB.SQLDataReader.GetOrdinal("SkipRequestSigningForm")
            _SkipSigningMarkerEditor = GartaNiaDB.SQLDataReader.GetOrdinal("SkipSigningMarkerEditor")
            _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
            _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
            _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
            _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
            _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
            _OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
            _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
            _FileTypeIconId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeIconId")
            _FileStatusIconId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusIconId")
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Property names mirror the column names, casing included, so id and recordid sit beside
        ''' PascalCase members.
        ''' </summary>
        Private _id As Integer
        ReadOnly Property id As Integer
            Get
                Return GartaNiaDB.GetInteger(_id)
            End Get
        End Property

        Private _recordid As Integer
        ReadOnly Property recordid As Integer
            Get
                Return GartaNiaDB.GetInteger(_recordid)
            End Get
        End Property

        ''' <summary>
        ''' Read as a string, unlike recordid, which is read as an integer.
        ''' </summary>
        Private _recordString As Integer
        ReadOnly Property recordString As String
            Get
                Return GartaNiaDB.GetString(_recordString)
            End Get
        End Property

        Private _MostRecentlyUsedType As Integer
        ReadOnly Property MostRecentlyUsedType As Integer
            Get
                Return GartaNiaDB.GetInteger(_MostRecentlyUsedType)
            End Get
        End Property

        Private _DisplayName As Integer
        ReadOnly Property DisplayName As String
            Get
                Return GartaNiaDB.GetString(_DisplayName)
            End Get
        End Property

        ''' <summary>
        ''' This is a raw integer user id; the wrapper does no comparison against the current user.
        ''' </summary>
        Private _CheckedOutToUserId As Integer
        ReadOnly Property CheckedOutToUserId As Integer
            Get
                Return GartaNiaDB.GetInteger(_CheckedOutToUserId)
            End Get
        End Property

        Private _summary As Integer
        ReadOnly Property summary As String
            Get
                Return GartaNiaDB.GetString(_summary)
            End Get
        End Property

        Private _LastUsed As Integer
        ReadOnly Property LastUsed As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastUsed)
            End Get

        End Property

        Private _FileId As Integer
        ReadOnly Property FileId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property

        Private _ParentId As Integer
        ReadOnly Property ParentId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentId)
            End Get
        End Property

        Private _ParentType As Integer
        ReadOnly Property ParentType As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentType)
            End Get
        End Property

        Private _Extension As Integer
        ReadOnly Property Extension As String
            Get
                Return GartaNiaDB.GetString(_Extension)
            End Get
        End Property

        Private _MajorVersion As Integer
        ReadOnly Property MajorVersion As Integer
            Get
                Return GartaNiaDB.GetInteger(_MajorVersion)
            End Get
        End Property

        Private _MinorVersion As Integer
        ReadOnly Property MinorVersion As Integer
            Get
                Return GartaNiaDB.GetInteger(_MinorVersion)
            End Get
        End Property

        ''' <summary>
        ''' IsOffline is read as a Boolean, while FullOffline below is read as an Integer.
        ''' </summary>
        Private _IsOffline As Integer
        ReadOnly Property IsOffline As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsOffline)
            End Get
        End Property

        Private _EncryptContractId As Integer
        ReadOnly Property EncryptContractId As Integer
            Get
                Return GartaNiaDB.GetInteger(_EncryptContractId)
            End Get
        End Property

        Private _ReadOnlyExtension As Integer
        ReadOnly Property ReadOnlyExtension As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
            End Get
        End Property

        Private _TypeName As Integer
        ReadOnly Property TypeName As String
            Get
                Return GartaNiaDB.GetString(_TypeName)
            End Get
        End Property

        Private _Link As Integer
        ReadOnly Property Link As String
            Get
                Return GartaNiaDB.GetString(_Link)
            End Get
        End Property

        Private _LinkType As Integer
        ReadOnly Property LinkType As Integer
            Get
                Return GartaNiaDB.GetInteger(_LinkType)
            End Get
        End Property

        ''' <summary>
        ''' Number is read as a string, not an integer.
        ''' </summary>
        Private _Number As Integer
        ReadOnly Property Number As String
            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property

        Private _TypeId As Integer
        ReadOnly Property TypeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_TypeId)
            End Get
        End Property

        Private _DisplayNamePattern As Integer
        ReadOnly Property DisplayNamePattern As String
            Get
                Return GartaNiaDB.GetString(_DisplayNamePattern)
            End Get
        End Property

        ''' <summary>
        ''' FullOffline comes back as an Integer through GetInteger, not as a Boolean like
        ''' IsOffline.
        ''' </summary>
        Private _FullOffline As Integer
        ReadOnly Property FullOffline As Integer
            Get
                Return GartaNiaDB.GetInteger(_FullOffline)
            End Get
        End Property

        Private _AttachmentCount As Integer
        ReadOnly Property AttachmentCount As Integer
            Get
                Return GartaNiaDB.GetInteger(_AttachmentCount)
            End Get
        End Property

        Private _Description As Integer
        ReadOnly Property Description As String
            Get
                Return GartaNiaDB.GetString(_Description)
            End Get
        End Property

        Private _SynchronizeSource As Integer
        ReadOnly Property SynchronizeSource As Integer
            Get
                Return GartaNiaDB.GetInteger(_SynchronizeSource)
            End Get
        End Property

        Private _CheckOutDate As Integer
        ReadOnly Property CheckOutDate As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_CheckOutDate)
            End Get
        End Property

        Private _Status As Integer
        ReadOnly Property Status As Integer
            Get
                Return GartaNiaDB.GetInteger(_Status)
            End Get
        End Property

        ''' <summary>
        ''' FileSize is the one column read through GetLong, so it returns Long where the other
        ''' numeric columns return Integer.
        ''' </summary>
        Private _FileSize As Integer
        ReadOnly Property FileSize As Long
            Get
                Return GartaNiaDB.GetLong(_FileSize)
            End Get
        End Property

        Private _Created As Integer
        ReadOnly Property Created As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property

        Private _LastEdited As Integer
        ReadOnly Property LastEdited As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property

        Private _DocumentType As Integer
        ReadOnly Property DocumentType As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentType)
            End Get
        End Property

        Private _CreatedBy As Integer
        ReadOnly Property CreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property

        Private _HasChildren As Integer
        ReadOnly Property HasChildren As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasChildren)
            End Get
        End Property

        Private _HasDocuments As Integer
        ReadOnly Property HasDocuments As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasDocuments)
            End Get
        End Property

        Private _DocumentIsUsedAsLetterMergeSource As Integer
        ReadOnly Property DocumentIsUsedAsLetterMergeSource As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
            End Get
        End Property

        Private _HasShortcut As Integer
        ReadOnly Property HasShortcut As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasShortcut)
            End Get
        End Property

        Private _FileStatusId As Integer
        ReadOnly Property FileStatusId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileStatusId)
            End Get
        End Property

        Private _HasWebPage As Integer
        ReadOnly Property HasWebPage As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasWebPage)
            End Get
        End Property

        Private _PermissionRootRecordId As Integer
        ReadOnly Property PermissionRootRecordId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
            End Get
        End Property

        Private _PermissionRootTableId As Integer
        ReadOnly Property PermissionRootTableId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PermissionRootTableId)
            End Get
        End Property

        Private _PACReferenceId As Integer
        ReadOnly Property PACReferenceId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PACReferenceId)
            End Get
        End Property

        Private _HasAgendaFolder As Integer
        ReadOnly Property HasAgendaFolder As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
            End Get
        End Property

        Private _AgendaItemId As Integer
        ReadOnly Property AgendaItemId As Integer
            Get
                Return GartaNiaDB.GetInteger(_AgendaItemId)
            End Get
        End Property

        Private _UseAsSource As Integer
        ReadOnly Property UseAsSource As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_UseAsSource)
            End Get
        End Property

        Private _Locked As Integer
        ReadOnly Property Locked As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Locked)
            End Get
        End Property

        ''' <summary>
        ''' HasAttachment and HasAttachments are separate columns with separate positions, both read
        ''' as Booleans; AttachmentCount above holds the count.
        ''' </summary>
        Private _HasAttachment As Integer
        ReadOnly Property HasAttachment As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasAttachment)
            End Get
        End Property

        Private _HasAttachments As Integer
        ReadOnly Property HasAttachments As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasAttachments)
            End Get
        End Property

        Private _OutlookItemKind As Integer
        ReadOnly Property OutlookItemKind As Integer
            Get
                Return GartaNiaDB.GetInteger(_OutlookItemKind)
            End Get
        End Property

        Private _SigningRoleTypeId As Integer
        ReadOnly Property SigningRoleTypeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_SigningRoleTypeId)
            End Get
        End Property

        Private _SkipRequestSigningForm As Integer
        ReadOnly Property SkipRequestSigningForm As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_SkipRequestSigningForm)
            End Get
        End Property

        Private _SkipSigningMarkerEditor As Integer
        ReadOnly Property SkipSigningMarkerEditor As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_SkipSigningMarkerEditor)
            End Get
        End Property

        Private _IsInProcessSigning As Integer
        ReadOnly Property IsInProcessSigning As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
            End Get
        End Property

        Private _IsInFavourites As Integer
        ReadOnly Property IsInFavourites As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsInFavourites)
            End Get
        End Property

        ''' <summary>
        ''' Returned as the raw integer from the column; no bits are split apart here.
        ''' </summary>
        Private _EnvelopesSubStatusesBitSum As Integer
        ReadOnly Property EnvelopesSubStatusesBitSum As Integer
            Get
                Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
            End Get
        End Property

        Private _CertifiedBySigning As Integer
        ReadOnly Property CertifiedBySigning As Integer
            Get
                ' Unlike the other integer columns, this one goes through
                ' GetIntegerButZeroNotConsiderAsNull with -1 as the extra argument instead of
                ' GetInteger.
                Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
            End Get
        End Property

        Private _ParentFileIsLocked As Integer
        ReadOnly Property ParentFileIsLocked As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
            End Get
        End Property

        ''' <summary>
        ''' OneDriveId is text, read with GetString, not a numeric id.
        ''' </summary>
        Private _OneDriveId As Integer
        ReadOnly Property OneDriveId As String
            Get
                Return GartaNiaDB.GetString(_OneDriveId)
            End Get
        End Property

        Private _IsPublishedOnExternalSite As Integer
        ReadOnly Property IsPublishedOnExternalSite As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
            End Get
        End Property

        ''' <summary>
        ''' Both icon ids are returned as raw integers; nothing in this wrapper maps them to images.
        ''' </summary>
        Private _FileTypeIconId As Integer
        ReadOnly Property FileTypeIconId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileTypeIconId)
            End Get
        End Property

        Private _FileStatusIconId As Integer
        ReadOnly Property FileStatusIconId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileStatusIconId)
            End Get
        End Property

#End Region

    End Class

#End Region

#End Region

End Class
End Namespace
