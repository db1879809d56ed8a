' Stores and loads workflow activity log entries in SQL Server through stored procedures,
' overriding the data-access members of the base provider class. Delete, Save and Exists each open
' a connection, run one procedure, close the connection in a Finally block and then read any
' return value. Each loader gets an open SqlDataReader from a private _DR function and wraps it in
' a nested wrapper class that maps column names to ordinals. It then copies every row into a new
' model entry through the FillProperties overload that matches that wrapper. The connection a _DR
' function opens stays open until the loader closes the wrapper in its Finally block.
Imports GartaNia.Fundamentals.Model.Workflow
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database

  ''' <summary>
  ''' Every public member is an Overrides of the base class, so this type supplies the SQL Server
  ''' behavior behind the base type's operations.
  ''' </summary>
  Public Class WorkflowActivityLogEntry
    Inherits Providers.WorkflowActivityLogEntry

#Region " Construction "

    ''' <summary>
    ''' The provider goes up to the base, which exposes it as Provider; DatabaseProvider later casts
    ''' it, so it must be the database Provider type for any method here to work.
    ''' </summary>
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region 'Construction

#Region " Helper Functions "

    ''' <summary>
    ''' Casts the base's Provider to this namespace's Provider type to reach ConnectionString; CType
    ''' throws InvalidCastException if the held instance is of another type. Each method and _DR
    ''' function goes through it to build its SqlConnection.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

#End Region 'Helper Functions

