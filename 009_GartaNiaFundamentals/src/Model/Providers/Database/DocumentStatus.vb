' Database-backed provider for document statuses, running SQL Server stored procedures through
' SqlClient and mapping result rows into Model.DocumentStatus objects. Each read opens its own
' connection in a *_DR helper and hands the SqlDataReader to a private wrapper class that resolves
' column ordinals. A FillProperties overload then copies the current row into a new model object.
' Write and check operations open a connection, run a procedure with ExecuteNonQuery, read its
' return value and close the connection in a Finally block. Delete calls InUse first, so a delete
' takes two round trips on separate connections.
Imports Microsoft.Data
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database
  ''' <summary>
  ''' Overrides the abstract Providers.DocumentStatus members; each call builds a fresh connection
  ''' from the shared provider's connection string, so no connection is held between calls.
  ''' </summary>
  Public Class DocumentStatus
    Inherits Providers.DocumentStatus

#Region "Constructors"

    ''' <summary>
    ''' Initialize Document Status data provider object.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      ' The base class keeps the provider; DatabaseProvider below casts it back to the database
      ' Provider type.
      MyBase.New(provider)
    End Sub

#End Region

#Region "Private members"
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        ' DirectCast throws InvalidCastException if the base holds a provider of another type, so
        ' this class only works when constructed with a database Provider.
        Return DirectCast(Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' Copies the four mapped columns of the reader's current row; it must only be called after
    ''' Read returned True.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.DocumentStatus, ByVal dr As DocumentStatusLoadAll)
      ObjectData.DocumentStatusId = dr.DocumentStatusId
      ObjectData.Status = dr.Status
      ObjectData.Sort = dr.Sort
      ObjectData.NativeStatus = dr.NativeStatus
    End Sub
#End Region

#Region "Public members"
    ''' <summary>
    ''' Delete document status.
    ''' </summary>
    ''' <param name="documentStatusId">Document status Id</param>
    ''' <exception cref="ObjectIsUsed">Throw when document status object is used.</exception>
    Public Overrides Sub Delete(ByVal documentStatusId As Integer)
      ' The connection is created before the usage check but only opened after it passes, so a
      ' thrown ObjectIsUsed leaves nothing open.
      Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("DocumentStatus_Delete", connection)
      ' InUse runs on its own connection; a True result aborts the delete before
      ' DocumentStatus_Delete is executed.
      If InUse(documentStatusId) Then Throw New ObjectIsUsed()

      command.Parameters.Add("@DocumentStatusId", SqlDbType.Int).Value = documentStatusId
      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Try
        command.ExecuteNonQuery()
      Finally
        ' Closing in Finally releases the connection even when the procedure raises an error,
        ' which then propagates to the caller.
        connection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Check usage of document status
    ''' </summary>
    ''' <param name="documentStatusId">Document status Id</param>
    Public Overrides Function InUse(ByVal documentStatusId As Integer) As Boolean
      ' Asks DocumentStatus_InUse about the given id and converts the procedure's integer return
      ' code to a Boolean.
      Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("DocumentStatus_InUse", connection)
      Try
        command.Parameters.Add("@DocumentStatusId", SqlDbType.Int).Value = documentStatusId
        ' The return-value parameter receives the procedure's RETURN code once execution has
        ' completed.
        command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try
      ' Read after Close because the return code is already held in the parameter; CBool maps 0 to
      ' False and any other value, e.g. 3, to True.
      Return CBool(command.Parameters("@ReturnResult").Value)
    End Function

    Public Overrides Function LoadAvailableStatusList( document As Fundamentals.Model.Document ) As GartaNiaObjectList(Of Model.DocumentStatus)
      ' Loads the full list through the provider's DocumentStatus member rather than calling
      ' LoadAll directly, then passes the provider, the document and that list to
      ' Model.DocumentStatus.SelectAvailableStatuses and returns its result.
      Dim allStatuses = DatabaseProvider.DocumentStatus.LoadAll()
      Return Model.DocumentStatus.SelectAvailableStatuses(DatabaseProvider, document, allStatuses)
    End Function


    ''' <summary>
    ''' Runs DocumentStatus_CheckName with the id and name and returns the Bit return code as a
    ''' Boolean, taken before the Finally closes the connection.
    ''' </summary>
    Public Overrides Function CheckName(ByVal documentStatusId As Integer, ByVal status As String) As Boolean
      Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("DocumentStatus_CheckName", connection)
      Try
        command.Parameters.Add("@DocumentStatusId", SqlDbType.Int).Value = documentStatusId
        command.Parameters.Add("@Status", SqlDbType.NVarChar, 100).Value = status
        command.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        command.ExecuteNonQuery()

        Return CBool(command.Parameters("@ReturnResult").Value)
      Finally
        connection.Close()
      End Try
    End Function

    ''' <summary>
    ''' Loading document status by document status Id.
    ''' </summary>
    ''' <param name="documentStatusId">Document status Id</param>
    Public Overrides Function LoadById(ByVal documentStatusId As Integer) As Model.DocumentStatus
      ' Stays Nothing when the procedure returns no row, so callers receive Nothing for an unknown
      ' id.
      Dim returnObject As Model.DocumentStatus
      Dim dr As DocumentStatusLoadAll
      Try
        ' If opening or executing fails, dr is never assigned and the Finally check below skips
        ' Close.
        dr = New DocumentStatusLoadAll(DocumentStatusLoadById_DR(documentStatusId))
        If dr.Read Then
          returnObject = New Model.DocumentStatus(DatabaseProvider)
          FillProperties(returnObject, dr)
        End If
      Finally
        ' Closing the wrapper is the only release point for the reader, which was opened with
        ' CloseConnection and so ties the connection's lifetime to it.
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return returnObject
    End Function

    ''' <summary>
    ''' Loading all document statuses.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStatus)
      ' An empty list is returned when the procedure yields no rows.
      Dim returnObject As New GartaNiaObjectList(Of Model.DocumentStatus)
      Dim dr As DocumentStatusLoadAll
      Try
        dr = New DocumentStatusLoadAll(DocumentStatusLoadAll_DR)
        ' One new model object per row, added in the order the procedure returns them.
        While dr.Read
          Dim objectItem As New Model.DocumentStatus(DatabaseProvider)
          FillProperties(objectItem, dr)
          returnObject.Add(objectItem)
        End While
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return returnObject
    End Function



    ''' <summary>
    ''' Saving document status.
    ''' </summary>
    ''' <param name="documentStatus">Save document status</param>
    Public Overrides Function Save(ByVal documentStatus As Model.DocumentStatus) As Integer
      ' Sends every mapped field to DocumentStatus_Save and returns the id from the procedure's
      ' return code; the passed object is not updated, so the caller must apply the returned id.
      Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("DocumentStatus_Save", connection)
      Dim returnValue As Integer = 0

      Try
        With documentStatus
          command.Parameters.Add("@DocumentStatusId", SqlDbType.Int).Value = .DocumentStatusId
          command.Parameters.Add("@Status", SqlDbType.NVarChar, 100).Value = .Status
          command.Parameters.Add("@Sort", SqlDbType.Int).Value = .Sort
          command.Parameters.Add("@NativeStatus", SqlDbType.Int).Value = .NativeStatus
          command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        command.ExecuteNonQuery()

        ' Only reached after ExecuteNonQuery succeeds; on an exception the error propagates and
        ' the 0 default is never returned.
        returnValue = CInt(command.Parameters("@ReturnId").Value)
      Finally
        connection.Close()
      End Try

      Return returnValue
    End Function

    ''' <summary>
    ''' Returns a reader over DocumentStatus_LoadAll; CommandBehavior.CloseConnection makes closing
    ''' the reader also close the connection, which is why the connection stays open here on
    ''' success.
    ''' </summary>
    Private Function DocumentStatusLoadAll_DR() As SqlClient.SqlDataReader
      Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("DocumentStatus_LoadAll", connection)
      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same pattern as DocumentStatusLoadAll_DR, filtered by the id parameter; the caller owns the
    ''' returned reader and must close it.
    ''' </summary>
    Private Function DocumentStatusLoadById_DR(ByVal documentStatusId As Integer) As SqlClient.SqlDataReader
      Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("DocumentStatus_LoadById", connection)

      command.Parameters.Add("@DocumentStatusId", SqlDbType.Int).Value = documentStatusId
      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Reader wrapper shared by LoadAll and LoadById; both procedures must return the
    ''' DocumentStatusId, Status, Sort and NativeStatus columns.
    ''' </summary>
    Private Class DocumentStatusLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' Resolving ordinals by name means column order in the procedure output does not matter,
        ' but SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing column.
        _DocumentStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
        _NativeStatus = GartaNiaDB.SQLDataReader.GetOrdinal( "NativeStatus")
      End Sub
      ''' <summary>
      ''' These fields hold column positions, not values, which is why _Status is an Integer while
      ''' the Status property returns a String.
      ''' </summary>
      Dim _DocumentStatusId As Integer
      Dim _Status As Integer
      Dim _Sort As Integer
      Dim _NativeStatus As Integer

      Public ReadOnly Property DocumentStatusId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentStatusId)
        End Get
      End Property

      Public ReadOnly Property Status() As String
        Get
          Return GartaNiaDB.GetString(_Status)
        End Get
      End Property

      Public ReadOnly Property Sort() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Sort)
        End Get
      End Property

      Public ReadOnly Property NativeStatus As DocumentStatusNativeStatus
        Get
          ' The database integer is cast straight to the enum; an integer with no matching member
          ' is still accepted as a DocumentStatusNativeStatus.
          Return CType(GartaNiaDB.GetInteger( _NativeStatus), DocumentStatusNativeStatus)
        End Get
      End Property
    End Class
#End Region


#Region "Document Type Document Status"
    ''' <summary>
    ''' Loading document type statuses.
    ''' </summary>
    ''' <param name="documentTypeId">Document type Id</param>
    Public Overrides Function LoadByDocumentTypeId(ByVal documentTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentStatus)
      ' Same loop as LoadAll over DocumentStatus_LoadByDocumentTypeId; returns an empty list for a
      ' type with no statuses.
      Dim returnObject As New GartaNiaObjectList(Of Model.DocumentStatus)
      Dim dr As DocumentStatusLoadByDocumentTypeId
      Try
        dr = New DocumentStatusLoadByDocumentTypeId(DocumentStatusLoadByDocumentTypeId_DR(documentTypeId))
        While dr.Read
          Dim objectItem As New Model.DocumentStatus(DatabaseProvider)
          FillProperties(objectItem, dr)
          returnObject.Add(objectItem)
        End While
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return returnObject
    End Function

    ''' <summary>
    ''' Copies only id, status and sort, leaving NativeStatus at whatever the new
    ''' Model.DocumentStatus holds; the overload is picked by the reader type at compile time.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.DocumentStatus, ByVal dr As DocumentStatusLoadByDocumentTypeId)
      ObjectData.DocumentStatusId = dr.DocumentStatusId
      ObjectData.Status = dr.Status
      ObjectData.Sort = dr.Sort
    End Sub

    ''' <summary>
    ''' Reader helper for the document-type query, with the same open, execute-with-CloseConnection,
    ''' close-on-failure sequence.
    ''' </summary>
    Private Function DocumentStatusLoadByDocumentTypeId_DR(ByVal DocumentTypeId As Integer) As SqlClient.SqlDataReader
      Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("DocumentStatus_LoadByDocumentTypeId", connection)

      command.Parameters.Add("@DocumentTypeId", SqlDbType.Int).Value = DocumentTypeId
      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Wrapper for the document-type query; it requires six columns, including
    ''' DocumentTypeStatusId, DocumentTypeId and StatusId, though FillProperties reads only three of
    ''' them.
    ''' </summary>
    Private Class DocumentStatusLoadByDocumentTypeId
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _DocumentStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
        ' These ordinals must also exist in the result set, or GetOrdinal throws.
        _DocumentTypeStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeStatusId")
        _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
        _StatusId = GartaNiaDB.SQLDataReader.GetOrdinal("StatusId")
      End Sub
      Dim _DocumentStatusId As Integer
      Dim _Status As Integer
      Dim _Sort As Integer
      Dim _DocumentTypeStatusId As Integer
      Dim _DocumentTypeId As Integer
      Dim _StatusId As Integer
      Dim _NativeStatus As Integer

      Public ReadOnly Property DocumentStatusId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentStatusId)
        End Get
      End Property

      Public ReadOnly Property Status() As String
        Get
          Return GartaNiaDB.GetString(_Status)
        End Get
      End Property

      Public ReadOnly Property Sort() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Sort)
        End Get
      End Property

      Public ReadOnly Property DocumentTypeStatusId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentTypeStatusId)
        End Get
      End Property

      Public ReadOnly Property DocumentTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentTypeId)
        End Get
      End Property

      Public ReadOnly Property StatusId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_StatusId)
        End Get
      End Property
    End Class
#End Region

#Region "Document Flow Type Document Status"
    ''' <summary>
    ''' Loading document flow type statuses.
    ''' </summary>
    ''' <param name="documentFlowTypeId">Document flow type Id</param>
    Public Overrides Function LoadByDocumentFlowTypeId(ByVal documentFlowTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentStatus)
      ' Same loop over DocumentStatus_LoadByDocumentFlowTypeId, returning an empty list when no
      ' rows match.
      Dim returnObject As New GartaNiaObjectList(Of Model.DocumentStatus)
      Dim dr As DocumentStatusLoadByDocumentFlowTypeId
      Try
        dr = New DocumentStatusLoadByDocumentFlowTypeId(DocumentStatusLoadByDocumentFlowTypeId_DR(documentFlowTypeId))
        While dr.Read
          Dim objectItem As New Model.DocumentStatus(DatabaseProvider)
          FillProperties(objectItem, dr)
          returnObject.Add(objectItem)
        End While
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return returnObject
    End Function

    ''' <summary>
    ''' Same three-field copy as the document-type overload; NativeStatus is not set from this
    ''' query.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.DocumentStatus, ByVal dr As DocumentStatusLoadByDocumentFlowTypeId)
      ObjectData.DocumentStatusId = dr.DocumentStatusId
      ObjectData.Status = dr.Status
      ObjectData.Sort = dr.Sort
    End Sub

    ''' <summary>
    ''' Reader helper for the flow-type query, closing the connection itself only when ExecuteReader
    ''' throws.
    ''' </summary>
    Private Function DocumentStatusLoadByDocumentFlowTypeId_DR(ByVal DocumentFlowTypeId As Integer) As SqlClient.SqlDataReader
      Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("DocumentStatus_LoadByDocumentFlowTypeId", connection)

      command.Parameters.Add("@DocumentFlowTypeId", SqlDbType.Int).Value = DocumentFlowTypeId
      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Wrapper for the flow-type query; its result must include DocumentFlowTypeStatusId,
    ''' DocumentFlowTypeId and StatusId besides the three copied columns.
    ''' </summary>
    Private Class DocumentStatusLoadByDocumentFlowTypeId
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _DocumentStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
        _DocumentFlowTypeStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowTypeStatusId")
        _DocumentFlowTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowTypeId")
        _StatusId = GartaNiaDB.SQLDataReader.GetOrdinal("StatusId")
      End Sub
      Dim _DocumentStatusId As Integer
      Dim _Status As Integer
      Dim _Sort As Integer
      Dim _DocumentFlowTypeStatusId As Integer
      Dim _DocumentFlowTypeId As Integer
      Dim _StatusId As Integer
      Dim _NativeStatus As Integer
      Public ReadOnly Property DocumentStatusId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentStatusId)
        End Get
      End Property

      Public ReadOnly Property Status() As String
        Get
          Return GartaNiaDB.GetString(_Status)
        End Get
      End Property

      Public ReadOnly Property Sort() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Sort)
        End Get
      End Property

      Public ReadOnly Property DocumentFlowTypeStatusId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentFlowTypeStatusId)
        End Get
      End Property

      Public ReadOnly Property DocumentFlowTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentFlowTypeId)
        End Get
      End Property

      Public ReadOnly Property StatusId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_StatusId)
        End Get
      End Property
    End Class
#End Region
  End Class
End Namespace
