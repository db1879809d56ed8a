' Reads and writes temporary license records in SQL Server through stored procedures, as the
' database-backed override of Providers.TemporaryLicense. Save and Delete each open their own
' connection, run one procedure and close the connection in a Finally block. Each Load method gets
' an open SqlDataReader from a private _DR function and wraps it in the matching nested wrapper
' class, which resolves column positions by name. It then copies each row into a
' Model.LicenseManager.TemporaryLicense through the FillProperties overload for that wrapper type.
' The readers are opened with CommandBehavior.CloseConnection, and each Load method closes its
' wrapper in a Finally block once reading is done.
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
	''' <summary>
	''' Every model object this class creates is constructed with DatabaseProvider, so loaded
	''' licenses carry the same provider that read them.
	''' </summary>
	Public Class TemporaryLicense
		Inherits Providers.TemporaryLicense

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Narrows the inherited Provider to the database provider to reach ConnectionString.
		''' DirectCast throws InvalidCastException if this class was constructed with any other
		''' Provider subtype.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Database.Provider
			Get
				Return DirectCast(Provider, Database.Provider)
			End Get
		End Property

#Region "    Save    "

		''' <summary>
		''' Sends every field of the license to TemporaryLicense_Save and returns the integer the
		''' procedure RETURNs, read from the ReturnValue parameter after execution. Nothing here
		''' decides between insert and update from TemporaryLicenseId; that choice is left to the
		''' procedure.
		''' </summary>
		Public Overrides Function Save(ByVal temporaryLicense As Model.LicenseManager.TemporaryLicense) As Integer
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("TemporaryLicense_Save", conn)

			' The Try begins before parameter setup, so the connection is closed on every path,
			' including when reading a property or executing the command throws.
			Try
				' Values pass from the model to the parameters unchanged, with no validation or
				' defaulting here.
				With temporaryLicense
					cmd.Parameters.Add("@TemporaryLicenseId", SqlDbType.Int).Value = .TemporaryLicenseId
					cmd.Parameters.Add("@CustomerId", SqlDbType.Int).Value = .CustomerId
					cmd.Parameters.Add("@ConsultantId", SqlDbType.Int).Value = .ConsultantId
					' The sizes 20, 50 and 100 on the string parameters must match the procedure's
					' declarations; a longer string is cut to that length when sent.
					cmd.Parameters.Add("@PinCode", SqlDbType.NVarChar, 20).Value = .PinCode
					cmd.Parameters.Add("@Ticket", SqlDbType.NVarChar, 50).Value = .Ticket
					cmd.Parameters.Add("@CreatedDate", SqlDbType.DateTime).Value = .CreatedDate
					cmd.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = .StartDate
					cmd.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = .EndDate
					' State is sent as its integer value and restored with CType in
					' FillProperties, so the enum's member values must stay in step with what the
					' database stores.
					cmd.Parameters.Add("@State", SqlDbType.Int).Value = .State
					cmd.Parameters.Add("@CreatedBy", SqlDbType.NVarChar, 100).Value = .CreatedBy
					cmd.Parameters.Add("@ActivatedBy", SqlDbType.NVarChar, 100).Value = .ActivatedBy
				End With

				' The ReturnValue parameter must be added before execution because its Value is
				' filled only when ExecuteNonQuery completes. A procedure that ends without an
				' explicit RETURN value gives 0.
				cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				cmd.CommandType = CommandType.StoredProcedure
				conn.Open()
				cmd.ExecuteNonQuery()
				Return CType(cmd.Parameters("@ReturnId").Value, Integer)
			Finally
				conn.Close()
			End Try
		End Function

#End Region

#Region "    Delete    "

		''' <summary>
		''' Removes one license by id through TemporaryLicense_Delete. The affected-row count from
		''' ExecuteNonQuery is ignored, so this method gives no sign whether the id existed.
		''' </summary>
		Public Overrides Sub Delete(ByVal temporaryLicenseId As Integer)
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("TemporaryLicense_Delete", conn)

			cmd.Parameters.Add("@TemporaryLicenseId", SqlDbType.Int).Value = temporaryLicenseId

			cmd.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()
				cmd.ExecuteNonQuery()
			Finally
				conn.Close()
			End Try
		End Sub

