' Stores and reads signer roles in SQL Server by calling one stored procedure per operation: save,
' delete, three kinds of load and three yes-or-no checks. Each method opens its own connection
' from the provider's connection string and closes it before it returns, so no connection is
' shared between calls. A load goes through a private *_DR function that returns an open reader,
' then a private wrapper class that finds columns by name and reads typed values, then a
' FillProperties overload that copies one row into a new model object. Filling a row can start
' further loads of the role type and the linked picker field while the reader is still open.
Imports GartaNia.Fundamentals.Model.Metaforms
Imports GartaNia.Fundamentals.Model.Signing
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Signing
	''' <summary>
	''' Each override here maps one base operation onto the stored procedure named SignerRole_
	''' followed by the operation, such as SignerRole_Save or SignerRole_CheckRole.
	''' </summary>
	Public Class SignerRole
		Inherits Providers.Signing.SignerRole

#Region "Constructor"
		''' <summary>
		''' The provider is kept by the base class; DatabaseProvider casts it back whenever a
		''' connection string or nested load needs it.
		''' </summary>
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub
#End Region

#Region "Private properties"
		Private ReadOnly Property DatabaseProvider As Provider
			Get
				' CType throws InvalidCastException if the object given to the constructor is not
				' this database Provider type, so every database call depends on that cast
				' succeeding.
				Return CType(Provider, Provider)
			End Get
		End Property
#End Region

#Region "Save"
		''' <summary>
		''' Sends every persisted field of the role to SignerRole_Save and returns the integer the
		''' procedure gives as its return value.
		''' </summary>
		Public Overrides Function Save(signerRole As Model.Signing.SignerRole) As Integer
			Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim command As New SqlCommand("SignerRole_Save", connection)
			Try
				With command.Parameters
					.Add("@RoleId", SqlDbType.Int).Value = signerRole.RoleId
					.Add("@RoleTypeId", SqlDbType.Int).Value = signerRole.RoleTypeId
					' The name is sent with a declared size of 30, so the parameter cuts a longer
					' name to 30 characters.
					.Add("@RoleName", SqlDbType.NVarChar, 30).Value = signerRole.RoleName
					.Add("@SignerType", SqlDbType.Int).Value = CInt(signerRole.SignerType)
					.Add("@LinkedPicker", SqlDbType.Int).Value = signerRole.LinkedPickerId
					' cpi is written as the SignerRole column value; the loaders read that column
					' back and cast it to SigningEnums.SignerRole, so both sides must keep the
					' same integer meaning.
					.Add("@SignerRole", SqlDbType.Int).Value = CInt(signerRole.cpi)
					.Add("@ValidationType", SqlDbType.Int).Value = signerRole.ValidationType
					.Add("@DigitalValidationType", SqlDbType.Int).Value = signerRole.DigitalValidationType
					' A ReturnValue parameter takes the procedure's RETURN value, not a result
					' set; it is filled in only after ExecuteNonQuery has finished.
					.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				End With

				command.CommandType = CommandType.StoredProcedure
				connection.Open()

				command.ExecuteNonQuery()
				' The result is read from the return parameter after execution and converted with
				' CInt.
				Return CInt(command.Parameters("@ReturnId").Value)
			Catch ex As Exception
				' Any failure, including a SqlException, reaches the caller as a plain Exception
				' with the same message and the original failure as InnerException.
				Throw New Exception(ex.Message, ex)
			Finally
				' The connection is closed on success and on failure alike.
				If connection IsNot Nothing Then
					connection.Close()
				End If
			End Try
		End Function
#End Region

#Region "Delete"
		''' <summary>
		''' Calls SignerRole_Delete with the id. Nothing is returned, and errors are wrapped the
		''' same way as in Save.
		''' </summary>
		Public Overrides Sub Delete(signerRoleId As Integer)
			Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Try
				Dim command As New SqlCommand("SignerRole_Delete", connection)
				With command.Parameters
					.Add("@RoleId", SqlDbType.Int).Value = signerRoleId
				End With

				command.CommandType = CommandType.StoredProcedure
				connection.Open()

				command.ExecuteNonQuery()
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
				If connection IsNot Nothing Then
					connection.Close()
				End If
			End Try
		End Sub
