' Saves and reads one search-log record per (RecordId, TableId) pair through SQL Server stored
' procedures. Save sends every field of the model except LastEdited to dtSearchLog_Save and
' returns the procedure's RETURN value. LoadByObject gets a reader from
' DtSearchLogLoadByObject_DR, wraps it in the nested DtSearchLogLoadByObject class, and copies the
' first row into a new model through FillProperties. Each call opens its own connection from the
' provider's connection string and closes it before returning.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database

Public Class DtSearchLog
  Inherits GartaNia.Fundamentals.Model.Providers.DtSearchLog

  Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.Database.Provider)
    MyBase.New(provider)
  End Sub

  ''' <summary>
  ''' Exposes the base class's Provider as the database provider, which supplies the connection
  ''' string and is handed to every model object created here.
  ''' </summary>
  Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
    Get
      Return Provider
    End Get
  End Property

#Region "PUBLIC METHODS"

  ''' <summary>
  ''' Returns the integer the stored procedure passes back with RETURN, not any row data. Any
  ''' failure is rethrown as a plain Exception with the same message and the original as
  ''' InnerException, and the connection is closed in every case.
  ''' </summary>
  Public Overrides Function Save(ByVal dtSearchLog As Model.dtSearch.DtSearchLog) As Integer
    Dim result As Integer

    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("dtSearchLog_Save", cn)

    Try
      With cm.Parameters
        .Add("@RecordId", SqlDbType.Int).Value = dtSearchLog.RecordId
        ' TableId is an enum; CInt sends its underlying integer.
        .Add("@TableId", SqlDbType.Int).Value = CInt(dtSearchLog.TableId)
        .Add("@DocText", SqlDbType.NVarChar).Value = dtSearchLog.DocText
        .Add("@ImageText", SqlDbType.NVarChar).Value = dtSearchLog.ImageText
        .Add("@DocFields", SqlDbType.NVarChar).Value = dtSearchLog.DocFields
        .Add("@LastError", SqlDbType.NVarChar).Value = dtSearchLog.LastError

        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With

      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()
      ' The ReturnValue parameter is filled only once ExecuteNonQuery has returned, which is why
      ' it is read after the call.
      result = cm.Parameters("@ReturnId").Value
    Catch ex As Exception
      Throw New Exception(ex.Message, ex)
    Finally
      If Not cn Is Nothing Then
        cn.Close()
      End If
    End Try

    Return result
  End Function

  ''' <summary>
  ''' Copies every column of the current reader row into the model, including LastEdited, which Save
  ''' does not send.
  ''' </summary>
  Private Sub FillProperties(ByVal objectData As Model.dtSearch.DtSearchLog, ByVal dr As DtSearchLogLoadByObject)
    objectData.RecordId = dr.RecordId
    objectData.TableId = dr.TableId
    objectData.DocText = dr.DocText
    objectData.ImageText = dr.ImageText
    objectData.DocFields = dr.DocFields
    objectData.LastEdited = dr.LastEdited
    objectData.LastError = dr.LastError
  End Sub

  ''' <summary>
  ''' Returns Nothing when the procedure yields no row; if it yields several, only the first is
  ''' used. Closing the wrapper in Finally also closes the connection, because the reader was opened
  ''' with CommandBehavior.CloseConnection.
  ''' </summary>
  Public Overrides Function LoadByObject(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As Model.dtSearch.DtSearchLog
    Dim result As Model.dtSearch.DtSearchLog = Nothing

    Dim dr As DtSearchLogLoadByObject = Nothing
    Try
      dr = New DtSearchLogLoadByObject(DtSearchLogLoadByObject_DR(recordId, tableId))
      If dr.Read() Then
        result = New Model.dtSearch.DtSearchLog(DatabaseProvider)
        FillProperties(result, dr)
      End If
    Finally
      If Not dr Is Nothing Then
        dr.Close()
      End If
    End Try

    Return result
  End Function


#End Region

#Region "STORED PROCEDURE DtSearchLogLoadByObject"

  ''' <summary>
  ''' Returns an open reader that owns its connection: CommandBehavior.CloseConnection makes closing
  ''' the reader close the connection, so the caller must close it. If ExecuteReader throws, the
  ''' connection is closed here before rethrowing; a failed Open propagates directly.
  ''' </summary>
  Private Function DtSearchLogLoadByObject_DR(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As SqlClient.SqlDataReader
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("dtSearchLog_LoadByObject", cn)

    cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
    cm.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
    cm.CommandType = CommandType.StoredProcedure
    cn.Open()
    Try
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      cn.Close()
      Throw
    End Try
  End Function

  Private Class DtSearchLogLoadByObject
    Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

    ''' <summary>
    ''' Each field holds a column ordinal set by name in GetOrdinal, hence Int32 even where the
    ''' trailing comment gives the column's type as String or DateTime.
    ''' </summary>
    Private _RecordId As Int32 'Int32
    Private _TableId As Int32 'Int32
    Private _DocText As Int32 'String
    Private _ImageText As Int32 'String
    Private _DocFields As Int32 'String
    Private _LastEdited As Int32 'DateTime
    Private _LastError As Int32 'String

    Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
      MyBase.New(dataReader)
    End Sub


    Protected Overrides Sub GetOrdinal()
      _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
      _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
      _DocText = GartaNiaDB.SQLDataReader.GetOrdinal("DocText")
      _ImageText = GartaNiaDB.SQLDataReader.GetOrdinal("ImageText")
      _DocFields = GartaNiaDB.SQLDataReader.GetOrdinal("DocFields")
      _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
      _LastError = GartaNiaDB.SQLDataReader.GetOrdinal("LastError")
    End Sub

    Public ReadOnly Property RecordId() As Int32
      Get
        Return GartaNiaDB.GetInteger(_RecordId)
      End Get
    End Property

    Public ReadOnly Property TableId() As Int32
      Get
        Return GartaNiaDB.GetInteger(_TableId)
      End Get
    End Property

    Public ReadOnly Property DocText() As String
      Get
        Return GartaNiaDB.GetString(_DocText)
      End Get
    End Property

    Public ReadOnly Property ImageText() As String
      Get
        Return GartaNiaDB.GetString(_ImageText)
      End Get
    End Property

    Public ReadOnly Property DocFields() As String
      Get
        Return GartaNiaDB.GetString(_DocFields)
      End Get
    End Property

    Public ReadOnly Property LastEdited() As DateTime
      Get
        Return GartaNiaDB.GetDateTime(_LastEdited)
      End Get
    End Property

    Public ReadOnly Property LastError() As String
      Get
        Return GartaNiaDB.GetString(_LastError)
      End Get
    End Property

  End Class
#End Region

End Class
End Namespace