#Region " Methods "

    ''' <summary>
    ''' Runs the delete procedure for one id and returns nothing, so a caller cannot tell here
    ''' whether a row matched; an exception from the procedure still propagates once the Finally has
    ''' closed the connection.
    ''' </summary>
    Public Overrides Sub Delete(id As Integer)
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim com As New SqlCommand("WorkflowActivityLogEntry_Delete", con)
      com.Parameters.Add("@Id", SqlDbType.Int).Value = id
      com.CommandType = CommandType.StoredProcedure
      ' The connection opens before the Try, so if Open throws there is nothing to close and the
      ' Finally is not reached.
      con.Open()
      Try
        com.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Sends every field of the entry, including its current id, to the save procedure and takes
    ''' the procedure's return value as the entry's id. That id is written back onto the passed
    ''' object as well as returned, so a caller holding the object sees it without reloading.
    ''' </summary>
    Public Overrides Function Save(workflowActivityLogEntry As Model.Workflow.WorkflowActivityLogEntry) As Integer
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim com As New SqlCommand("WorkflowActivityLogEntry_Save", con)
      With com.Parameters
        .Add("@WorkflowActivityLogEntryId", SqlDbType.Int).Value = workflowActivityLogEntry.WorkflowActivityLogEntryId
        .Add("@WorkflowInstance", SqlDbType.NVarChar, 255).Value = workflowActivityLogEntry.WorkflowInstance
        .Add("@ActivityName", SqlDbType.NVarChar, 255).Value = workflowActivityLogEntry.ActivityName
        .Add("@RecordId", SqlDbType.Int).Value = workflowActivityLogEntry.RecordId
        ' The table-id fields go out as Int parameters, carrying the integer value of whatever the
        ' entry holds.
        .Add("@RecordTableId", SqlDbType.Int).Value = workflowActivityLogEntry.RecordTableId
        .Add("@ParentId", SqlDbType.Int).Value = workflowActivityLogEntry.ParentId
        .Add("@TrackingLevel", SqlDbType.Int).Value = workflowActivityLogEntry.TrackingLevel
        .Add("@Text", SqlDbType.NVarChar).Value = workflowActivityLogEntry.Text
        .Add("@EntryDate", SqlDbType.DateTime).Value = workflowActivityLogEntry.EntryDate
        .Add("@DocumentVersionId", SqlDbType.Int).Value = workflowActivityLogEntry.DocumentVersionId
        .Add("@createdItemId", SqlDbType.Int).Value = workflowActivityLogEntry.CreatedItemId
        .Add("@createdItemTableId", SqlDbType.Int).Value = workflowActivityLogEntry.CreatedItemTableId
        ' A ReturnValue parameter receives the integer the procedure passes to RETURN, not a
        ' result-set column, and it is filled only after execution finishes.
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With
      ' Set before execution so the name is run as a procedure, with the parameters above bound by
      ' name.
      com.CommandType = CommandType.StoredProcedure
      con.Open()
      Try
        com.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
      ' Read after the Finally, because the return value stays on the parameter once the
      ' connection is closed. If the procedure returns 7, the entry's WorkflowActivityLogEntryId
      ' becomes 7 and 7 is returned.
      workflowActivityLogEntry.WorkflowActivityLogEntryId = CInt(com.Parameters("@ReturnId").Value)
      ' Dispose is reached only on success; on an exception the Finally has already closed the
      ' connection.
      con.Dispose()
      Return workflowActivityLogEntry.WorkflowActivityLogEntryId
    End Function

    ''' <summary>
    ''' Returns the entry built from the last row the procedure yields, or Nothing when it yields no
    ''' rows, since retVal is assigned only inside the loop. With two matching rows, the first entry
    ''' is built and then replaced by the second.
    ''' </summary>
    Public Overrides Function LoadById(WorkflowActivityLogEntryId As Integer) As GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry
      Dim retVal As Model.Workflow.WorkflowActivityLogEntry
      Dim dr As WorkflowActivityLogEntryLoadById
      ' dr is declared outside the Try so the Finally can reach it; it stays Nothing if the reader
      ' or wrapper cannot be created, hence the IsNot Nothing check.
      Try
        dr = New WorkflowActivityLogEntryLoadById(WorkflowActivityLogEntryLoadById_DR(WorkflowActivityLogEntryId))
        Do While dr.Read
          ' Each row gets a fresh entry from Create, given the same database provider this class
          ' uses.
          retVal = Model.Workflow.WorkflowActivityLogEntry.Create(DatabaseProvider)
          FillProperties(retVal, dr)
        Loop
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return retVal
    End Function

    ''' <summary>
    ''' One of four FillProperties overloads; the compiler picks the one whose wrapper type matches
    ''' dr, so each loader copies exactly the columns its wrapper reads. Table ids arrive as Integer
    ''' and are cast to Enums.TableId, a cast that does not check whether the number is a defined
    ''' member.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As Model.Workflow.WorkflowActivityLogEntry, dr As WorkflowActivityLogEntryLoadById)
      With objectData
        .WorkflowActivityLogEntryId = dr.WorkflowActivityLogEntryId
        .WorkflowInstance = dr.WorkflowInstance
        .ActivityName = dr.ActivityName
        .RecordId = dr.RecordId
        .RecordTableId = CType(dr.RecordTableId, Enums.TableId)
        .ParentId = dr.ParentId
        .TrackingLevel = CType(dr.TrackingLevel, Enums.TableId)
        .Text = dr.Text
        .EntryDate = dr.EntryDate
        .DocumentVersionId = dr.DocumentVersionId
        .CreatedItemId = dr.CreatedItemId
        .CreatedItemTableId = CType(dr.CreatedItemTableId, Enums.TableId)
      End With
    End Sub

    ''' <summary>
    ''' Builds one entry per row from the document-version procedure, in the order the rows arrive;
    ''' with no rows it returns an empty list rather than Nothing, because retValue exists before
    ''' the query runs.
    ''' </summary>
    Public Overrides Function LoadByDocumentVersion(documentVersionId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry)
      Dim retValue As New GartaNiaObjectList(Of Model.Workflow.WorkflowActivityLogEntry)
      Dim dr As WorkflowActivityLogEntryLoadByDocumentVersion
      Try
        dr = New WorkflowActivityLogEntryLoadByDocumentVersion(WorkflowActivityLogEntryLoadByDocumentVersion_DR(documentVersionId))
        Do While dr.Read
          ' objectData is declared in the loop body, but each pass assigns a fresh instance from
          ' Create, so every list item is a distinct object.
          Dim objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry
          objectData = Model.Workflow.WorkflowActivityLogEntry.Create(DatabaseProvider)
          FillProperties(objectData, dr)
          retValue.Add(objectData)
        Loop
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return retValue
    End Function

    ''' <summary>
    ''' Same mapping as the LoadById overload but typed to the document-version wrapper; a column
    ''' added to one wrapper has to be added to its own overload separately.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As Model.Workflow.WorkflowActivityLogEntry, dr As WorkflowActivityLogEntryLoadByDocumentVersion)
      With objectData
        .WorkflowActivityLogEntryId = dr.WorkflowActivityLogEntryId
        .WorkflowInstance = dr.WorkflowInstance
        .ActivityName = dr.ActivityName
        .RecordId = dr.RecordId
        .RecordTableId = CType(dr.RecordTableId, Enums.TableId)
        .ParentId = dr.ParentId
        .TrackingLevel = CType(dr.TrackingLevel, Enums.TableId)
        .Text = dr.Text
        .EntryDate = dr.EntryDate
        .DocumentVersionId = dr.DocumentVersionId
        .CreatedItemId = dr.CreatedItemId
        .CreatedItemTableId = CType(dr.CreatedItemTableId, Enums.TableId)
      End With
    End Sub

    ''' <summary>
    ''' Passes both the item id and its table id to the tracked-item procedure and returns one entry
    ''' per row, or an empty list when there are none.
    ''' </summary>
    Public Overrides Function LoadByTrackedItem(itemId As Integer, itemTableId As Enums.TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry)
      Dim retValue As New GartaNiaObjectList(Of Model.Workflow.WorkflowActivityLogEntry)
      Dim dr As WorkflowActivityLogEntryLoadByTrackedItem
      Try
        ' itemTableId is an enum but reaches the procedure as its integer value through the Int
        ' parameter in the _DR function.
        dr = New WorkflowActivityLogEntryLoadByTrackedItem(WorkflowActivityLogEntryLoadByTrackedItem_DR(itemId, itemTableId))
        Do While dr.Read
          Dim objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry
          objectData = Model.Workflow.WorkflowActivityLogEntry.Create(DatabaseProvider)
          FillProperties(objectData, dr)
          retValue.Add(objectData)
        Loop
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return retValue
    End Function

    ''' <summary>
    ''' Besides the twelve shared columns, copies the workflow name, start time and starter id that
    ''' only this wrapper reads, then looks up the starter's display name.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As Model.Workflow.WorkflowActivityLogEntry, dr As WorkflowActivityLogEntryLoadByTrackedItem)
      With objectData
        .WorkflowActivityLogEntryId = dr.WorkflowActivityLogEntryId
        .WorkflowInstance = dr.WorkflowInstance
        .ActivityName = dr.ActivityName
        .RecordId = dr.RecordId
        .RecordTableId = CType(dr.RecordTableId, Enums.TableId)
        .ParentId = dr.ParentId
        .TrackingLevel = CType(dr.TrackingLevel, Enums.TableId)
        .Text = dr.Text
        .EntryDate = dr.EntryDate
        .DocumentVersionId = dr.DocumentVersionId
        .CreatedItemId = dr.CreatedItemId
        .CreatedItemTableId = CType(dr.CreatedItemTableId, Enums.TableId)
        .WorkflowName = dr.WorkflowName
        .WorkflowInstanceStarted = dr.WorkflowInstanceStarted
        .WorkflowInstanceStartedBy = dr.WorkflowInstanceStartedBy
        ' Calls UserInformation.LoadById once per row while the reader still holds its connection,
        ' so 50 rows mean 50 lookups even when every row has the same starter. The id goes in both
        ' as an integer and as its string form, and the lookup must not return Nothing, or reading
        ' DisplayName throws and the whole load fails.
        .WorkflowInstanceStartedByName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.WorkflowInstanceStartedBy, dr.WorkflowInstanceStartedBy.ToString).DisplayName
      End With
    End Sub

    ''' <summary>
    ''' Same loop as the other list loaders over a procedure that takes no parameters; an empty
    ''' result gives an empty list.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry)
      Dim retValue As New GartaNiaObjectList(Of Model.Workflow.WorkflowActivityLogEntry)
      Dim dr As WorkflowActivityLogEntryLoadAll
      Try
        ' The _DR function is called without parentheses, which VB allows for a parameterless
        ' function.
        dr = New WorkflowActivityLogEntryLoadAll(WorkflowActivityLogEntryLoadAll_DR)
        Do While dr.Read
          Dim objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry
          objectData = Model.Workflow.WorkflowActivityLogEntry.Create(DatabaseProvider)
          FillProperties(objectData, dr)
          retValue.Add(objectData)
        Loop
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return retValue
    End Function

    ''' <summary>
    ''' Mapping for the LoadAll wrapper, the same twelve columns as the LoadById and
    ''' document-version overloads.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As Model.Workflow.WorkflowActivityLogEntry, dr As WorkflowActivityLogEntryLoadAll)
      With objectData
        .WorkflowActivityLogEntryId = dr.WorkflowActivityLogEntryId
        .WorkflowInstance = dr.WorkflowInstance
        .ActivityName = dr.ActivityName
        .RecordId = dr.RecordId
        .RecordTableId = CType(dr.RecordTableId, Enums.TableId)
        .ParentId = dr.ParentId
        .TrackingLevel = CType(dr.TrackingLevel, Enums.TableId)
        .Text = dr.Text
        .EntryDate = dr.EntryDate
        .DocumentVersionId = dr.DocumentVersionId
        .CreatedItemId = dr.CreatedItemId
        .CreatedItemTableId = CType(dr.CreatedItemTableId, Enums.TableId)
      End With
    End Sub

    ''' <summary>
    ''' Passes the item id and table id to the exists procedure and returns its return value as a
    ''' Boolean.
    ''' </summary>
    Public Overrides Function Exists(itemId As Integer, itemTableId As Enums.TableId) As Boolean
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim com As New SqlCommand("WorkflowActivityLogEntry_Exists", con)
      With com.Parameters
        .Add("@ItemId", SqlDbType.Int).Value = itemId
        .Add("@ItemTableId", SqlDbType.Int).Value = itemTableId
        ' The return value is declared Bit; after the CType, a procedure returning 0 gives False
        ' and 1 gives True.
        .Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
      End With
      com.CommandType = CommandType.StoredProcedure
      con.Open()
      Try
        com.ExecuteNonQuery()
      Finally
        con.Close()
      End Try

      Dim ExistsReturn As Boolean
      ' Read after the connection is closed, as with the id in Save; the connection is then
      ' disposed only on the success path.
      ExistsReturn = CType(com.Parameters("@ReturnResult").Value, Boolean)
      con.Dispose()
      Return ExistsReturn
    End Function

#End Region 'Methods

#Region "SQLDatareaders"
    ''' <summary>
    ''' Opens a connection and returns a reader over it without closing it;
    ''' CommandBehavior.CloseConnection closes the connection when the reader is closed and not
    ''' before, so a caller that drops the reader unclosed leaves the connection open.
    ''' </summary>
    Private Function WorkflowActivityLogEntryLoadById_DR(workflowActivityLogEntryId As Integer) As SqlDataReader
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim com As New SqlCommand("WorkflowActivityLogEntry_LoadById", con)
      com.Parameters.Add("@Id", SqlDbType.Int).Value = workflowActivityLogEntryId
      com.CommandType = CommandType.StoredProcedure
      con.Open()
      Return com.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Same pattern as the LoadById reader, filtered by the document version id.
    ''' </summary>
    Private Function WorkflowActivityLogEntryLoadByDocumentVersion_DR(documentVersionId As Integer) As SqlDataReader
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim com As New SqlCommand("WorkflowActivityLogEntry_LoadByDocumentVersion", con)
      com.Parameters.Add("@DocumentVersionId", SqlDbType.Int).Value = documentVersionId
      com.CommandType = CommandType.StoredProcedure
      con.Open()
      Return com.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Sends the item id and its table id, the enum going out as its integer value.
    ''' </summary>
    Private Function WorkflowActivityLogEntryLoadByTrackedItem_DR(itemId As Integer, itemTableId As Enums.TableId) As SqlDataReader
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim com As New SqlCommand("WorkflowActivityLogEntry_LoadByTrackedItem", con)
      com.Parameters.Add("@ItemId", SqlDbType.Int).Value = itemId
      com.Parameters.Add("@ItemTableId", SqlDbType.Int).Value = itemTableId
      com.CommandType = CommandType.StoredProcedure
      con.Open()
      Return com.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Takes no parameters, so the reader covers every row the procedure returns.
    ''' </summary>
    Private Function WorkflowActivityLogEntryLoadAll_DR() As SqlDataReader
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim com As New SqlCommand("WorkflowActivityLogEntry_LoadAll", con)
      com.CommandType = CommandType.StoredProcedure
      con.Open()
      Return com.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region 'SQLDatareaders

#Region "StoredProcedureWrappers"
    ''' <summary>
    ''' Typed view over the LoadById reader: GetOrdinal stores each column's position, and every
    ''' property reads the current row at that position through the base's GetInteger, GetString or
    ''' GetDateTime.
    ''' </summary>
    Private Class WorkflowActivityLogEntryLoadById
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(dataReader As SqlDataReader)
        MyBase.new(dataReader)
      End Sub

      ''' <summary>
      ''' Each name must match a result column; SqlDataReader.GetOrdinal throws
      ''' IndexOutOfRangeException for a name the result lacks.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WorkflowActivityLogEntryId = SQLDataReader.GetOrdinal("WorkflowActivityLogEntryId")
        _WorkflowInstance = SQLDataReader.GetOrdinal("WorkflowInstance")
        _ActivityName = SQLDataReader.GetOrdinal("ActivityName")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _RecordTableId = SQLDataReader.GetOrdinal("RecordTableId")
        _ParentId = SQLDataReader.GetOrdinal("ParentId")
        _TrackingLevel = SQLDataReader.GetOrdinal("TrackingLevel")
        _Text = SQLDataReader.GetOrdinal("Text")
        _EntryDate = SQLDataReader.GetOrdinal("EntryDate")
        _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
        _CreatedItemId = SQLDataReader.GetOrdinal("CreatedItemId")
        _CreatedItemTableId = SQLDataReader.GetOrdinal("CreatedItemTableId")

      End Sub

      Private _WorkflowActivityLogEntryId As Integer
      Public ReadOnly Property WorkflowActivityLogEntryId As Integer
        Get
          Return GetInteger(_WorkflowActivityLogEntryId)
        End Get
      End Property

      ''' <summary>
      ''' Fields named after columns hold ordinals, not values, which is why they are Integer even
      ''' behind string and date properties such as this one.
      ''' </summary>
      Private _WorkflowInstance As Integer
      Public ReadOnly Property WorkflowInstance As String
        Get
          Return GetString(_WorkflowInstance)
        End Get
      End Property

      Private _ActivityName As Integer
      Public ReadOnly Property ActivityName As String
        Get
          Return GetString(_ActivityName)
        End Get
      End Property

      Private _RecordId As Integer
      Public ReadOnly Property RecordId As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property

      Private _RecordTableId As Integer
      Public ReadOnly Property RecordTableId As Integer
        Get
          Return GetInteger(_RecordTableId)
        End Get
      End Property

      Private _ParentId As Integer
      Public ReadOnly Property ParentId As Integer
        Get
          Return GetInteger(_ParentId)
        End Get
      End Property

      Private _TrackingLevel As Integer
      Public ReadOnly Property TrackingLevel As Integer
        Get
          Return GetInteger(_TrackingLevel)
        End Get
      End Property

      Private _Text As Integer
      Public ReadOnly Property Text As String
        Get
          Return GetString(_Text)
        End Get
      End Property

      Private _EntryDate As Integer
      ''' <summary>
      ''' Read from the reader on each access, so the value follows the current row and changes as
      ''' Read advances.
      ''' </summary>
      Public ReadOnly Property EntryDate As DateTime
        Get
          Return GetDateTime(_EntryDate)
        End Get
      End Property

      Private _DocumentVersionId As Integer
      Public ReadOnly Property DocumentVersionId As Integer
        Get
          Return GetInteger(_DocumentVersionId)
        End Get
      End Property

      Private _CreatedItemId As Integer
      Public ReadOnly Property CreatedItemId As Integer
        Get
          Return GetInteger(_CreatedItemId)
        End Get
      End Property

      Private _CreatedItemTableId As Integer
      Public ReadOnly Property CreatedItemTableId As Integer
        Get
          Return GetInteger(_CreatedItemTableId)
        End Get
      End Property

    End Class
    ''' <summary>
    ''' Same columns as the LoadById wrapper, kept as a separate type so that it selects its own
    ''' FillProperties overload.
    ''' </summary>
    Private Class WorkflowActivityLogEntryLoadByDocumentVersion
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(dataReader As SqlDataReader)
        MyBase.new(dataReader)
      End Sub

      ''' <summary>
      ''' Ordinals for the document-version result; if that procedure's columns move away from the
      ''' LoadById one, only this list changes.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WorkflowActivityLogEntryId = SQLDataReader.GetOrdinal("WorkflowActivityLogEntryId")
        _WorkflowInstance = SQLDataReader.GetOrdinal("WorkflowInstance")
        _ActivityName = SQLDataReader.GetOrdinal("ActivityName")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _RecordTableId = SQLDataReader.GetOrdinal("RecordTableId")
        _ParentId = SQLDataReader.GetOrdinal("ParentId")
        _TrackingLevel = SQLDataReader.GetOrdinal("TrackingLevel")
        _Text = SQLDataReader.GetOrdinal("Text")
        _EntryDate = SQLDataReader.GetOrdinal("EntryDate")
        _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
        _CreatedItemId = SQLDataReader.GetOrdinal("CreatedItemId")
        _CreatedItemTableId = SQLDataReader.GetOrdinal("CreatedItemTableId")

      End Sub

      Private _WorkflowActivityLogEntryId As Integer
      Public ReadOnly Property WorkflowActivityLogEntryId As Integer
        Get
          Return GetInteger(_WorkflowActivityLogEntryId)
        End Get
      End Property

      Private _WorkflowInstance As Integer
      Public ReadOnly Property WorkflowInstance As String
        Get
          Return GetString(_WorkflowInstance)
        End Get
      End Property

      Private _ActivityName As Integer
      Public ReadOnly Property ActivityName As String
        Get
          Return GetString(_ActivityName)
        End Get
      End Property

      Private _RecordId As Integer
      Public ReadOnly Property RecordId As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property

      Private _RecordTableId As Integer
      Public ReadOnly Property RecordTableId As Integer
        Get
          Return GetInteger(_RecordTableId)
        End Get
      End Property

      Private _ParentId As Integer
      Public ReadOnly Property ParentId As Integer
        Get
          Return GetInteger(_ParentId)
        End Get
      End Property

      Private _TrackingLevel As Integer
      Public ReadOnly Property TrackingLevel As Integer
        Get
          Return GetInteger(_TrackingLevel)
        End Get
      End Property

      Private _Text As Integer
      Public ReadOnly Property Text As String
        Get
          Return GetString(_Text)
        End Get
      End Property

      Private _EntryDate As Integer
      Public ReadOnly Property EntryDate As DateTime
        Get
          Return GetDateTime(_EntryDate)
        End Get
      End Property

      Private _DocumentVersionId As Integer
      Public ReadOnly Property DocumentVersionId As Integer
        Get
          Return GetInteger(_DocumentVersionId)
        End Get
      End Property

      Private _CreatedItemId As Integer
      Public ReadOnly Property CreatedItemId As Integer
        Get
          Return GetInteger(_CreatedItemId)
        End Get
      End Property

      Private _CreatedItemTableId As Integer
      Public ReadOnly Property CreatedItemTableId As Integer
        Get
          Return GetInteger(_CreatedItemTableId)
        End Get
      End Property

    End Class
    ''' <summary>
    ''' Reads the twelve shared columns plus WorkflowName, WorkflowInstanceStarted and
    ''' WorkflowInstanceStartedBy, so its procedure's result must contain all fifteen.
    ''' </summary>
    Private Class WorkflowActivityLogEntryLoadByTrackedItem
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(dataReader As SqlDataReader)
        MyBase.new(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _WorkflowActivityLogEntryId = SQLDataReader.GetOrdinal("WorkflowActivityLogEntryId")
        _WorkflowInstance = SQLDataReader.GetOrdinal("WorkflowInstance")
        _ActivityName = SQLDataReader.GetOrdinal("ActivityName")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _RecordTableId = SQLDataReader.GetOrdinal("RecordTableId")
        _ParentId = SQLDataReader.GetOrdinal("ParentId")
        _TrackingLevel = SQLDataReader.GetOrdinal("TrackingLevel")
        _Text = SQLDataReader.GetOrdinal("Text")
        _EntryDate = SQLDataReader.GetOrdinal("EntryDate")
        _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
        _CreatedItemId = SQLDataReader.GetOrdinal("CreatedItemId")
        _CreatedItemTableId = SQLDataReader.GetOrdinal("CreatedItemTableId")

        ' Extra ordinals used only by the tracked-item FillProperties overload.
        _WorkflowName = SQLDataReader.GetOrdinal("WorkflowName")
        _WorkflowInstanceStarted = SQLDataReader.GetOrdinal("WorkflowInstanceStarted")
        _WorkflowInstanceStartedBy = SQLDataReader.GetOrdinal("WorkflowInstanceStartedBy")


      End Sub

      Private _WorkflowActivityLogEntryId As Integer
      Public ReadOnly Property WorkflowActivityLogEntryId As Integer
        Get
          Return GetInteger(_WorkflowActivityLogEntryId)
        End Get
      End Property

      Private _WorkflowInstance As Integer
      Public ReadOnly Property WorkflowInstance As String
        Get
          Return GetString(_WorkflowInstance)
        End Get
      End Property

      Private _ActivityName As Integer
      Public ReadOnly Property ActivityName As String
        Get
          Return GetString(_ActivityName)
        End Get
      End Property

      Private _RecordId As Integer
      Public ReadOnly Property RecordId As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property

      Private _RecordTableId As Integer
      Public ReadOnly Property RecordTableId As Integer
        Get
          Return GetInteger(_RecordTableId)
        End Get
      End Property

      Private _ParentId As Integer
      Public ReadOnly Property ParentId As Integer
        Get
          Return GetInteger(_ParentId)
        End Get
      End Property

      Private _TrackingLevel As Integer
      Public ReadOnly Property TrackingLevel As Integer
        Get
          Return GetInteger(_TrackingLevel)
        End Get
      End Property

      Private _Text As Integer
      Public ReadOnly Property Text As String
        Get
          Return GetString(_Text)
        End Get
      End Property

      Private _EntryDate As Integer
      Public ReadOnly Property EntryDate As DateTime
        Get
          Return GetDateTime(_EntryDate)
        End Get
      End Property

      Private _DocumentVersionId As Integer
      Public ReadOnly Property DocumentVersionId As Integer
        Get
          Return GetInteger(_DocumentVersionId)
        End Get
      End Property

      Private _CreatedItemId As Integer
      Public ReadOnly Property CreatedItemId As Integer
        Get
          Return GetInteger(_CreatedItemId)
        End Get
      End Property

      Private _CreatedItemTableId As Integer
      Public ReadOnly Property CreatedItemTableId As Integer
        Get
          Return GetInteger(_CreatedItemTableId)
        End Get
      End Property


      Private _WorkflowName As Integer
      Public ReadOnly Property WorkflowName As String
        Get
          Return GetString(_WorkflowName)
        End Get
      End Property

      Private _WorkflowInstanceStarted As Integer
      Public ReadOnly Property WorkflowInstanceStarted As DateTime
        Get
          Return GetDateTime(_WorkflowInstanceStarted)
        End Get
      End Property

      Private _WorkflowInstanceStartedBy As Integer
      ''' <summary>
      ''' Read three times per row in FillProperties, once for the entry's field and twice as
      ''' arguments to the user lookup, each time from the current row.
      ''' </summary>
      Public ReadOnly Property WorkflowInstanceStartedBy As Integer
        Get
          Return GetInteger(_WorkflowInstanceStartedBy)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Wrapper for the LoadAll reader, reading the same twelve columns as the LoadById wrapper.
    ''' </summary>
    Private Class WorkflowActivityLogEntryLoadAll
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(dataReader As SqlDataReader)
        MyBase.new(dataReader)
      End Sub

      ''' <summary>
      ''' Ordinals for the result of the procedure that takes no parameters.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WorkflowActivityLogEntryId = SQLDataReader.GetOrdinal("WorkflowActivityLogEntryId")
        _WorkflowInstance = SQLDataReader.GetOrdinal("WorkflowInstance")
        _ActivityName = SQLDataReader.GetOrdinal("ActivityName")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _RecordTableId = SQLDataReader.GetOrdinal("RecordTableId")
        _ParentId = SQLDataReader.GetOrdinal("ParentId")
        _TrackingLevel = SQLDataReader.GetOrdinal("TrackingLevel")
        _Text = SQLDataReader.GetOrdinal("Text")
        _EntryDate = SQLDataReader.GetOrdinal("EntryDate")
        _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
        _CreatedItemId = SQLDataReader.GetOrdinal("CreatedItemId")
        _CreatedItemTableId = SQLDataReader.GetOrdinal("CreatedItemTableId")

      End Sub

      Private _WorkflowActivityLogEntryId As Integer
      Public ReadOnly Property WorkflowActivityLogEntryId As Integer
        Get
          Return GetInteger(_WorkflowActivityLogEntryId)
        End Get
      End Property

      Private _WorkflowInstance As Integer
      Public ReadOnly Property WorkflowInstance As String
        Get
          Return GetString(_WorkflowInstance)
        End Get
      End Property

      Private _ActivityName As Integer
      Public ReadOnly Property ActivityName As String
        Get
          Return GetString(_ActivityName)
        End Get
      End Property

      Private _RecordId As Integer
      Public ReadOnly Property RecordId As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property

      Private _RecordTableId As Integer
      Public ReadOnly Property RecordTableId As Integer
        Get
          Return GetInteger(_RecordTableId)
        End Get
      End Property

      Private _ParentId As Integer
      Public ReadOnly Property ParentId As Integer
        Get
          Return GetInteger(_ParentId)
        End Get
      End Property

      Private _TrackingLevel As Integer
      Public ReadOnly Property TrackingLevel As Integer
        Get
          Return GetInteger(_TrackingLevel)
        End Get
      End Property

      Private _Text As Integer
      Public ReadOnly Property Text As String
        Get
          Return GetString(_Text)
        End Get
      End Property

      Private _EntryDate As Integer
      Public ReadOnly Property EntryDate As DateTime
        Get
          Return GetDateTime(_EntryDate)
        End Get
      End Property

      Private _DocumentVersionId As Integer
      Public ReadOnly Property DocumentVersionId As Integer
        Get
          Return GetInteger(_DocumentVersionId)
        End Get
      End Property

      Private _CreatedItemId As Integer
      Public ReadOnly Property CreatedItemId As Integer
        Get
          Return GetInteger(_CreatedItemId)
        End Get
      End Property

      Private _CreatedItemTableId As Integer
      ''' <summary>
      ''' Cast to Enums.TableId by the LoadAll FillProperties overload.
      ''' </summary>
      Public ReadOnly Property CreatedItemTableId As Integer
        Get
          Return GetInteger(_CreatedItemTableId)
        End Get
      End Property

    End Class
#End Region 'StoredProcedureWrappers

  End Class

End Namespace
