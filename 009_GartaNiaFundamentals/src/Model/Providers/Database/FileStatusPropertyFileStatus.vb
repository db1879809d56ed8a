' Maintains the links between file statuses and file status properties through SQL Server stored
' procedures. Loads follow one path: a private _DR function opens a connection and returns a
' reader with CloseConnection, a nested wrapper class maps column names to positions, and a
' FillProperties overload chosen by the wrapper type builds the model objects. Save and Delete
' each open and close their own connection. SaveListByFileStatus combines these pieces: it reads
' the links stored for a status, saves every incoming link, then deletes the stored links that are
' absent from the incoming list.
Namespace Model.Providers.Database
  Public Class FileStatusPropertyFileStatus
    Inherits Fundamentals.Model.Providers.FileStatusPropertyFileStatus

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base Provider to the database provider for its ConnectionString. The cast throws
    ''' InvalidCastException for any other provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Database.Provider
      Get
        Return CType(Provider, Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' Removes the single link identified by both ids. Both parameters are bound by name, so their
    ''' order in the collection does not matter.
    ''' </summary>
    Public Overrides Sub Delete(ByVal fileStatusPropertyId As Integer, fileStatusId As Integer)
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("FileStatusPropertyFileStatus_Delete", cn)

      Try
        command.Parameters.Add("@fileStatusPropertyId", SqlDbType.Int).Value = fileStatusPropertyId
        command.Parameters.Add("@fileStatusId", SqlDbType.Int).Value = fileStatusId
        command.CommandType = CommandType.StoredProcedure

        cn.Open()
        command.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' The reader carries only property columns, so each item gets the FileStatus passed in rather
    ''' than a status built from the row. Every item therefore shares that one instance. The
    ''' argument must not be Nothing, because its FileStatusId is read before anything else.
    ''' </summary>
    Public Overrides Function LoadByFileStatus(FileStatus As Fundamentals.Model.FileStatus) As GartaNiaObjectList(Of Fundamentals.Model.FileStatusPropertyFileStatus)
      Dim fileStatusPropertyFileStatusList As New GartaNiaObjectList(Of Fundamentals.Model.FileStatusPropertyFileStatus)
      Dim dr As FileStatusPropertyFileStatusLoadByFileStatus
      Try
        dr = New FileStatusPropertyFileStatusLoadByFileStatus(FileStatusPropertyFileStatusLoadByFileStatus_DR(FileStatus.FileStatusId))
        While dr.Read()
          Dim propertyStatus As New Fundamentals.Model.FileStatusPropertyFileStatus(DatabaseProvider)
          propertyStatus.FileStatus = FileStatus
          FillProperties(propertyStatus, dr)
          fileStatusPropertyFileStatusList.Add(propertyStatus)
        End While
      Finally
        ' dr stays Nothing if opening the reader failed, and Close is skipped in that case.
        dr?.Close()
      End Try
      Return fileStatusPropertyFileStatusList
    End Function

    ''' <summary>
    ''' Builds only the nested property, with its id and name. IsUniqueProperty is not part of this
    ''' result and is not set here.
    ''' </summary>
    Private Sub FillProperties(
    ByVal objectData As Fundamentals.Model.FileStatusPropertyFileStatus,
    ByVal dr As FileStatusPropertyFileStatusLoadByFileStatus)
      Dim propertyData As New Fundamentals.Model.FileStatusProperty(DatabaseProvider)
      propertyData.FileStatusPropertyId = dr.FileStatusPropertyId
      propertyData.FileStatusPropertyName = dr.FileStatusPropertyName
      objectData.FileStatusProperty = propertyData
    End Sub

    ''' <summary>
    ''' Builds fresh status and property objects from each row. Two rows with the same status
    ''' therefore produce two separate FileStatus instances.
    ''' </summary>
    Private Sub FillProperties(
    ByVal objectData As Fundamentals.Model.FileStatusPropertyFileStatus,
    ByVal dr As FileStatusPropertyFileStatusLoadByFileStatusPropertyId)
      Dim statusData As New Fundamentals.Model.FileStatus(DatabaseProvider)
      Dim propertyData As New Fundamentals.Model.FileStatusProperty(DatabaseProvider)
      propertyData.FileStatusPropertyId = dr.FileStatusPropertyId
      propertyData.FileStatusPropertyName = dr.FileStatusPropertyName
      statusData.FileStatusId = dr.FileStatusId
      statusData.Status = dr.Status
      objectData.FileStatus = statusData
      objectData.FileStatusProperty = propertyData
    End Sub

    ''' <summary>
    ''' Does the same mapping as the LoadByFileStatusPropertyId overload. A separate overload is
    ''' needed because the wrapper types differ and overloads are resolved by parameter type.
    ''' </summary>
    Private Sub FillProperties(
    ByVal objectData As Fundamentals.Model.FileStatusPropertyFileStatus,
    ByVal dr As FileStatusPropertyFileStatusLoadAll)
      Dim statusData As New Fundamentals.Model.FileStatus(DatabaseProvider)
      Dim propertyData As New Fundamentals.Model.FileStatusProperty(DatabaseProvider)
      propertyData.FileStatusPropertyId = dr.FileStatusPropertyId
      propertyData.FileStatusPropertyName = dr.FileStatusPropertyName
      statusData.FileStatusId = dr.FileStatusId
      statusData.Status = dr.Status
      objectData.FileStatus = statusData
      objectData.FileStatusProperty = propertyData
    End Sub

    ''' <summary>
    ''' Sends only the two ids. What happens to a pair that already exists is up to the procedure.
    ''' SaveListByFileStatus calls this for every item, existing ones included.
    ''' </summary>
    Public Overrides Sub Save(fileStatusPropertyId As Integer, fileStatusId As Integer)
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("FileStatusPropertyFileStatus_Save", cn)

      Try

        command.Parameters.Add("@fileStatusPropertyId", SqlDbType.Int).Value = fileStatusPropertyId
        command.Parameters.Add("@fileStatusId", SqlDbType.Int).Value = fileStatusId
        command.CommandType = CommandType.StoredProcedure

        cn.Open()
        command.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Makes the stored links for fileStatusId match the list. For example, with stored property
    ''' ids {1, 2} and incoming {2, 3}, Save runs for 2 and 3. Stored 1 is then not found in the
    ''' list and is deleted, while 2 stays. If the list is Nothing or empty, no saves run and every
    ''' stored link is deleted.
    ''' </summary>
    Public Overrides Sub SaveListByFileStatus(
    fileStatusId As Integer,
    FileStatusPropertyFileStatusList As GartaNiaObjectList(Of Fundamentals.Model.FileStatusPropertyFileStatus))

      Fundamentals.Model.FileStatusProperty.LoadAll(DatabaseProvider)

      ' If no status has this id, the stored list stays Nothing and the delete pass is skipped.
      ' The saves below still run with fileStatusId.
      Dim statusData = DatabaseProvider.FileStatus.LoadById(fileStatusId)

      Dim fileStatusPropertyFileStatusListInDatabase As GartaNiaObjectList(Of Fundamentals.Model.FileStatusPropertyFileStatus)

      If statusData IsNot Nothing Then
        ' The stored links are read before any save. Links added by this call are therefore not in
        ' the snapshot and cannot be removed by the delete pass.
        fileStatusPropertyFileStatusListInDatabase = DatabaseProvider.FileStatusPropertyFileStatus.LoadByFileStatus(statusData)
      End If

      If FileStatusPropertyFileStatusList IsNot Nothing Then
        For Each item In FileStatusPropertyFileStatusList
          ' Every item must have a non-Nothing FileStatusProperty. The item's own FileStatus is
          ' ignored, and fileStatusId is used instead.
          DatabaseProvider.FileStatusPropertyFileStatus.Save(item.FileStatusProperty.FileStatusPropertyId, fileStatusId)
        Next
      End If

      If fileStatusPropertyFileStatusListInDatabase IsNot Nothing Then

        ' Links are compared by property id only, with one linear scan of the incoming list for
        ' each stored link.
        For Each item In fileStatusPropertyFileStatusListInDatabase

          Dim fileStatusPropertyId = item.FileStatusProperty.FileStatusPropertyId

          Dim existsInList = ExistsFileStatusPropertyFileStatus(
          FileStatusPropertyFileStatusList,
          fileStatusPropertyId)

          If Not existsInList Then
            DatabaseProvider.FileStatusPropertyFileStatus.Delete(fileStatusPropertyId, fileStatusId)
          End If
        Next
      End If

    End Sub

    ''' <summary>
    ''' Returns True at the first item whose property id matches. A Nothing or empty list gives
    ''' False, which makes the caller treat every stored link as removed.
    ''' </summary>
    Private Function ExistsFileStatusPropertyFileStatus(
    fileStatusPropertyFileStatusList As GartaNiaObjectList(Of Fundamentals.Model.FileStatusPropertyFileStatus),
    fileStatusPropertyId As Integer) As Boolean

      If fileStatusPropertyFileStatusList Is Nothing OrElse fileStatusPropertyFileStatusList.Count = 0 Then
        Return False
      End If

      For Each item In fileStatusPropertyFileStatusList
        If item.FileStatusProperty.FileStatusPropertyId = fileStatusPropertyId Then
          Return True
        End If
      Next

      Return False

    End Function

    ''' <summary>
    ''' The answer comes from the procedure's return value, not from a result set. CBool maps 0 to
    ''' False and any other number to True.
    ''' </summary>
    Public Overrides Function InUseByOtherFileStatus(
    fileStatusPropertyId As Fundamentals.Enums.FileStatusProperty,
    fileStatusId As Integer) As Boolean

      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("FileStatusPropertyFileStatus_InUseByOtherFileStatus", cn)

      Try
        command.Parameters.Add("@fileStatusPropertyId", SqlDbType.Int).Value = fileStatusPropertyId
        command.Parameters.Add("@fileStatusId", SqlDbType.Int).Value = fileStatusId
        command.Parameters.Add("@returnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        command.CommandType = CommandType.StoredProcedure

        cn.Open()
        command.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try

      ' The return parameter keeps its value after the connection closes, so it can be read after
      ' Finally. If ExecuteNonQuery throws, the exception propagates and this line is not reached.
      Return CBool(command.Parameters("@returnId").Value)

    End Function

    ''' <summary>
    ''' Each row yields a link with its own status and property objects built from that row. A
    ''' result with no rows gives an empty list.
    ''' </summary>
    Public Overrides Function LoadByFileStatusPropertyId(fileStatusPropertyId As Fundamentals.Enums.FileStatusProperty) As GartaNiaObjectList(Of Fundamentals.Model.FileStatusPropertyFileStatus)
      Dim fileStatusPropertyFileStatusList = New GartaNiaObjectList(Of Fundamentals.Model.FileStatusPropertyFileStatus)

      Dim dr As FileStatusPropertyFileStatusLoadByFileStatusPropertyId

      Try
        dr = New FileStatusPropertyFileStatusLoadByFileStatusPropertyId(FileStatusPropertyFileStatusLoadByFileStatusPropertyId_DR(fileStatusPropertyId))
        While dr.Read()
          Dim propertyStatus = New Fundamentals.Model.FileStatusPropertyFileStatus(DatabaseProvider)
          FillProperties(propertyStatus, dr)
          fileStatusPropertyFileStatusList.Add(propertyStatus)
        End While
      Finally
        dr?.Close()
      End Try

      Return fileStatusPropertyFileStatusList
    End Function

    Private Function FileStatusPropertyFileStatusLoadByFileStatus_DR(fileStatusId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("FileStatusPropertyFileStatus_LoadByFileStatus", cn)

      command.Parameters.Add("@fileStatusId", SqlDbType.Int).Value = fileStatusId
      command.CommandType = CommandType.StoredProcedure

      cn.Open()
      ' CommandBehavior.CloseConnection makes closing the reader also close cn. The caller must
      ' close the reader it receives.
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = command.ExecuteReader(CommandBehavior.CloseConnection)
      Return dr
    End Function

    Private Function FileStatusPropertyFileStatusLoadByFileStatusPropertyId_DR(fileStatusPropertyId As Fundamentals.Enums.FileStatusProperty) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("FileStatusPropertyFileStatus_LoadByFileStatusPropertyId", cn)

      command.Parameters.Add("@fileStatusPropertyId", SqlDbType.Int).Value = fileStatusPropertyId
      command.CommandType = CommandType.StoredProcedure

      cn.Open()
      Dim dr = command.ExecuteReader(CommandBehavior.CloseConnection)
      Return dr
    End Function

    ''' <summary>
    ''' Reads only the two property columns; the caller supplies the status for each row.
    ''' </summary>
    Private Class FileStatusPropertyFileStatusLoadByFileStatus
      Inherits Provider.StoredProcedureWrapperBase

      Private _FileStatusPropertyId As Integer
      Private _FileStatusPropertyName As Integer

      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _FileStatusPropertyId = GartaNiaDB.SQLDataReader.GetOrdinal("fileStatusPropertyId")
        _FileStatusPropertyName = GartaNiaDB.SQLDataReader.GetOrdinal("fileStatusPropertyName")
      End Sub

      Public ReadOnly Property FileStatusPropertyId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatusPropertyId)
        End Get
      End Property

      Public ReadOnly Property FileStatusPropertyName As String
        Get
          Return GartaNiaDB.GetString(_FileStatusPropertyName)
        End Get
      End Property
    End Class

    Private Class FileStatusPropertyFileStatusLoadByFileStatusPropertyId
      Inherits Provider.StoredProcedureWrapperBase

      Private _FileStatusPropertyId As Integer
      Private _FileStatusId As Integer
      Private _FileStatusPropertyName As Integer
      Private _Status As Integer
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves each column name once into a position that the properties below reuse for every
      ''' row.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _FileStatusPropertyId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusPropertyId")
        _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
        _FileStatusPropertyName = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusPropertyName")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
      End Sub

      Public ReadOnly Property FileStatusPropertyId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatusPropertyId)
        End Get
      End Property
      Public ReadOnly Property FileStatusId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatusId)
        End Get
      End Property
      Public ReadOnly Property FileStatusPropertyName As String
        Get
          Return GartaNiaDB.GetString(_FileStatusPropertyName)
        End Get
      End Property

      Public ReadOnly Property Status As String
        Get
          Return GartaNiaDB.GetString(_Status)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Reads only the first row. Returns Nothing when no link matches the pair, because
    ''' propertyStatus keeps its default.
    ''' </summary>
    Public Overrides Function Load(FileStatusId As Integer, fileStatusPropertyId As Integer) As Fundamentals.Model.FileStatusPropertyFileStatus
      Dim propertyStatus As Fundamentals.Model.FileStatusPropertyFileStatus

      Dim dr As FileStatusPropertyFileStatusLoad

      Try
        dr = New FileStatusPropertyFileStatusLoad(FileStatusPropertyFileStatusLoad_DR(FileStatusId, fileStatusPropertyId))
        If dr.Read() Then
          propertyStatus = New Fundamentals.Model.FileStatusPropertyFileStatus(DatabaseProvider)
          FillProperties(propertyStatus, dr)
        End If
      Finally
        dr?.Close()
      End Try

      Return propertyStatus
    End Function

    ''' <summary>
    ''' Fills the flat id fields rather than nested objects. CType accepts any integer, so an id
    ''' with no matching enum member still converts without error.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Fundamentals.Model.FileStatusPropertyFileStatus, ByVal dr As FileStatusPropertyFileStatusLoad)
      objectData.FileStatusId = dr.FileStatusId
      objectData.FileStatusPropertyId = CType(dr.FileStatusPropertyId, Fundamentals.Enums.FileStatusProperty)
    End Sub

    ''' <summary>
    ''' Arguments arrive status first and property second, the reverse of Save and Delete. The
    ''' parameters are bound by name, so the order in which they are added does not matter.
    ''' </summary>
    Private Function FileStatusPropertyFileStatusLoad_DR(ByVal FileStatusId As Integer, ByVal fileStatusPropertyId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("FileStatusPropertyFileStatus_Load", cn)
      command.Parameters.Add("@fileStatusPropertyId", SqlDbType.Int).Value = fileStatusPropertyId
      command.Parameters.Add("@fileStatusId", SqlDbType.Int).Value = FileStatusId
      command.CommandType = CommandType.StoredProcedure

      cn.Open()
      Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Private Class FileStatusPropertyFileStatusLoad
      Inherits Provider.StoredProcedureWrapperBase

      Private _FileStatusPropertyId As Integer
      Private _FileStatusId As Integer

      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _FileStatusPropertyId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusPropertyId")
        _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
      End Sub

      Public ReadOnly Property FileStatusPropertyId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatusPropertyId)
        End Get
      End Property

      Public ReadOnly Property FileStatusId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatusId)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Returns every link, with status and property objects built for each row. A procedure that
    ''' returns no rows gives an empty list.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.FileStatusPropertyFileStatus)
      Dim log As New GartaNiaObjectList(Of Fundamentals.Model.FileStatusPropertyFileStatus)

      Dim dr As FileStatusPropertyFileStatusLoadAll

      Try
        dr = New FileStatusPropertyFileStatusLoadAll(FileStatusPropertyFileStatusLoadAll_DR())
        While dr.Read
          Dim objectData As New Fundamentals.Model.FileStatusPropertyFileStatus(DatabaseProvider)
          FillProperties(objectData, dr)
          log.Add(objectData)
        End While
      Finally
        dr?.Close()
      End Try

      Return log
    End Function

    ''' <summary>
    ''' Opens an unparameterised call to the load-all procedure and returns the open reader. The
    ''' connection stays open until that reader is closed.
    ''' </summary>
    Private Function FileStatusPropertyFileStatusLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("FileStatusPropertyFileStatus_LoadAll", cn)

      command.CommandType = CommandType.StoredProcedure

      cn.Open()

      Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Has the same column set as the LoadByFileStatusPropertyId wrapper. A change to this
    ''' procedure's columns must be made in the GetOrdinal below and in the matching property.
    ''' </summary>
    Private Class FileStatusPropertyFileStatusLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Private _FileStatusPropertyId As Integer
      Private _FileStatusId As Integer
      Private _FileStatusPropertyName As Integer
      Private _Status As Integer

      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _FileStatusPropertyId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusPropertyId")
        _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
        _FileStatusPropertyName = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusPropertyName")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
      End Sub

      Public ReadOnly Property FileStatusPropertyId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatusPropertyId)
        End Get
      End Property

      Public ReadOnly Property FileStatusId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatusId)
        End Get
      End Property

      Public ReadOnly Property FileStatusPropertyName As String
        Get
          Return GartaNiaDB.GetString(_FileStatusPropertyName)
        End Get
      End Property
      Public ReadOnly Property Status As String
        Get
          Return GartaNiaDB.GetString(_Status)
        End Get
      End Property
    End Class

  End Class

End Namespace
