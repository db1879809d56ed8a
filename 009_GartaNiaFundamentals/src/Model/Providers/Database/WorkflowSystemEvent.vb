' Maps workflow system event rows between the model objects and SQL Server stored procedures, for
' the database flavour of the provider. Save and Delete each open a short-lived connection and run
' one non-query procedure. Each load method gets an open SqlDataReader from a private _DR helper
' and wraps it in a private reader class that resolves column ordinals by name. It then loops over
' the rows: for each one it creates a model object through Create(DatabaseProvider), copies the
' columns in with the matching FillProperties overload, and adds the object to a list. The helpers
' open the reader with CommandBehavior.CloseConnection, so the connection is released when the
' load method's Finally block closes dr.
Imports GartaNia.Fundamentals.Model.Workflow
Imports Microsoft.Data.SqlClient
Imports GartaNiaDB

Namespace Model.Providers.Database

  ''' <summary>
  ''' Database-backed override of the provider's workflow system event operations; it keeps no
  ''' fields of its own beyond what the base constructor receives.
  ''' </summary>
  Public Class WorkflowSystemEvent
    Inherits GartaNia.Fundamentals.Model.Providers.WorkflowSystemEvent

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base Provider property to this namespace's Provider type so ConnectionString can
    ''' be read; CType throws InvalidCastException if the base holds a provider of another type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

#Region " Commands "
    ''' <summary>
    ''' Writes one workflow and system event pair through WorkflowSystemEvent_Save; whether that
    ''' inserts or updates is left to the procedure.
    ''' </summary>
    Public Overrides Sub Save(ByVal workflowSystemEvent As GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("WorkflowSystemEvent_Save", connection)

      With command.Parameters
        .Add("@WorkflowId", SqlDbType.Int).Value = workflowSystemEvent.WorkflowId
        .Add("@SystemEventId", SqlDbType.Int).Value = workflowSystemEvent.SystemEventId
        ' Condition is typed as SQL Xml, so the server rejects text that is not well-formed XML
        ' when the procedure runs.
        .Add("@Condition", SqlDbType.Xml).Value = workflowSystemEvent.Condition
      End With

      ' Without StoredProcedure the command text would be run as a plain batch instead of a
      ' procedure call bound to these parameters.
      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      ' The connection is opened before the Try, so a failed Open leaves nothing open; once it is
      ' open, Finally closes and disposes it even when the procedure raises an error.
      Try
        command.ExecuteNonQuery()
      Finally
        connection.Close()
        connection.Dispose()
      End Try
    End Sub

    ''' <summary>
    ''' Passes both ids as Int parameters to WorkflowSystemEvent_Delete; what it removes for that
    ''' pair is decided by the procedure.
    ''' </summary>
    Public Overrides Sub Delete(ByVal workflowId As Integer, ByVal systemEventId As Integer)
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("WorkflowSystemEvent_Delete", connection)

      With command
        .Parameters.Add("@WorkflowId", SqlDbType.Int).Value = workflowId
        .Parameters.Add("@SystemEventId", SqlDbType.Int).Value = systemEventId
        .CommandType = CommandType.StoredProcedure
      End With

      ' Finally closes the connection whether or not the procedure raises an error, which returns
      ' it to the connection pool.
      connection.Open()
      Try
        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try
    End Sub
#End Region

#Region " Load by workflowId "
    ''' <summary>
    ''' Returns every row WorkflowSystemEvent_LoadByWorkflowId yields for the given id, which is
    ''' passed to the helper as its workflowId; when there are no rows, a list with no items comes
    ''' back, not Nothing.
    ''' </summary>
    Public Overrides Function LoadByWorkflowId(ByVal workflowVersionId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
      Dim dr As WorkflowSystemEventLoadByWorkflowId

      Try
        ' If the _DR helper throws, dr is never assigned and stays Nothing, which is why Finally
        ' checks it before closing.
        dr = New WorkflowSystemEventLoadByWorkflowId(WorkflowSystemEventLoadByWorkflowId_DR(workflowVersionId))
        While dr.Read
          ' A fresh model object is created for each row through Create(DatabaseProvider) before
          ' its fields are filled.
          Dim objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent = GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent.Create(DatabaseProvider)
          ' Overload resolution picks the FillProperties variant by dr's declared type, here the
          ' WorkflowId reader, which copies three columns.
          FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectList
    End Function

    ''' <summary>
    ''' Copies the three shared columns; Condition is read through GetString, so the object's
    ''' Condition receives text.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent, ByVal dr As WorkflowSystemEventLoadByWorkflowId)
      With objectData
        .WorkflowId = dr.WorkflowId
        .SystemEventId = dr.SystemEventId
        .Condition = dr.Condition
      End With
    End Sub

    ''' <summary>
    ''' Same three-column copy as the other overloads, selected by the LoadByIds reader type.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent, ByVal dr As WorkflowSystemEventLoadByIds)
      With objectData
        .WorkflowId = dr.WorkflowId
        .SystemEventId = dr.SystemEventId
        .Condition = dr.Condition
      End With
    End Sub

    ''' <summary>
    ''' Same three-column copy, selected by the LoadAll reader type; adding a column means changing
    ''' each overload together with its reader class.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent, ByVal dr As WorkflowSystemEventLoadAll)
      With objectData
        .WorkflowId = dr.WorkflowId
        .SystemEventId = dr.SystemEventId
        .Condition = dr.Condition
      End With
    End Sub