#End Region

#Region "LoadById"
		''' <summary>
		''' Loads the signer role with the given id.
		''' </summary>
		Public Overrides Function LoadById(signerRoleId As Integer) As Model.Signing.SignerRole
			' Stays Nothing when the procedure returns no row, and that Nothing is what the caller
			' gets.
			Dim signerRole As Model.Signing.SignerRole = Nothing
			Dim dr As SignerRoleLoadById = Nothing
			Try
				' If SignerRoleLoadById_DR throws, dr stays Nothing, so the Finally block skips
				' Close.
				dr = New SignerRoleLoadById(SignerRoleLoadById_DR(signerRoleId))
				If dr.Read Then  'assuming unique
					' Only the first row is read. A new model object is created through the
					' provider before its fields are filled.
					signerRole = Model.Signing.SignerRole.Create(DatabaseProvider)
					FillProperties(signerRole, dr)
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return signerRole
		End Function

		''' <summary>
		''' Copies the current reader row into the model object. The same mapping appears in the two
		''' overloads below, so a change to one must be made in all three.
		''' </summary>
		Private Sub FillProperties(objectData As Model.Signing.SignerRole, dr As SignerRoleLoadById)
			objectData.RoleId = dr.RoleId
			objectData.RoleTypeId = dr.RoleTypeId
			' The role type is loaded only for an id above zero; with 0 or a negative id the
			' RoleType object is left unset.
			If objectData.RoleTypeId > 0 Then
				objectData.RoleType(False) = Global.GartaNia.Fundamentals.Model.Signing.SignerRoleType.LoadById(DatabaseProvider, objectData.RoleTypeId)
			End If
			objectData.RoleName = dr.RoleName
			' A VB CType to an enum does not check that the integer is a defined member, so any
			' stored number is accepted here.
			objectData.SignerType = CType(dr.SignerType, Model.Signing.SignerType)

			objectData.ValidationType = dr.ValidationType
			objectData.DigitalValidationType = dr.DigitalValidationType

			objectData.LinkedPickerId = dr.LinkedPicker
			' The picker field is loaded only for an id above zero. Each such load is an extra
			' database call made while the outer reader is still open.
			If objectData.LinkedPickerId > 0 Then
				objectData.LinkedPicker(False) = Global.GartaNia.Fundamentals.Model.MetaForms.Field.LoadByFieldId(DatabaseProvider, objectData.LinkedPickerId)
			End If
			objectData.cpi = CType(dr.SignerRole, SigningEnums.SignerRole)
		End Sub

		''' <summary>
		''' Returns an open reader on a new connection. The caller must close the reader, and with
		''' CloseConnection that also closes the connection.
		''' </summary>
		Private Function SignerRoleLoadById_DR(signerRoleId As Integer) As SqlDataReader
			Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim command As New SqlCommand("SignerRole_LoadById", connection)
			command.Parameters.Add("@RoleId", SqlDbType.Int).Value = signerRoleId
			command.CommandType = CommandType.StoredProcedure
			connection.Open()

			Try
				' CommandBehavior.CloseConnection ties the connection's lifetime to the reader,
				' because no other code keeps a reference to this connection.
				Return command.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				' If ExecuteReader fails no reader owns the connection, so it is closed here
				' before the exception is rethrown.
				connection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Wraps the reader for SignerRole_LoadById, turning column names into positions once and
		''' exposing each column as a typed property of the current row.
		''' </summary>
		Private Class SignerRoleLoadById
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' These fields hold column positions, not column values, which is why _RoleName is an
			''' Integer too.
			''' </summary>
			Private _RoleId As Integer
			Private _RoleTypeId As Integer
			Private _RoleName As Integer
			Private _SignerType As Integer
			Private _LinkedPicker As Integer
			Private _SignerRole As Integer
			Private _ValidationType As Integer
			Private _DigitalValidationType As Integer

			''' <summary>
			''' Positions are found by column name, so the procedure may change its column order,
			''' but each name must stay the same. SqlDataReader.GetOrdinal throws
			''' IndexOutOfRangeException for a name it does not find.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_RoleId = GartaNiaDB.SQLDataReader.GetOrdinal("RoleId")
				_RoleTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("RoleTypeId")
				_RoleName = GartaNiaDB.SQLDataReader.GetOrdinal("RoleName")
				_SignerType = GartaNiaDB.SQLDataReader.GetOrdinal("SignerType")
				_LinkedPicker = GartaNiaDB.SQLDataReader.GetOrdinal("LinkedPicker")
				_SignerRole = GartaNiaDB.SQLDataReader.GetOrdinal("SignerRole")
				_ValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("ValidationType")
				_DigitalValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("DigitalValidationType")
			End Sub

			''' <summary>
			''' Each property reads from whichever row the reader is on at the moment, so it only
			''' has meaning after Read has returned True.
			''' </summary>
			Public ReadOnly Property RoleId() As Int32
				Get
					Return GartaNiaDB.GetInteger(_RoleId)
				End Get
			End Property

			Public ReadOnly Property RoleTypeId() As Int32
				Get
					Return GartaNiaDB.GetInteger(_RoleTypeId)
				End Get
			End Property

			Public ReadOnly Property RoleName() As String
				Get
					Return GartaNiaDB.GetString(_RoleName)
				End Get
			End Property

			Public ReadOnly Property SignerType As Int32
				Get
					Return GartaNiaDB.GetInteger(_SignerType)
				End Get
			End Property

			Public ReadOnly Property LinkedPicker As Int32
				Get
					Return GartaNiaDB.GetInteger(_LinkedPicker)
				End Get
			End Property

			Public ReadOnly Property SignerRole As Int32
				Get
					Return GartaNiaDB.GetInteger(_SignerRole)

				End Get
			End Property

			Public ReadOnly Property ValidationType As Int32
				Get
					Return GartaNiaDB.GetInteger(_ValidationType)
				End Get
			End Property

			Public ReadOnly Property DigitalValidationType() As Int32
				Get
					Return GartaNiaDB.GetInteger(_DigitalValidationType)
				End Get
			End Property
		End Class
#End Region

#Region "LoadAll"
		''' <summary>
		''' Loads all signer roles.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Signing.SignerRole)
			' Returns an empty list, not Nothing, when the procedure gives no rows.
			Dim signerRoleList As New GartaNiaObjectList(Of Model.Signing.SignerRole)

			Dim dr As SignerRoleLoadAll = Nothing
			Try
				dr = New SignerRoleLoadAll(SignerRoleLoadAll_DR)
				While dr.Read
					' A new model object is created for each row, then filled and added in the
					' order the procedure returns the rows.
					Dim SignerRole As Model.Signing.SignerRole = Model.Signing.SignerRole.Create(DatabaseProvider)
					FillProperties(SignerRole, dr)
					signerRoleList.Add(SignerRole)
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return signerRoleList
		End Function

		''' <summary>
		''' Overload chosen for the SignerRoleLoadAll wrapper. Its mapping is the same as the
		''' LoadById overload.
		''' </summary>
		Private Sub FillProperties(objectData As Model.Signing.SignerRole, dr As SignerRoleLoadAll)
			objectData.RoleId = dr.RoleId
			objectData.RoleTypeId = dr.RoleTypeId
			If objectData.RoleTypeId > 0 Then
				objectData.RoleType(False) = Global.GartaNia.Fundamentals.Model.Signing.SignerRoleType.LoadById(DatabaseProvider, objectData.RoleTypeId)
			End If
			objectData.RoleName = dr.RoleName
			objectData.SignerType = CType(dr.SignerType, Model.Signing.SignerType)

			objectData.ValidationType = dr.ValidationType
			objectData.DigitalValidationType = dr.DigitalValidationType

			objectData.LinkedPickerId = dr.LinkedPicker
			If objectData.LinkedPickerId > 0 Then
				objectData.LinkedPicker(False) = Global.GartaNia.Fundamentals.Model.MetaForms.Field.LoadByFieldId(DatabaseProvider, objectData.LinkedPickerId)
			End If
			objectData.cpi = CType(dr.SignerRole, SigningEnums.SignerRole)
		End Sub

		''' <summary>
		''' Same open-and-hand-over pattern as SignerRoleLoadById_DR, but without parameters.
		''' </summary>
		Private Function SignerRoleLoadAll_DR() As SqlDataReader
			Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim command As New SqlCommand("SignerRole_LoadAll", connection)
			command.CommandType = CommandType.StoredProcedure
			connection.Open()

			Try
				Return command.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				connection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Reader wrapper for SignerRole_LoadAll. Its columns and properties match the LoadById
		''' wrapper.
		''' </summary>
		Private Class SignerRoleLoadAll
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _RoleId As Integer
			Private _RoleTypeId As Integer
			Private _RoleName As Integer
			Private _SignerType As Integer
			Private _LinkedPicker As Integer
			Private _SignerRole As Integer
			Private _ValidationType As Integer
			Private _DigitalValidationType As Integer

			Protected Overrides Sub GetOrdinal()
				_RoleId = GartaNiaDB.SQLDataReader.GetOrdinal("RoleId")
				_RoleTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("RoleTypeId")
				_RoleName = GartaNiaDB.SQLDataReader.GetOrdinal("RoleName")
				_SignerType = GartaNiaDB.SQLDataReader.GetOrdinal("SignerType")
				_LinkedPicker = GartaNiaDB.SQLDataReader.GetOrdinal("LinkedPicker")
				_SignerRole = GartaNiaDB.SQLDataReader.GetOrdinal("SignerRole")
				_ValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("ValidationType")
				_DigitalValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("DigitalValidationType")
			End Sub

			Public ReadOnly Property RoleId() As Int32
				Get
					Return GartaNiaDB.GetInteger(_RoleId)
				End Get
			End Property

			Public ReadOnly Property RoleTypeId() As Int32
				Get
					Return GartaNiaDB.GetInteger(_RoleTypeId)
				End Get
			End Property

			Public ReadOnly Property RoleName() As String
				Get
					Return GartaNiaDB.GetString(_RoleName)
				End Get
			End Property

			Public ReadOnly Property SignerType As Int32
				Get
					Return GartaNiaDB.GetInteger(_SignerType)
				End Get
			End Property

			Public ReadOnly Property LinkedPicker As Int32
				Get
					Return GartaNiaDB.GetInteger(_LinkedPicker)
				End Get
			End Property

			Public ReadOnly Property SignerRole As Int32
				Get
					Return GartaNiaDB.GetInteger(_SignerRole)

				End Get
			End Property

			Public ReadOnly Property ValidationType As Int32
				Get
					Return GartaNiaDB.GetInteger(_ValidationType)
				End Get
			End Property

			Public ReadOnly Property DigitalValidationType() As Int32
				Get
					Return GartaNiaDB.GetInteger(_DigitalValidationType)
				End Get
			End Property
		End Class
