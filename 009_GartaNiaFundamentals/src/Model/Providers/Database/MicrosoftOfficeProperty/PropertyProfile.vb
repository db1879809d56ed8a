' Stores and reads Microsoft Office property profiles in SQL Server, with one stored procedure for
' each operation, and overrides the profile operations of the inherited provider class. Every
' method opens its own connection from the provider's connection string, so no connection is
' shared between calls. Save, CheckName and InUse run ExecuteNonQuery and read the procedure's
' RETURN value. The loads get a SqlDataReader from a private _DR helper, wrap it in a nested class
' that finds columns by name, and copy each row into a new profile bound to this provider. Delete
' calls InUse first and stops if the profile is still referenced.
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty

Namespace Model.Providers.Database.MicrosoftOfficeProperty
	Public Class PropertyProfile
		Inherits Providers.MicrosoftOfficeProperty.PropertyProfile

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Casts the inherited Provider to this namespace's Provider type to reach
		''' ConnectionString; CType throws InvalidCastException if the stored provider is of another
		''' type.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return CType(Provider, Provider)
			End Get
		End Property
		''' <summary>
		''' Sends the profile's id, name and type to the save procedure and returns whatever integer
		''' that procedure RETURNs; the connection is closed in Finally even when the call throws.
		''' </summary>
		Public Overrides Function Save(propertyProfile As Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile) As Integer
			Dim SQLConn As Microsoft.Data.SqlClient.SqlConnection = New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim SQLComm As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("MicrosoftOfficePropertyProfile_Save", SQLConn)

			Try
				SQLComm.Parameters.Add("@ProfileId", SqlDbType.Int).Value = propertyProfile.PropertyProfileId
				' The parameter size is fixed at 255, so SqlClient cuts a longer name to 255
				' characters before sending it.
				SQLComm.Parameters.Add("@ProfileName", SqlDbType.NVarChar, 255).Value = propertyProfile.Name
				' The enum goes over the wire as its integer value, and the load methods cast it
				' back the same way.
				SQLComm.Parameters.Add("@ProfileType", SqlDbType.Int).Value = CInt(propertyProfile.Type)
				' A ReturnValue parameter captures the procedure's RETURN statement, not a result
				' set, and it is filled only after ExecuteNonQuery completes.
				SQLComm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

				SQLComm.CommandType = CommandType.StoredProcedure

				SQLConn.Open()

				SQLComm.ExecuteNonQuery()

				Return CType(SQLComm.Parameters("@ReturnId").Value, Integer)
			Finally
				SQLConn.Close()
			End Try
		End Function

		''' <summary>
		''' Asks the procedure about a name for a given profile id and type, and turns its integer
		''' RETURN into a Boolean.
		''' </summary>
		Public Overrides Function CheckName(profileId As Integer, name As String, type As Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfileType) As Boolean
			Dim SQLConn As Microsoft.Data.SqlClient.SqlConnection = New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim SQLComm As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("MicrosoftOfficePropertyProfile_CheckName", SQLConn)

			SQLComm.Parameters.Add("@ProfileId", SqlDbType.Int).Value = profileId
			SQLComm.Parameters.Add("@ProfileName", SqlDbType.NVarChar, 255).Value = name
			SQLComm.Parameters.Add("@ProfileType", SqlDbType.Int).Value = CInt(type)
			SQLComm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

			SQLComm.CommandType = CommandType.StoredProcedure

			Try
				SQLConn.Open()

				SQLComm.ExecuteNonQuery()
			Finally
				SQLConn.Close()
			End Try

			' The return parameter keeps its value after the connection closes, so it can be read
			' here; in Visual Basic a zero converts to False and any other integer, such as 1 or
			' -1, converts to True.
			Dim Result As Boolean = CType(SQLComm.Parameters("@ReturnId").Value, Boolean)
			SQLConn.Dispose()

			Return Result
		End Function

		''' <summary>
		''' Runs InUse before the delete parameters are built, so a referenced profile raises
		''' ObjectIsUsed and no delete is sent; InUse opens a separate connection of its own.
		''' </summary>
		Public Overrides Sub Delete(profileId As Integer)
			Dim SQLConn As Microsoft.Data.SqlClient.SqlConnection = New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim SQLComm As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("MicrosoftOfficePropertyProfile_Delete", SQLConn)

			Try
				If InUse(profileId) Then
					Throw New Exceptions.ObjectIsUsed
				End If

				SQLComm.Parameters.Add("@ProfileId", SqlDbType.Int).Value = profileId
				SQLComm.CommandType = CommandType.StoredProcedure

				SQLConn.Open()

				SQLComm.ExecuteNonQuery()
			Finally
				SQLConn.Close()
			End Try
		End Sub

		''' <summary>
		''' The procedure's RETURN value is read as a Boolean, so 0 means not in use and any nonzero
		''' value means in use.
		''' </summary>
		Public Overrides Function InUse(profileId As Integer) As Boolean
			Dim SQLConn As Microsoft.Data.SqlClient.SqlConnection = New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim SQLComm As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("MicrosoftOfficePropertyProfile_InUse", SQLConn)

			Try
				SQLComm.Parameters.Add("@ProfileId", SqlDbType.Int).Value = profileId
				SQLComm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				SQLComm.CommandType = CommandType.StoredProcedure

				SQLConn.Open()

				SQLComm.ExecuteNonQuery()

			Finally
				SQLConn.Close()
			End Try

			Return CType(SQLComm.Parameters("@ReturnId").Value, Boolean)
		End Function

		''' <summary>
		''' Returns one profile for each row of the by-type procedure, in reader order; if no rows
		''' match, the list is empty rather than Nothing.
		''' </summary>
		Public Overrides Function LoadByType(type As Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfileType) As GartaNiaObjectList(Of Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile)
			Dim Profiles As GartaNiaObjectList(Of Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile) = New GartaNiaObjectList(Of Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile)

			Dim DR As PropertyProfileLoadByType = Nothing

			Try
				' The wrapper takes over the reader, and closing it in Finally also closes the
				' connection opened by the helper.
				DR = New PropertyProfileLoadByType(PropertyProfileLoadByType_DR(type))

				Do While DR.Read()
					Dim Profile As Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile = New Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile(DatabaseProvider)

					Profile.Name = DR.ProfileName
					Profile.PropertyProfileId = DR.ProfileId
					' CType from Integer to the enum does not check the value, so a type number
					' with no matching member still loads without error.
					Profile.Type = CType(DR.ProfileType, Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfileType)

					Profiles.Add(Profile)
				Loop
			Finally
				If DR IsNot Nothing Then DR.Close()
			End Try

			Return Profiles
		End Function

		''' <summary>
		''' Returns Nothing when the procedure yields no row, and reads only the first row if it
		''' yields several.
		''' </summary>
		Public Overrides Function LoadById(profileId As Integer) As Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile
			Dim Profile As Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile = Nothing

			Dim DR As PropertyProfileLoadById = Nothing

			Try
				DR = New PropertyProfileLoadById(PropertyProfileLoadById_DR(profileId))

				If DR.Read() Then
					Profile = New Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile(DatabaseProvider)

					Profile.Name = DR.ProfileName
					Profile.PropertyProfileId = DR.ProfileId
					Profile.Type = CType(DR.ProfileType, Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfileType)
				End If

			Finally
				If DR IsNot Nothing Then DR.Close()
			End Try

			Return Profile
		End Function

		''' <summary>
		''' Opens the connection before the Try so that a failed Open throws straight to the caller,
		''' since no reader exists yet.
		''' </summary>
		Private Function PropertyProfileLoadByType_DR(type As Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfileType) As Microsoft.Data.SqlClient.SqlDataReader
			Dim SQLConn As Microsoft.Data.SqlClient.SqlConnection = New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim SQLComm As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("MicrosoftOfficePropertyProfile_LoadByType", SQLConn)

			SQLComm.Parameters.Add("@Type", SqlDbType.Int).Value = CInt(type)

			SQLComm.CommandType = CommandType.StoredProcedure

			SQLConn.Open()

			Try
				' CloseConnection hands this connection to the reader. Once the reader is returned,
				' closing it in the caller's Finally block is the only thing that closes the connection.
				Return SQLComm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				' ExecuteReader failed, so no reader owns the connection, and it must be closed
				' here before the exception is rethrown.
				SQLConn.Close()
				Throw
			End Try
		End Function

		Private Function PropertyProfileLoadById_DR(profileId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
			Dim SQLConn As Microsoft.Data.SqlClient.SqlConnection = New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim SQLComm As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("MicrosoftOfficePropertyProfile_LoadById", SQLConn)

			SQLComm.Parameters.Add("@ProfileId", SqlDbType.Int).Value = profileId

			SQLComm.CommandType = CommandType.StoredProcedure

			SQLConn.Open()

			Try
				Return SQLComm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				SQLConn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Maps the columns of the by-type result set. GetOrdinal looks up each column's position
		''' by name, and each property reads the current row at that position through GartaNiaDB.
		''' </summary>
		Private Class PropertyProfileLoadByType
			Inherits Provider.StoredProcedureWrapperBase

			''' <summary>
			''' These fields hold column positions, not values, which is why the ordinal for
			''' ProfileName is an Integer too.
			''' </summary>
			Private _ProfileId As Integer
			Private _ProfileName As Integer
			Private _ProfileType As Integer

			Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
				_ProfileName = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileName")
				_ProfileType = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileType")
			End Sub

			Public ReadOnly Property ProfileId As Integer
				Get
					Return GartaNiaDB.GetInteger(_ProfileId)
				End Get
			End Property

			Public ReadOnly Property ProfileName As String
				Get
					Return GartaNiaDB.GetString(_ProfileName)
				End Get
			End Property

			Public ReadOnly Property ProfileType As Integer
				Get
					Return GartaNiaDB.GetInteger(_ProfileType)
				End Get
			End Property
		End Class

		''' <summary>
		''' Same column mapping as PropertyProfileLoadByType, applied to the by-id result set; a
		''' change to the procedure's column names must be made in both classes.
		''' </summary>
		Private Class PropertyProfileLoadById
			Inherits Provider.StoredProcedureWrapperBase

			Private _ProfileId As Integer
			Private _ProfileName As Integer
			Private _ProfileType As Integer

			Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
				_ProfileName = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileName")
				_ProfileType = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileType")
			End Sub

			Public ReadOnly Property ProfileId As Integer
				Get
					Return GartaNiaDB.GetInteger(_ProfileId)
				End Get
			End Property

			Public ReadOnly Property ProfileName As String
				Get
					Return GartaNiaDB.GetString(_ProfileName)
				End Get
			End Property

			Public ReadOnly Property ProfileType As Integer
				Get
					Return GartaNiaDB.GetInteger(_ProfileType)
				End Get
			End Property
		End Class

		''' <summary>
		''' The first entry is the document type's own profile, if the type exists and has one;
		''' after it come all rows of the primary-profiles procedure, which takes no parameter.
		''' </summary>
		Public Overrides Function LoadPrimaryProfiles(documentTypeId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile)
			Dim Profiles As GartaNiaObjectList(Of Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile) = New GartaNiaObjectList(Of Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile)

			' Add the profile of the document type first
			Dim DocumentType As Fundamentals.Model.DocumentType = Fundamentals.Model.DocumentType.LoadById(DatabaseProvider, documentTypeId)

			' If the document type is missing or has no profile, the list holds only the primary
			' rows. Nothing removes duplicates, so a profile returned by both sources appears
			' twice.
			If DocumentType IsNot Nothing AndAlso DocumentType.PropertyProfile IsNot Nothing Then Profiles.Add(DocumentType.PropertyProfile)

			Dim DR As PropertyProfileLoadPrimary = Nothing

			Try
				' The reader is opened only after the document type lookup has finished, so the
				' two database calls never hold connections at the same time.
				DR = New PropertyProfileLoadPrimary(PropertyProfileLoadPrimary_DR())

				Do While DR.Read()
					Dim Profile As Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile = New Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile(DatabaseProvider)

					Profile.Name = DR.ProfileName
					Profile.PropertyProfileId = DR.ProfileId
					Profile.Type = CType(DR.ProfileType, Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfileType)

					Profiles.Add(Profile)
				Loop
			Finally
				If DR IsNot Nothing Then DR.Close()
			End Try

			Return Profiles
		End Function

		''' <summary>
		''' Same open, execute and close-on-failure pattern as the other _DR helpers, but with no
		''' parameters, so every call returns the same rows.
		''' </summary>
		Private Function PropertyProfileLoadPrimary_DR() As Microsoft.Data.SqlClient.SqlDataReader
			Dim SQLConn As Microsoft.Data.SqlClient.SqlConnection = New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim SQLComm As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("MicrosoftOfficePropertyProfile_LoadPrimaryProfiles", SQLConn)

			SQLComm.CommandType = CommandType.StoredProcedure

			SQLConn.Open()

			Try
				Return SQLComm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				SQLConn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Reads the primary-profiles result set with the same ProfileId, ProfileName and
		''' ProfileType columns as the other two wrappers.
		''' </summary>
		Private Class PropertyProfileLoadPrimary
			Inherits Provider.StoredProcedureWrapperBase

			Private _ProfileId As Integer
			Private _ProfileName As Integer
			Private _ProfileType As Integer

			Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
				_ProfileName = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileName")
				_ProfileType = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileType")
			End Sub

			Public ReadOnly Property ProfileId As Integer
				Get
					Return GartaNiaDB.GetInteger(_ProfileId)
				End Get
			End Property

			Public ReadOnly Property ProfileName As String
				Get
					Return GartaNiaDB.GetString(_ProfileName)
				End Get
			End Property

			Public ReadOnly Property ProfileType As Integer
				Get
					Return GartaNiaDB.GetInteger(_ProfileType)
				End Get
			End Property
		End Class
	End Class
End Namespace
