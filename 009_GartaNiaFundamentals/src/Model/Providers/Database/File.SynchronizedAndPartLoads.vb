Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database

  Partial Public Class File
    Inherits Providers.File

#Region "LoadBySynchronizeSourceAndId"

#Region "Methods"

    ''' <summary>
    ''' Returns an open reader for the file rows matching a synchronize source and identifier. The
    ''' returned reader owns the connection, so the caller must read it and close it.
    ''' </summary>
    Private Function FileLoadBySynchronizeSourceAndId_DR(synchronizeSource As Integer, synchronizeId As String) As SqlDataReader
      ' The connection is created per call and never shared with other lookups, so each returned
      ' reader carries its own connection.
      Dim SqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand = New SqlCommand("File_LoadBySynchronizeSourceAndId", SqlConnection)

      ' Both lookup keys are typed explicitly. The identifier is declared as NVarChar(255), so a
      ' longer value is cut to 255 characters when sent rather than rejected here.
      sqlCommand.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = synchronizeSource
      sqlCommand.Parameters.Add("@SynchronizeId", SqlDbType.NVarChar, 255).Value = synchronizeId
      ' The current user's id from DatabaseProvider is sent with the lookup keys, so the procedure
      ' receives who is asking as well as what is asked for.
      sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

      ' Without StoredProcedure the command text would be run as a batch containing only the
      ' procedure name, and the parameters above would not be bound by name.
      sqlCommand.CommandType = CommandType.StoredProcedure

      Try
        SqlConnection.Open()
        ' CloseConnection hands the open connection to the returned reader. Closing the reader is
        ' what closes the connection, so the caller must close the reader. Once the reader is
        ' returned, this method never closes the connection itself.
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' This runs only if Open or ExecuteReader fails. At that point no reader owns the
        ' connection yet, so it is disposed here. The bare Throw rethrows the original exception
        ' with its stack trace intact.
        SqlConnection.Dispose()
        Throw
      End Try
    End Function


#End Region

#End Region

    ''' <summary>
    ''' Copies one row of the synchronize-source lookup into ObjectData. Shadows hides the base
    ''' class's FillProperties, and the compiler picks among the overloads here by the wrapper type
    ''' passed in. Only fields the row supplies are set; OfflineState, for example, is left
    ''' untouched.
    ''' </summary>
    Private Shadows Sub FillProperties(ObjectData As Model.File, dr As FileLoadBySynchronizeSourceAndId)
      ObjectData.Id = dr.FileID
      ObjectData.OUId = dr.OUId
      ' The model's parent id comes from the RefFileId column, and TypeId below comes from the
      ' Type column.
      ObjectData.ParentFileId = dr.RefFileId
      ObjectData.Title = dr.Title
      ObjectData.Sort = dr.Sort
      ObjectData.Guid = dr.GUID
      ObjectData.TypeId = dr.Type
      ObjectData.NodeType = dr.NodeType
      ObjectData.Created = dr.Created
      ObjectData.CreatedById = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ' The display name and the CreatedBy object come from two separate LoadById calls with the
      ' same id and row name. Changing the arguments in one call but not the other would let the
      ' two disagree.
      ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.RefNodeId = dr.RefNodeId
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedById = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.CustomData = dr.CustomData
      ' Summary and Description are both filled from the same Description column, so they start
      ' equal.
      ObjectData.Summary = dr.Description
      ObjectData.Description = dr.Description
      ObjectData.Number = dr.Number
      ObjectData.Status = dr.Status
      ObjectData.StatusChanged = dr.StatusChanged
      ObjectData.StatusChangedById = dr.StatusChangedBy
      ObjectData.StatusChangedBy_Name = dr.StatusChangedBy_Name
      ObjectData.StatusChangedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(provider, dr.StatusChangedBy, dr.StatusChangedBy_Name).DisplayName
      ObjectData.StatusChangedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(provider, dr.StatusChangedBy, dr.StatusChangedBy_Name)
      ObjectData.ColumnView = dr.ColumnView
      ObjectData.AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
      ObjectData.IdentityContactId = dr.IdentityContactId
      ObjectData.IdentityType = dr.IdentityType
      ObjectData.IdentityValue = dr.identityValue

      ' Lock state and lock date are both taken from the row. The number lookup's overload sets
      ' Locked but not LockDate.
      ObjectData.Locked = dr.Locked
      ObjectData.LockDate = dr.LockDate
      ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
      ObjectData.SynchronizeSource = dr.SynchronizeSource
    End Sub


