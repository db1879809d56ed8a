' Stores and reads dtSearch noise lists through SQL Server stored procedures, one list per table
' id, and starts a reindex for a table. Save, ClearChangedFlag and ReindexByTableId each open
' their own connection, run one procedure and close the connection in Finally. Save and
' ClearChangedFlag return the procedure's integer return value. Reads go through private _DR
' helpers that return an open reader bound to its connection. A nested wrapper class turns the
' reader's columns into typed TableId, NoiseList and IsChanged values, and FillProperties copies
' them onto new model objects.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
   Public Class DtSearchNoiseList
      Inherits GartaNia.Fundamentals.Model.Providers.DtSearchNoiseList

      Public Sub New(provider As Provider)
         MyBase.New(provider)
      End Sub

      ''' <summary>
      ''' Casts the provider passed to the constructor, and every connection string used below comes
      ''' from it; the cast throws InvalidCastException if that provider is not a database Provider.
      ''' </summary>
      Private ReadOnly Property DatabaseProvider As Fundamentals.Model.Providers.Database.Provider
         Get
            Return CType(Me.Provider, Fundamentals.Model.Providers.Database.Provider)
         End Get
      End Property

      ''' <summary>
      ''' Sends the list's TableId and NoiseList text to the save procedure and returns whatever
      ''' integer that procedure returns; the procedure, not this code, decides what that number
      ''' means.
      ''' </summary>
      Public Overrides Function Save(noiseList As Model.dtSearch.DtSearchNoiseList) As Integer
         Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
         Dim cm As New SqlClient.SqlCommand("dtSearchNoiseList_Save", connection)
         Dim result As Integer
         Try
            With cm.Parameters
               .Add("@TableId", SqlDbType.Int).Value = noiseList.TableId
               .Add("@NoiseList", SqlDbType.NVarChar).Value = noiseList.NoiseList
               ' A ReturnValue parameter captures the procedure's RETURN value, which can be read
               ' only after ExecuteNonQuery has completed.
               .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With

            cm.CommandType = CommandType.StoredProcedure
            connection.Open()
            cm.ExecuteNonQuery()
            result = CType(cm.Parameters("@ReturnId").Value, Integer)

         Catch ex As Exception
            ' Every failure is rethrown as a plain Exception with the same message and the
            ' original as InnerException, so callers see only the base exception type.
            Throw New Exception(ex.Message, ex)
         Finally
            ' Close runs on success and on failure alike, so the connection is released even when
            ' the procedure throws.
            If connection IsNot Nothing Then
               connection.Close()
            End If
         End Try

         Return result
      End Function

      ''' <summary>
      ''' Runs the clear-changed procedure for one table; CInt passes the enum as its underlying
      ''' integer.
      ''' </summary>
      Public Overrides Function ClearChangedFlag(tableId As TableId) As Integer
         Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
         Dim cm As New SqlClient.SqlCommand("dtSearchNoiseList_ClearChangedFlag", connection)
         Dim result As Integer
         Try
            With cm.Parameters
               .Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
               .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With

            cm.CommandType = CommandType.StoredProcedure
            connection.Open()
            cm.ExecuteNonQuery()
            result = CType(cm.Parameters("@ReturnId").Value, Integer)

         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         Finally
            If connection IsNot Nothing Then
               connection.Close()
            End If
         End Try

         Return result
      End Function

      ''' <summary>
      ''' Builds one model object per row returned by the load-all procedure; an empty result set
      ''' gives an empty list, not Nothing.
      ''' </summary>
      Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.dtSearch.DtSearchNoiseList)
         Dim result As New GartaNiaObjectList(Of Model.dtSearch.DtSearchNoiseList)
         Dim dr As DtSearchNoiseListLoadAll

         Try
            dr = New DtSearchNoiseListLoadAll(DtSearchNoiseListLoadAll_DR())
            While dr.Read
               Dim objectData As New Model.dtSearch.DtSearchNoiseList(DatabaseProvider)
               FillProperties(objectData, dr)
               result.Add(objectData)
            End While
         Finally
            ' The reader was opened with CommandBehavior.CloseConnection, so its connection stays
            ' open until the reader is closed here; dr is checked because it stays Nothing if the
            ' helper throws.
            If dr IsNot Nothing Then
               dr.Close()
            End If
         End Try

         Return result
      End Function

      ''' <summary>
      ''' Returns Nothing when the procedure gives no row; if several rows come back, only the first
      ''' is used.
      ''' </summary>
      Public Overrides Function LoadByTableId(tableId As TableId) As Model.dtSearch.DtSearchNoiseList
         Dim result As Model.dtSearch.DtSearchNoiseList = Nothing
         Dim dr As DtSearchNoiseListLoadByTableId

         Try
            dr = New DtSearchNoiseListLoadByTableId(DtSearchNoiseListLoadByTableId_DR(CInt(tableId)))
            If dr.Read Then
               result = New Model.dtSearch.DtSearchNoiseList(DatabaseProvider)
               FillProperties(result, dr)
            End If
         Finally
            If dr IsNot Nothing Then
               dr.Close()
            End If
         End Try

         Return result
      End Function

      Private Sub FillProperties(objectData As Model.dtSearch.DtSearchNoiseList, dr As DtSearchNoiseListLoadByTableId)
         ' The integer column is cast back to the TableId enum, and a value with no matching enum
         ' member is still accepted because enum casts do not check range.
         objectData.TableId = CType(dr.TableId, TableId)
         objectData.NoiseList = dr.NoiseList
         objectData.IsChanged = dr.IsChanged
      End Sub

      Private Sub FillProperties(objectData As Model.dtSearch.DtSearchNoiseList, dr As DtSearchNoiseListLoadAll)
         objectData.TableId = CType(dr.TableId, TableId)
         objectData.NoiseList = dr.NoiseList
         objectData.IsChanged = dr.IsChanged
      End Sub

      ''' <summary>
      ''' Returns an open reader and leaves the connection open; the caller must close the reader,
      ''' which closes the connection because of CommandBehavior.CloseConnection.
      ''' </summary>
      Private Function DtSearchNoiseListLoadAll_DR() As SqlClient.SqlDataReader
         Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
         Dim cm As New SqlClient.SqlCommand("dtSearchNoiseList_LoadAll", connection)
         cm.CommandType = CommandType.StoredProcedure
         connection.Open()

         Return cm.ExecuteReader(CommandBehavior.CloseConnection)
      End Function

      Private Function DtSearchNoiseListLoadByTableId_DR(tableId As Integer) As SqlClient.SqlDataReader
         Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
         Dim cm As New SqlClient.SqlCommand("dtSearchNoiseList_LoadByTableId", connection)
         cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
         cm.CommandType = CommandType.StoredProcedure
         connection.Open()

         Return cm.ExecuteReader(CommandBehavior.CloseConnection)
      End Function

      ''' <summary>
      ''' Exposes the current row of the reader as typed properties; the private fields hold column
      ''' ordinals found by name in GetOrdinal, not the row values.
      ''' </summary>
      Private Class DtSearchNoiseListLoadAll
         Inherits Provider.StoredProcedureWrapperBase

         Private _TableId As Integer
         Private _NoiseList As Integer
         Private _IsChanged As Integer

         Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
         End Sub

         Protected Overrides Sub GetOrdinal()
            _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
            _NoiseList = GartaNiaDB.SQLDataReader.GetOrdinal("NoiseList")
            _IsChanged = GartaNiaDB.SQLDataReader.GetOrdinal("IsChanged")
         End Sub

         Public ReadOnly Property TableId As Integer
            Get
               Return GartaNiaDB.GetInteger(_TableId)
            End Get
         End Property

         Public ReadOnly Property NoiseList As String
            Get
               Return GartaNiaDB.GetString(_NoiseList)
            End Get
         End Property

         Public ReadOnly Property IsChanged As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_IsChanged)
            End Get
         End Property
      End Class

      ''' <summary>
      ''' Has the same column layout as DtSearchNoiseListLoadAll, but as a separate type, so each
      ''' procedure's result set gets its own wrapper and its own FillProperties overload.
      ''' </summary>
      Private Class DtSearchNoiseListLoadByTableId
         Inherits Provider.StoredProcedureWrapperBase

         Private _TableId As Integer
         Private _NoiseList As Integer
         Private _IsChanged As Integer

         Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
         End Sub

         Protected Overrides Sub GetOrdinal()
            _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
            _NoiseList = GartaNiaDB.SQLDataReader.GetOrdinal("NoiseList")
            _IsChanged = GartaNiaDB.SQLDataReader.GetOrdinal("IsChanged")
         End Sub

         Public ReadOnly Property TableId As Integer
            Get
               Return GartaNiaDB.GetInteger(_TableId)
            End Get
         End Property

         Public ReadOnly Property NoiseList As String
            Get
               Return GartaNiaDB.GetString(_NoiseList)
            End Get
         End Property

         Public ReadOnly Property IsChanged As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_IsChanged)
            End Get
         End Property
      End Class

      ''' <summary>
      ''' Runs the reindex procedure for one table and waits until it finishes; nothing is returned,
      ''' and errors are rewrapped the same way as in Save.
      ''' </summary>
      Public Overrides Sub ReindexByTableId(tableId As Fundamentals.Enums.TableId)
         Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
         Dim cm As New SqlClient.SqlCommand("dtSearch_ReindexByTableId", connection)
         ' 10 * 60 gives 600 seconds, against the SqlCommand default of 30 seconds.
         cm.CommandTimeout = 10 * 60 ' 10 minutes
         Try
            cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cm.CommandType = CommandType.StoredProcedure
            connection.Open()
            cm.ExecuteNonQuery()
         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         Finally
            If connection IsNot Nothing Then
               connection.Close()
            End If
         End Try
      End Sub
   End Class
End Namespace
