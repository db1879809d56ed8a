' Database implementation of note-profile operations, each backed by one stored procedure: delete,
' name check, load all, save and visibility check. The scalar operations open a connection per
' call and take their result from a ReturnValue parameter once the procedure has run. LoadAll
' streams rows through a reader opened with CloseConnection and the nested NoteProfileLoadAll
' wrapper, and FillProperty copies each row into a Model.NoteProfile.
Imports SqlClient = Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Exceptions

Namespace Model.Providers.Database
	Public Class NoteProfile
		Inherits Model.Providers.NoteProfile

#Region "Constructors"

		Public Sub New(ByVal provider As Model.Providers.Database.Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Properties"

		Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
			Get
				Return Provider
			End Get
		End Property

#End Region

#Region "Operations"

		Public Overrides Function Delete(ByVal noteProfileId As Integer) As Integer
			Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("NoteProfile_Delete", conn)

			Try
				With cmd.Parameters
					.Add("@Id", SqlDbType.Int).Value = noteProfileId
					.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				End With

				cmd.CommandType = CommandType.StoredProcedure
				conn.Open()

				cmd.ExecuteNonQuery()

				' The return value is only filled in once ExecuteNonQuery completes. Finally still
				' closes conn after this Return has been evaluated.
				Return CType(cmd.Parameters("@ReturnId").Value, Integer)

			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
				If (conn IsNot Nothing) Then
					conn.Close()
				End If
			End Try

		End Function


		''' <summary>
		''' Sends the name as NVarChar(max), shown by the size of -1, and returns the procedure's
		''' bit return value as Boolean.
		''' </summary>
		Public Overrides Function CheckName(ByVal noteProfileId As Integer, ByVal name As String) As Boolean
			Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("NoteProfile_CheckName", conn)

			With cmd.Parameters
				.Add("@NoteProfileId", SqlDbType.Int).Value = noteProfileId
				.Add("@Name", SqlDbType.NVarChar, -1).Value = name
				.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
			End With

			cmd.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()

				cmd.ExecuteNonQuery()
			Finally
				conn.Close()
			End Try

			' A ReturnValue parameter keeps its value on the command after the connection is
			' closed, so it can be read here.
			Dim result As Boolean = CType(cmd.Parameters("@ReturnResult").Value, Boolean)

			conn.Dispose()

			Return result
		End Function

		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.NoteProfile)
			Dim objectDataList As New GartaNiaObjectList(Of Model.NoteProfile)

			Dim dr As NoteProfileLoadAll
			' The raw reader is kept apart from the wrapper, so if the wrapper constructor throws,
			' Finally can still close the reader and, through CloseConnection, its connection.
			Dim reader As SqlClient.SqlDataReader = Nothing

			Try
				reader = NoteProfileLoadAll_DR()
				dr = New NoteProfileLoadAll(reader)

				While (dr.Read())
					Dim objectData As New Model.NoteProfile(DatabaseProvider)
					FillProperty(objectData, dr)
					objectDataList.Add(objectData)
				End While
			Finally
				' dr is Nothing when the wrapper was never built. In that case the bare reader, if
				' one was opened, is closed instead.
				If (dr IsNot Nothing) Then
					dr.Close()
				ElseIf (reader IsNot Nothing) Then
					reader.Close()
				End If
			End Try

			Return objectDataList
		End Function

		Private Function NoteProfileLoadAll_DR() As SqlClient.SqlDataReader
			Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("NoteProfile_LoadAll", conn)

			cmd.CommandType = CommandType.StoredProcedure
			conn.Open()

			' CloseConnection ties the connection to the reader. Closing the reader closes the
			' connection, so this method closes conn itself only when no reader is created.
			Try
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Copies all five wrapper columns, including the user names, user groups and in-use flag,
		''' onto the model object.
		''' </summary>
		Private Sub FillProperty(ByVal objectData As Model.NoteProfile, ByVal dr As NoteProfileLoadAll)
			objectData.Id = dr.Id
			objectData.Name = dr.Name
			objectData.UserNames = dr.UserNames
			objectData.UserGroups = dr.UserGroups
			objectData.InUse = dr.InUse
		End Sub

		Public Overrides Function Save(ByVal noteProfile As Model.NoteProfile) As Integer
			Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("NoteProfile_Save", conn)

			Try
				With cmd.Parameters
					.Add("@Id", SqlDbType.Int).Value = noteProfile.Id
					.Add("@Name", SqlDbType.NVarChar, -1).Value = noteProfile.Name
					.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				End With

				cmd.CommandType = CommandType.StoredProcedure
				conn.Open()

				cmd.ExecuteNonQuery()

				Return CType(cmd.Parameters("@ReturnId").Value, Integer)

			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
				If (conn IsNot Nothing) Then
					conn.Close()
				End If
			End Try

		End Function

		''' <summary>
		''' Works like CheckName: the bit return value is read after the connection closes. Here the
		''' user is passed as an integer id.
		''' </summary>
		Public Overrides Function UserCanSeeProfile(ByVal noteProfileId As Integer, ByVal userId As Integer) As Boolean
			Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("NoteProfile_UserCanSeeProfile", conn)

			With cmd.Parameters
				.Add("@NoteProfileId", SqlDbType.Int).Value = noteProfileId
				.Add("@UserId", SqlDbType.Int).Value = userId
				.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
			End With

			cmd.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()

				cmd.ExecuteNonQuery()
			Finally
				conn.Close()
			End Try

			Dim result As Boolean = CType(cmd.Parameters("@ReturnResult").Value, Boolean)

			conn.Dispose()

			Return result
		End Function

#End Region

#Region "StoredProcedureWrapperClass"

		''' <summary>
		''' Caches the column positions of the NoteProfile_LoadAll result and exposes the current
		''' row as typed properties.
		''' </summary>
		Private Class NoteProfileLoadAll
			Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

			Private _Id As Integer
			Private _Name As Integer
			Private _UserNames As Integer
			Private _UserGroups As Integer
			Private _InUse As Integer

			Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				' The Id property reads the column named NoteProfileId, not Id.
				_Id = SQLDataReader.GetOrdinal("NoteProfileId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_UserNames = SQLDataReader.GetOrdinal("UserNames")
				_UserGroups = SQLDataReader.GetOrdinal("UserGroups")
				_InUse = SQLDataReader.GetOrdinal("InUse")
			End Sub

			Public ReadOnly Property Id As Integer
				Get
					Return GetInteger(_Id)
				End Get
			End Property

			Public ReadOnly Property Name As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property UserNames As String
				Get
					Return GetString(_UserNames)
				End Get
			End Property

			Public ReadOnly Property UserGroups As String
				Get
					Return GetString(_UserGroups)
				End Get
			End Property

			Public ReadOnly Property InUse As Boolean
				Get
					Return GetBoolean(_InUse)
				End Get
			End Property
		End Class



#End Region

	End Class

End Namespace