#Region "LoadMapped"

#Region "Methods"

    Public Overrides Function GetPathToZIP(nodeID As Integer, nodeType As NodeType, Optional includeEmptyFolders As Boolean = False) As Model.GeneralZIP.ZipNode
    End Function

#End Region

#End Region

#Region "LoadFileByNumberNoPermission"

#Region "Methods"

    Public Overrides Function LoadFileByNumberNoPermission(ByVal number As String) As Model.File

      ' newObject starts as Nothing. It is assigned only when a row is read, and that is what
      ' makes the no-match result Nothing.
      Dim newObject As Model.File
      Dim dr As File_GetFileByNumberNoPermission
      Dim sqlCommand As SqlCommand

      Try
        ' The helper builds the command and hands it back through the ByRef argument. The wrapper
        ' is created only once the reader exists.
        dr = New File_GetFileByNumberNoPermission(File_GetFileByNumberNoPermissions_DR(number, sqlCommand))
        ' If rather than While: only the first row is mapped. For example, if two files shared a
        ' number, the second row would be ignored and the first returned.
        If dr.Read Then
          newObject = New Model.File(DatabaseProvider)
          FillProperties(newObject, dr)
        End If
      Finally
        ' dr stays Nothing when the helper throws before the wrapper is built, so Close is
        ' guarded. Otherwise Close runs even if FillProperties throws midway through a row.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return newObject

    End Function

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' Opens a connection and runs File_LoadFileByNumber with only the number as input. It returns
    ''' the reader with connection ownership, and gives the command back through the ByRef
    ''' parameter.
    ''' </summary>
    Private Function File_GetFileByNumberNoPermissions_DR(number As String, ByRef sqlCommand As SqlCommand) As SqlDataReader
      Dim SqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      sqlCommand = New SqlCommand("File_LoadFileByNumber", SqlConnection)
      ' The number is declared as NVarChar(30), so characters past the 30th are not sent to the
      ' procedure.
      sqlCommand.Parameters.Add("@number", SqlDbType.NVarChar, 30).Value = number

      sqlCommand.CommandType = CommandType.StoredProcedure


      Try
        SqlConnection.Open()

        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' If opening or executing fails, no reader holds the connection, so it is disposed here
        ' before the exception propagates unchanged.
        SqlConnection.Dispose()
        Throw
      End Try

    End Function

#End Region

    ''' <summary>
    ''' Copies one row of the number lookup into ObjectData. Compared with the synchronize-source
    ''' overload, this one also sets AutomaticDiscardingState and AutomaticDiscardedDate, and does
    ''' not set LockDate.
    ''' </summary>
    Private Shadows Sub FillProperties(ByVal ObjectData As Model.File, ByVal dr As File_GetFileByNumberNoPermission)
      ObjectData.Id = dr.FileID
      ObjectData.OUId = dr.OUId
      ObjectData.ParentFileId = dr.RefFileId
      ObjectData.Title = dr.Title
      ObjectData.Sort = dr.Sort
      ObjectData.Guid = dr.GUID
      ObjectData.TypeId = dr.Type
      ObjectData.NodeType = dr.NodeType
      ObjectData.Created = dr.Created
      ObjectData.CreatedById = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ' As in the other overloads of this shape, each audit user is loaded twice with the same
      ' arguments, once for the display name and once for the stored object.
      ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.RefNodeId = dr.RefNodeId
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedById = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.CustomData = dr.CustomData
      ObjectData.Summary = dr.Description
      ObjectData.Description = dr.Description
      ObjectData.Number = dr.Number
      ObjectData.Status = dr.Status
      ObjectData.StatusChanged = dr.StatusChanged
      ObjectData.StatusChangedById = dr.StatusChangedBy
      ObjectData.StatusChangedBy_Name = dr.StatusChangedBy_Name
      ObjectData.StatusChangedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(provider, dr.StatusChangedBy, dr.StatusChangedBy_Name).DisplayName
      ObjectData.StatusChangedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(provider, dr.StatusChangedBy, dr.StatusChangedBy_Name)
      ObjectData.ColumnView = dr.ColumnView
      ObjectData.IdentityType = dr.IdentityType
      ObjectData.IdentityValue = dr.identityValue
      ObjectData.IdentityContactId = dr.IdentityContactId
      ObjectData.AutomaticDiscardingState = dr.AutomaticDiscardingState
      ObjectData.AutomaticDiscardedDate = dr.AutomaticDiscardedDate
      ObjectData.Locked = dr.Locked
      ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
      ObjectData.SynchronizeSource = dr.SynchronizeSource
      ObjectData.AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
    End Sub


