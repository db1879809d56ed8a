' Persists file-type folders to SQL Server by overriding the base provider's FileTypeFolder
' operations, with each operation calling one stored procedure through Microsoft.Data.SqlClient.
' Delete, Save, InUse and CheckName each open their own short-lived connection, close it in a
' Finally block, and read their result from the procedure's return value or output parameter. The
' two load methods get an open SqlDataReader from a private function, wrap it in a nested
' column-mapping class, and copy each row into a new Model.FileTypeFolder through FillProperties.
' Delete calls InUse first, and both Delete and Save send the provider's UserId along with the
' data.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model.Query
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database

  ''' <summary>
  ''' Database-backed variant of the provider FileTypeFolder; its only state is what the base class
  ''' holds, reached through Me.Provider.
  ''' </summary>
  Public Class FileTypeFolder
    Inherits GartaNia.Fundamentals.Model.Providers.FileTypeFolder

#Region " Constructor "

    ''' <summary>
    ''' The provider passed here is later cast back by DatabaseProvider, so it must be the database
    ''' Provider type or every operation fails on the cast.
    ''' </summary>
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Private properties "

    ''' <summary>
    ''' Casts the base-class provider to the database Provider so ConnectionString and UserId can be
    ''' read; CType throws InvalidCastException if a different provider type was supplied.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Me.Provider, Provider)
      End Get
    End Property

#End Region

#Region " Methods and functions "

    ''' <summary>
    ''' Refuses to delete a folder that InUse reports as referenced, then runs the delete procedure
    ''' with the folder id, its file type and the acting user.
    ''' </summary>
    Public Overrides Sub Delete(fileTypeFolderId As Integer, fileTypeId As Integer)
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)

      ' The check runs on its own connection inside InUse, before this method opens cn; when it
      ' throws ObjectIsUsed, no delete command is executed.
      If InUse(fileTypeFolderId) Then Throw New ObjectIsUsed()

      Dim cmd As New SqlCommand("FileTypeFileFolder_Delete", cn)
      cmd.Parameters.Add("@FileTypeFileFolderId", SqlDbType.Int).Value = fileTypeFolderId
      cmd.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeId
      cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      cmd.CommandType = CommandType.StoredProcedure

      ' Open sits inside Try so that a failed Open or a failed delete still reaches the Finally
      ' Close.
      Try
        cn.Open()

        cmd.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Asks the in-use procedure about one folder and turns its integer return value into a
    ''' Boolean.
    ''' </summary>
    Public Overrides Function InUse(fileTypeFolderId As Integer) As Boolean
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FileTypeFileFolder_InUse", cn)

      Try
        cmd.Parameters.Add("@FileTypeFileFolderId", SqlDbType.Int).Value = fileTypeFolderId
        ' The procedure's RETURN value, not a result set, carries the answer, so the parameter
        ' must be declared with ReturnValue direction before execution.
        cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        cmd.CommandType = CommandType.StoredProcedure

        cn.Open()
        cmd.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try

      ' Read after Close because ExecuteNonQuery has already filled the return parameter; CBool
      ' maps 0 to False and any other number, for example 1 or 3, to True.
      Return CBool(cmd.Parameters("@ReturnResult").Value)
    End Function

    ''' <summary>
    ''' Loads one folder by id, returning Nothing when the procedure yields no row; if several rows
    ''' come back, only the first is used.
    ''' </summary>
    Public Overrides Function LoadById(fileTypeFolderId As Integer) As Model.FileTypeFolder
      Dim dataReader As FileTypeFolderLoadById = Nothing

      Try
        ' FileTypeFolderLoadById_DR opens the connection with CommandBehavior.CloseConnection, so
        ' that connection lives as long as the reader and is released only when the reader is
        ' closed.
        dataReader = New FileTypeFolderLoadById(FileTypeFolderLoadById_DR(fileTypeFolderId))
        If dataReader.Read Then
          Dim fileTypeFolder As New Model.FileTypeFolder(DatabaseProvider)
          FillProperties(fileTypeFolder, dataReader)
          Return fileTypeFolder
        Else
          Return Nothing
        End If
      Finally
        ' The null check covers the case where the procedure call or the wrapper constructor
        ' failed before dataReader was assigned.
        If dataReader IsNot Nothing Then dataReader.Close()
      End Try
    End Function

    ''' <summary>
    ''' Loads every folder under one parent, matched by both parent id and parent type, in the order
    ''' the procedure returns them.
    ''' </summary>
    Public Overrides Function LoadByParentId(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.FileTypeFolder)
      Dim fileTypeFolders As New GartaNiaObjectList(Of Model.FileTypeFolder)
      Dim fileTypeFolder As Model.FileTypeFolder
      Dim dataReader As FileTypeFolderLoadByParentId_Wrapper = Nothing

      Try
        dataReader = New FileTypeFolderLoadByParentId_Wrapper(FileTypeFolderLoadByParentId(parentId, parentType))
        ' Each row becomes a new object; an empty result gives an empty list, never Nothing,
        ' unlike LoadById.
        Do While dataReader.Read
          fileTypeFolder = New Model.FileTypeFolder(DatabaseProvider)
          FillProperties(fileTypeFolder, dataReader)
          fileTypeFolders.Add(fileTypeFolder)
        Loop
        ' The Finally block still runs after this Return, closing the reader, which is harmless
        ' because every row has already been copied into the list.
        Return fileTypeFolders
      Finally
        If dataReader IsNot Nothing Then dataReader.Close()
      End Try
    End Function

    ''' <summary>
    ''' Sends every editable folder field plus the copy options to the save procedure and returns
    ''' the integer the procedure RETURNs as the folder id.
    ''' </summary>
    Public Overrides Function Save(fileTypeFolder As Model.FileTypeFolder, isCopyFromFileType As Boolean, fileTypeIdAsSourceOfCopy As Integer, fileTypeFileFolderIdAsSourceOfCopy As Integer) As Integer
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FileTypeFileFolder_Save", cn)

      cmd.Parameters.Add("@Id", SqlDbType.Int).Value = fileTypeFolder.FileTypeFolderId
      cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = fileTypeFolder.ParentId
      ' Enum-typed fields are sent as their integer values, matching the Int columns the load
      ' wrappers read back.
      cmd.Parameters.Add("@Type", SqlDbType.Int).Value = CInt(fileTypeFolder.Type)
      cmd.Parameters.Add("@ParentType", SqlDbType.Int).Value = CInt(fileTypeFolder.ParentType)
      ' No size is given for Name, so the parameter size is taken from the value, while
      ' Description and SortProperty are capped at 255 and 50 characters.
      cmd.Parameters.Add("@Name", SqlDbType.NVarChar).Value = fileTypeFolder.Name
      cmd.Parameters.Add("@Description", SqlDbType.NVarChar, 255).Value = fileTypeFolder.Description
      cmd.Parameters.Add("@ColumnView", SqlDbType.Int).Value = fileTypeFolder.ColumnView
      cmd.Parameters.Add("@PermissionInheritance", SqlDbType.Int).Value = fileTypeFolder.PermissionInheritance
      cmd.Parameters.Add("@ActionWithExistingPermissions", SqlDbType.Int).Value = fileTypeFolder.ActionWithExistingPermissions
      cmd.Parameters.Add("@AutomaticDiscardingCodeId", SqlDbType.Int).Value = fileTypeFolder.AutomaticDiscardingCodeId
      cmd.Parameters.Add("@SortProperty", SqlDbType.NVarChar, 50).Value = fileTypeFolder.SortProperty
      cmd.Parameters.Add("@SortDirection", SqlDbType.Int).Value = CInt(fileTypeFolder.SortDirection)
      cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      cmd.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeFolder.FileTypeId
      ' The three copy arguments are passed through unchanged; the two source ids are sent even
      ' when isCopyFromFileType is False.
      cmd.Parameters.Add("@IsCopyFromFileType", SqlDbType.Bit).Value = isCopyFromFileType
      cmd.Parameters.Add("@FileTypeIdAsSourceOfCopy", SqlDbType.Int).Value = fileTypeIdAsSourceOfCopy
      cmd.Parameters.Add("@FileTypeFileFolderIdAsSourceOfCopy", SqlDbType.Int).Value = fileTypeFileFolderIdAsSourceOfCopy
      cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      cmd.CommandType = CommandType.StoredProcedure

      Dim id As Integer
      Try
        cn.Open()
        cmd.ExecuteNonQuery()
        ' The id is taken from the ReturnValue parameter while still inside Try, so a failed
        ' execution skips the assignment and the exception propagates after Close.
        id = CType(cmd.Parameters("@ReturnId").Value, Integer)
      Finally
        cn.Close()
      End Try

      Return id
    End Function

#End Region

#Region " Private functions "

    ''' <summary>
    ''' Copies one row from the by-id wrapper into the model object; integer columns for Type,
    ''' ParentType and SortDirection are cast to their enums, so SortDirection 0 becomes Ascending
    ''' and 1 becomes Descending.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As Model.FileTypeFolder, dr As FileTypeFolderLoadById)
      objectData.FileTypeFolderId = dr.Id
      objectData.ParentId = dr.ParentId
      objectData.ParentType = CType(dr.ParentType, NodeType)
      objectData.Type = CType(dr.Type, NodeType)
      objectData.Name = dr.Name
      objectData.Description = dr.Description
      objectData.ColumnView = dr.ColumnView
      objectData.HasChildDocuments = dr.HasChildDocuments
      objectData.PermissionInheritance = dr.PermissionInheritance
      objectData.ActionWithExistingPermissions = dr.ActionWithExistingPermissions
      objectData.AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
      objectData.SortProperty = dr.SortProperty
      objectData.SortDirection = CType(dr.SortDirection, System.ComponentModel.ListSortDirection)
    End Sub

    ''' <summary>
    ''' Same mapping as the overload above; a second overload exists only because the parent-id
    ''' query uses a separate wrapper type.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As Model.FileTypeFolder, dr As FileTypeFolderLoadByParentId_Wrapper)
      objectData.FileTypeFolderId = dr.Id
      objectData.ParentId = dr.ParentId
      objectData.ParentType = CType(dr.ParentType, NodeType)
      objectData.Type = CType(dr.Type, NodeType)
      objectData.Name = dr.Name
      objectData.Description = dr.Description
      objectData.ColumnView = dr.ColumnView
      objectData.HasChildDocuments = dr.HasChildDocuments
      objectData.PermissionInheritance = dr.PermissionInheritance
      objectData.ActionWithExistingPermissions = dr.ActionWithExistingPermissions
      objectData.AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
      objectData.SortProperty = dr.SortProperty
      objectData.SortDirection = CType(dr.SortDirection, System.ComponentModel.ListSortDirection)
    End Sub

    ''' <summary>
    ''' Opens a connection and returns a live reader for one folder; from this point the caller owns
    ''' both and must close the reader.
    ''' </summary>
    Private Function FileTypeFolderLoadById_DR(Id As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FileTypeFileFolder_LoadById", cn)
      cmd.Parameters.Add("@FileTypeFileFolderId", SqlDbType.Int).Value = Id
      cmd.CommandType = CommandType.StoredProcedure

      ' Open is outside Try, so a failed Open throws directly, while a failed ExecuteReader closes
      ' the already opened connection and rethrows the original exception.
      cn.Open()
      Try
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same ownership rule as FileTypeFolderLoadById_DR: the returned reader owns the connection
    ''' through CommandBehavior.CloseConnection.
    ''' </summary>
    Private Function FileTypeFolderLoadByParentId(parentId As Integer, parentType As NodeType) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FileTypeFileFolder_LoadByParentId", cn)
      cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
      cmd.Parameters.Add("@ParentType", SqlDbType.Int).Value = CInt(parentType)
      cmd.CommandType = CommandType.StoredProcedure

      cn.Open()
      Try
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Has the name-check procedure validate a proposed name for this folder within its parent; the
    ''' proposed candidate comes back both through candidateName and inside the returned string.
    ''' </summary>
    Public Overrides Function CheckName(fileTypeFolder As Model.FileTypeFolder, name As String, copyPrompt As String, ByRef candidateName As String) As String
      Dim returnResult As String = String.Empty
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FileTypeFileFolder_CheckName", cn)

      Try
        cmd.Parameters.Add("@Id", SqlDbType.Int).Value = fileTypeFolder.FileTypeFolderId
        cmd.Parameters.Add("@Type", SqlDbType.Int).Value = fileTypeFolder.Type
        cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = fileTypeFolder.ParentId
        cmd.Parameters.Add("@ParentType", SqlDbType.Int).Value = fileTypeFolder.ParentType
        cmd.Parameters.Add("@name", SqlDbType.NVarChar, 255).Value = name
        cmd.Parameters.Add("@copyPrompt", SqlDbType.NVarChar, 255).Value = copyPrompt
        ' Output parameter of up to 255 characters that the procedure fills with the name it
        ' proposes.
        cmd.Parameters.Add("@candidateName", SqlDbType.NVarChar, 255).Direction = ParameterDirection.Output
        cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        cmd.CommandType = CommandType.StoredProcedure

        cn.Open()
        cmd.ExecuteNonQuery()
        cn.Close()

        candidateName = CType(cmd.Parameters("@candidateName").Value, String)
        ' Joins the procedure's return value and the candidate with Chr(1), so a return value of 0
        ' and a candidate of "Reports" produce "0" & Chr(1) & "Reports", which callers split on
        ' that character.
        returnResult = CType(cmd.Parameters("@ReturnId").Value, String) & Chr(1) & CType(cmd.Parameters("@candidateName").Value, String)
      Finally
        ' Closing an already closed SqlConnection does nothing, so this second Close only matters
        ' when an exception skipped the earlier one.
        cn.Close()
      End Try

      Return returnResult
    End Function

#End Region

#Region " Helper classes "

    ''' <summary>
    ''' Typed view over the by-id reader: column positions are looked up once by name, and each
    ''' property then reads the current row at that position.
    ''' </summary>
    Private Class FileTypeFolderLoadById
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field stores a column ordinal, not a column value.
      ''' </summary>
      Private _Id As Integer
      Private _Type As Integer
      Private _ParentId As Integer
      Private _ParentType As Integer
      Private _Name As Integer
      Private _Description As Integer
      Private _ColumnView As Integer
      Private _HasChildDocuments As Integer
      Private _PermissionInheritance As Integer
      Private _ActionWithExistingPermissions As Integer
      Private _AutomaticDiscardingCodeId As Integer
      Private _SortProperty As Integer
      Private _SortDirection As Integer

      Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Called through the base wrapper to cache ordinals; SqlDataReader.GetOrdinal throws
      ''' IndexOutOfRangeException if the procedure stops returning any of these column names.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
        _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
        _PermissionInheritance = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionInheritance")
        _ActionWithExistingPermissions = GartaNiaDB.SQLDataReader.GetOrdinal("ActionWithExistingPermissions")
        _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
        _SortProperty = GartaNiaDB.SQLDataReader.GetOrdinal("SortProperty")
        _SortDirection = GartaNiaDB.SQLDataReader.GetOrdinal("SortDirection")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property ParentType As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentType)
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

      Public ReadOnly Property ColumnView As Integer
        Get
          Return GartaNiaDB.GetInteger(_ColumnView)
        End Get
      End Property

      Public ReadOnly Property HasChildDocuments As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasChildDocuments)
        End Get
      End Property

      ''' <summary>
      ''' Stored as an integer column and cast to the model enum without range checking, so an
      ''' unknown number passes through as an undefined enum value.
      ''' </summary>
      Public ReadOnly Property PermissionInheritance As Model.FileTypeFolder.PermissionInheritanceEnum
        Get
          Return CType(GartaNiaDB.GetInteger(_PermissionInheritance), Model.FileTypeFolder.PermissionInheritanceEnum)
        End Get
      End Property

      Public ReadOnly Property ActionWithExistingPermissions As Model.FileTypeFolder.ActionWithExistingPermissionsEnum
        Get
          Return CType(GartaNiaDB.GetInteger(_ActionWithExistingPermissions), Model.FileTypeFolder.ActionWithExistingPermissionsEnum)
        End Get
      End Property

      Public ReadOnly Property AutomaticDiscardingCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
        End Get
      End Property

      Public ReadOnly Property SortProperty As String
        Get
          Return GartaNiaDB.GetString(_SortProperty)
        End Get
      End Property

      Public ReadOnly Property SortDirection As Integer
        Get
          Return GartaNiaDB.GetInteger(_SortDirection)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Identical column mapping to FileTypeFolderLoadById, used for the multi-row parent query; the
    ''' distinct type is what selects the second FillProperties overload.
    ''' </summary>
    Private Class FileTypeFolderLoadByParentId_Wrapper
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Column ordinals for the parent query, set in GetOrdinal before any property is read.
      ''' </summary>
      Private _Id As Integer
      Private _Type As Integer
      Private _ParentId As Integer
      Private _ParentType As Integer
      Private _Name As Integer
      Private _Description As Integer
      Private _ColumnView As Integer
      Private _HasChildDocuments As Integer
      Private _PermissionInheritance As Integer
      Private _ActionWithExistingPermissions As Integer
      Private _AutomaticDiscardingCodeId As Integer
      Private _SortProperty As Integer
      Private _SortDirection As Integer

      Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Ordinals are resolved once per reader, so each row in LoadByParentId's loop costs only
      ''' positional reads.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
        _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
        _PermissionInheritance = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionInheritance")
        _ActionWithExistingPermissions = GartaNiaDB.SQLDataReader.GetOrdinal("ActionWithExistingPermissions")
        _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
        _SortProperty = GartaNiaDB.SQLDataReader.GetOrdinal("SortProperty")
        _SortDirection = GartaNiaDB.SQLDataReader.GetOrdinal("SortDirection")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property ParentType As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentType)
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

      Public ReadOnly Property ColumnView As Integer
        Get
          Return GartaNiaDB.GetInteger(_ColumnView)
        End Get
      End Property

      Public ReadOnly Property HasChildDocuments As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasChildDocuments)
        End Get
      End Property

      ''' <summary>
      ''' Same unchecked integer-to-enum cast as in the by-id wrapper.
      ''' </summary>
      Public ReadOnly Property PermissionInheritance As Model.FileTypeFolder.PermissionInheritanceEnum
        Get
          Return CType(GartaNiaDB.GetInteger(_PermissionInheritance), Model.FileTypeFolder.PermissionInheritanceEnum)
        End Get
      End Property

      Public ReadOnly Property ActionWithExistingPermissions As Model.FileTypeFolder.ActionWithExistingPermissionsEnum
        Get
          Return CType(GartaNiaDB.GetInteger(_ActionWithExistingPermissions), Model.FileTypeFolder.ActionWithExistingPermissionsEnum)
        End Get
      End Property

      Public ReadOnly Property AutomaticDiscardingCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
        End Get
      End Property

      Public ReadOnly Property SortProperty As String
        Get
          Return GartaNiaDB.GetString(_SortProperty)
        End Get
      End Property

      ''' <summary>
      ''' Returned as a raw integer; FillProperties converts it to ListSortDirection.
      ''' </summary>
      Public ReadOnly Property SortDirection As Integer
        Get
          Return GartaNiaDB.GetInteger(_SortDirection)
        End Get
      End Property
    End Class

#End Region

  End Class

End Namespace
