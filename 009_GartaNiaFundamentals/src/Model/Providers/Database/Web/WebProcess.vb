' Stores and loads web process records in SQL Server through stored procedures, overriding the
' base web process provider. Each method opens its own connection from the database provider's
' connection string. Save sends the record and reads the id back from the procedure's return
' value. LoadById runs a reader whose connection closes with it, wraps the reader in a nested
' class that resolves column ordinals, and copies the row into a new model object. Audit fields
' are stamped with the current UTC time and the provider's user id, depending on whether the
' record is new.
Imports Microsoft.Data
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Database.Web
Public Class WebProcess
  Inherits Providers.Web.WebProcess

#Region " Constructors "
  Public Sub New(provider As Database.Provider)
    MyBase.New(provider)
  End Sub
#End Region

#Region " Properties "
  ''' <summary>
  ''' The constructor only accepts a Database.Provider, so this cast to reach ConnectionString and
  ''' UserId matches what was passed to the base.
  ''' </summary>
  Private ReadOnly Property DatabaseProvider As Provider
    Get
      Return CType(Provider, Provider)
    End Get
  End Property
#End Region

#Region " Methods "

#Region "CRUD"
  Public Overrides Sub Delete(webProcessId As Integer)
    Using cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Using cm As New SqlClient.SqlCommand("WebProcess_Delete", cn)
        cm.Parameters.Add("@WebProcessId", SqlDbType.Int).Value = webProcessId
        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        cm.ExecuteNonQuery()
        cn.Close()
      End Using
    End Using
  End Sub

  ''' <summary>
  ''' Takes no parameters; which rows count as obsolete is decided entirely inside the stored
  ''' procedure.
  ''' </summary>
  Public Overrides Sub DeleteObsoleteWebProcesses()
    Using cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Using cm As New SqlClient.SqlCommand("WebProcess_DeleteObsoleteRecords", cn)
        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        cm.ExecuteNonQuery()
        cn.Close()
      End Using
    End Using
  End Sub

  Public Overrides Function Save(webProcess As Model.Web.WebProcess) As Integer
    Using cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Using cm As New SqlClient.SqlCommand("WebProcess_Save", cn)
        With cm.Parameters
          .Add("@WebProcessId", SqlDbType.Int).Value = webProcess.WebProcessId
          .Add("@State", SqlDbType.Int).Value = webProcess.State
          ' Illegal XML characters are stripped so the string can be sent as an Xml-typed
          ' parameter.
          .Add("@Data", SqlDbType.Xml).Value = StringHelperFunctions.String.RemoveIllegalXMLChars(webProcess.Data)
          ' An id of 0 marks a new record: Created gets the current UTC time and CreatedBy the
          ' provider's user id, while LastEdited and LastEditedBy keep the object's values. For an
          ' existing id, e.g. 42, Created and CreatedBy pass through and the two LastEdited fields
          ' are stamped instead.
          .Add("@Created", SqlDbType.DateTime).Value = If(webProcess.WebProcessId = 0, Date.UtcNow, Functions.DateTime.GetSqlDateOrDBNull(webProcess.Created))
          .Add("@CreatedBy", SqlDbType.Int).Value = If(webProcess.WebProcessId = 0, DatabaseProvider.UserId, webProcess.CreatedBy)
          .Add("@LastEdited", SqlDbType.DateTime).Value = If(webProcess.WebProcessId = 0, Functions.DateTime.GetSqlDateOrDBNull(webProcess.LastEdited), Date.UtcNow)
          .Add("@LastEditedBy", SqlDbType.Int).Value = If(webProcess.WebProcessId = 0, webProcess.LastEditedBy, DatabaseProvider.UserId)
          ' Receives the procedure's return value, which becomes the record's id.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        cm.ExecuteNonQuery()
        cn.Close()
        ' A ReturnValue parameter is only filled after execution, so it is read here and written
        ' back so a new object learns its generated id.
        webProcess.WebProcessId = CInt(cm.Parameters("@ReturnId").Value)
        cn.Dispose()
        Return webProcess.WebProcessId
      End Using
    End Using
  End Function

  ''' <summary>
  ''' Returns Nothing when no row matches, since ObjectData is only assigned after a successful
  ''' Read; only the first row is used.
  ''' </summary>
  Public Overrides Function LoadById(webProcessId As Integer) As Model.Web.WebProcess
    Dim ObjectData As Model.Web.WebProcess
    Dim dr As WebProcessLoadById
    Try
      dr = New WebProcessLoadById(WebProcessLoadById_DR(webProcessId))
      If dr.Read Then
        ObjectData = New Model.Web.WebProcess(DatabaseProvider)
        FillProperties(ObjectData, dr)
      End If
    Finally
      ' dr stays Nothing if opening the reader throws, so it is checked before closing.
      If dr IsNot Nothing Then
        dr.Close()
      End If
    End Try
    Return ObjectData
  End Function

  Private Sub FillProperties(ObjectData As Model.Web.WebProcess, dr As WebProcessLoadById)
    ObjectData.WebProcessId = dr.WebProcessId
    ' The stored integer is cast to ProcessState without a range check.
    ObjectData.State = CType(dr.State, Model.Web.WebProcess.ProcessState)
    ObjectData.Data = dr.Data
    ObjectData.Created = dr.Created
    ObjectData.CreatedBy = dr.CreatedBy
    ObjectData.LastEdited = dr.LastEdited
    ObjectData.LastEditedBy = dr.LastEditedBy
  End Sub

  Private Function WebProcessLoadById_DR(webProcessId As Integer) As SqlClient.SqlDataReader
    ' Connection and command are not in Using blocks because the reader must outlive this method.
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("WebProcess_LoadById", cn)
    cm.CommandType = CommandType.StoredProcedure
    With cm.Parameters
      .Add("@WebProcessId", SqlDbType.Int).Value = webProcessId
    End With
    cn.Open()
    ' CloseConnection ties the connection's lifetime to the reader, so closing the reader in
    ' LoadById also releases the connection.
    Return cm.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  ''' <summary>
  ''' Typed view over the reader: the private fields hold column ordinals, and each property reads
  ''' the current row through GartaNiaDB by that ordinal.
  ''' </summary>
  Private Class WebProcessLoadById
    Inherits Provider.StoredProcedureWrapperBase

    Public ReadOnly Property WebProcessId As Integer
      Get
        Return GartaNiaDB.GetInteger(_WebProcessId)
      End Get
    End Property
    Private _WebProcessId As Integer

    Public ReadOnly Property State As Integer
      Get
        Return GartaNiaDB.GetInteger(_State)
      End Get
    End Property
    Private _State As Integer

    Public ReadOnly Property Data As String
      Get
        Return GartaNiaDB.GetString(_Data)
      End Get
    End Property
    Private _Data As Integer

    Public ReadOnly Property Created As Date
      Get
        Return GartaNiaDB.GetDateTime(_Created)
      End Get
    End Property
    Private _Created As Integer

    Public ReadOnly Property CreatedBy As Integer
      Get
        Return GartaNiaDB.GetInteger(_CreatedBy)
      End Get
    End Property
    Private _CreatedBy As Integer

    Public ReadOnly Property LastEdited As Date
      Get
        Return GartaNiaDB.GetDateTime(_LastEdited)
      End Get
    End Property
    Private _LastEdited As Integer

    Public ReadOnly Property LastEditedBy As Integer
      Get
        Return GartaNiaDB.GetInteger(_LastEditedBy)
      End Get
    End Property
    Private _LastEditedBy As Integer

    Public Sub New(dataReader As SqlClient.SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' Ordinals are resolved by column name, so the procedure's result set must contain all seven
    ''' named columns.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _WebProcessId = GartaNiaDB.SQLDataReader.GetOrdinal("WebProcessId")
      _State = GartaNiaDB.SQLDataReader.GetOrdinal("State")
      _Data = GartaNiaDB.SQLDataReader.GetOrdinal("Data")
      _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
      _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
      _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
    End Sub

  End Class

#End Region

#End Region

End Class
End Namespace