#Region "LoadByPartId"

#Region "Methods"

    ''' <summary>
    ''' Returns one File per row the procedure yields for the given part, table and field, each with
    ''' its parts already loaded. With no rows the result is an empty list, never Nothing.
    ''' </summary>
    Public Overrides Function LoadByPartId(ByVal partId As Integer, ByVal partTableId As TableId, ByVal fieldId As Integer) As GartaNiaObjectList(Of Model.File)

      ' The list is created before the query, so it is returned even when the reader yields
      ' nothing.
      Dim objectList As New GartaNiaObjectList(Of Model.File)

      Dim newObject As Model.File
      Dim dr As FileLoadByPartId

      Try
        ' partTableId and fieldId pass through unchanged, so together with partId they decide
        ' which files the procedure returns.
        dr = New FileLoadByPartId(File_LoadByPartId_DR(partId, partTableId, fieldId))
        ' Each row gets a fresh File bound to DatabaseProvider. For example, three rows give three
        ' objects and three LoadByParent calls.
        While dr.Read
          newObject = New Model.File(DatabaseProvider)
          FillProperties(newObject, dr)
          ' Parts are loaded by the new object's Id, which is set inside FillProperties. This line
          ' must therefore stay after the fill, or it would query with an unset id. The call runs
          ' while this reader is still open.
          newObject.PartList = Provider.Part.LoadByParent(newObject.Id, TableId.File, False, False)

          ' Files are added in the order the procedure returns them, so any ordering comes from
          ' the procedure itself.
          objectList.Add(newObject)
        End While

      Finally
        ' dr is Nothing if the helper threw before the wrapper existed. Otherwise the wrapper is
        ' closed even when a row or a part load throws partway through the loop.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectList

    End Function

    ''' <summary>
    ''' Runs File_LoadByPartId with the part keys and the current user id, and returns the reader
    ''' with connection ownership.
    ''' </summary>
    Private Function File_LoadByPartId_DR(ByVal partId As Integer, ByVal partTableId As TableId, ByVal fieldId As Integer) As SqlDataReader
      Dim SqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New SqlCommand("File_LoadByPartId", SqlConnection)

      sqlCommand.Parameters.Add("@partId", SqlDbType.Int).Value = partId
      ' TableId is an enum, so its underlying integer value is what reaches the Int parameter.
      sqlCommand.Parameters.Add("@partTableId", SqlDbType.Int).Value = partTableId
      sqlCommand.Parameters.Add("@fieldId", SqlDbType.Int).Value = fieldId
      sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      sqlCommand.CommandType = CommandType.StoredProcedure

      Try
        SqlConnection.Open()
        ' Closing the returned reader closes this connection, so once the reader is returned the
        ' caller's Finally is the only place the connection is released.
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' Reached only if Open or ExecuteReader fails, so no reader yet owns the connection and it
        ' is disposed here before rethrowing.
        SqlConnection.Dispose()
        Throw
      End Try

    End Function

