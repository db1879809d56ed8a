' Stores and retrieves links between workflows and external publish sites in SQL Server, where
' each link holds a site id, a workflow id and an integer type. Every operation runs a named
' stored procedure on a new connection built from the database provider's connection string. Loads
' use a private helper that opens a reader with CommandBehavior.CloseConnection. The reader is
' wrapped in a nested class that resolves column positions, and FillProperties copies each row
' into a new model object. Save writes the procedure's return value back into the object as its
' id.
Imports System.Data
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNiaDB
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Database
  ''' <summary>
  ''' Database-backed override of the provider's relation operations; apart from what the base
  ''' constructor receives, it keeps no state of its own.
  ''' </summary>
  Public Class WorkflowExternalSiteRelation
    Inherits GartaNia.Fundamentals.Model.Providers.WorkflowExternalSiteRelation

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base Provider to the database provider to reach its connection string; CType
    ''' throws InvalidCastException if the constructor was given any other provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Database.Provider
      Get
        Return CType(Provider, Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' Removes one relation by its id; the Finally block closes the connection even when the
    ''' procedure throws.
    ''' </summary>
    Public Overrides Sub Delete(workflowExternalSiteRelationId As Integer)
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)

      Dim Command As New SqlCommand("WorkflowExternalSiteRelation_Delete", Connection)
      Command.Parameters.Add("@Id", SqlDbType.Int).Value = workflowExternalSiteRelationId
      Command.CommandType = CommandType.StoredProcedure

      Try
        Connection.Open()
        Command.ExecuteNonQuery()
      Finally
        Connection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Removes relations that match the site, workflow and type together, instead of going by
    ''' relation id.
    ''' </summary>
    Public Overrides Sub Delete(externalPublishSiteId As Integer, workflowId As Integer, workflowExternalSiteRelationType As WorkflowExternalSiteRelationType)
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)

      Dim Command As New SqlCommand("WorkflowExternalSiteRelation_DeleteRelation", Connection)
      Command.Parameters.Add("@ExternalPublishSiteId", SqlDbType.Int).Value = externalPublishSiteId
      Command.Parameters.Add("@WorkflowId", SqlDbType.Int).Value = workflowId
      ' The enum is sent as its underlying integer, matching the Int parameter type.
      Command.Parameters.Add("@Type", SqlDbType.Int).Value = workflowExternalSiteRelationType
      Command.CommandType = CommandType.StoredProcedure

      Try
        Connection.Open()
        Command.ExecuteNonQuery()
      Finally
        Connection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the procedure yields no rows, because the local is then never assigned.
    ''' If several rows come back, each one overwrites the previous, so the last row is returned.
    ''' </summary>
    Public Overrides Function LoadById(workflowExternalSiteRelationId As Integer) As GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation
      Dim WorkflowExternalSiteRelation As GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation
      Dim WorkflowExternalSiteRelationDB As WorkflowExternalSiteRelationLoadById

      Try
        ' If the helper throws before the wrapper exists, the variable stays Nothing, which is why
        ' the Finally block checks it before calling Close.
        WorkflowExternalSiteRelationDB = New WorkflowExternalSiteRelationLoadById(WorkflowExternalSiteRelationLoadById_DR(workflowExternalSiteRelationId))

        Do While WorkflowExternalSiteRelationDB.Read()
          WorkflowExternalSiteRelation = GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation.Create(DatabaseProvider)
          FillProperties(WorkflowExternalSiteRelation, WorkflowExternalSiteRelationDB)
        Loop
      Finally
        If WorkflowExternalSiteRelationDB IsNot Nothing Then
          WorkflowExternalSiteRelationDB.Close()
        End If
      End Try

      Return WorkflowExternalSiteRelation
    End Function

    ''' <summary>
    ''' Collects every row for the site into a list; a site with no relations gives an empty list,
    ''' not Nothing.
    ''' </summary>
    Public Overrides Function LoadBySiteId(externalPublishSiteId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation)
      Dim Result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation)
      Dim WorkflowExternalSiteRelationDB As WorkflowExternalSiteRelationLoadBySiteId

      Try
        WorkflowExternalSiteRelationDB = New WorkflowExternalSiteRelationLoadBySiteId(WorkflowExternalSiteRelationLoadBySiteId_DR(externalPublishSiteId))
        Do While WorkflowExternalSiteRelationDB.Read()
          ' A new object is created for each row, so every list entry is a distinct instance.
          Dim WorkflowExternalSiteRelation As GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation = GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation.Create(DatabaseProvider)
          FillProperties(WorkflowExternalSiteRelation, WorkflowExternalSiteRelationDB)
          Result.Add(WorkflowExternalSiteRelation)
        Loop
      Finally
        If WorkflowExternalSiteRelationDB IsNot Nothing Then
          WorkflowExternalSiteRelationDB.Close()
        End If
      End Try

      Return Result
    End Function

    ''' <summary>
    ''' Sends all four fields to the save procedure and takes its return value as the relation id.
    ''' The id is assigned back onto the passed object as well as returned, so callers that keep the
    ''' object see the id without using the result.
    ''' </summary>
    Public Overrides Function Save(ByVal workflowExternalSiteRelation As GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation) As Integer
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)

      Dim Command As New SqlCommand("WorkflowExternalSiteRelation_Save", Connection)

      With Command.Parameters
        .Add("@WorkflowExternalSiteRelationId", SqlDbType.Int).Value = workflowExternalSiteRelation.WorkflowExternalSiteRelationId
        .Add("@ExternalPublishSiteId", SqlDbType.Int).Value = workflowExternalSiteRelation.ExternalPublishSiteId
        .Add("@WorkflowId", SqlDbType.Int).Value = workflowExternalSiteRelation.WorkflowId
        .Add("@Type", SqlDbType.Int).Value = workflowExternalSiteRelation.Type
        ' The id comes from the procedure's RETURN value, not from an output parameter or a result
        ' row.
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With
      Command.CommandType = CommandType.StoredProcedure

      Try
        Connection.Open()
        Command.ExecuteNonQuery()
      Finally
        Connection.Close()
      End Try

      ' Read after the connection is closed; the return parameter is filled once execution
      ' completes, so closing first does not lose it.
      workflowExternalSiteRelation.WorkflowExternalSiteRelationId = CType(Command.Parameters("@ReturnId").Value, Integer)

      Connection.Dispose()

      Return workflowExternalSiteRelation.WorkflowExternalSiteRelationId
    End Function

    ''' <summary>
    ''' Copies the four columns from the by-id wrapper into the model object. The overload is chosen
    ''' by the wrapper's static type, because the two wrapper classes declare these properties
    ''' separately.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation, dr As WorkflowExternalSiteRelationLoadById)
      With objectData
        .WorkflowExternalSiteRelationId = dr.WorkflowExternalSiteRelationId
        .ExternalPublishSiteId = dr.ExternalPublishSiteId
        .WorkflowId = dr.WorkflowId
        .Type = dr.Type
      End With
    End Sub

    ''' <summary>
    ''' Same mapping for rows from the by-site procedure, so a column change has to be made in both
    ''' overloads and in both wrappers.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowExternalSiteRelation, dr As WorkflowExternalSiteRelationLoadBySiteId)
      With objectData
        .WorkflowExternalSiteRelationId = dr.WorkflowExternalSiteRelationId
        .ExternalPublishSiteId = dr.ExternalPublishSiteId
        .WorkflowId = dr.WorkflowId
        .Type = dr.Type
      End With
    End Sub

    ''' <summary>
    ''' Opens the connection and returns a live reader without closing the connection itself. With
    ''' CommandBehavior.CloseConnection, closing the reader also closes this connection, so the
    ''' caller is responsible for closing the reader.
    ''' </summary>
    Private Function WorkflowExternalSiteRelationLoadById_DR(ByVal workflowExternalSiteRelationId As Integer) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)

      Dim Command As New SqlCommand("WorkflowExternalSiteRelation_LoadById", Connection)
      Command.Parameters.Add("@Id", SqlDbType.Int).Value = workflowExternalSiteRelationId
      Command.CommandType = CommandType.StoredProcedure

      Connection.Open()
      Return Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Same pattern as the by-id helper, but returns every row for one external publish site.
    ''' </summary>
    Private Function WorkflowExternalSiteRelationLoadBySiteId_DR(externalPublishSiteId As Integer) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)

      Dim Command As New SqlCommand("WorkflowExternalSiteRelation_LoadBySiteId", Connection)
      Command.Parameters.Add("@ExternalPublishSiteId", SqlDbType.Int).Value = externalPublishSiteId
      Command.CommandType = CommandType.StoredProcedure

      Connection.Open()
      Return Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Typed view over the by-id reader: GetOrdinal looks up the column positions by name, and the
    ''' properties read the current row at those positions.
    ''' </summary>
    Private Class WorkflowExternalSiteRelationLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _WorkflowExternalSiteRelationId As Integer
      Private _ExternalPublishSiteId As Integer
      Private _WorkflowId As Integer
      Private _Type As Integer


      ''' <summary>
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure's result lacks
      ''' any of these column names.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WorkflowExternalSiteRelationId = SQLDataReader.GetOrdinal("WorkflowExternalSiteRelationId")
        _ExternalPublishSiteId = SQLDataReader.GetOrdinal("ExternalPublishSiteId")
        _WorkflowId = SQLDataReader.GetOrdinal("WorkflowId")
        _Type = SQLDataReader.GetOrdinal("Type")

      End Sub

      ''' <summary>
      ''' Each property reads whatever row the reader is currently on, so it is valid only after
      ''' Read has returned True.
      ''' </summary>
      Public ReadOnly Property WorkflowExternalSiteRelationId() As Integer
        Get
          Return GetInteger(_WorkflowExternalSiteRelationId)
        End Get
      End Property

      Public ReadOnly Property ExternalPublishSiteId() As Integer
        Get
          Return GetInteger(_ExternalPublishSiteId)
        End Get
      End Property

      Public ReadOnly Property WorkflowId() As Integer
        Get
          Return GetInteger(_WorkflowId)
        End Get
      End Property


      Public ReadOnly Property Type() As Integer
        Get
          Return GetInteger(_Type)
        End Get
      End Property


    End Class

    ''' <summary>
    ''' Same shape as the by-id wrapper, but over the by-site reader, which may yield many rows.
    ''' </summary>
    Private Class WorkflowExternalSiteRelationLoadBySiteId
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _WorkflowExternalSiteRelationId As Integer
      Private _ExternalPublishSiteId As Integer
      Private _WorkflowId As Integer
      Private _Type As Integer

      ''' <summary>
      ''' Resolves the same four column names as the by-id wrapper and fails the same way when one
      ''' is missing.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WorkflowExternalSiteRelationId = SQLDataReader.GetOrdinal("WorkflowExternalSiteRelationId")
        _ExternalPublishSiteId = SQLDataReader.GetOrdinal("ExternalPublishSiteId")
        _WorkflowId = SQLDataReader.GetOrdinal("WorkflowId")
        _Type = SQLDataReader.GetOrdinal("Type")
      End Sub

      Public ReadOnly Property WorkflowExternalSiteRelationId() As Integer
        Get
          Return GetInteger(_WorkflowExternalSiteRelationId)
        End Get
      End Property

      Public ReadOnly Property ExternalPublishSiteId() As Integer
        Get
          Return GetInteger(_ExternalPublishSiteId)
        End Get
      End Property

      Public ReadOnly Property WorkflowId() As Integer
        Get
          Return GetInteger(_WorkflowId)
        End Get
      End Property


      ''' <summary>
      ''' Like the other properties, this reads the current row through the cached ordinal.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GetInteger(_Type)
        End Get
      End Property


    End Class

  End Class
End Namespace
