' Loads and saves diagnostic event entries through SQL Server stored procedures for the database
' provider. LoadAll gets a reader from EventEntryLoadAll_DR and wraps it in the nested
' EventEntryLoadAll class, which maps column names to typed properties. FillProperties then copies
' each row into a new Model.Diagnostics.EventEntry. Save opens its own connection, binds the
' entry's fields as parameters and runs the save procedure without reading any rows. Every call
' opens and closes its own connection, so no connection is kept between calls.
Imports GartaNia.Fundamentals.Model.Diagnostics
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database

  Public Class EventEntry
    Inherits Model.Providers.EventEntry

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns an empty list, not Nothing, when the procedure yields no rows; each row becomes a
    ''' separate object bound to the same database provider.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Diagnostics.EventEntry)
      Dim rv As New GartaNiaObjectList(Of Model.Diagnostics.EventEntry)
      Dim dr As EventEntryLoadAll = Nothing
      Try
        ' The reader was opened with CommandBehavior.CloseConnection, which ties the connection to
        ' the reader's lifetime, so the wrapper must be closed in the Finally block even if
        ' filling a row throws.
        dr = New EventEntryLoadAll(EventEntryLoadAll_DR())
        While dr.Read
          Dim objectData As New Model.Diagnostics.EventEntry(DatabaseProvider)
          FillProperties(objectData, dr)
          rv.Add(objectData)
        End While
      Finally
        If dr Is Nothing = False Then
          dr.Close()
        End If
      End Try
      Return rv
    End Function

    Public Overrides Sub Reload()
      ' Do nothing, using stored procedures for each of the database calls
    End Sub

    Public Overrides Sub Save(eventEntry As Model.Diagnostics.EventEntry)
      Const SP As String = "DiagnosticsEventEntry_Save"
      Dim cn As SqlClient.SqlConnection

      ' The connection is created outside Try so the Finally block can always reach it; closing a
      ' connection that never opened does not throw.
      cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

      Try
        Dim cm As New SqlClient.SqlCommand(SP, cn)
        If cm Is Nothing = False Then
          With eventEntry
            cm.Parameters.Add("@EventEntryId", SqlDbType.Int).Value = .EventEntryId
            cm.Parameters.Add("@EventSource", SqlDbType.Int).Value = .EventSource
            cm.Parameters.Add("@EventType", SqlDbType.Int).Value = .EventType
            ' Name and Message are bound as NVarChar with sizes 50 and 1000.
            cm.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = .Name
            cm.Parameters.Add("@Message", SqlDbType.NVarChar, 1000).Value = .Message
          End With
          cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
          ' StoredProcedure makes the command text a procedure name, with the parameters bound by
          ' name.
          cm.CommandType = CommandType.StoredProcedure
          cn.Open()
          cm.ExecuteNonQuery()
        End If
      Finally
        cn.Close()
      End Try
    End Sub

#Region " Fill Properties Routines "
    ''' <summary>
    ''' Narrows the base class's Provider to the database Provider so ConnectionString is reachable;
    ''' DirectCast throws InvalidCastException if a different provider type was supplied.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' Copies every column of the current row into the entry, including Created and LastFound,
    ''' which Save does not send as parameters.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As Model.Diagnostics.EventEntry, dr As EventEntryLoadAll)
      With objectData
        .EventEntryId = dr.EventEntryId
        .EventSource = dr.EventSource
        .EventType = dr.EventType
        .Name = dr.Name
        .Message = dr.Message
        .Created = dr.Created
        .LastFound = dr.LastFound
      End With
    End Sub

#End Region

#Region " Stored Procedure Wrappers "
    ''' <summary>
    ''' Opens a connection and returns a live reader over the select-all procedure; the caller owns
    ''' the reader, and closing it also closes the connection.
    ''' </summary>
    Private Function EventEntryLoadAll_DR() As SqlClient.SqlDataReader
      Const SP As String = "DiagnosticsEventEntry_SelectAll"
      Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(SP, cn)
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function
#End Region

#Region " Stored Procedure Definitions "
    ''' <summary>
    ''' Typed view over the select-all reader: GetOrdinal resolves the column positions by name, and
    ''' each read-only property reads the current row at that cached index.
    ''' </summary>
    Private Class EventEntryLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each of these fields holds a column position, not a row value.
      ''' </summary>
      Private _EventEntryId As Integer
      Private _EventSource As Integer
      Private _EventType As Integer
      Private _Name As Integer
      Private _Message As Integer
      Private _Created As Integer
      Private _LastFound As Integer

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the result lacks any of these
      ''' column names, so renaming a column in the procedure means changing the string here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _EventEntryId = SQLDataReader.GetOrdinal("EventEntryId")
        _EventSource = SQLDataReader.GetOrdinal("EventSource")
        _EventType = SQLDataReader.GetOrdinal("EventType")
        _Name = SQLDataReader.GetOrdinal("Name")
        _Message = SQLDataReader.GetOrdinal("Message")
        _Created = SQLDataReader.GetOrdinal("Created")
        _LastFound = SQLDataReader.GetOrdinal("LastFound")
      End Sub

      Public ReadOnly Property EventEntryId As Integer
        Get
          EventEntryId = GetInteger(_EventEntryId)
        End Get
      End Property

      Public ReadOnly Property EventSource As Integer
        Get
          EventSource = GetInteger(_EventSource)
        End Get
      End Property

      Public ReadOnly Property EventType As Integer
        Get
          EventType = GetInteger(_EventType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Name = GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Message As String
        Get
          Message = GetString(_Message)
        End Get
      End Property

      Public ReadOnly Property Created As Date
        Get
          Created = GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property LastFound As Date
        Get
          LastFound = GetDateTime(_LastFound)
        End Get
      End Property

    End Class
#End Region

  End Class

End Namespace