#End Region

#Region "    LoadAll    "

		''' <summary>
		''' Builds a list from every row TemporaryLicense_LoadAll returns, in the order the reader
		''' yields them. With no rows the list comes back empty, never Nothing.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.TemporaryLicense)
			Dim res As New GartaNiaObjectList(Of Model.LicenseManager.TemporaryLicense)
			Dim objdr As TemporaryLicenseLoadAll = Nothing

			Try
				' If opening the reader throws, objdr is still Nothing, so the guard in Finally
				' skips Close.
				objdr = New TemporaryLicenseLoadAll(TemporaryLicenseLoadAll_DR)
				Do While objdr.Read()
					Dim ObjectData As New Model.LicenseManager.TemporaryLicense(DatabaseProvider)
					FillProperties(ObjectData, objdr)
					res.Add(ObjectData)
				Loop
			Finally
				If (Not (objdr Is Nothing)) Then
					objdr.Close()
				End If
			End Try

			Return res
		End Function

		''' <summary>
		''' Copies one row into the model. There are four FillProperties overloads, one per wrapper
		''' type, because each wrapper is its own class with its own properties; overload resolution
		''' picks the one matching dr. A column added to the procedures has to be added to every
		''' overload and every wrapper.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.LicenseManager.TemporaryLicense, ByVal dr As TemporaryLicenseLoadAll)
			ObjectData.TemporaryLicenseId = dr.TemporaryLicenseId
			ObjectData.CustomerId = dr.CustomerId
			ObjectData.ConsultantId = dr.ConsultantId
			ObjectData.PinCode = dr.PinCode
			ObjectData.Ticket = dr.Ticket
			ObjectData.CreatedDate = dr.CreatedDate
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.StartDate = dr.StartDate
			ObjectData.EndDate = dr.EndDate
			' CType from Integer to an enum does not check the value, so a stored number with no
			' matching TemporaryLicenseState member still converts without error.
			ObjectData.State = CType(dr.State, TemporaryLicenseState)
			ObjectData.ActivatedBy = dr.ActivatedBy
		End Sub

#End Region

#Region "    LoadById    "

		''' <summary>
		''' Returns the license with the given id, or Nothing when the procedure returns no row. If
		''' more than one row comes back, only the first is used.
		''' </summary>
		Public Overrides Function LoadById(ByVal temporaryLicenseId As Integer) As Model.LicenseManager.TemporaryLicense
			Dim res As Model.LicenseManager.TemporaryLicense = Nothing
			Dim objdr As TemporaryLicenseLoadById = Nothing

			Try
				objdr = New TemporaryLicenseLoadById(TemporaryLicenseLoadById_DR(temporaryLicenseId))
				If objdr.Read() Then
					res = New Model.LicenseManager.TemporaryLicense(DatabaseProvider)
					FillProperties(res, objdr)
				End If
			Finally
				If (Not (objdr Is Nothing)) Then
					objdr.Close()
				End If
			End Try

			Return res
		End Function

		Private Sub FillProperties(ByVal ObjectData As Model.LicenseManager.TemporaryLicense, ByVal dr As TemporaryLicenseLoadById)
			ObjectData.TemporaryLicenseId = dr.TemporaryLicenseId
			ObjectData.CustomerId = dr.CustomerId
			ObjectData.ConsultantId = dr.ConsultantId
			ObjectData.PinCode = dr.PinCode
			ObjectData.Ticket = dr.Ticket
			ObjectData.CreatedDate = dr.CreatedDate
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.StartDate = dr.StartDate
			ObjectData.EndDate = dr.EndDate
			ObjectData.State = CType(dr.State, TemporaryLicenseState)
			ObjectData.ActivatedBy = dr.ActivatedBy
		End Sub

#End Region