#End Region

#End Region

    ''' <summary>
    ''' Copies one row of the part lookup into ObjectData. This overload sets the widest set of
    ''' fields, including permission root, journal, finish date, web page and public access. Each
    ''' audit user is resolved once and its DisplayName reused.
    ''' </summary>
    Private Shadows Sub FillProperties(ByVal ObjectData As Model.File, ByVal dr As FileLoadByPartId)
      ObjectData.Id = dr.FileID
      ObjectData.OUId = dr.OUId
      ObjectData.ParentFileId = dr.RefFileId
      ObjectData.Title = dr.Title
      ObjectData.Sort = dr.Sort
      ObjectData.Guid = dr.GUID
      ObjectData.TypeId = dr.Type
      ObjectData.NodeType = dr.NodeType
      ObjectData.Created = dr.Created
      ObjectData.CreatedById = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ' The display name is read from the object loaded on the line above. Swapping these two
      ' lines would read the DisplayName of whatever CreatedBy held before.
      ObjectData.CreatedBy_DisplayName = ObjectData.CreatedBy.DisplayName
      ObjectData.RefNodeId = dr.RefNodeId
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedById = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_DisplayName = ObjectData.LastEditedBy.DisplayName
      ObjectData.CustomData = dr.CustomData
      ' Summary and Description both come from the Description column. Description is set further
      ' down, after the synchronize fields.
      ObjectData.Summary = dr.Description
      ObjectData.Number = dr.Number
      ' OfflineState is not read from the row. Every file loaded by part starts as NotSet whatever
      ' its stored state.
      ObjectData.OfflineState = OfflineState.NotSet
      ObjectData.Status = dr.Status
      ObjectData.StatusChanged = dr.StatusChanged
      ObjectData.StatusChangedById = dr.StatusChangedBy
      ObjectData.StatusChangedBy_Name = dr.StatusChangedBy_Name
      ObjectData.StatusChangedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name)
      ' Same order rule as for CreatedBy: the StatusChangedBy object must be assigned before its
      ' DisplayName is copied.
      ObjectData.StatusChangedBy_DisplayName = ObjectData.StatusChangedBy.DisplayName
      ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
      ObjectData.SynchronizeSource = dr.SynchronizeSource

      ObjectData.Description = dr.Description
      ObjectData.ColumnView = dr.ColumnView
      ObjectData.HasShortcut = dr.HasShortcut
      ObjectData.ArchivingAction = dr.ArchivingAction
      ObjectData.HasWebPage = dr.HasWebPage
      ObjectData.AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
      ObjectData.AutomaticDiscardingState = dr.AutomaticDiscardingState
      ' The font arrives as a string and goes into TreeNodeFontString, so any parsing happens in
      ' the model and not here.
      ObjectData.TreeNodeFontString = dr.TreeNodeFont
      ObjectData.PermissionRootRecordId = dr.PermissionRootRecordId
      ObjectData.PermissionRootTableId = dr.PermissionRootTableId
      ' PermissionRootRecordId, PermissionRootTableId and PermissionsDisconnected are copied
      ' as-is. This is the only overload in this class that sets them.
      ObjectData.PermissionsDisconnected = dr.PermissionsDisconnected
      ObjectData.JournalDate = dr.JournalDate
      ObjectData.FinishDate = dr.FinishDate
      ObjectData.IdentityType = dr.IdentityType
      ObjectData.IdentityValue = dr.identityValue

      ObjectData.IdentityContactId = dr.IdentityContactId

      ObjectData.PublicAccess = dr.PublicAccess
      ObjectData.PACReferenceId = dr.PACReferenceId
      ObjectData.Locked = dr.Locked
      ' PublicAccess, PACReferenceId, Locked and LockDate end the copy. Because each assignment
      ' writes a different property, the order of the remaining lines does not matter.
      ObjectData.LockDate = dr.LockDate

    End Sub

#Region "File_LoadById"

    ''' <summary>
    ''' Typed view over a reader positioned on a file row. Each private field stores a column
    ''' position, resolved by name in GetOrdinal. Each property reads the current row at that
    ''' position through a GartaNiaDB helper typed to the column, so a caller reads dr.Title instead
    ''' of indexing the reader by name.
    ''' </summary>
    Private Class FileLoadById
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The fields are Integer even where the column holds text, a date or a GUID, because they
      ''' store positions and not values.
      ''' </summary>
      Private _FileID As Integer
      Private _RefNodeId As Integer
      Private _NodeType As Integer
      Private _OUId As Integer
      Private _RefFileId As Integer
      Private _Year As Integer
      Private _Sequence As Integer
      Private _Title As Integer
      Private _Type As Integer
      Private _Sort As Integer
      Private _GUID As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _IsLockedBy As Integer
      Private _CustomData As Integer
      Private _SearchData As Integer
      Private _Description As Integer
      Private _Number As Integer
      Private _Responsible As Integer
      Private _Status As Integer
      Private _StatusChanged As Integer
      Private _StatusChangedBy As Integer
      Private _StatusChangedBy_Name As Integer
      Private _ColumnView As Integer
      Private _DocumentCount As Integer
      Private _FirstLevelDocumentCount As Integer

      Private _IsOffline As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _FullOffline As Integer
      Private _HasShortcut As Integer
      Private _ArchivingAction As Integer
      Private _HasWebPage As Integer
      Private _AutomaticDiscardingCodeId As Integer
      Private _AutomaticDiscardingState As Integer
      Private _TreeNodeFont As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _JournalDate As Integer
      Private _FinishDate As Integer
      Private _IdentityType As Integer
      Private _identityValue As Integer
      Private _IdentityContactId As Integer
      Private _Localization As Integer

      Private _PublicAccess As Integer
      Private _PACReferenceId As Integer
      Private _HasAgendaFolder As Integer
      Private _CurrencyId As Integer
      Private _Locked As Integer
      Private _NearestOUName As Integer
      Private _PrimaryDepartment As Integer
      Private _LockDate As Integer
      Private _AutomaticDiscardingConflict As Integer
      Private _HasSubFiles As Integer

      ''' <summary>
      ''' The reader is passed to the base wrapper, which exposes it as GartaNiaDB.SQLDataReader to
      ''' the lookups and getters below.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Overrides the base hook to resolve every column position by name. Each named column must
      ''' be present in the procedure's result set, and the getters rely on these positions being
      ''' filled first.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
        _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
        _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
        _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
        _RefFileId = GartaNiaDB.SQLDataReader.GetOrdinal("RefFileId")
        ' Year and Sequence are resolved here, though none of the FillProperties overloads in this
        ' class copies them.
        _Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
        _Sequence = GartaNiaDB.SQLDataReader.GetOrdinal("Sequence")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
        _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _IsLockedBy = GartaNiaDB.SQLDataReader.GetOrdinal("IsLockedBy")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _SearchData = GartaNiaDB.SQLDataReader.GetOrdinal("SearchData")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _StatusChanged = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChanged")
        _StatusChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy")
        _StatusChangedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy_Name")
        _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
        _DocumentCount = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentCount")
        _FirstLevelDocumentCount = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLevelDocumentCount")

        _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
        _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
        _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
        _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
        _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _JournalDate = GartaNiaDB.SQLDataReader.GetOrdinal("JournalDate")
        _FinishDate = GartaNiaDB.SQLDataReader.GetOrdinal("FinishDate")
        _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
        ' The column name is written in lower camel case, matching the property name identityValue
        ' below. Both are used as they stand.
        _identityValue = GartaNiaDB.SQLDataReader.GetOrdinal("identityValue")
        _IdentityContactId = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityContactId")
        _Localization = GartaNiaDB.SQLDataReader.GetOrdinal("Localization")

        _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
        _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
        _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
        _CurrencyId = GartaNiaDB.SQLDataReader.GetOrdinal("CurrencyId")
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _NearestOUName = GartaNiaDB.SQLDataReader.GetOrdinal("NearestOUName")
        _PrimaryDepartment = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
        _LockDate = GartaNiaDB.SQLDataReader.GetOrdinal("LockDate")
        _AutomaticDiscardingConflict = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingConflict")
        _HasSubFiles = GartaNiaDB.SQLDataReader.GetOrdinal("HasSubFiles")


      End Sub

      Public ReadOnly Property FileID() As Integer
        Get
          ' Reads the integer at the stored position for the current row. The value therefore
          ' changes as the reader advances.
          Return GartaNiaDB.GetInteger(_FileID)
        End Get
      End Property

      Public ReadOnly Property RefNodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RefNodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NodeType)
        End Get
      End Property

      Public ReadOnly Property OUId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_OUId)
        End Get
      End Property

      Public ReadOnly Property RefFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RefFileId)
        End Get
      End Property

      Public ReadOnly Property Year() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Year)
        End Get
      End Property

      Public ReadOnly Property Sequence() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Sequence)
        End Get
      End Property

      ''' <summary>
      ''' Title is read as a string even though its ordinal field is Integer. The field's type is
      ''' the position, while the getter's return type is the value.
      ''' </summary>
      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      ''' <summary>
      ''' Sort is read as a Double, so fractional sort keys survive the trip into the model.
      ''' </summary>
      Public ReadOnly Property Sort() As Double
        Get
          Return GartaNiaDB.GetDouble(_Sort)
        End Get
      End Property

      Public ReadOnly Property GUID() As String
        Get
          ' The GUID column is read through the reader's indexer and converted with ToString
          ' rather than through a typed helper. A uniqueidentifier therefore arrives as its text
          ' form, and a DBNull as an empty string.
          Return GartaNiaDB.SQLDataReader(_GUID).ToString
        End Get
      End Property

      ''' <summary>
      ''' Dates come through GetDateTime. Created, LastEdited, StatusChanged, JournalDate,
      ''' FinishDate and LockDate all follow this pattern.
      ''' </summary>
      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property IsLockedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IsLockedBy)
        End Get
      End Property

      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property SearchData() As String
        Get
          Return GartaNiaDB.GetString(_SearchData)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property Number() As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property

      Public ReadOnly Property Responsible() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Responsible)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property StatusChanged() As Date
        Get
          Return GartaNiaDB.GetDateTime(_StatusChanged)
        End Get
      End Property

      Public ReadOnly Property StatusChangedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_StatusChangedBy)
        End Get
      End Property

      Public ReadOnly Property StatusChangedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_StatusChangedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ColumnView() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ColumnView)
        End Get
      End Property

      Public ReadOnly Property DocumentCount() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentCount)
        End Get
      End Property

      Public ReadOnly Property FirstLevelDocumentCount() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FirstLevelDocumentCount)
        End Get
      End Property

      ''' <summary>
      ''' IsOffline and FullOffline are exposed as Integer, not Boolean, so a caller gets the stored
      ''' number unchanged.
      ''' </summary>
      Public ReadOnly Property IsOffline() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IsOffline)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier() As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      Public ReadOnly Property FullOffline() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FullOffline)
        End Get
      End Property

      ''' <summary>
      ''' HasShortcut is read as Boolean, unlike the offline flags above.
      ''' </summary>
      Public ReadOnly Property HasShortcut() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property

      Public ReadOnly Property ArchivingAction() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ArchivingAction)
        End Get
      End Property

      Public ReadOnly Property HasWebPage() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasWebPage)
        End Get
      End Property

      Public ReadOnly Property AutomaticDiscardingCodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
        End Get
      End Property

      Public ReadOnly Property AutomaticDiscardingState() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AutomaticDiscardingState)
        End Get
      End Property

      Public ReadOnly Property TreeNodeFont() As String
        Get
          Return GartaNiaDB.GetString(_TreeNodeFont)
        End Get
      End Property

      Public ReadOnly Property PermissionRootRecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
        End Get
      End Property

      Public ReadOnly Property PermissionRootTableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootTableId)
        End Get
      End Property

      Public ReadOnly Property PermissionsDisconnected() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property

      Public ReadOnly Property JournalDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_JournalDate)
        End Get
      End Property

      Public ReadOnly Property FinishDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_FinishDate)
        End Get
      End Property

      Public ReadOnly Property IdentityType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IdentityType)
        End Get
      End Property

      ''' <summary>
      ''' The lower-case property name matches the column name resolved in GetOrdinal, and
      ''' FillProperties reads it as dr.identityValue.
      ''' </summary>
      Public ReadOnly Property identityValue() As String
        Get
          Return GartaNiaDB.GetString(_identityValue)
        End Get
      End Property

      Public ReadOnly Property IdentityContactId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IdentityContactId)
        End Get
      End Property

      Public ReadOnly Property Localization() As String
        Get
          Return GartaNiaDB.GetString(_Localization)
        End Get
      End Property

      Public ReadOnly Property PublicAccess() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublicAccess)
        End Get
      End Property

      Public ReadOnly Property PACReferenceId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PACReferenceId)
        End Get
      End Property

      Public ReadOnly Property HasAgendaFolder() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
        End Get
      End Property

      Public ReadOnly Property CurrencyId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CurrencyId)
        End Get
      End Property

      ''' <summary>
      ''' Locked is Boolean here, and it is the value the FillProperties overloads copy straight
      ''' into ObjectData.Locked.
      ''' </summary>
      Public ReadOnly Property Locked() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property

      Public ReadOnly Property NearestOUName() As String
        Get
          Return GartaNiaDB.GetString(_NearestOUName)
        End Get
      End Property

      Public ReadOnly Property PrimaryDepartment() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PrimaryDepartment)
        End Get
      End Property

      Public ReadOnly Property LockDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LockDate)
        End Get
      End Property

      Public ReadOnly Property AutomaticDiscardingConflict() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AutomaticDiscardingConflict)
        End Get
      End Property

      ''' <summary>
      ''' HasSubFiles is resolved and exposed here but not copied by any FillProperties overload in
      ''' this class.
      ''' </summary>
      Public ReadOnly Property HasSubFiles() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasSubFiles)
        End Get
      End Property

    End Class

#End Region

#Region "FileLoadNodeById"

    Partial Private Class FileLoadNodeById
      Inherits Provider.StoredProcedureWrapperBase


      ''' <summary>
      ''' Like the fields of FileLoadById, each of these holds a column position in the node result
      ''' set, not a column value.
      ''' </summary>
      Private _Id As Integer
      Private _Parent As Integer
      Private _ParentNodeType As Integer
      Private _OUId As Integer
      Private _Name As Integer
      Private _Type As Integer
      Private _Description As Integer
      Private _Number As Integer
      Private _FileId As Integer
      Private _ColumnView As Integer
      Private _FileStatusId As Integer

      Private _DisplayNamePattern As Integer
      Private _HasChildFilesOrFolders As Integer

      Private _IsOffline As Integer
      Private _FullOffline As Integer
      Private _HasWebPage As Integer
      Private _TreeNodeFont As Integer
      Private _DocumentCount As Integer
      Private _PACReferenceId As Integer
      Private _PublicAccess As Integer
      Private _HasAgendaFolder As Integer
      Private _Locked As Integer

      ''' <summary>
      ''' The reader is passed to the base wrapper, which holds it for the ordinal lookups of this
      ''' node view.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

    End Class

#End Region

  End Class

End Namespace