#End Region

#Region "LoadByRoleType"
		''' <summary>
		''' Loads the signer roles of the given role type.
		''' </summary>
		Public Overrides Function LoadByRoleType(roleTypeId As Integer, loadOnlySigners As Boolean) As GartaNiaObjectList(Of Model.Signing.SignerRole)
			' Like LoadAll but filtered by the procedure. With no matching rows the returned list
			' is empty.
			Dim signerRoleList As New GartaNiaObjectList(Of Model.Signing.SignerRole)

			Dim dr As SignerRoleLoadByRoleType = Nothing
			Try
				dr = New SignerRoleLoadByRoleType(SignerRoleLoadByRoleType_DR(roleTypeId, loadOnlySigners))
				While dr.Read
					Dim SignerRole As Model.Signing.SignerRole = Model.Signing.SignerRole.Create(DatabaseProvider)
					FillProperties(SignerRole, dr)
					signerRoleList.Add(SignerRole)
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return signerRoleList
		End Function

		Private Sub FillProperties(objectData As Model.Signing.SignerRole, dr As SignerRoleLoadByRoleType)
			objectData.RoleId = dr.RoleId
			objectData.RoleTypeId = dr.RoleTypeId
			If objectData.RoleTypeId > 0 Then
				objectData.RoleType(False) = Global.GartaNia.Fundamentals.Model.Signing.SignerRoleType.LoadById(DatabaseProvider, objectData.RoleTypeId)
			End If
			objectData.RoleName = dr.RoleName
			objectData.SignerType = CType(dr.SignerType, Model.Signing.SignerType)

			objectData.ValidationType = dr.ValidationType
			objectData.DigitalValidationType = dr.DigitalValidationType

			objectData.LinkedPickerId = dr.LinkedPicker
			If objectData.LinkedPickerId > 0 Then
				objectData.LinkedPicker(False) = Global.GartaNia.Fundamentals.Model.MetaForms.Field.LoadByFieldId(DatabaseProvider, objectData.LinkedPickerId)
			End If
			objectData.cpi = CType(dr.SignerRole, SigningEnums.SignerRole)
		End Sub

		Private Function SignerRoleLoadByRoleType_DR(roleTypeId As Integer, loadOnlySigners As Boolean) As SqlDataReader
			Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim command As New SqlCommand("SignerRole_LoadByRoleType", connection)
			command.Parameters.Add("@RoleTypeId", SqlDbType.Int).Value = roleTypeId
			' The Boolean flag goes into a parameter declared as Int.
			command.Parameters.Add("@LoadOnlySigners", SqlDbType.Int).Value = loadOnlySigners
			command.CommandType = CommandType.StoredProcedure
			connection.Open()

			Try
				Return command.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				connection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Reader wrapper for SignerRole_LoadByRoleType. It expects the same column names as the
		''' other two wrappers.
		''' </summary>
		Private Class SignerRoleLoadByRoleType
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _RoleId As Integer
			Private _RoleTypeId As Integer
			Private _RoleName As Integer
			Private _SignerType As Integer
			Private _LinkedPicker As Integer
			Private _SignerRole As Integer
			Private _ValidationType As Integer
			Private _DigitalValidationType As Integer

			Protected Overrides Sub GetOrdinal()
				_RoleId = GartaNiaDB.SQLDataReader.GetOrdinal("RoleId")
				_RoleTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("RoleTypeId")
				_RoleName = GartaNiaDB.SQLDataReader.GetOrdinal("RoleName")
				_SignerType = GartaNiaDB.SQLDataReader.GetOrdinal("SignerType")
				_LinkedPicker = GartaNiaDB.SQLDataReader.GetOrdinal("LinkedPicker")
				_SignerRole = GartaNiaDB.SQLDataReader.GetOrdinal("SignerRole")
				_ValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("ValidationType")
				_DigitalValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("DigitalValidationType")
			End Sub

			Public ReadOnly Property RoleId() As Int32
				Get
					Return GartaNiaDB.GetInteger(_RoleId)
				End Get
			End Property

			Public ReadOnly Property RoleTypeId() As Int32
				Get
					Return GartaNiaDB.GetInteger(_RoleTypeId)
				End Get
			End Property

			Public ReadOnly Property RoleName() As String
				Get
					Return GartaNiaDB.GetString(_RoleName)
				End Get
			End Property

			Public ReadOnly Property SignerType As Int32
				Get
					Return GartaNiaDB.GetInteger(_SignerType)
				End Get
			End Property

			Public ReadOnly Property LinkedPicker As Int32
				Get
					Return GartaNiaDB.GetInteger(_LinkedPicker)
				End Get
			End Property

			Public ReadOnly Property SignerRole As Int32
				Get
					Return GartaNiaDB.GetInteger(_SignerRole)

				End Get
			End Property

			Public ReadOnly Property ValidationType As Int32
				Get
					Return GartaNiaDB.GetInteger(_ValidationType)
				End Get
			End Property

			Public ReadOnly Property DigitalValidationType() As Int32
				Get
					Return GartaNiaDB.GetInteger(_DigitalValidationType)
				End Get
			End Property
		End Class
#End Region

#Region "Checkname"
		''' <summary>
		''' Asks SignerRole_CheckName about a name within a role type and returns the procedure's
		''' return value as a Boolean. The role id is passed along with the name.
		''' </summary>
		Public Overrides Function CheckName(signerRoleId As Integer, signerRoleTypeId As Integer, name As String) As Boolean
			Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim command As New SqlCommand("SignerRole_CheckName", connection)
			Try
				command.Parameters.Add("@RoleId", SqlDbType.Int).Value = signerRoleId
				' Sent with the same 30-character size as the name in Save.
				command.Parameters.Add("@RoleName", SqlDbType.NVarChar, 30).Value = name
				command.Parameters.Add("@RoleTypeId", SqlDbType.Int).Value = signerRoleTypeId
				command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

				command.CommandType = CommandType.StoredProcedure
				connection.Open()

				command.ExecuteNonQuery()
				' CBool turns 0 into False and any other value into True, so a procedure that
				' returns 1 or 2 gives True.
				Return CBool(command.Parameters("@ReturnResult").Value)

			Finally
				' There is no Catch here, so unlike Save and Delete the original exception reaches
				' the caller unwrapped once the connection is closed.
				connection.Close()
			End Try
		End Function
#End Region

#Region "CheckLinkedPicker"
		''' <summary>
		''' Same pattern as CheckName, but it asks SignerRole_CheckLinkedPicker about a picker id
		''' within a role type.
		''' </summary>
		Public Overrides Function CheckLinkedPicker(signerRoleId As Integer, signerRoleTypeId As Integer, linkedPickerId As Integer) As Boolean
			Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim command As New SqlCommand("SignerRole_CheckLinkedPicker", connection)
			Try
				command.Parameters.Add("@RoleId", SqlDbType.Int).Value = signerRoleId
				command.Parameters.Add("@RoleTypeId", SqlDbType.Int).Value = signerRoleTypeId
				command.Parameters.Add("@LinkedPickerId", SqlDbType.Int).Value = linkedPickerId
				command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

				command.CommandType = CommandType.StoredProcedure
				connection.Open()

				command.ExecuteNonQuery()
				Return CBool(command.Parameters("@ReturnResult").Value)

			Finally
				connection.Close()
			End Try
		End Function
#End Region

#Region "CheckRole"
		''' <summary>
		''' Same pattern as CheckName, but it asks SignerRole_CheckRole about a
		''' SigningEnums.SignerRole value within a role type.
		''' </summary>
		Public Overrides Function CheckRole(signerRoleId As Integer, signerRoleTypeId As Integer, signerRole As SigningEnums.SignerRole) As Boolean
			Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim command As New SqlCommand("SignerRole_CheckRole", connection)
			Try
				command.Parameters.Add("@RoleId", SqlDbType.Int).Value = signerRoleId
				' The enum is sent as its integer value, matching what Save writes to @SignerRole.
				command.Parameters.Add("@SignerRole", SqlDbType.Int).Value = CInt(signerRole)
				command.Parameters.Add("@RoleTypeId", SqlDbType.Int).Value = signerRoleTypeId
				command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

				command.CommandType = CommandType.StoredProcedure
				connection.Open()

				command.ExecuteNonQuery()
				Return CBool(command.Parameters("@ReturnResult").Value)

			Finally
				connection.Close()
			End Try
		End Function
#End Region

	End Class
End Namespace