#End Region

#Region " Load by SystemEventId "
    ''' <summary>
    ''' Runs the same read, create, fill and add loop as LoadByWorkflowId, but its reader also
    ''' carries StartUpFormId.
    ''' </summary>
    Public Overrides Function LoadBySystemEventId(ByVal systemEventId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
      Dim dr As WorkflowSystemEventLoadBySystemEventId

      Try
        dr = New WorkflowSystemEventLoadBySystemEventId(WorkflowSystemEventLoadBySystemEventId_DR(systemEventId))
        While dr.Read
          Dim objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent = GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent.Create(DatabaseProvider)
          FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectList
    End Function

    ''' <summary>
    ''' Unlike the other three overloads, this one also copies StartUpFormId, because only this
    ''' reader class resolves that column.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent, ByVal dr As WorkflowSystemEventLoadBySystemEventId)
      With objectData
        .WorkflowId = dr.WorkflowId
        .SystemEventId = dr.SystemEventId
        .Condition = dr.Condition
        .StartUpFormId = dr.StartUpFormId
      End With
    End Sub

#End Region

#Region " ByIds "
    ''' <summary>
    ''' Loads by both ids and still returns a list: with ids 7 and 3, every row the procedure
    ''' returns for that pair becomes one item, and no rows gives an empty list.
    ''' </summary>
    Public Overrides Function LoadByIds(ByVal workflowId As Integer, ByVal systemEventId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
      Dim dr As WorkflowSystemEventLoadByIds

      Try
        dr = New WorkflowSystemEventLoadByIds(WorkflowSystemEventLoadByIds_DR(workflowId, systemEventId))
        While dr.Read
          Dim objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent = GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent.Create(DatabaseProvider)
          FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectList
    End Function

#End Region

#Region " LoadAll "
    ''' <summary>
    ''' Loads every row WorkflowSystemEvent_LoadAll returns; the procedure takes no filter
    ''' parameters.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent)
      Dim dr As WorkflowSystemEventLoadAll

      Try
        dr = New WorkflowSystemEventLoadAll(WorkflowSystemEventLoadAll_DR())
        While dr.Read
          Dim objectData As GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent = GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent.Create(DatabaseProvider)
          FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectList
    End Function

#End Region

#Region " LoadByWorkflowId_DR "
    ''' <summary>
    ''' Opens a connection and returns a live reader on it; the caller owns the reader and must
    ''' close it to release the connection.
    ''' </summary>
    Private Function WorkflowSystemEventLoadByWorkflowId_DR(ByVal workflowId As Integer) As SqlDataReader
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("WorkflowSystemEvent_LoadByWorkflowId", connection)

      With command.Parameters
        .Add("@WorkflowId", SqlDbType.Int).Value = workflowId
      End With

      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Try
        ' CloseConnection makes closing the reader also close the connection, and after this
        ' method returns the reader is the only path back to that connection.
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' If ExecuteReader fails, no reader exists to close the connection, so it is closed here
        ' and the original exception is rethrown unchanged.
        connection.Close()
        Throw
      End Try
    End Function
#End Region

#Region " LoadBySystemEventId_DR "
    Private Function WorkflowSystemEventLoadBySystemEventId_DR(ByVal systemEventId As Integer) As SqlDataReader
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("WorkflowSystemEvent_LoadBySystemEventId", connection)

      With command.Parameters
        .Add("@SystemEventId", SqlDbType.Int).Value = systemEventId
      End With

      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

#End Region

#Region " WorkflowSystemEventLoadByIds_DR "
    ''' <summary>
    ''' Passes both ids; the returned reader, and with it the connection, become LoadByIds'
    ''' responsibility.
    ''' </summary>
    Private Function WorkflowSystemEventLoadByIds_DR(ByVal workflowId As Integer, ByVal systemEventId As Integer) As SqlDataReader

      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("WorkflowSystemEvent_LoadByIds", connection)

      With command.Parameters
        .Add("@WorkflowId", SqlDbType.Int).Value = workflowId
        .Add("@SystemEventId", SqlDbType.Int).Value = systemEventId
      End With

      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try

    End Function
