Imports Exp = GartaNia.Fundamentals.Model.Setting

Namespace Model.Providers.Database

  Public Class SettingLog
    Inherits Providers.Setting.SettingLog

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub


    ''' <summary>
    ''' Casts the base Provider property to this namespace's Provider to reach ConnectionString.
    ''' CType throws InvalidCastException if the base property holds another provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' Returns one object per row returned by SettingLog_LoadBySettingId, in reader order. If there
    ''' are no rows, the result is an empty list, not Nothing.
    ''' </summary>
    Public Overrides Function LoadBySettingId(ByVal settingId As GartaNia.Fundamentals.Model.Setting.SettingEnum) As GartaNiaObjectList(Of Exp.SettingLog)
      ' Starts as Nothing so that Finally can tell whether the reader was ever obtained.
      Dim dr As SettingLog_LoadBySettingId = Nothing
      Dim ReturnList As New GartaNiaObjectList(Of Exp.SettingLog)

      Try
        dr = New SettingLog_LoadBySettingId(SettingLogLoadBySettingId_DR(settingId))

        Do While dr.Read
          ' Each entry receives the database provider, so it is tied to the same connection
          ' settings as this loader.
          Dim Obj As New Exp.SettingLog(DatabaseProvider)

          FillProperties(Obj, dr)

          ReturnList.Add(Obj)
        Loop

      Catch ex As Exception
        ' The exception is rethrown unchanged in type. Any failure in opening, reading or mapping
        ' reaches the caller after Finally has run.
        ex.ToString()
        Throw ex
      Finally
        ' Runs on success and on failure. It is skipped only when the _DR call threw before a
        ' wrapper existed, and that function closes its own connection in that case.
        If (Not dr Is Nothing) Then dr.Close()
      End Try

      Return ReturnList
    End Function

    ''' <summary>
    ''' Used for rows from LoadBySettingId; the overload is chosen by the wrapper type. Both
    ''' integer-to-enum CType conversions are unchecked, so an id with no matching enum member is
    ''' kept as its bare number.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Exp.SettingLog, ByVal dr As SettingLog_LoadBySettingId)
      ObjectData.RowNumber = dr.NumRow
      ObjectData.Setting = CType(dr.SettingId, GartaNia.Fundamentals.Model.Setting.SettingEnum)
      ObjectData.ActionId = CType(dr.ActionId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)
      ObjectData.Changed = dr.Changed
      ObjectData.ChangedBy = dr.ChangedBy
      ObjectData.ChangedBy_Name = dr.ChangedBy_Name

      ObjectData.ValueString = dr.ValueString
      ObjectData.ValueStringPreviouse = dr.ValueStringPreviouse
      ObjectData.AllowUserSetting = dr.AllowUserSetting
      ObjectData.AllowUserSettingPreviouse = dr.AllowUserSettingPreviouse

    End Sub

    ''' <summary>
    ''' Typed view over the reader for SettingLog_LoadBySettingId. Each private field holds a column
    ''' ordinal, not a value, and each getter reads the current row at that ordinal through
    ''' GartaNiaDB.
    ''' </summary>
    Private Class SettingLog_LoadBySettingId
      Inherits Provider.StoredProcedureWrapperBase

      Private _NumRow As Int32
      Public ReadOnly Property NumRow() As Int32
        Get
          Return GartaNiaDB.GetInteger(_NumRow)
        End Get
      End Property

      Private _SettingId As Int32
      Public ReadOnly Property SettingId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_SettingId)
        End Get
      End Property

      Private _ActionId As Int32
      Public ReadOnly Property ActionId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_ActionId)
        End Get
      End Property

      Private _Changed As Int32
      ''' <summary>
      ''' The backing field is an ordinal, which is why it is Int32 while the property returns Date.
      ''' </summary>
      Public ReadOnly Property Changed() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Changed)
        End Get
      End Property

      Private _ChangedBy As Int32
      Public ReadOnly Property ChangedBy() As Int32
        Get
          Return GartaNiaDB.GetInteger(_ChangedBy)
        End Get
      End Property

      Private _ChangedBy_Name As Int32
      Public ReadOnly Property ChangedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_ChangedBy_Name)
        End Get
      End Property

      Private _ValueString As Integer
      Public ReadOnly Property ValueString() As String
        Get
          Return GartaNiaDB.GetString(_ValueString)
        End Get
      End Property

      Private _ValueStringPreviouse As Integer
      Public ReadOnly Property ValueStringPreviouse() As String
        Get
          Return GartaNiaDB.GetString(_ValueStringPreviouse)
        End Get
      End Property

      Private _AllowUserSetting As Integer
      Public ReadOnly Property AllowUserSetting() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllowUserSetting)
        End Get
      End Property

      Private _AllowUserSettingPreviouse As Integer
      Public ReadOnly Property AllowUserSettingPreviouse() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllowUserSettingPreviouse)
        End Get
      End Property

      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Looks up every ordinal by column name, so the getters can read by index.
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure's result set
      ''' lacks any of these names, so renaming a column in the procedure breaks loading here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _NumRow = GartaNiaDB.SQLDataReader.GetOrdinal("NumRow")

        _SettingId = GartaNiaDB.SQLDataReader.GetOrdinal("SettingId")
        _ActionId = GartaNiaDB.SQLDataReader.GetOrdinal("ActionId")

        _Changed = GartaNiaDB.SQLDataReader.GetOrdinal("Changed")
        _ChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("ChangedBy")
        _ChangedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("ChangedBy_Name")

        _ValueString = GartaNiaDB.SQLDataReader.GetOrdinal("ValueString")
        _ValueStringPreviouse = GartaNiaDB.SQLDataReader.GetOrdinal("ValueStringPreviouse")
        _AllowUserSetting = GartaNiaDB.SQLDataReader.GetOrdinal("AllowUserSetting")
        _AllowUserSettingPreviouse = GartaNiaDB.SQLDataReader.GetOrdinal("AllowUserSettingPreviouse")
      End Sub
    End Class

    ''' <summary>
    ''' The caller owns the returned reader. Because it uses CommandBehavior.CloseConnection,
    ''' closing the reader also closes cn, and nothing else in this function does so on success.
    ''' </summary>
    Private Function SettingLogLoadBySettingId_DR(ByVal settingId As GartaNia.Fundamentals.Model.Setting.SettingEnum) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New Microsoft.Data.SqlClient.SqlCommand("SettingLog_LoadBySettingId", cn)
      ' The enum value is sent as its underlying integer in an Int parameter.
      cm.Parameters.Add("@SettingId", SqlDbType.Int).Value = settingId

      cm.CommandType = CommandType.StoredProcedure
      ' Opened outside the Try, so a failed Open throws directly with nothing to clean up.
      cn.Open()
      Try
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' Only reached when ExecuteReader fails. No reader exists yet to close the connection, so
        ' it is closed here before the bare Throw rethrows with its stack intact.
        cn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same flow as LoadBySettingId, but without a Catch: exceptions pass straight through after
    ''' Finally closes the wrapper. An id string that matches no rows yields an empty list.
    ''' </summary>
    Public Overrides Function LoadListFromIdList(idList As String) As GartaNiaObjectList(Of Exp.SettingLog)
      Dim ReturnList As New GartaNiaObjectList(Of Exp.SettingLog)
      Dim dr As SettingLog_LoadListFromListIdFromBothTables = Nothing

      Try
        dr = New SettingLog_LoadListFromListIdFromBothTables(SettingLog_LoadListFromListIdFromBothTables_DR(idList))

        Do While dr.Read
          Dim ObjectData As New Exp.SettingLog(DatabaseProvider)
          FillProperties(ObjectData, dr)
          ReturnList.Add(ObjectData)
        Loop

      Finally
        If (Not dr Is Nothing) Then dr.Close()
      End Try

      Return ReturnList
    End Function

    ''' <summary>
    ''' Same column-to-property mapping as the other overload. A column added to the log must be
    ''' added to both overloads and both wrappers.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Exp.SettingLog, ByVal dr As SettingLog_LoadListFromListIdFromBothTables)
      ObjectData.RowNumber = dr.NumRow
      ObjectData.Setting = CType(dr.SettingId, GartaNia.Fundamentals.Model.Setting.SettingEnum)
      ObjectData.ActionId = CType(dr.ActionId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)
      ObjectData.Changed = dr.Changed
      ObjectData.ChangedBy = dr.ChangedBy
      ObjectData.ChangedBy_Name = dr.ChangedBy_Name

      ObjectData.ValueString = dr.ValueString
      ObjectData.ValueStringPreviouse = dr.ValueStringPreviouse
      ObjectData.AllowUserSetting = dr.AllowUserSetting
      ObjectData.AllowUserSettingPreviouse = dr.AllowUserSettingPreviouse

    End Sub

    ''' <summary>
    ''' Wrapper for SettingLog_LoadListFromListIdFromBothTables. It expects exactly the same column
    ''' names as the LoadBySettingId wrapper, so both procedures must return matching result shapes.
    ''' </summary>
    Private Class SettingLog_LoadListFromListIdFromBothTables
      Inherits Provider.StoredProcedureWrapperBase

      Private _NumRow As Int32
      Public ReadOnly Property NumRow() As Int32
        Get
          Return GartaNiaDB.GetInteger(_NumRow)
        End Get
      End Property

      Private _SettingId As Int32
      Public ReadOnly Property SettingId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_SettingId)
        End Get
      End Property

      Private _ActionId As Int32
      Public ReadOnly Property ActionId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_ActionId)
        End Get
      End Property

      Private _Changed As Int32
      Public ReadOnly Property Changed() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Changed)
        End Get
      End Property

      Private _ChangedBy As Int32
      Public ReadOnly Property ChangedBy() As Int32
        Get
          Return GartaNiaDB.GetInteger(_ChangedBy)
        End Get
      End Property

      Private _ChangedBy_Name As Int32
      Public ReadOnly Property ChangedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_ChangedBy_Name)
        End Get
      End Property

      Private _ValueString As Integer
      Public ReadOnly Property ValueString() As String
        Get
          Return GartaNiaDB.GetString(_ValueString)
        End Get
      End Property

      Private _ValueStringPreviouse As Integer
      Public ReadOnly Property ValueStringPreviouse() As String
        Get
          Return GartaNiaDB.GetString(_ValueStringPreviouse)
        End Get
      End Property

      Private _AllowUserSetting As Integer
      Public ReadOnly Property AllowUserSetting() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllowUserSetting)
        End Get
      End Property

      Private _AllowUserSettingPreviouse As Integer
      Public ReadOnly Property AllowUserSettingPreviouse() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AllowUserSettingPreviouse)
        End Get
      End Property

      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves ordinals by name, as in the other wrapper. A missing column throws
      ''' IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _NumRow = GartaNiaDB.SQLDataReader.GetOrdinal("NumRow")

        _SettingId = GartaNiaDB.SQLDataReader.GetOrdinal("SettingId")
        _ActionId = GartaNiaDB.SQLDataReader.GetOrdinal("ActionId")

        _Changed = GartaNiaDB.SQLDataReader.GetOrdinal("Changed")
        _ChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("ChangedBy")
        _ChangedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("ChangedBy_Name")

        _ValueString = GartaNiaDB.SQLDataReader.GetOrdinal("ValueString")
        _ValueStringPreviouse = GartaNiaDB.SQLDataReader.GetOrdinal("ValueStringPreviouse")
        _AllowUserSetting = GartaNiaDB.SQLDataReader.GetOrdinal("AllowUserSetting")
        _AllowUserSettingPreviouse = GartaNiaDB.SQLDataReader.GetOrdinal("AllowUserSettingPreviouse")
      End Sub
    End Class
    ''' <summary>
    ''' The id list is passed as one NVarChar string without a declared size. How it is split is
    ''' left to the stored procedure, so callers must match the format that procedure expects.
    ''' </summary>
    Private Function SettingLog_LoadListFromListIdFromBothTables_DR(idList As String) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New Microsoft.Data.SqlClient.SqlCommand("SettingLog_LoadListFromListIdFromBothTables", cn)
      cm.Parameters.Add("@IdList", SqlDbType.NVarChar).Value = idList

      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Try
        ' The connection is released when the caller closes the reader.
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' Closes the connection that no reader will own, then rethrows.
        cn.Close()
        Throw
      End Try
    End Function

  End Class

End Namespace
