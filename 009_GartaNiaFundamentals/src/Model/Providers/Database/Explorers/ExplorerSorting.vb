' Saves, loads and deletes a column sort setting for explorer records through SQL Server stored
' procedures. Save and Load send DatabaseProvider.UserId rather than any user id on the model, so
' the setting is read and written for the provider's current user. The sort direction travels as a
' bit: False for ascending, True for descending. Save converts it on the way out and
' FillProperties converts it back. Load reads through the nested ExplorerSorting_Load reader,
' which ExplorerSorting_Load_DR opens and which owns its connection until closed.
Imports System.ComponentModel
Imports Microsoft.Data.SqlClient
Imports CommonClasses.GartaNiaDB
Imports ExplorerSortingItem = GartaNia.Fundamentals.Model.Explorers.ExplorerSorting

Namespace Model.Providers.Database.Explorers
  Public Class ExplorerSorting
    Inherits Providers.Explorers.ExplorerSorting

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider As Provider
      Get

        Return CType(Provider, Provider)

      End Get
    End Property

    ''' <summary>
    ''' Removes one row by id. Exceptions from Open or ExecuteNonQuery propagate unwrapped, and the
    ''' Finally disposes the command as well as closing the connection.
    ''' </summary>
    Public Overrides Sub Delete(ByVal id As Integer)

      ' Get a SqlConnection to the provider's connection string
      Dim myConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)

      ' Create the command object using the stored procedure and the connection
      Dim myCommand As SqlCommand = New SqlCommand("ExplorerSorting_DeleteById", myConnection)

      ' Set the command to stored procedure type
      myCommand.CommandType = CommandType.StoredProcedure

      ' Create and add the parameters to prevent sql injection attacks
      myCommand.Parameters.Add("@Id", SqlDbType.Int).Value = id

      Try
        ' Open the connection to the database
        myConnection.Open()

        ' Execute the command
        myCommand.ExecuteNonQuery()
      Finally
        ' Close the connection
        myConnection.Close()
        myCommand.Dispose()
      End Try

    End Sub

    ''' <summary>
    ''' Writes the setting and returns its id. The user id comes from DatabaseProvider.UserId, so
    ''' the model's own UserId property plays no part here.
    ''' </summary>
    Public Overrides Function Save(ByVal explorerSorting As ExplorerSortingItem) As Integer

      ' Get a SqlConnection to the provider's connection string
      Dim myConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)

      ' Create the command object using the stored procedure and the connection
      Dim myCommand As SqlCommand = New SqlCommand("ExplorerSorting_Save", myConnection)

      ' Set the command to stored procedure type
      myCommand.CommandType = CommandType.StoredProcedure

      ' Create and add the parameters to prevent sql injection attacks
      With myCommand.Parameters
        .Add("@ExplorerSortingId", SqlDbType.Int).Value = explorerSorting.ExplorerSortingId
        .Add("@RecordId", SqlDbType.Int).Value = explorerSorting.RecordId
        .Add("@NodeType", SqlDbType.Int).Value = CType(explorerSorting.NodeType, Integer)
        .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        .Add("@Column", SqlDbType.NVarChar, 200).Value = explorerSorting.Column
        ' The bit is True for anything other than Ascending: Descending goes out as 1 and
        ' Ascending as 0, which FillProperties reverses.
        .Add("@Direction", SqlDbType.Bit).Value = (explorerSorting.Direction <> ListSortDirection.Ascending)
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With

      Try
        ' Open the connection to the database
        myConnection.Open()

        ' Execute the command
        myCommand.ExecuteNonQuery()
      Finally
        ' Close the connection
        myConnection.Close()
      End Try

      ' If the explorerSorting id is changed then update the object with the new id
      Dim idReturned As Integer = CInt(myCommand.Parameters("@ReturnId").Value)
      ' The return value was set when ExecuteNonQuery finished, so it is still readable after the
      ' close. A setting saved with ExplorerSortingId 0 that comes back as, say, 57 gets 57
      ' written onto the caller's object.
      If explorerSorting.ExplorerSortingId <> idReturned Then
        explorerSorting.ExplorerSortingId = idReturned
      End If

      ' This line is reached only if execution succeeded, because an exception leaves the method
      ' through the Finally above.
      myConnection.Dispose()

      Return explorerSorting.ExplorerSortingId

    End Function

    ''' <summary>
    ''' Returns Nothing when the procedure yields no row. Only the first row is read, so any further
    ''' rows are ignored.
    ''' </summary>
    Public Overrides Function Load(ByVal recordId As Integer, ByVal nodeType As Enums.NodeType) As ExplorerSortingItem

      Dim myObject As ExplorerSortingItem = Nothing
      Dim dr As ExplorerSorting_Load = Nothing
      Try
        ' If the helper throws, dr stays Nothing and the helper has already closed its connection,
        ' hence the Nothing check in Finally.
        dr = New ExplorerSorting_Load(ExplorerSorting_Load_DR(recordId, nodeType))
        If dr.Read() Then

          myObject = New ExplorerSortingItem(DatabaseProvider)

          'Fill Properties
          FillProperties(myObject, dr)

        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return myObject

    End Function

    ''' <summary>
    ''' NodeType is cast to Enums.NodeType without validation. A True Direction bit becomes
    ''' Descending and False becomes Ascending, mirroring the conversion in Save.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As ExplorerSortingItem, ByVal dr As ExplorerSorting_Load)

      With ObjectData
        .ExplorerSortingId = dr.ExplorerSortingId
        .RecordId = dr.RecordId
        .NodeType = CType(dr.NodeType, Enums.NodeType)
        .Column = dr.Column
        .UserId = dr.UserId
        If dr.Direction Then
          .Direction = ListSortDirection.Descending
        Else
          .Direction = ListSortDirection.Ascending
        End If
      End With

    End Sub

    ''' <summary>
    ''' The returned reader owns this connection through CloseConnection, so whoever closes the
    ''' reader releases it. The Catch closes the connection itself when ExecuteReader fails and no
    ''' reader exists.
    ''' </summary>
    Private Function ExplorerSorting_Load_DR(recordId As Integer, nodeType As Enums.NodeType) As SqlDataReader

      Dim myConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As SqlCommand = New SqlCommand("ExplorerSorting_Load", myConnection)
      myCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      myCommand.Parameters.Add("@NodeType", SqlDbType.Int).Value = CInt(nodeType)
      myCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      myCommand.CommandType = CommandType.StoredProcedure
      myConnection.Open()
      Try
        Return myCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        myConnection.Close()
        Throw
      End Try

    End Function

    ''' <summary>
    ''' Ordinal cache for one row of ExplorerSorting_Load. Each field holds a column position
    ''' resolved by name in GetOrdinal, and a missing column makes SqlDataReader.GetOrdinal throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Class ExplorerSorting_Load
      Inherits Provider.StoredProcedureWrapperBase

      Private _ExplorerSortingId As Integer
      Private _RecordId As Integer
      Private _NodeType As Integer
      Private _UserId As Integer
      Private _Column As Integer
      Private _Direction As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _ExplorerSortingId = SQLDataReader.GetOrdinal("ExplorerSortingId")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _NodeType = SQLDataReader.GetOrdinal("NodeType")
        _UserId = SQLDataReader.GetOrdinal("UserId")
        _Column = SQLDataReader.GetOrdinal("Column")
        _Direction = SQLDataReader.GetOrdinal("Direction")
      End Sub

      Public ReadOnly Property ExplorerSortingId As Integer
        Get
          Return GetInteger(_ExplorerSortingId)
        End Get
      End Property

      Public ReadOnly Property RecordId As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property

      Public ReadOnly Property NodeType As Integer
        Get
          Return GetInteger(_NodeType)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property Column As String
        Get
          Return GetString(_Column)
        End Get
      End Property

      ''' <summary>
      ''' Raw bit from the row; FillProperties turns it into a ListSortDirection.
      ''' </summary>
      Public ReadOnly Property Direction As Boolean
        Get
          Return GetBoolean(_Direction)
        End Get
      End Property

    End Class
  End Class
End Namespace