#Region "    LoadActiveByTicket    "

		''' <summary>
		''' Looks up a license by ticket through TemporaryLicense_LoadActiveByTicket; which licenses
		''' count as active is decided by that procedure's filter. Returns Nothing when there is no
		''' match, and otherwise uses only the first row.
		''' </summary>
		Public Overrides Function LoadActiveByTicket(ByVal ticket As String) As Model.LicenseManager.TemporaryLicense
			Dim res As Model.LicenseManager.TemporaryLicense = Nothing
			Dim objdr As TemporaryLicenseLoadActiveByTicket = Nothing

			Try
				objdr = New TemporaryLicenseLoadActiveByTicket(TemporaryLicenseLoadActiveByTicket_DR(ticket))
				If objdr.Read() Then
					res = New Model.LicenseManager.TemporaryLicense(DatabaseProvider)
					FillProperties(res, objdr)
				End If
			Finally
				If (Not (objdr Is Nothing)) Then
					objdr.Close()
				End If
			End Try

			Return res
		End Function

		Private Sub FillProperties(ByVal ObjectData As Model.LicenseManager.TemporaryLicense, ByVal dr As TemporaryLicenseLoadActiveByTicket)
			ObjectData.TemporaryLicenseId = dr.TemporaryLicenseId
			ObjectData.CustomerId = dr.CustomerId
			ObjectData.ConsultantId = dr.ConsultantId
			ObjectData.PinCode = dr.PinCode
			ObjectData.Ticket = dr.Ticket
			ObjectData.CreatedDate = dr.CreatedDate
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.StartDate = dr.StartDate
			ObjectData.EndDate = dr.EndDate
			ObjectData.State = CType(dr.State, TemporaryLicenseState)
			ObjectData.ActivatedBy = dr.ActivatedBy
		End Sub

#End Region

#Region "    LoadRequested    "

		''' <summary>
		''' Finds a license for a customer and consultant pair through
		''' TemporaryLicense_LoadRequested. Callers must handle Nothing when no row comes back, and
		''' any rows after the first are ignored.
		''' </summary>
		Public Overrides Function LoadRequested(ByVal customerId As Integer, ByVal consultantId As Integer) As Model.LicenseManager.TemporaryLicense
			Dim res As Model.LicenseManager.TemporaryLicense = Nothing
			Dim objdr As TemporaryLicenseLoadRequested = Nothing

			Try
				objdr = New TemporaryLicenseLoadRequested(TemporaryLicenseLoadRequested_DR(customerId, consultantId))
				If objdr.Read() Then
					res = New Model.LicenseManager.TemporaryLicense(DatabaseProvider)
					FillProperties(res, objdr)
				End If
			Finally
				If (Not (objdr Is Nothing)) Then
					objdr.Close()
				End If
			End Try

			Return res
		End Function

		Private Sub FillProperties(ByVal ObjectData As Model.LicenseManager.TemporaryLicense, ByVal dr As TemporaryLicenseLoadRequested)
			ObjectData.TemporaryLicenseId = dr.TemporaryLicenseId
			ObjectData.CustomerId = dr.CustomerId
			ObjectData.ConsultantId = dr.ConsultantId
			ObjectData.PinCode = dr.PinCode
			ObjectData.Ticket = dr.Ticket
			ObjectData.CreatedDate = dr.CreatedDate
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.StartDate = dr.StartDate
			ObjectData.EndDate = dr.EndDate
			ObjectData.State = CType(dr.State, TemporaryLicenseState)
			ObjectData.ActivatedBy = dr.ActivatedBy
		End Sub

#End Region

