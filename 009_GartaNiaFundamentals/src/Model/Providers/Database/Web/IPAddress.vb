' Persists IP address records in SQL Server through stored procedures, for the provider-neutral
' IPAddress base it overrides. Delete and SetLoginState act on an address given as text. Save
' sends a whole model object and writes the procedure's return value back into its id. LoadAll
' streams every row through a reader that owns its connection, wraps it in a nested class that
' maps result columns to typed properties, and builds one model object per row through
' FillProperties. All connections come from the provider passed to the constructor.
Imports Microsoft.Data.SqlClient
Namespace Model.Providers.Database.Web
Public Class IPAddress
  Inherits Providers.Web.IPAddress

  Public Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub

  ''' <summary>
  ''' Casts the inherited provider to the database provider to reach ConnectionString; DirectCast
  ''' throws InvalidCastException if the base holds another provider type.
  ''' </summary>
  Private ReadOnly Property DatabaseProvider As Provider
    Get
      Return DirectCast(Provider, Provider)
    End Get
  End Property


  ''' <summary>
  ''' Copies the four fields of the reader's current row, so it is only valid after Read has
  ''' returned True.
  ''' </summary>
  Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Web.IPAddress, dr As IPAddressListItem)
    ObjectData.IPAddressId = dr.IPAddressId
    ObjectData.IpAddress = dr.IpAddress
    ObjectData.Blocked = dr.Blocked
    ObjectData.Attempts = dr.Attempts
  End Sub

  Public Overrides Sub Delete(IPAddress As String)
    Using cn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As SqlCommand = New SqlCommand("IPAddress_Delete", cn)
      cm.Parameters.Add("@IPAddress", SqlDbType.NVarChar, 15).Value = IPAddress
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()
      cn.Close()
    End Using
  End Sub

  Public Overrides Function Save(iPAddress As GartaNia.Fundamentals.Model.Web.IPAddress) As Integer
    Using cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("IPAddress_Save", cn)
      Dim userName As String = DatabaseProvider.CurrentUser?.UserName
      With cm.Parameters
        .Add("@IPAddressId", SqlDbType.Int).Value = iPAddress.IPAddressId
        .Add("@IPAddress", SqlDbType.NVarChar, 15).Value = iPAddress.IpAddress
        .Add("@Blocked", SqlDbType.Bit).Value = iPAddress.Blocked
        .Add("@Attempts", SqlDbType.Int).Value = iPAddress.Attempts
        ' Receives the procedure's RETURN value, which Save treats as the record id.
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()
      cn.Close()
      ' Writes the id back onto the caller's object and also returns it, so an address saved with
      ' IPAddressId 0 afterwards carries the id the procedure returned.
      iPAddress.IPAddressId = CType(cm.Parameters("@ReturnId").Value, Integer)
      Return iPAddress.IPAddressId
    End Using
  End Function


  ''' <summary>
  ''' Updates the blocked flag and attempt count by address text, so callers need neither an id nor
  ''' a loaded object.
  ''' </summary>
  Public Overrides Sub SetLoginState(iPAddress As String, blocked As Boolean, attempts As Integer)
    Using cn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As SqlCommand = New SqlCommand("IPAddress_SetLoginState", cn)
      cm.Parameters.Add("@IPAddress", SqlDbType.NVarChar, 15).Value = iPAddress
      cm.Parameters.Add("@Blocked", SqlDbType.Bit).Value = blocked
      cm.Parameters.Add("@Attempts", SqlDbType.Int).Value = attempts
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()
      cn.Close()
    End Using
  End Sub


  ''' <summary>
  ''' Returns an empty list when the procedure yields no rows; each object is built through the
  ''' Create factory before its fields are filled, and the Finally closes the wrapper even if
  ''' filling throws.
  ''' </summary>
  Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Web.IPAddress)
    Dim returnValue As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.IPAddress)
    Dim dr As IPAddressListItem = Nothing
    Try
      dr = New IPAddressListItem(IPAddressLoadAll_DR())
      While dr.Read
        Dim objectData As GartaNia.Fundamentals.Model.Web.IPAddress = GartaNia.Fundamentals.Model.Web.IPAddress.Create(DatabaseProvider)
        FillProperties(objectData, dr)
        returnValue.Add(objectData)
      End While
    Finally
      If dr IsNot Nothing Then dr.Close()
    End Try
    Return returnValue
  End Function

  ''' <summary>
  ''' The connection opened here belongs to the returned reader through
  ''' CommandBehavior.CloseConnection and is closed when that reader is closed.
  ''' </summary>
  Private Function IPAddressLoadAll_DR() As SqlDataReader
    Dim cn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As SqlCommand = New SqlCommand("IPAddress_LoadAll", cn)
    cm.CommandType = CommandType.StoredProcedure
    cn.Open()
    Return cm.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  Private Class IPAddressListItem
    Inherits Provider.StoredProcedureWrapperBase

    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    Protected Overrides Sub GetOrdinal()
      ' The result columns are named Id and Address, not after the properties; GetOrdinal throws
      ' IndexOutOfRangeException if any of these four names is missing from the result.
      _IPAddressId = SQLDataReader.GetOrdinal("Id")
      _IpAddress = SQLDataReader.GetOrdinal("Address")
      _Blocked = SQLDataReader.GetOrdinal("Blocked")
      _Attempts = SQLDataReader.GetOrdinal("Attempts")
    End Sub

    Private _IPAddressId As Integer
    Public ReadOnly Property IPAddressId As Integer
      Get
        Return GartaNiaDB.GetInteger(_IPAddressId)
      End Get
    End Property


    Private _IpAddress As Integer
    Public ReadOnly Property IpAddress As String
      Get
        Return GartaNiaDB.GetString(_IpAddress)
      End Get
    End Property


    Private _Blocked As Integer
    Public ReadOnly Property Blocked As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_Blocked)
      End Get
    End Property


    Private _Attempts As Integer
    Public ReadOnly Property Attempts As Integer
      Get
        Return GartaNiaDB.GetInteger(_Attempts)
      End Get
    End Property

  End Class

End Class
End Namespace
