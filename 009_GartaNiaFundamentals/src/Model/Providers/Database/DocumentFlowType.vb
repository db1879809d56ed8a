' Loads, copies, saves, checks and deletes document flow type records through stored procedures on
' SQL Server, and turns result rows into Model.DocumentFlowType objects. The read paths open a
' reader whose connection closes along with it, wrap it in the nested DocumentFlowTypeLoad class,
' and pass each row to FillProperties. FillProperties also asks the provider for the linked
' document types and statuses when a record is not set to cover all of them. The write and check
' paths open one connection per call, read the procedure's integer return value, and close the
' connection in a Finally block. Copy reloads the record it creates through
' LoadByDocumentFlowTypeId, and Delete runs CanBeDeleted before it deletes anything.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
  ''' <summary>
  ''' Database-backed implementation of the document flow type provider. Each public member issues
  ''' its own stored procedure call with a new connection, and no connection is kept between calls.
  ''' </summary>
  Public Class DocumentFlowType
    Inherits Providers.DocumentFlowType

    Private _License As GartaNia.Fundamentals.Model.License.License

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Exposes the inherited Provider under this namespace's Provider type, so the code below can
    ''' reach its ConnectionString, UserId, DocumentType and DocumentStatus members.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return Me.Provider
      End Get
    End Property

    Private ReadOnly Property License As GartaNia.Fundamentals.Model.License.License
      Get
        If _License Is Nothing Then
          _License = Model.License.License.GetLicense(Me.DatabaseProvider, Model.License.License.TypeCorrectLicenseKey.Unknown, String.Empty)
        End If
        Return _License
      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the procedure yields no row, because ObjectData is only assigned inside
    ''' the If. Only the first row is read, so any further rows are ignored.
    ''' </summary>
    Public Overrides Function LoadByDocumentFlowTypeId(ByVal documentFlowTypeId As Integer) As Model.DocumentFlowType
      Dim ObjectData As Model.DocumentFlowType
      Dim dr As DocumentFlowTypeLoad

      Try
        ' The reader comes back open with CommandBehavior.CloseConnection, so closing dr in the
        ' Finally block also releases the connection.
        dr = New DocumentFlowTypeLoad(DocumentFlowTypeLoadById_DR(documentFlowTypeId))
        If dr.Read Then
          ' Each loaded object is bound to the same database provider, so later calls made on it
          ' use this provider's connection settings.
          ObjectData = New Model.DocumentFlowType(Me.DatabaseProvider)
          FillProperties(ObjectData, dr)
        End If
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try

      Return ObjectData
    End Function

    ''' <summary>
    ''' Returns an open reader. The caller owns it and must close it, because the connection stays
    ''' open until then.
    ''' </summary>
    Private Function DocumentFlowTypeLoadById_DR(ByVal Id As Integer) As SqlDataReader
      Dim Dbcnn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim Dbcmd As New SqlCommand("DocumentFlowType_GetById", Dbcnn)

      Dbcmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id
      Dbcmd.CommandType = CommandType.StoredProcedure

      Dbcnn.Open()
      ' CloseConnection ties the connection's lifetime to the reader. Only a failed call closes it
      ' here.
      Try
        Return Dbcmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        Dbcnn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Duplicates a record on the server under newName and returns the copy, loaded fresh from the
    ''' database.
    ''' </summary>
    Public Overrides Function Copy(ByVal originalDocumentFlowTypeId As Integer, ByVal newName As String) As Model.DocumentFlowType
      Dim Dbcnn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim Dbcmd As New SqlCommand("DocumentFlowType_Copy", Dbcnn)
      Dim newRecordId As Integer

      Try
        Dbcmd.Parameters.Add("@originalDocumentFlowTypeId", SqlDbType.Int).Value = originalDocumentFlowTypeId
        Dbcmd.Parameters.Add("@newName", SqlDbType.NVarChar).Value = newName
        ' This reads the current user through Me.Provider.CurrentUser, while Save reads it through
        ' DatabaseProvider.UserId.
        Dbcmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.Provider.CurrentUser.UserId
        ' The new record's id comes back as the procedure's RETURN value, not as a result set.
        Dbcmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        Dbcmd.CommandType = CommandType.StoredProcedure
        Dbcnn.Open()
        Dbcmd.ExecuteNonQuery()

        newRecordId = CInt(Dbcmd.Parameters.Item("@ReturnId").Value)
        ' The reload opens a second connection while Dbcnn is still open, because Finally only
        ' closes Dbcnn after this call returns. If the returned id matches no row, the method
        ' returns Nothing.
        Return LoadByDocumentFlowTypeId(newRecordId)
      Finally
        Dbcnn.Close()
      End Try
    End Function

    ''' <summary>
    ''' The loadOnlyAllowed flag and the current user id are both passed to the procedure, so any
    ''' filtering happens on the server. With no rows the method returns an empty list, never
    ''' Nothing.
    ''' </summary>
    Public Overrides Function LoadAll(ByVal loadOnlyAllowed As Boolean) As GartaNiaObjectList(Of Model.DocumentFlowType)
      Dim ObjectDataList As New GartaNiaObjectList(Of Model.DocumentFlowType)
      Dim ObjectData As Model.DocumentFlowType
      Dim dr As DocumentFlowTypeLoad

      Try
        dr = New DocumentFlowTypeLoad(DocumentFlowTypeLoadAll_DR(loadOnlyAllowed))
        ' For each row, FillProperties may run further provider queries while this reader is still
        ' open, so those queries go through their own connections.
        Do While dr.Read
          ObjectData = New Model.DocumentFlowType(Me.DatabaseProvider)
          FillProperties(ObjectData, dr)
          ObjectDataList.Add(ObjectData)
        Loop
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try

      Return ObjectDataList
    End Function

    ''' <summary>
    ''' Copies one reader row into ObjectData. The order matters: each All flag has to be set before
    ''' it is tested, because it decides whether the matching list is loaded.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.DocumentFlowType, ByVal dr As DocumentFlowTypeLoad)
      ObjectData.DocumentFlowTypeId = dr.DocumentFlowTypeId
      ObjectData.Name = dr.Name
      ObjectData.AllTypesSelected = dr.AllTypesSelected
      ' The type list is only fetched when the record is restricted to specific types. When the
      ' flag is True, UseOnTypes keeps whatever value the new object already had. So a row with
      ' both flags False costs two extra queries.
      If ObjectData.AllTypesSelected = False Then
        ObjectData.UseOnTypes = Me.DatabaseProvider.DocumentType.LoadByDocumentFlowTypeId(dr.DocumentFlowTypeId)
      End If
      ObjectData.AllStatusesSelected = dr.AllStatusesSelected
      If ObjectData.AllStatusesSelected = False Then
        ObjectData.UseOnStatuses = Me.DatabaseProvider.DocumentStatus.LoadByDocumentFlowTypeId(dr.DocumentFlowTypeId)
      End If

      ObjectData.BumpToMajorAtStart = dr.BumpToMajorAtStart
      ObjectData.SetDocumentStatusAtStart = dr.SetDocumentStatusAtStart
      ObjectData.StartWorkflowAtStart = dr.StartWorkflowAtStart
      ObjectData.LockDocumentAtStart = dr.LockDocumentAtStart

      ' TaskProcessing and SignMethod arrive as enum values that the wrapper converts from integer
      ' columns.
      ObjectData.TaskProcessing = dr.TaskProcessing
      ObjectData.SignMethod = dr.SignMethod

      ObjectData.BumpToMajorAtCompletion = dr.BumpToMajorAtCompletion
      ObjectData.SetDocumentStatusAtCompletion = dr.SetDocumentStatusAtCompletion
      ObjectData.StartWorkflowAtCompletion = dr.StartWorkflowAtCompletion
      ObjectData.MarkDocumentVersionAsApproved = dr.MarkDocumentVersionAsApproved

      ObjectData.SendEmailAtCompletion = dr.SendEmailAtCompletion
      ObjectData.SendEmailToAssignee = dr.SendEmailToAssignee
      ObjectData.SendEmailAtTaskCompletion = dr.SendEmailAtTaskCompletion

    End Sub

    ''' <summary>
    ''' Like DocumentFlowTypeLoadById_DR, this returns an open reader whose connection closes only
    ''' when the reader does.
    ''' </summary>
    Private Function DocumentFlowTypeLoadAll_DR(ByVal loadOnlyAllowed As Boolean) As SqlDataReader
      Dim Dbcnn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim Dbcmd As New SqlCommand("DocumentFlowType_GetAll", Dbcnn)

      Dbcmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.Provider.CurrentUser.UserId
      ' The bit parameter carries the Boolean directly. True asks the procedure to apply its
      ' per-user restriction, based on @UserId.
      Dbcmd.Parameters.Add("@LoadOnlyAllowed", SqlDbType.Bit).Value = loadOnlyAllowed

      Dbcmd.CommandType = CommandType.StoredProcedure

      Dbcnn.Open()
      Try
        Return Dbcmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        Dbcnn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Turns the procedure's integer return value into a Boolean, so 0 gives False and any other
    ''' value gives True.
    ''' </summary>
    Public Overrides Function InUse(ByVal documentFlowTypeId As Integer) As Boolean
      Dim Dbcnn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim Dbcmd As New SqlCommand("DocumentFlowType_InUse", Dbcnn)

      Try
        Dbcmd.Parameters.Add("@DocumentFlowTypeId", SqlDbType.Int).Value = documentFlowTypeId
        Dbcmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        Dbcmd.CommandType = CommandType.StoredProcedure
        Dbcnn.Open()
        Dbcmd.ExecuteNonQuery()
      Finally
        Dbcnn.Close()
      End Try
      ' The parameter value can still be read after the connection closes, because the return
      ' value was filled in when ExecuteNonQuery completed.
      Return CBool(Dbcmd.Parameters.Item("@ReturnResult").Value)
    End Function

    ''' <summary>
    ''' The check and the delete run as two separate procedure calls, each on its own connection.
    ''' </summary>
    Public Overrides Sub Delete(ByVal documentFlowTypeId As Integer)
      Dim Dbcnn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim Dbcmd As New SqlCommand("DocumentFlowType_Delete", Dbcnn)

      ' When CanBeDeleted reports False, ObjectIsUsed is thrown before any connection is opened,
      ' and nothing is deleted.
      If CanBeDeleted(documentFlowTypeId) = False Then
        Throw New ObjectIsUsed()
      End If

      Dbcmd.Parameters.Add("@documentFlowTypeId", SqlDbType.Int).Value = documentFlowTypeId

      Dbcmd.CommandType = CommandType.StoredProcedure
      Dbcnn.Open()
      Try
        Dbcmd.ExecuteNonQuery()
      Finally
        Dbcnn.Close()
      End Try
    End Sub

    Public Overrides Function Save(ByVal DocumentFlowType As Model.DocumentFlowType) As Integer
      Dim Dbcnn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim Dbcmd As New SqlCommand("DocumentFlowType_Save", Dbcnn)
      Dim newRecordId As Integer = 0

      Try
        With DocumentFlowType
          Dbcmd.Parameters.Add("@Id", SqlDbType.Int).Value = .DocumentFlowTypeId

          Dbcmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = .Name

          Dbcmd.Parameters.Add("@AllTypesSelected", SqlDbType.Bit).Value = .AllTypesSelected
          ' Both id lists are always sent, even when the matching All flag is True, so UseOnTypes
          ' and UseOnStatuses must be non-Nothing here.
          Dbcmd.Parameters.Add("@UseOnTypesIdList", SqlDbType.NVarChar).Value = .UseOnTypes.GetIdsToString

          Dbcmd.Parameters.Add("@AllStatusesSelected", SqlDbType.Bit).Value = .AllStatusesSelected
          Dbcmd.Parameters.Add("@UseOnStatusIdList", SqlDbType.NVarChar).Value = .UseOnStatuses.GetIdsToString

          Dbcmd.Parameters.Add("@BumpToMajorAtStart", SqlDbType.Bit).Value = .BumpToMajorAtStart
          Dbcmd.Parameters.Add("@SetDocumentStatusAtStart", SqlDbType.Int).Value = .SetDocumentStatusAtStart
          Dbcmd.Parameters.Add("@StartWorkflowAtStart", SqlDbType.Int).Value = .StartWorkflowAtStart
          Dbcmd.Parameters.Add("@LockDocumentAtStart", SqlDbType.Bit).Value = .LockDocumentAtStart

          ' The enum values are converted to integers with CInt before they are assigned, because
          ' the parameter value needs a plain number.
          Dbcmd.Parameters.Add("@TaskProcessing", SqlDbType.Bit).Value = CInt(.TaskProcessing)
          Dbcmd.Parameters.Add("@SignMethod", SqlDbType.Bit).Value = CInt(.SignMethod)

          Dbcmd.Parameters.Add("@BumpToMajorAtCompletion", SqlDbType.Bit).Value = .BumpToMajorAtCompletion
          Dbcmd.Parameters.Add("@SetDocumentStatusAtCompletion", SqlDbType.Int).Value = .SetDocumentStatusAtCompletion
          Dbcmd.Parameters.Add("@StartWorkflowAtCompletion", SqlDbType.Int).Value = .StartWorkflowAtCompletion
          Dbcmd.Parameters.Add("@MarkDocumentVersionAsApproved", SqlDbType.Bit).Value = .MarkDocumentVersionAsApproved

          Dbcmd.Parameters.Add("@SendEmailAtCompletion", SqlDbType.Bit).Value = .SendEmailAtCompletion
          Dbcmd.Parameters.Add("@SendEmailToAssignee", SqlDbType.Bit).Value = .SendEmailToAssignee
          Dbcmd.Parameters.Add("@SendEmailAtTaskCompletion", SqlDbType.Bit).Value = .SendEmailAtTaskCompletion

          ' The saving user comes from DatabaseProvider.UserId, not from CurrentUser.
          Dbcmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
          Dbcmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        Dbcmd.CommandType = CommandType.StoredProcedure
        Dbcnn.Open()
        Dbcmd.ExecuteNonQuery()
        ' If any step throws, the exception propagates after Finally closes the connection, so the
        ' 0 default is never returned from a failed call.
        newRecordId = CInt(Dbcmd.Parameters.Item("@ReturnId").Value)
      Finally
        Dbcnn.Close()
      End Try

      Return newRecordId
    End Function

    ''' <summary>
    ''' Passes the record's own id together with the candidate name, and converts the procedure's
    ''' return value to a Boolean, so 0 gives False and any other value gives True.
    ''' </summary>
    Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
      Dim Dbcnn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim Dbcmd As New SqlCommand("DocumentFlowType_CheckName", Dbcnn)
      Dim ReturnResult As Boolean

      Dbcmd.Parameters.Add("@Id", SqlDbType.Int).Value = id
      Dbcmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
      Dbcmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      Dbcmd.CommandType = CommandType.StoredProcedure
      Dbcnn.Open()
      Try
        Dbcmd.ExecuteNonQuery()
      Finally
        Dbcnn.Close()
      End Try

      ' The return value is read only after the connection is closed. That works because the
      ' output parameter was populated when ExecuteNonQuery completed.
      ReturnResult = CBool(Dbcmd.Parameters.Item("@ReturnId").Value)

      ' Dispose follows Close in both CheckName and CanBeDeleted, and does nothing further to a
      ' connection that is already closed.
      Dbcnn.Dispose()

      Return ReturnResult
    End Function

    ''' <summary>
    ''' Delete relies on this result: 0 from the procedure means the record may not be deleted, and
    ''' Delete then throws ObjectIsUsed.
    ''' </summary>
    Public Overrides Function CanBeDeleted(ByVal documentFlowTypeId As Integer) As Boolean
      Dim Dbcnn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim Dbcmd As New SqlCommand("DocumentFlowType_CanBeDeleted", Dbcnn)
      Dim ReturnResult As Boolean

      Dbcmd.Parameters.Add("@DocumentFlowTypeId", SqlDbType.Int).Value = documentFlowTypeId
      Dbcmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      Dbcmd.CommandType = CommandType.StoredProcedure
      Dbcnn.Open()
      Try
        Dbcmd.ExecuteNonQuery()
      Finally
        Dbcnn.Close()
      End Try

      ReturnResult = CBool(Dbcmd.Parameters.Item("@ReturnResult").Value)

      Dbcnn.Dispose()

      Return ReturnResult
    End Function

    ''' <summary>
    ''' Wraps a SqlDataReader positioned by the caller's Read calls and exposes the current row as
    ''' typed properties. Each property reads by a column ordinal that GetOrdinal cached.
    ''' </summary>
    Private Class DocumentFlowTypeLoad
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Each field holds a column position in the result set, not a value. That is why _Name is an
      ''' Integer even though the Name property returns a String.
      ''' </summary>
      Private _DocumentFlowTypeId As Integer
      Private _Name As Integer
      Private _AllTypesSelected As Integer
      Private _AllStatusesSelected As Integer
      Private _BumpToMajorAtStart As Integer
      Private _LockDocumentAtStart As Integer
      Private _TaskProcessing As Integer
      Private _SignMethod As Integer
      Private _BumpToMajorAtCompletion As Integer
      Private _MarkDocumentVersionAsApproved As Integer

      Private _SetDocumentStatusAtStart As Integer
      Private _SetDocumentStatusAtCompletion As Integer

      Private _StartWorkflowAtStart As Integer
      Private _StartWorkflowAtCompletion As Integer

      Private _SendEmailAtCompletion As Integer
      Private _SendEmailToAssignee As Integer
      Private _SendEmailAtTaskCompletion As Integer

      ''' <summary>
      ''' Resolves every column name to its position once, so the property getters can read each row
      ''' by index. If the procedure stops returning any of these columns, the lookup fails here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _DocumentFlowTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowTypeId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _AllTypesSelected = GartaNiaDB.SQLDataReader.GetOrdinal("AllTypesSelected")
        _AllStatusesSelected = GartaNiaDB.SQLDataReader.GetOrdinal("AllStatusesSelected")
        _BumpToMajorAtStart = GartaNiaDB.SQLDataReader.GetOrdinal("BumpToMajorAtStart")
        _SetDocumentStatusAtStart = GartaNiaDB.SQLDataReader.GetOrdinal("SetDocumentStatusAtStart")
        _LockDocumentAtStart = GartaNiaDB.SQLDataReader.GetOrdinal("LockDocumentAtStart")
        _TaskProcessing = GartaNiaDB.SQLDataReader.GetOrdinal("TaskProcessing")
        _SignMethod = GartaNiaDB.SQLDataReader.GetOrdinal("SignMethod")
        _BumpToMajorAtCompletion = GartaNiaDB.SQLDataReader.GetOrdinal("BumpToMajorAtCompletion")
        _SetDocumentStatusAtCompletion = GartaNiaDB.SQLDataReader.GetOrdinal("SetDocumentStatusAtCompletion")
        _MarkDocumentVersionAsApproved = GartaNiaDB.SQLDataReader.GetOrdinal("MarkDocumentVersionAsApproved")

        ' The column name is spelled with a lower-case w here, while the model property and the
        ' Save parameter use StartWorkflowAtStart.
        _StartWorkflowAtStart = GartaNiaDB.SQLDataReader.GetOrdinal("StartworkflowAtStart")
        _StartWorkflowAtCompletion = GartaNiaDB.SQLDataReader.GetOrdinal("StartWorkflowAtCompletion")

        _SendEmailAtCompletion = GartaNiaDB.SQLDataReader.GetOrdinal("SendEmailAtCompletion")
        _SendEmailToAssignee = GartaNiaDB.SQLDataReader.GetOrdinal("SendEmailToAssignee")
        _SendEmailAtTaskCompletion = GartaNiaDB.SQLDataReader.GetOrdinal("SendEmailAtTaskCompletion")
      End Sub

      ''' <summary>
      ''' Each getter reads the current row, so its value changes after every Read and has no
      ''' meaning before the first successful Read.
      ''' </summary>
      Public ReadOnly Property DocumentFlowTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentFlowTypeId)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property AllTypesSelected As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllTypesSelected)
        End Get
      End Property

      Public ReadOnly Property AllStatusesSelected As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllStatusesSelected)
        End Get
      End Property

      Public ReadOnly Property BumpToMajorAtStart As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_BumpToMajorAtStart)
        End Get
      End Property

      Public ReadOnly Property SetDocumentStatusAtStart As Integer
        Get
          Return GartaNiaDB.GetInteger(_SetDocumentStatusAtStart)
        End Get
      End Property

      Public ReadOnly Property StartWorkflowAtStart As Integer
        Get
          Return GartaNiaDB.GetInteger(_StartWorkflowAtStart)
        End Get
      End Property

      Public ReadOnly Property LockDocumentAtStart As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_LockDocumentAtStart)
        End Get
      End Property

      ''' <summary>
      ''' GetInteger returns an Integer, which is converted to the enum on return. An out-of-range
      ''' number passes through as an undefined enum value.
      ''' </summary>
      Public ReadOnly Property TaskProcessing As DocumentFlowTaskProcessing
        Get
          Return GartaNiaDB.GetInteger(_TaskProcessing)
        End Get
      End Property

      Public ReadOnly Property SignMethod As DocumentFlowSignMethod
        Get
          Return GartaNiaDB.GetInteger(_SignMethod)
        End Get
      End Property

      Public ReadOnly Property BumpToMajorAtCompletion As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_BumpToMajorAtCompletion)
        End Get
      End Property

      Public ReadOnly Property SetDocumentStatusAtCompletion As Integer
        Get
          Return GartaNiaDB.GetInteger(_SetDocumentStatusAtCompletion)
        End Get
      End Property

      Public ReadOnly Property StartWorkflowAtCompletion As Integer
        Get
          Return GartaNiaDB.GetInteger(_StartWorkflowAtCompletion)
        End Get
      End Property

      Public ReadOnly Property MarkDocumentVersionAsApproved As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_MarkDocumentVersionAsApproved)
        End Get
      End Property

      Public ReadOnly Property SendEmailAtCompletion As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SendEmailAtCompletion)
        End Get
      End Property

      Public ReadOnly Property SendEmailToAssignee As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SendEmailToAssignee)
        End Get
      End Property

      Public ReadOnly Property SendEmailAtTaskCompletion As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SendEmailAtTaskCompletion)
        End Get
      End Property

    End Class

  End Class

End Namespace
