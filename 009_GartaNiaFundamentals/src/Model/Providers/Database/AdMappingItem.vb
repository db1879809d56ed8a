' Saves AD mapping items and reloads them through two stored procedures. Save sends one item's
' fields as typed parameters to AdMapping_Save and closes its own connection in a Finally block.
' LoadAll reads AdMapping_LoadAll through a reader wrapper whose properties read columns by cached
' ordinal. It builds one model item per row with FillProperties, keeping the order in which the
' procedure returns rows.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Utility

Namespace Model.Providers.Database

  Public Class AdMappingItem
    Inherits AD.AdMappingItem

    Sub New(Provider As Provider)
      MyBase.New(Provider)
    End Sub

    Private ReadOnly Property DatabaseProvider As Database.Provider
      Get
        Return CType(Me.Provider, Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' AdMappingId, AdField, DnField, Enabled and Primary are sent as parameters. No return value
    ''' or result set is read back, so callers learn of problems only through an exception.
    ''' </summary>
    Public Overrides Sub Save(AdMappingItem As Model.AD.AdMappingItem)
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("AdMapping_Save", cn)
      Try
        cm.Parameters.Add("@AdMappingId", SqlDbType.Int).Value = AdMappingItem.AdMappingId
        cm.Parameters.Add("@AdField", SqlDbType.NVarChar, 255).Value = AdMappingItem.AdField
        cm.Parameters.Add("@DnField", SqlDbType.NVarChar, 255).Value = AdMappingItem.DnField
        cm.Parameters.Add("@Enabled", SqlDbType.Bit).Value = AdMappingItem.Enabled
        cm.Parameters.Add("@Primary", SqlDbType.Bit).Value = AdMappingItem.Primary
        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        cm.ExecuteNonQuery()
      Finally
        ' Runs whether or not ExecuteNonQuery threw, so the connection is released on both paths.
        cn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Returns an empty list when the procedure yields no rows. Each row becomes a fresh item bound
    ''' to this provider.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.AD.AdMappingItem)
      Dim List As New GartaNiaObjectList(Of Model.AD.AdMappingItem)
      Dim dr As AdMappingItemLoadAll = Nothing
      Try
        dr = New AdMappingItemLoadAll(LoadAll_DR)
        Do While dr.Read
          Dim AdMappingItem As New Model.AD.AdMappingItem(DatabaseProvider)
          FillProperties(AdMappingItem, dr)
          List.Add(AdMappingItem)
        Loop
      Finally
        ' dr stays Nothing if LoadAll_DR throws, and this check handles that case. Otherwise,
        ' closing the wrapper ends the reader, and the reader was opened with CloseConnection,
        ' which ties the connection's lifetime to it.
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return List
    End Function

    Private Sub FillProperties(ObjectData As Model.AD.AdMappingItem, dr As AdMappingItemLoadAll)
      With ObjectData
        .AdMappingId = dr.AdMappingId
        .AdField = dr.AdField
        .DnField = dr.DnField
        .Enabled = dr.Enabled
        .Primary = dr.Primary
      End With
    End Sub


    ''' <summary>
    ''' The reader is returned open with CommandBehavior.CloseConnection, so the connection stays
    ''' open until LoadAll closes the reader.
    ''' </summary>
    Private Function LoadAll_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("AdMapping_LoadAll", cn)
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#Region "Stored Procedure wrapper classes"

    Private Class AdMappingItemLoadAll
      Inherits Database.Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      ''' <summary>
      ''' Column positions are looked up by name once, and the getters below then read by index. If
      ''' a column is renamed in the procedure's result, GetOrdinal throws.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AdMappingId = SQLDataReader.GetOrdinal("AdMappingId")
        _AdField = SQLDataReader.GetOrdinal("AdField")
        _DnField = SQLDataReader.GetOrdinal("DnField")
        _Enabled = SQLDataReader.GetOrdinal("Enabled")
        _Primary = SQLDataReader.GetOrdinal("Primary")
      End Sub
      Public ReadOnly Property AdMappingId() As Integer
        Get
          Return GetInteger(_AdMappingId)
        End Get
      End Property
      Private _AdMappingId As Integer
      Public ReadOnly Property AdField() As String
        Get
          Return GetString(_AdField)
        End Get
      End Property
      Private _AdField As Integer
      Public ReadOnly Property DnField() As String
        Get
          Return GetString(_DnField)
        End Get
      End Property
      Private _DnField As Integer
      Public ReadOnly Property Enabled() As Boolean
        Get
          Return GetBoolean(_Enabled)
        End Get
      End Property
      Private _Enabled As Integer
      Public ReadOnly Property Primary() As Boolean
        Get
          Return GetBoolean(_Primary)
        End Get
      End Property
      Private _Primary As Integer
    End Class
#End Region
  End Class

End Namespace
