' Stores webhook definitions through SQL Server stored procedures and rebuilds webhook model
' objects from their result sets. Delete, save and name validation each open a connection, run one
' procedure with ExecuteNonQuery, and close the connection in a Finally block, reading the
' procedure's return value where a result is needed. Each load goes through a private helper that
' opens a connection and returns a SqlDataReader created with CommandBehavior.CloseConnection. The
' loader wraps that reader in a nested class that resolves column positions, then copies every row
' into a model object through the FillProperties overload that matches the wrapper.
Imports Microsoft.Data.SqlClient

Imports GartaNia.Fundamentals.Model.WebHook
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database.WebHook
  ''' <summary>
  ''' Database implementation of the webhook provider operations. Every method builds its connection
  ''' from the connection string of the Database.Provider given to the constructor.
  ''' </summary>
  Public Class WebHook
    Inherits GartaNia.Fundamentals.Model.Providers.WebHook.WebHook

#Region "Common Code"

    Public Sub New(ByVal provider As Database.Provider)

      MyBase.New(provider)

    End Sub

    ''' <summary>
    ''' Narrows the base Provider back to the Database.Provider type that the constructor requires,
    ''' so that ConnectionString is reachable.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Database.Provider

      Get
        Return DirectCast(Me.Provider, Database.Provider)
      End Get

    End Property

#End Region

#Region "Delete"

    ''' <summary>
    ''' Runs WebHook_Delete with the id. Nothing is read back, so the caller learns neither whether
    ''' a row existed nor how many rows were removed.
    ''' </summary>
    Public Overrides Sub Delete(ByVal webHookId As Integer)

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebHook_Delete", cn)

      cm.CommandType = CommandType.StoredProcedure

      cm.Parameters.Add("@Id", SqlDbType.Int).Value = webHookId

      ' Close and Dispose sit in Finally, so the connection is released even when Open or
      ' ExecuteNonQuery throws. The exception still reaches the caller.
      Try
        cn.Open()
        cm.ExecuteNonQuery()
      Finally
        cn.Close()
        cn.Dispose()
      End Try

    End Sub

#End Region

#Region "Save"

    ''' <summary>
    ''' Sends every editable field of the webhook to WebHook_Save and returns the integer the
    ''' procedure RETURNs. If the procedure ends without an explicit RETURN, SQL Server reports 0,
    ''' and that 0 is what the caller gets.
    ''' </summary>
    Public Overrides Function Save(ByVal webhook As GartaNia.Fundamentals.Model.WebHook.WebHook) As Integer

      Dim newId As Integer = 0
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebHook_Save", cn)

      cm.CommandType = CommandType.StoredProcedure

      Try
        With webhook
          cm.Parameters.Add("@Id", SqlDbType.Int).Value = .WebHookId
          ' Name, Url and Description are declared with sizes 100, 2000 and 500. SqlClient cuts
          ' longer input values to those lengths before sending.
          cm.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = .Name
          cm.Parameters.Add("@TableId", SqlDbType.Int).Value = .TableId
          cm.Parameters.Add("@EventType", SqlDbType.Int).Value = .EventTypeId
          ' Type goes out as an Xml parameter, so the string must be well-formed XML or the server
          ' rejects the call.
          cm.Parameters.Add("@Type", SqlDbType.Xml).Value = .Type
          cm.Parameters.Add("@Url", SqlDbType.NVarChar, 2000).Value = .Url
          cm.Parameters.Add("@Description", SqlDbType.NVarChar, 500).Value = .Description
          cm.Parameters.Add("@Enabled", SqlDbType.Bit).Value = .Enabled
        End With

        ' Return value
        cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        ' All parameters, including the return-value slot, must be added before execution, because
        ' the call reads them only once it runs.
        cn.Open()
        cm.ExecuteNonQuery()
        ' The return-value parameter is filled only after ExecuteNonQuery completes.
        ' Convert.ToInt32 turns the boxed result into the id handed back.
        newId = System.Convert.ToInt32(cm.Parameters("@ReturnId").Value)
      Finally
        cn.Close()
        cn.Dispose()
      End Try

      Return newId

    End Function