#Region "    DataReader    "

		''' <summary>
		''' Opens a new connection and returns a live reader on it. CommandBehavior.CloseConnection
		''' ties the connection's lifetime to the reader, so the connection stays open until the
		''' caller closes that reader.
		''' </summary>
		Private Function TemporaryLicenseLoadById_DR(ByVal temporaryLicenseId As Integer) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)

			Dim cmd As New SqlCommand("TemporaryLicense_LoadById", conn)
			cmd.Parameters.Add("@TemporaryLicenseId", SqlDbType.Int).Value = temporaryLicenseId

			cmd.CommandType = CommandType.StoredProcedure
			conn.Open()

			Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Same pattern with no parameters; the caller owns the returned reader and, through it,
		''' the connection.
		''' </summary>
		Private Function TemporaryLicenseLoadAll_DR() As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)

			Dim cmd As New SqlCommand("TemporaryLicense_LoadAll", conn)
			cmd.CommandType = CommandType.StoredProcedure
			conn.Open()

			Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		Private Function TemporaryLicenseLoadActiveByTicket_DR(ByVal ticket As String) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)

			Dim cmd As New SqlCommand("TemporaryLicense_LoadActiveByTicket", conn)
			' Uses the same 50-character NVarChar size as the Ticket parameter in Save, so a
			' lookup sends a ticket exactly as Save stored it.
			cmd.Parameters.Add("@Ticket", SqlDbType.NVarChar, 50).Value = ticket

			cmd.CommandType = CommandType.StoredProcedure
			conn.Open()

			Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		Private Function TemporaryLicenseLoadRequested_DR(ByVal customerId As Integer, ByVal consultantId As Integer) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)

			Dim cmd As New SqlCommand("TemporaryLicense_LoadRequested", conn)
			cmd.Parameters.Add("@CustomerId", SqlDbType.Int).Value = customerId
			cmd.Parameters.Add("@ConsultantId", SqlDbType.Int).Value = consultantId

			cmd.CommandType = CommandType.StoredProcedure
			conn.Open()

			Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

#End Region

#Region "Stored Procedure Wrappers"

		''' <summary>
		''' Gives the LoadById reader typed properties. Each property reads the current row at the
		''' position cached by GetOrdinal, so the values are meaningful only after Read has returned
		''' True.
		''' </summary>
		Private Class TemporaryLicenseLoadById
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Resolves each column name to its position once, so per-row reads avoid name lookups.
			''' The names must match the columns that TemporaryLicense_LoadById selects, or the
			''' lookup fails.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_TemporaryLicenseId = GartaNiaDB.SQLDataReader.GetOrdinal("TemporaryLicenseId")
				_CustomerId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomerId")
				_ConsultantId = GartaNiaDB.SQLDataReader.GetOrdinal("ConsultantId")
				_PinCode = GartaNiaDB.SQLDataReader.GetOrdinal("PinCode")
				_Ticket = GartaNiaDB.SQLDataReader.GetOrdinal("Ticket")
				_CreatedDate = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedDate")
				_StartDate = GartaNiaDB.SQLDataReader.GetOrdinal("StartDate")
				_EndDate = GartaNiaDB.SQLDataReader.GetOrdinal("EndDate")
				_State = GartaNiaDB.SQLDataReader.GetOrdinal("State")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_ActivatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("ActivatedBy")
			End Sub

			''' <summary>
			''' These fields hold column positions, not values; each one is an index into the
			''' reader's current row.
			''' </summary>
			Private _TemporaryLicenseId As Integer
			Private _CustomerId As Integer
			Private _ConsultantId As Integer
			''' <summary>
			''' PinCode and Ticket are declared Integer here because they hold positions; their
			''' values are read as String by the properties below.
			''' </summary>
			Private _PinCode As Integer
			Private _Ticket As Integer
			Private _CreatedDate As Integer
			Private _StartDate As Integer
			Private _EndDate As Integer
			Private _State As Integer
			Private _CreatedBy As Integer
			Private _ActivatedBy As Integer
			''' <summary>
			''' Reads the column at the cached position from whatever row the reader is currently
			''' on.
			''' </summary>
			Public ReadOnly Property TemporaryLicenseId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_TemporaryLicenseId)
				End Get
			End Property
			Public ReadOnly Property CustomerId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CustomerId)
				End Get
			End Property
			Public ReadOnly Property ConsultantId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_ConsultantId)
				End Get
			End Property
			Public ReadOnly Property PinCode() As String
				Get
					Return GartaNiaDB.GetString(_PinCode)
				End Get
			End Property
			Public ReadOnly Property Ticket() As String
				Get
					Return GartaNiaDB.GetString(_Ticket)
				End Get
			End Property
			Public ReadOnly Property CreatedDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_CreatedDate)
				End Get
			End Property
			Public ReadOnly Property StartDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_StartDate)
				End Get
			End Property
			Public ReadOnly Property EndDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_EndDate)
				End Get
			End Property
			''' <summary>
			''' Returned as a plain Integer; the conversion to TemporaryLicenseState happens in
			''' FillProperties.
			''' </summary>
			Public ReadOnly Property State() As Integer
				Get
					Return GartaNiaDB.GetInteger(_State)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As String
				Get
					Return GartaNiaDB.GetString(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property ActivatedBy() As String
				Get
					Return GartaNiaDB.GetString(_ActivatedBy)
				End Get
			End Property
		End Class

		''' <summary>
		''' Same shape as TemporaryLicenseLoadById, bound to the LoadAll result. Column name changes
		''' must be made in each wrapper's GetOrdinal separately.
		''' </summary>
		Private Class TemporaryLicenseLoadAll
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' These names must match the columns TemporaryLicense_LoadAll returns, all eleven of
			''' them.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_TemporaryLicenseId = GartaNiaDB.SQLDataReader.GetOrdinal("TemporaryLicenseId")
				_CustomerId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomerId")
				_ConsultantId = GartaNiaDB.SQLDataReader.GetOrdinal("ConsultantId")
				_PinCode = GartaNiaDB.SQLDataReader.GetOrdinal("PinCode")
				_Ticket = GartaNiaDB.SQLDataReader.GetOrdinal("Ticket")
				_CreatedDate = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedDate")
				_StartDate = GartaNiaDB.SQLDataReader.GetOrdinal("StartDate")
				_EndDate = GartaNiaDB.SQLDataReader.GetOrdinal("EndDate")
				_State = GartaNiaDB.SQLDataReader.GetOrdinal("State")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_ActivatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("ActivatedBy")
			End Sub

			Private _TemporaryLicenseId As Integer
			Private _CustomerId As Integer
			Private _ConsultantId As Integer
			Private _PinCode As Integer
			Private _Ticket As Integer
			Private _CreatedDate As Integer
			Private _StartDate As Integer
			Private _EndDate As Integer
			Private _State As Integer
			Private _CreatedBy As Integer
			Private _ActivatedBy As Integer
			Public ReadOnly Property TemporaryLicenseId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_TemporaryLicenseId)
				End Get
			End Property
			Public ReadOnly Property CustomerId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CustomerId)
				End Get
			End Property
			Public ReadOnly Property ConsultantId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_ConsultantId)
				End Get
			End Property
			Public ReadOnly Property PinCode() As String
				Get
					Return GartaNiaDB.GetString(_PinCode)
				End Get
			End Property
			Public ReadOnly Property Ticket() As String
				Get
					Return GartaNiaDB.GetString(_Ticket)
				End Get
			End Property
			Public ReadOnly Property CreatedDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_CreatedDate)
				End Get
			End Property
			Public ReadOnly Property StartDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_StartDate)
				End Get
			End Property
			Public ReadOnly Property EndDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_EndDate)
				End Get
			End Property
			Public ReadOnly Property State() As Integer
				Get
					Return GartaNiaDB.GetInteger(_State)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As String
				Get
					Return GartaNiaDB.GetString(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property ActivatedBy() As String
				Get
					Return GartaNiaDB.GetString(_ActivatedBy)
				End Get
			End Property
		End Class

		''' <summary>
		''' Wrapper for TemporaryLicense_LoadActiveByTicket rows. It resolves the same eleven
		''' columns, so that procedure must return every one of them.
		''' </summary>
		Private Class TemporaryLicenseLoadActiveByTicket
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' A result set without any one of these eleven column names makes the lookup fail
			''' before any row is copied.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_TemporaryLicenseId = GartaNiaDB.SQLDataReader.GetOrdinal("TemporaryLicenseId")
				_CustomerId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomerId")
				_ConsultantId = GartaNiaDB.SQLDataReader.GetOrdinal("ConsultantId")
				_PinCode = GartaNiaDB.SQLDataReader.GetOrdinal("PinCode")
				_Ticket = GartaNiaDB.SQLDataReader.GetOrdinal("Ticket")
				_CreatedDate = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedDate")
				_StartDate = GartaNiaDB.SQLDataReader.GetOrdinal("StartDate")
				_EndDate = GartaNiaDB.SQLDataReader.GetOrdinal("EndDate")
				_State = GartaNiaDB.SQLDataReader.GetOrdinal("State")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_ActivatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("ActivatedBy")
			End Sub

			Private _TemporaryLicenseId As Integer
			Private _CustomerId As Integer
			Private _ConsultantId As Integer
			Private _PinCode As Integer
			Private _Ticket As Integer
			Private _CreatedDate As Integer
			Private _StartDate As Integer
			Private _EndDate As Integer
			Private _State As Integer
			Private _CreatedBy As Integer
			Private _ActivatedBy As Integer
			Public ReadOnly Property TemporaryLicenseId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_TemporaryLicenseId)
				End Get
			End Property
			Public ReadOnly Property CustomerId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CustomerId)
				End Get
			End Property
			Public ReadOnly Property ConsultantId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_ConsultantId)
				End Get
			End Property
			Public ReadOnly Property PinCode() As String
				Get
					Return GartaNiaDB.GetString(_PinCode)
				End Get
			End Property
			Public ReadOnly Property Ticket() As String
				Get
					Return GartaNiaDB.GetString(_Ticket)
				End Get
			End Property
			Public ReadOnly Property CreatedDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_CreatedDate)
				End Get
			End Property
			Public ReadOnly Property StartDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_StartDate)
				End Get
			End Property
			Public ReadOnly Property EndDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_EndDate)
				End Get
			End Property
			Public ReadOnly Property State() As Integer
				Get
					Return GartaNiaDB.GetInteger(_State)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As String
				Get
					Return GartaNiaDB.GetString(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property ActivatedBy() As String
				Get
					Return GartaNiaDB.GetString(_ActivatedBy)
				End Get
			End Property
		End Class

		''' <summary>
		''' Wrapper for TemporaryLicense_LoadRequested rows, with the same eleven columns resolved
		''' by name.
		''' </summary>
		Private Class TemporaryLicenseLoadRequested
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' These must stay identical to the names in the other three wrappers, because every
			''' FillProperties overload copies the same eleven values.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_TemporaryLicenseId = GartaNiaDB.SQLDataReader.GetOrdinal("TemporaryLicenseId")
				_CustomerId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomerId")
				_ConsultantId = GartaNiaDB.SQLDataReader.GetOrdinal("ConsultantId")
				_PinCode = GartaNiaDB.SQLDataReader.GetOrdinal("PinCode")
				_Ticket = GartaNiaDB.SQLDataReader.GetOrdinal("Ticket")
				_CreatedDate = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedDate")
				_StartDate = GartaNiaDB.SQLDataReader.GetOrdinal("StartDate")
				_EndDate = GartaNiaDB.SQLDataReader.GetOrdinal("EndDate")
				_State = GartaNiaDB.SQLDataReader.GetOrdinal("State")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_ActivatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("ActivatedBy")
			End Sub

			Private _TemporaryLicenseId As Integer
			Private _CustomerId As Integer
			Private _ConsultantId As Integer
			Private _PinCode As Integer
			Private _Ticket As Integer
			Private _CreatedDate As Integer
			Private _StartDate As Integer
			Private _EndDate As Integer
			Private _State As Integer
			Private _CreatedBy As Integer
			Private _ActivatedBy As Integer
			Public ReadOnly Property TemporaryLicenseId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_TemporaryLicenseId)
				End Get
			End Property
			Public ReadOnly Property CustomerId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CustomerId)
				End Get
			End Property
			Public ReadOnly Property ConsultantId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_ConsultantId)
				End Get
			End Property
			Public ReadOnly Property PinCode() As String
				Get
					Return GartaNiaDB.GetString(_PinCode)
				End Get
			End Property
			Public ReadOnly Property Ticket() As String
				Get
					Return GartaNiaDB.GetString(_Ticket)
				End Get
			End Property
			Public ReadOnly Property CreatedDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_CreatedDate)
				End Get
			End Property
			Public ReadOnly Property StartDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_StartDate)
				End Get
			End Property
			Public ReadOnly Property EndDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_EndDate)
				End Get
			End Property
			Public ReadOnly Property State() As Integer
				Get
					Return GartaNiaDB.GetInteger(_State)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As String
				Get
					Return GartaNiaDB.GetString(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property ActivatedBy() As String
				Get
					Return GartaNiaDB.GetString(_ActivatedBy)
				End Get
			End Property
		End Class

#End Region


	End Class
End Namespace