#End Region

#Region " WorkflowSystemEventLoadAll_DR "
    ''' <summary>
    ''' Takes no parameters; CloseConnection and the Catch give the same connection handling as the
    ''' other helpers.
    ''' </summary>
    Private Function WorkflowSystemEventLoadAll_DR() As SqlDataReader

      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("WorkflowSystemEvent_LoadAll", connection)

      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try

    End Function
#End Region

    ''' <summary>
    ''' Typed wrapper over the reader for the LoadBySystemEventId procedure; it reads StartUpFormId
    ''' in addition to the three columns the other wrappers read.
    ''' </summary>
    Private Class WorkflowSystemEventLoadBySystemEventId
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' These Integer fields hold column ordinals, not values: _Condition is the position of the
      ''' Condition column, and the string value is read through it.
      ''' </summary>
      Private _WorkflowId As Integer
      Private _SystemEventId As Integer
      Private _Condition As Integer
      Private _StartUpFormId As Integer

      ''' <summary>
      ''' Resolves each column position by name so the property getters read by index;
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the result set lacks one of
      ''' these names.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WorkflowId = SQLDataReader.GetOrdinal("WorkflowId")
        _SystemEventId = SQLDataReader.GetOrdinal("SystemEventId")
        _Condition = SQLDataReader.GetOrdinal("Condition")
        _StartUpFormId = SQLDataReader.GetOrdinal("StartUpFormId")
      End Sub

      Public ReadOnly Property WorkflowId() As Integer
        Get
          Return GetInteger(_WorkflowId)
        End Get
      End Property

      Public ReadOnly Property SystemEventId() As Integer
        Get
          Return GetInteger(_SystemEventId)
        End Get
      End Property

      Public ReadOnly Property Condition() As String
        Get
          Return GetString(_Condition)
        End Get
      End Property

      Public ReadOnly Property StartUpFormId() As Integer
        Get
          Return GetInteger(_StartUpFormId)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper for the LoadByWorkflowId result, exposing WorkflowId, SystemEventId and Condition
    ''' through ordinals.
    ''' </summary>
    Private Class WorkflowSystemEventLoadByWorkflowId
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _WorkflowId As Integer
      Private _SystemEventId As Integer
      Private _Condition As Integer

      Protected Overrides Sub GetOrdinal()
        _WorkflowId = SQLDataReader.GetOrdinal("WorkflowId")
        _SystemEventId = SQLDataReader.GetOrdinal("SystemEventId")
        _Condition = SQLDataReader.GetOrdinal("Condition")
      End Sub

      Public ReadOnly Property WorkflowId() As Integer
        Get
          Return GetInteger(_WorkflowId)
        End Get
      End Property

      Public ReadOnly Property SystemEventId() As Integer
        Get
          Return GetInteger(_SystemEventId)
        End Get
      End Property

      Public ReadOnly Property Condition() As String
        Get
          Return GetString(_Condition)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Same three columns for the LoadByIds result, kept as its own type so its FillProperties
    ''' overload binds to it.
    ''' </summary>
    Private Class WorkflowSystemEventLoadByIds
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _WorkflowId As Integer
      Private _SystemEventId As Integer
      Private _Condition As Integer

      Protected Overrides Sub GetOrdinal()
        _WorkflowId = SQLDataReader.GetOrdinal("WorkflowId")
        _SystemEventId = SQLDataReader.GetOrdinal("SystemEventId")
        _Condition = SQLDataReader.GetOrdinal("Condition")
      End Sub

      Public ReadOnly Property WorkflowId() As Integer
        Get
          Return GetInteger(_WorkflowId)
        End Get
      End Property

      Public ReadOnly Property SystemEventId() As Integer
        Get
          Return GetInteger(_SystemEventId)
        End Get
      End Property

      Public ReadOnly Property Condition() As String
        Get
          Return GetString(_Condition)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Same three columns for the LoadAll result.
    ''' </summary>
    Private Class WorkflowSystemEventLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _WorkflowId As Integer
      Private _SystemEventId As Integer
      Private _Condition As Integer

      Protected Overrides Sub GetOrdinal()
        _WorkflowId = SQLDataReader.GetOrdinal("WorkflowId")
        _SystemEventId = SQLDataReader.GetOrdinal("SystemEventId")
        _Condition = SQLDataReader.GetOrdinal("Condition")
      End Sub

      Public ReadOnly Property WorkflowId() As Integer
        Get
          Return GetInteger(_WorkflowId)
        End Get
      End Property

      Public ReadOnly Property SystemEventId() As Integer
        Get
          Return GetInteger(_SystemEventId)
        End Get
      End Property

      Public ReadOnly Property Condition() As String
        Get
          Return GetString(_Condition)
        End Get
      End Property

    End Class

  End Class

End Namespace