#End Region

#Region "IsValidName"

    ''' <summary>
    ''' Asks WebHook_IsValidName about a candidate name, passing the webhook id with it. The verdict
    ''' is the procedure's integer return value, not a result set.
    ''' </summary>
    Public Overrides Function IsValidName(ByVal name As String, ByVal webHookId As Integer) As Boolean

      Dim isValid As Boolean = False
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebHook_IsValidName", cn)

      cm.CommandType = CommandType.StoredProcedure
      cm.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = name
      cm.Parameters.Add("@WebHookId", SqlDbType.Int).Value = webHookId

      ' Return value
      cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      Try
        cn.Open()
        cm.ExecuteNonQuery()
        ' The Integer-to-Boolean conversion maps a return of 0 to False and any nonzero value to
        ' True. For example, RETURN 1 yields True.
        isValid = CType(cm.Parameters("@ReturnId").Value, Boolean)
      Finally
        cn.Close()
        cn.Dispose()
      End Try

      Return isValid

    End Function

#End Region

#Region "LoadAll"

    ''' <summary>
    ''' Returns one model object per row of WebHook_LoadAll, in the order the procedure yields them.
    ''' An empty result set produces an empty list rather than Nothing.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHook)

      Dim coll As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHook)

      Dim dr As WebHookLoadAll

      Try

        dr = New WebHookLoadAll(WebHookLoadAll_DR())
        While dr.Read()
          ' Each row becomes a new webhook bound to the same DatabaseProvider, so objects built
          ' here can call back into this provider.
          Dim objectData As New GartaNia.Fundamentals.Model.WebHook.WebHook(DatabaseProvider)
          FillProperties(objectData, dr)
          coll.Add(objectData)

        End While
      Finally
        ' The wrapper is the only handle kept to the reader. The reader was opened with
        ' CloseConnection, so closing it also ends the connection opened in WebHookLoadAll_DR.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try
      Return coll
    End Function

    ''' <summary>
    ''' Opens a connection and hands its ownership to the returned reader. The connection stays open
    ''' until whoever receives the reader closes it.
    ''' </summary>
    Private Function WebHookLoadAll_DR() As SqlDataReader

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebHook_LoadAll", cn)
      cm.CommandType = CommandType.StoredProcedure

      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region

#Region "LoadById"

    ''' <summary>
    ''' Returns the webhook for the given id, or Nothing when the procedure yields no row. Only the
    ''' first row is read, so any further rows are ignored.
    ''' </summary>
    Public Overrides Function LoadById(ByVal webHookId As Integer) As GartaNia.Fundamentals.Model.WebHook.WebHook

      Dim objectData As GartaNia.Fundamentals.Model.WebHook.WebHook = Nothing
      Dim dr As WebHookLoadById

      Try

        dr = New WebHookLoadById(WebHookLoadById_DR(webHookId))
        If dr.Read() Then
          objectData = New GartaNia.Fundamentals.Model.WebHook.WebHook(DatabaseProvider)
          FillProperties(objectData, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try
      Return objectData
    End Function

    ''' <summary>
    ''' Same pattern as the other reader helpers: the open connection is tied to the returned reader
    ''' through CloseConnection.
    ''' </summary>
    Private Function WebHookLoadById_DR(ByVal webHookId As Integer) As SqlDataReader

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebHook_LoadById", cn) With {
        .CommandType = CommandType.StoredProcedure
      }

      cm.Parameters.Add("@WebhookId", SqlDbType.Int).Value = webHookId

      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region

#Region "LoadByTableIdListIDs"

    ''' <summary>
    ''' Loads the webhooks named by a list of record ids for one table and returns them in a list.
    ''' Only the id and the name come from the database; TableId is copied from the argument.
    ''' </summary>
    Public Overrides Function LoadByTableIdListIDs(idList As String, tableId As Enums.TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHook)
      Dim coll As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHook)
      Dim dr As SqlDataReader = Nothing
      Dim webhookDR As WebHookLoadByTableIdListIDs = Nothing
      ' Any error propagates to the caller, so a partial or empty list is never returned in place
      ' of a failure.
      Try
        dr = WebHookLoadByTableIdListIDs_DR(idList, tableId)

        ' With no rows, the method returns at once. Finally still runs, and because webhookDR is
        ' still Nothing, it closes the raw reader directly.
        If dr.HasRows = False Then
          Return coll
        End If

        webhookDR = New WebHookLoadByTableIdListIDs(dr)

        While webhookDR.Read()
          ' Objects here come from the Create factory rather than New, unlike the other loaders.
          Dim objectData As GartaNia.Fundamentals.Model.WebHook.WebHook = GartaNia.Fundamentals.Model.WebHook.WebHook.Create(DatabaseProvider)
          ' The procedure's rows carry no table column, so the table passed in is assigned before
          ' the name and id are filled.
          objectData.TableId = tableId
          FillProperties(objectData, webhookDR)
          coll.Add(objectData)
        End While

      Finally
        ' Exactly one close happens. The wrapper is closed if it was built; otherwise the raw
        ' reader is closed if it was opened and is still open.
        If webhookDR IsNot Nothing Then
          webhookDR.Close()
        ElseIf dr IsNot Nothing AndAlso Not dr.IsClosed Then
          dr.Close()
        End If
      End Try

      Return coll
    End Function

    ''' <summary>
    ''' Calls WebHook_LoadByMultipleRecordIDList with the whole id list as one string. How the list
    ''' is split is left to the procedure.
    ''' </summary>
    Private Function WebHookLoadByTableIdListIDs_DR(idList As String, tableId As Enums.TableId) As SqlDataReader

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebHook_LoadByMultipleRecordIDList", cn)

      cm.Parameters.Add("@IDList", SqlDbType.NVarChar).Value = idList
      ' The TableId enum value is sent as its underlying integer.
      cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      cm.CommandType = CommandType.StoredProcedure

      cn.Open()

      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region

#Region "LoadAllHomogeneous"

    ''' <summary>
    ''' Returns the webhooks matching the given table, event type and type id, as filtered by
    ''' WebHook_LoadAllHomogeneous. No rows gives an empty list.
    ''' </summary>
    Public Overrides Function LoadAllHomogeneous(tableId As Enums.TableId, eventType As WebHookEventType, typeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHook)

      Dim coll As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHook)

      Dim dr As WebHookLoadAllHomogeneous

      Try

        dr = New WebHookLoadAllHomogeneous(WebHookLoadAllHomogeneous_DR(tableId, eventType, typeId))
        While dr.Read()
          Dim objectData As New GartaNia.Fundamentals.Model.WebHook.WebHook(DatabaseProvider)
          FillProperties(objectData, dr)
          coll.Add(objectData)

        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try
      Return coll
    End Function

    ''' <summary>
    ''' Sends the three filters as integers, with the enum arguments passing their underlying
    ''' values, and returns a reader that owns its connection.
    ''' </summary>
    Private Function WebHookLoadAllHomogeneous_DR(tableId As Enums.TableId, eventType As WebHookEventType, typeId As Integer) As SqlDataReader

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebHook_LoadAllHomogeneous", cn) With {
        .CommandType = CommandType.StoredProcedure
      }

      cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      cm.Parameters.Add("@EventType", SqlDbType.Int).Value = eventType
      cm.Parameters.Add("@TypeId", SqlDbType.Int).Value = typeId

      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region

#Region "FillProperties"

    ''' <summary>
    ''' The FillProperties overloads are chosen at compile time by wrapper type. This overload, used
    ''' by LoadAll, is the only one that also copies TypeDisplayName; the other loaders leave it
    ''' unset.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.WebHook.WebHook,
                               ByVal dr As WebHookLoadAll)

      objectData.WebHookId = dr.WebHookId
      objectData.Name = dr.Name
      objectData.Enabled = dr.Enabled
      objectData.TableId = dr.TableId
      objectData.EventTypeId = dr.EventTypeId
      objectData.Type = dr.Type
      objectData.TypeDisplayName = dr.TypeDisplayName
      objectData.Url = dr.Url
      objectData.Description = dr.Description

    End Sub

    ''' <summary>
    ''' Copies the eight columns that WebHookLoadAllHomogeneous exposes from the current row into
    ''' the model object.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.WebHook.WebHook,
                               ByVal dr As WebHookLoadAllHomogeneous)

      objectData.WebHookId = dr.WebHookId
      objectData.Name = dr.Name
      objectData.Enabled = dr.Enabled
      objectData.TableId = dr.TableId
      objectData.EventTypeId = dr.EventTypeId
      objectData.Type = dr.Type
      objectData.Url = dr.Url
      objectData.Description = dr.Description

    End Sub

    ''' <summary>
    ''' Same column set as the homogeneous overload, fed from the LoadById wrapper.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.WebHook.WebHook,
                               ByVal dr As WebHookLoadById)

      objectData.WebHookId = dr.WebHookId
      objectData.Name = dr.Name
      objectData.Enabled = dr.Enabled
      objectData.TableId = dr.TableId
      objectData.EventTypeId = dr.EventTypeId
      objectData.Type = dr.Type
      objectData.Url = dr.Url
      objectData.Description = dr.Description

    End Sub

    ''' <summary>
    ''' Copies only WebHookId and Name, the two columns this wrapper resolves. The object is never
    ''' replaced, so ByRef has no effect on the caller's variable.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.WebHook.WebHook, dr As WebHookLoadByTableIdListIDs)
      With objectData
        .WebHookId = dr.WebHookId
        .Name = dr.Name
      End With
    End Sub

#End Region
    ''' <summary>
    ''' Typed view over the WebHook_LoadAll result set. It caches each column's position and reads
    ''' values through the GartaNiaDB helpers at those positions.
    ''' </summary>
    Private Class WebHookLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves column names to ordinals once, so each property read uses a stored position. Two
      ''' names differ from the property names: column "EventType" feeds EventTypeId and "URL" feeds
      ''' Url. If any named column is missing, GetOrdinal throws instead of returning a position.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WebHookId = GartaNiaDB.SQLDataReader.GetOrdinal("WebHookId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Enabled = GartaNiaDB.SQLDataReader.GetOrdinal("Enabled")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _EventTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EventType")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        ' TypeDisplayName is resolved only in this wrapper, which makes LoadAll the only path that
        ' fills it.
        _TypeDisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeDisplayName")
        _Url = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
      End Sub

      ''' <summary>
      ''' Each underscore field holds a column ordinal, not a row value. The matching property reads
      ''' the current row at that ordinal.
      ''' </summary>
      Private _WebHookId As Integer
      Public ReadOnly Property WebHookId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebHookId)
        End Get
      End Property
      Private _Name As Integer
      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property
      Private _Enabled As Integer
      Public ReadOnly Property Enabled() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Enabled)
        End Get
      End Property
      Private _TableId As Integer
      Public ReadOnly Property TableId() As Enums.TableId
        Get
          ' The integer is cast to the enum without checking that it names a defined member, so an
          ' unknown id passes through as a bare number.
          Return CType(GartaNiaDB.GetInteger(_TableId), Enums.TableId)
        End Get
      End Property
      Private _EventTypeId As Integer
      Public ReadOnly Property EventTypeId() As WebHookEventType
        Get
          ' Same unchecked cast, from the EventType column to WebHookEventType.
          Return CType(GartaNiaDB.GetInteger(_EventTypeId), WebHookEventType)
        End Get
      End Property
      Private _Type As Integer
      Public ReadOnly Property Type() As String
        Get
          Return GartaNiaDB.GetString(_Type)
        End Get
      End Property
      Private _TypeDisplayName As Integer
      Public ReadOnly Property TypeDisplayName() As String
        Get
          Return GartaNiaDB.GetString(_TypeDisplayName)
        End Get
      End Property
      Private _Url As Integer
      Public ReadOnly Property Url() As String
        Get
          Return GartaNiaDB.GetString(_Url)
        End Get
      End Property
      Private _Description As Integer
      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

    End Class
    ''' <summary>
    ''' Reader wrapper for WebHook_LoadAllHomogeneous. It resolves the same columns as
    ''' WebHookLoadAll except TypeDisplayName, so that result set need not contain it.
    ''' </summary>
    Private Class WebHookLoadAllHomogeneous
      Inherits Provider.StoredProcedureWrapperBase

      Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _WebHookId = GartaNiaDB.SQLDataReader.GetOrdinal("WebHookId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Enabled = GartaNiaDB.SQLDataReader.GetOrdinal("Enabled")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _EventTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EventType")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Url = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
      End Sub

      Private _WebHookId As Integer
      Public ReadOnly Property WebHookId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebHookId)
        End Get
      End Property
      Private _Name As Integer
      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property
      Private _Enabled As Integer
      Public ReadOnly Property Enabled() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Enabled)
        End Get
      End Property
      Private _TableId As Integer
      Public ReadOnly Property TableId() As Enums.TableId
        Get
          Return CType(GartaNiaDB.GetInteger(_TableId), Enums.TableId)
        End Get
      End Property
      Private _EventTypeId As Integer
      Public ReadOnly Property EventTypeId() As WebHookEventType
        Get
          Return CType(GartaNiaDB.GetInteger(_EventTypeId), WebHookEventType)
        End Get
      End Property
      Private _Type As Integer
      Public ReadOnly Property Type() As String
        Get
          Return GartaNiaDB.GetString(_Type)
        End Get
      End Property
      Private _Url As Integer
      Public ReadOnly Property Url() As String
        Get
          Return GartaNiaDB.GetString(_Url)
        End Get
      End Property
      Private _Description As Integer
      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

    End Class
    ''' <summary>
    ''' Reader wrapper for WebHook_LoadById, with the same column mapping as the homogeneous
    ''' wrapper.
    ''' </summary>
    Private Class WebHookLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _WebHookId = GartaNiaDB.SQLDataReader.GetOrdinal("WebHookId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Enabled = GartaNiaDB.SQLDataReader.GetOrdinal("Enabled")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _EventTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EventType")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Url = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
      End Sub

      Private _WebHookId As Integer
      Public ReadOnly Property WebHookId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebHookId)
        End Get
      End Property
      Private _Name As Integer
      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property
      Private _Enabled As Integer
      Public ReadOnly Property Enabled() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Enabled)
        End Get
      End Property
      Private _TableId As Integer
      Public ReadOnly Property TableId() As Enums.TableId
        Get
          ' Unchecked integer-to-enum cast, as in the LoadAll wrapper.
          Return CType(GartaNiaDB.GetInteger(_TableId), Enums.TableId)
        End Get
      End Property
      Private _EventTypeId As Integer
      Public ReadOnly Property EventTypeId() As WebHookEventType
        Get
          Return CType(GartaNiaDB.GetInteger(_EventTypeId), WebHookEventType)
        End Get
      End Property
      Private _Type As Integer
      Public ReadOnly Property Type() As String
        Get
          Return GartaNiaDB.GetString(_Type)
        End Get
      End Property
      Private _Url As Integer
      Public ReadOnly Property Url() As String
        Get
          Return GartaNiaDB.GetString(_Url)
        End Get
      End Property
      Private _Description As Integer
      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

    End Class
    ''' <summary>
    ''' Reader wrapper for the id-list procedure. It resolves only WebHookId and Name, so the result
    ''' set needs just those two columns.
    ''' </summary>
    Private Class WebHookLoadByTableIdListIDs
      Inherits Provider.StoredProcedureWrapperBase

      Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _WebHookId = GartaNiaDB.SQLDataReader.GetOrdinal("WebHookId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
      End Sub

      Private _WebHookId As Integer
      Public ReadOnly Property WebHookId() As Integer
        Get
          ' Reads the id at the ordinal cached by GetOrdinal for the current row.
          Return GartaNiaDB.GetInteger(_WebHookId)
        End Get
      End Property
      Private _Name As Integer
      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

    End Class

  End Class

End Namespace
