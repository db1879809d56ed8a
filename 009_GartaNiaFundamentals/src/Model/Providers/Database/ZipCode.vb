' Stores and looks up zip code entries (zip, country, city, region, street) through stored
' procedures. Lookups get an open reader from a _DR function and wrap it in one of two wrapper
' classes that resolve the same six columns by name. Each row is then copied into a model object
' with the matching FillProperties overload. Save, CheckName and Delete each open their own
' connection for one procedure call and close it in Finally, and SaveList calls Save once per
' item.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Utility

Namespace Model.Providers.Database

  Public Class ZipCode
    Inherits AddressBook.ZipCode

    Sub New(Provider As Provider)
      MyBase.New(Provider)
    End Sub

    Private ReadOnly Property DatabaseProvider As Database.Provider
      Get
        Return CType(Me.Provider, Database.Provider)
      End Get
    End Property

	''' <summary>
	''' Returns an empty list when ZipCode_LoadAll yields no rows. dr stays Nothing if the reader
	''' cannot be opened, which is why it is checked before closing.
	''' </summary>
	Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.AddressBook.ZipCode)

		Dim List As New GartaNiaObjectList(Of Model.AddressBook.ZipCode)

		Dim dr As ZipCodeLoadAll = Nothing
		Try
			dr = New ZipCodeLoadAll(ZipCodeLoadAll_DR)
			Do While dr.Read
				Dim ZipCode As New Model.AddressBook.ZipCode(DatabaseProvider)
				FillProperties(ZipCode, dr)
				List.Add(ZipCode)
			Loop
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return List
	End Function

	''' <summary>
	''' Uses only the first row that ZipCode_LoadByZip returns for the zip and country. Returns
	''' Nothing when no row matches.
	''' </summary>
	Public Overrides Function LoadByZipCode(zipCode As String, Country As String) As Model.AddressBook.ZipCode
		Dim zipcodeLookup As Model.AddressBook.ZipCode = Nothing

		Dim dr As ZipCodeLoadByZipCode = Nothing
		Try
			dr = New ZipCodeLoadByZipCode(ZipCodeLoadByZipCode_DR(zipCode, Country))
			If dr.Read Then
				zipcodeLookup = New Model.AddressBook.ZipCode(DatabaseProvider)
				FillProperties(zipcodeLookup, dr)
			End If
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return zipcodeLookup

	End Function

	''' <summary>
	''' There are two overloads with identical bodies because the same properties are declared
	''' separately on each wrapper class.
	''' </summary>
	Private Sub FillProperties(ObjectData As Model.AddressBook.ZipCode, dr As ZipCodeLoadAll)
		With ObjectData
			.ZipCodeId = dr.ZipCodeId
			.City = dr.City
			.Country = dr.Country
			.Region = dr.Region
			.Street = dr.Street
			.ZipCode = dr.ZipCode
		End With
	End Sub

    Private Sub FillProperties(ObjectData As Model.AddressBook.ZipCode, dr As ZipCodeLoadByZipCode)
      With ObjectData
        .ZipCodeId = dr.ZipCodeId
        .City = dr.City
        .Country = dr.Country
        .Region = dr.Region
        .Street = dr.Street
        .ZipCode = dr.ZipCode
      End With
    End Sub

    Public Overrides Function Save(ZipCode As Model.AddressBook.ZipCode, ignoreStreet As Boolean) As Integer
		Dim ReturnVal As Integer
		Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cm As New SqlCommand("ZipCode_Save", cn)
		Try

			cm.Parameters.Add("@ZipCodeId", SqlDbType.Int).Value = ZipCode.ZipCodeId
			cm.Parameters.Add("@Street", SqlDbType.NVarChar).Value = ZipCode.Street
			cm.Parameters.Add("@Region", SqlDbType.NVarChar, 50).Value = ZipCode.Region
			cm.Parameters.Add("@ZipCode", SqlDbType.NVarChar, 20).Value = ZipCode.ZipCode
			cm.Parameters.Add("@Country", SqlDbType.NVarChar, 50).Value = ZipCode.Country
			cm.Parameters.Add("@City", SqlDbType.NVarChar, 50).Value = ZipCode.City
      cm.Parameters.Add("@IgnoreStreet", SqlDbType.Bit).Value = ignoreStreet

			cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction =
				ParameterDirection.ReturnValue
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			cm.ExecuteNonQuery()
			ReturnVal = CInt(cm.Parameters("@ReturnId").Value)
		Catch ex As Exception
			ReturnVal = -1
		Finally
			cn.Close()
		End Try
		Return ReturnVal
	End Function

	''' <summary>
	''' Saves each item in list order, each with its own connection. Save's return value is not
	''' inspected here, so one failed item does not stop the rest.
	''' </summary>
	Public Overrides Sub SaveList(zipCodes As GartaNiaObjectList(Of Model.AddressBook.ZipCode), ignoreStreet As Boolean)
		For Each item In zipCodes
			Save(item, ignoreStreet)
		Next
	End Sub

	''' <summary>
	''' Converts the procedure's RETURN value to a Boolean: 0 gives False, and any nonzero value,
	''' for example 1 or -1, gives True. The value is read after the connection is closed, which
	''' works because ExecuteNonQuery already filled the ReturnValue parameter.
	''' </summary>
	Public Overrides Function CheckName(zipCodeId As Integer, zipCode As String, country As String) As Boolean

		Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim cm As New SqlCommand("ZipCode_CheckName", cn)
		cm.Parameters.Add("@ZipCodeId", SqlDbType.Int).Value = zipCodeId
		cm.Parameters.Add("@ZipCode", SqlDbType.NVarChar, 20).Value = zipCode
		cm.Parameters.Add("@Country", SqlDbType.NVarChar, 50).Value = country
		cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
		cm.CommandType = CommandType.StoredProcedure
		Try
			cn.Open()
			cm.ExecuteNonQuery()
		Finally
			cn.Close()
			cn.Dispose()
		End Try
		Dim returnValue As Boolean = CBool(cm.Parameters("@ReturnId").Value)
		cn.Dispose()
		Return returnValue
	End Function

  ''' <summary>
  ''' Returns an open reader with CommandBehavior.CloseConnection. The connection stays open until
  ''' the caller closes the reader, which LoadByZipCode does in its Finally.
  ''' </summary>
  Public Function ZipCodeLoadByZipCode_DR(zipCode As String, Country As String) As SqlDataReader
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("ZipCode_LoadByZip", cn)
    cm.Parameters.Add("@zipCode", SqlDbType.NVarChar, 20).Value = zipCode
    cm.Parameters.Add("@Country", SqlDbType.NVarChar, 50).Value = Country
    cm.CommandType = CommandType.StoredProcedure
    cn.Open()
    Return cm.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  Public Function ZipCodeLoadAll_DR() As SqlDataReader
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("ZipCode_LoadAll", cn)
    cm.CommandType = CommandType.StoredProcedure
    cn.Open()
    Return cm.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  ''' <summary>
  ''' Any exception from opening or executing is caught and discarded, so the method returns
  ''' normally whether or not a row was deleted.
  ''' </summary>
  Public Overrides Sub Delete(zipCode As String, Country As String)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("ZipCode_DeleteByZip", cn)
    Try
      cm.Parameters.Add("@ZipCode", SqlDbType.NVarChar, 20).Value = zipCode
      cm.Parameters.Add("@Country", SqlDbType.NVarChar, 50).Value = Country
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()
    Catch ex As Exception
    Finally
      cn.Close()
    End Try
  End Sub

#Region "Stored Procedure wrapper classes"
  Private Class ZipCodeLoadByZipCode
    Inherits Database.Provider.StoredProcedureWrapperBase

    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' Resolves the six column ordinals by name once. ZipCodeLoadAll does the same, so both
    ''' procedures must return these column names.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _ZipCodeId = SQLDataReader.GetOrdinal("ZipCodeId")
      _ZipCode = SQLDataReader.GetOrdinal("ZipCode")
      _City = SQLDataReader.GetOrdinal("City")
      _Street = SQLDataReader.GetOrdinal("Street")
      _Region = SQLDataReader.GetOrdinal("Region")
      _Country = SQLDataReader.GetOrdinal("Country")
    End Sub

    Public ReadOnly Property ZipCodeId() As Integer
      Get
        Return GetInteger(_ZipCodeId)
      End Get
    End Property
    Private _ZipCodeId As Integer

    Public ReadOnly Property ZipCode() As String
      Get
        Return GetString(_ZipCode)
      End Get
    End Property
    Private _ZipCode As Integer

    Public ReadOnly Property City() As String
      Get
        Return GetString(_City)
      End Get
    End Property
    Private _City As Integer

    Public ReadOnly Property Street() As String
      Get
        Return GetString(_Street)
      End Get
    End Property
    Private _Street As Integer

    Public ReadOnly Property Region() As String
      Get
        Return GetString(_Region)
      End Get
    End Property
    Private _Region As Integer

    Public ReadOnly Property Country() As String
      Get
        Return GetString(_Country)
      End Get
    End Property
    Private _Country As Integer

  End Class

  ''' <summary>
  ''' Has the same columns and getters as ZipCodeLoadByZipCode and is used for the ZipCode_LoadAll
  ''' result.
  ''' </summary>
  Private Class ZipCodeLoadAll
	Inherits Database.Provider.StoredProcedureWrapperBase

	Public Sub New(ByVal dataReader As SqlDataReader)
	  MyBase.New(dataReader)
	End Sub

	Protected Overrides Sub GetOrdinal()
	  _ZipCodeId = SQLDataReader.GetOrdinal("ZipCodeId")
	  _ZipCode = SQLDataReader.GetOrdinal("ZipCode")
	  _City = SQLDataReader.GetOrdinal("City")
	  _Street = SQLDataReader.GetOrdinal("Street")
	  _Region = SQLDataReader.GetOrdinal("Region")
	  _Country = SQLDataReader.GetOrdinal("Country")
	End Sub

	Public ReadOnly Property ZipCodeId() As Integer
	  Get
		Return GetInteger(_ZipCodeId)
	  End Get
	End Property
	Private _ZipCodeId As Integer

	Public ReadOnly Property ZipCode() As String
	  Get
		Return GetString(_ZipCode)
	  End Get
	End Property
	Private _ZipCode As Integer

	Public ReadOnly Property City() As String
	  Get
		Return GetString(_City)
	  End Get
	End Property
	Private _City As Integer

	Public ReadOnly Property Street() As String
	  Get
		Return GetString(_Street)
	  End Get
	End Property
	Private _Street As Integer

	Public ReadOnly Property Region() As String
	  Get
		Return GetString(_Region)
	  End Get
	End Property
	Private _Region As Integer

	Public ReadOnly Property Country() As String
	  Get
		Return GetString(_Country)
	  End Get
	End Property
	Private _Country As Integer

  End Class

#End Region

End Class
End Namespace
