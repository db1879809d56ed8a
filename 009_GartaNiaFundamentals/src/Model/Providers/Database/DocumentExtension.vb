' Loads, saves, deletes and checks document extension records in SQL Server through stored
' procedures, and maps each result row onto a model DocumentExtension bound to this provider. Each
' read goes through a helper that opens a connection and returns a reader created with
' CommandBehavior.CloseConnection. A private wrapper class resolves the reader's column ordinals
' by name, and closing the wrapper in a Finally block also closes the connection. The two
' single-row loads get every flag except ExcludeFromMRU from their own procedure, then fill that
' flag by running LoadAll and scanning for the same id. Writes and checks open their own
' connection and read a stored procedure return value.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
	Public Class DocumentExtension
		Inherits GartaNia.Fundamentals.Model.Providers.DocumentExtension

		Public Sub New(provider As GartaNia.Fundamentals.Model.Provider)
			MyBase.New(provider)
		End Sub

        ''' <summary>
        ''' Casts the base Provider to the database Provider so that the connection string can be
        ''' reached. DirectCast throws InvalidCastException if this object was built with any other
        ''' provider type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

		''' <summary>
		''' Builds one model object per row of DocumentExtension_LoadAll, in the order the procedure
		''' returns them. An empty result gives an empty list, not Nothing.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentExtension)
			Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentExtension)
			' Stays Nothing if the reader helper throws, which is why the Finally block tests it
			' before closing.
			Dim dr As DocumentExtensionLoadAll

			Try
				dr = New DocumentExtensionLoadAll(DocumentExtensionLoadAll_DR)

				Dim ObjectData As GartaNia.Fundamentals.Model.DocumentExtension
				Do While dr.Read

					ObjectData = New GartaNia.Fundamentals.Model.DocumentExtension(Me.DatabaseProvider)
					FillProperties(ObjectData, dr)
					ObjectList.Add(ObjectData)

				Loop
			Finally
				' Closing the wrapper ends the reader. Because the reader was opened with
				' CloseConnection, this also releases the connection opened in
				' DocumentExtensionLoadAll_DR.
				If dr IsNot Nothing Then dr.Close()
			End Try
			
			Return ObjectList
		End Function

		' Fylla properties
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.DocumentExtension, ByVal dr As DocumentExtensionLoadAll)
			' Copies all ten columns of a LoadAll row, including ExcludeFromMRU, which the
			' single-row wrappers do not carry. The UseInIndexing and UseInImageIndexing columns
			' land in the differently named IndexThisExtension and IndexImagesOfThisExtension
			' properties.
			ObjectData.DocumentExtensionId = dr.ID
			ObjectData.Extension = dr.Extension
			ObjectData.DisplayName = dr.DisplayName
			ObjectData.IndexThisExtension = dr.UseInIndexing
			ObjectData.ReadOnly = dr.ReadOnly
			ObjectData.IndexImagesOfThisExtension = dr.UseInImageIndexing
			ObjectData.DisableMerge = dr.DisableMerge
			ObjectData.ExcludeFromMRU = dr.ExcludeFromMRU
			ObjectData.OpenWithSupport = dr.OpenWithSupport
			ObjectData.EditWithSupport = dr.EditWithSupport
		End Sub

		''' <summary>
		''' Opens a connection and returns an open reader that owns it. The caller must close the
		''' reader to free the connection.
		''' </summary>
		Private Function DocumentExtensionLoadAll_DR() As SQLDataReader

			Dim cn As New SQLConnection(Me.DatabaseProvider.ConnectionString)
			Dim cmd As New SQLCommand("DocumentExtension_LoadAll", cn)
			cmd.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				' CloseConnection ties the connection's lifetime to the reader, so the method can
				' return without closing cn. If ExecuteReader throws, no reader exists, so the
				' Catch closes cn itself before rethrowing.
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try

		End Function

		''' <summary>
		''' Finds the ExcludeFromMRU flag for one id by loading every extension and scanning the
		''' list in order. The first match wins, and an id with no row returns False. For example,
		''' with rows for ids 3 and 7 where 7 is excluded, id 7 gives True and id 9 gives False.
		''' </summary>
		Private Function LoadExcludeFromMRU(ByVal documentExtensionId As Integer) As Boolean
			For Each item As GartaNia.Fundamentals.Model.DocumentExtension In LoadAll()
				If item.DocumentExtensionId = documentExtensionId Then Return item.ExcludeFromMRU
			Next
			Return False
		End Function

		''' <summary>
		''' Returns Nothing when DocumentExtension_LoadById yields no row; otherwise only the first
		''' row is read.
		''' </summary>
		Public Overrides Function LoadById(ByVal documentExtensionId As Integer) As GartaNia.Fundamentals.Model.DocumentExtension
			Dim ObjectData As GartaNia.Fundamentals.Model.DocumentExtension
			Dim dr As DocumentExtensionLoadById

			Try
				dr = New DocumentExtensionLoadById(DocumentExtensionLoadById_DR(documentExtensionId))
				If dr.Read Then
					ObjectData = New GartaNia.Fundamentals.Model.DocumentExtension(Me.DatabaseProvider)

					ObjectData.DocumentExtensionId = dr.ID
					ObjectData.Extension = dr.Extension
					ObjectData.DisplayName = dr.DisplayName
					ObjectData.IndexThisExtension = dr.UseInIndexing
					ObjectData.ReadOnly = dr.ReadOnly
					ObjectData.IndexImagesOfThisExtension = dr.UseInImageIndexing
					ObjectData.DisableMerge = dr.DisableMerge
					ObjectData.OpenWithSupport = dr.OpenWithSupport
					ObjectData.EditWithSupport = dr.EditWithSupport
				Else
					' Returning from inside the Try still runs the Finally, so the reader and its
					' connection are closed on the not-found path too.
					Return Nothing
				End If
			Finally
				If dr IsNot Nothing Then dr.Close()
			End Try

			' Runs after the Finally has closed the first reader, so the LoadAll call inside opens
			' its own connection instead of overlapping this one. The LoadById reader has no
			' ExcludeFromMRU column, so the flag comes from this second query.
			ObjectData.ExcludeFromMRU = LoadExcludeFromMRU(ObjectData.DocumentExtensionId)
			Return ObjectData
		End Function

		''' <summary>
		''' Follows the same pattern as DocumentExtensionLoadAll_DR, passing the id as an Int
		''' parameter to DocumentExtension_LoadById.
		''' </summary>
		Private Function DocumentExtensionLoadById_DR(ByVal documentExtensionId As Integer) As SQLDataReader
			Dim cn As New SQLConnection(Me.DatabaseProvider.ConnectionString)
			Dim cmd As New SQLCommand("DocumentExtension_LoadById", cn) With {
				.CommandType = CommandType.StoredProcedure
			}
			cmd.Parameters.Add("@DocumentExtensionId", SqlDbType.Int).Value = documentExtensionId
			cn.Open()
			Try
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Looks up one extension by its text and uses the same two-step fill as LoadById. The
		''' matching is done by the stored procedure, and a missing match returns Nothing.
		''' </summary>
		Public Overrides Function LoadByExtension(ByVal extension As String) As GartaNia.Fundamentals.Model.DocumentExtension
			Dim documentExtension As GartaNia.Fundamentals.Model.DocumentExtension
			Dim dr As DocumentExtensionLoadByExtension

			Try
				dr = New DocumentExtensionLoadByExtension(DocumentExtensionLoadByExtension_DR(extension))
				If dr.Read Then
					documentExtension = New GartaNia.Fundamentals.Model.DocumentExtension(Me.DatabaseProvider)

					documentExtension.DocumentExtensionId = dr.ID
					documentExtension.Extension = dr.Extension
					documentExtension.DisplayName = dr.DisplayName
					documentExtension.IndexThisExtension = dr.UseInIndexing
					documentExtension.ReadOnly = dr.ReadOnly
					documentExtension.IndexImagesOfThisExtension = dr.UseInImageIndexing
					documentExtension.DisableMerge = dr.DisableMerge
					documentExtension.OpenWithSupport = dr.OpenWithSupport
					documentExtension.EditWithSupport = dr.EditWithSupport
				Else
					Return Nothing
				End If
			Finally
				If dr IsNot Nothing Then dr.Close()
			End Try

			documentExtension.ExcludeFromMRU = LoadExcludeFromMRU(documentExtension.DocumentExtensionId)
			Return documentExtension
		End Function

		Private Function DocumentExtensionLoadByExtension_DR(ByVal extension As String) As SQLDataReader
			Dim cn As New SQLConnection(Me.DatabaseProvider.ConnectionString)
			Dim cmd As New SQLCommand("DocumentExtension_LoadByExtension", cn) With {
				.CommandType = CommandType.StoredProcedure
			}
			' With Size set to 100, a longer string is cut to its first 100 characters before it
			' is sent. Two inputs that differ only after character 100 therefore reach the
			' procedure as the same value.
			cmd.Parameters.Add("@Extension", SqlDbType.NVarChar, 100).Value = extension
			cn.Open()
			Try
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Deletes only if the id exists and its extension is not in use. An unknown id is a silent
		''' no-op, and an extension in use raises ObjectIsUsed before any delete is sent.
		''' </summary>
		Public Overrides Sub Delete(ByVal documentExtensionId As Integer)
			Dim cn As New SQLConnection(Me.DatabaseProvider.ConnectionString)
			Dim cmd As New SQLCommand("DocumentExtension_Delete", cn)

			Try
				' LoadById and InUse each open and close their own connections, so cn here is
				' opened only after both checks pass.
				Dim documentExtension As GartaNia.Fundamentals.Model.DocumentExtension = LoadById(documentExtensionId)

				If documentExtension IsNot Nothing Then
					If InUse(documentExtension.Extension) Then
						Throw New Exceptions.ObjectIsUsed()
					End If

					cmd.Parameters.Add("@DocumentExtensionId", SqlDbType.Int).Value = documentExtensionId
					cmd.CommandType = CommandType.StoredProcedure
					cn.Open()
					cmd.ExecuteNonQuery()
				End If
			Finally
				' Closing a connection that was never opened, as on the not-found or in-use paths,
				' has no effect.
				cn.Close()
			End Try
		End Sub

		''' <summary>
		''' Sends every property to DocumentExtension_Save and returns the procedure's return value.
		''' The passed object is not updated with that value.
		''' </summary>
		Public Overrides Function Save(ByVal documentExtension As GartaNia.Fundamentals.Model.DocumentExtension) As Integer
			Dim cn As New SQLConnection(Me.DatabaseProvider.ConnectionString)
			Dim cmd As New SQLCommand("DocumentExtension_Save", cn)
			Dim res As Integer

			Try
				cmd.Parameters.Add("@DocumentExtensionId", SqlDbType.Int).Value = documentExtension.DocumentExtensionId
				cmd.Parameters.Add("@Extension", SqlDbType.NVarChar, 100).Value = documentExtension.Extension
				' DisplayName is limited to 50 characters here, so a 60-character name is sent as
				' its first 50.
				cmd.Parameters.Add("@DisplayName", SqlDbType.NVarChar, 50).Value = documentExtension.DisplayName
				cmd.Parameters.Add("@UseInIndexing", SqlDbType.Bit).Value = documentExtension.IndexThisExtension
				cmd.Parameters.Add("@ReadOnly", SqlDbType.Bit).Value = documentExtension.ReadOnly
				cmd.Parameters.Add("@UseInImageIndexing", SqlDbType.Bit).Value = documentExtension.IndexImagesOfThisExtension
				cmd.Parameters.Add("@DisableMerge", SqlDbType.Bit).Value = documentExtension.DisableMerge
				cmd.Parameters.Add("@ExcludeFromMRU", SqlDbType.Bit).Value = documentExtension.ExcludeFromMRU
				cmd.Parameters.Add("@OpenWithSupport", SqlDbType.Bit).Value = documentExtension.OpenWithSupport
				cmd.Parameters.Add("@EditWithSupport", SqlDbType.Bit).Value = documentExtension.EditWithSupport
				' The ReturnValue direction captures the procedure's RETURN code. Its parameter
				' name is only a local key for reading the value back below.
				cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

				cmd.CommandType = CommandType.StoredProcedure
				cn.Open()
				cmd.ExecuteNonQuery()
				' Read after ExecuteNonQuery, because the return value is only filled once the
				' command has run.
				res = CInt(cmd.Parameters("@ReturnId").Value)
			Finally
				cn.Close()
			End Try

			Return res
		End Function

		''' <summary>
		''' Passes an id and an extension text to DocumentExtension_CheckName and turns its return
		''' code into a Boolean. CBool maps 0 to False and any other value to True.
		''' </summary>
		Public Overrides Function CheckName(ByVal documentExtensionId As Integer, ByVal extension As String) As Boolean
			Dim cn As New SQLConnection(Me.DatabaseProvider.ConnectionString)
			Dim cmd As New SQLCommand("DocumentExtension_CheckName", cn)
			Dim res As Boolean

			Try
				cmd.Parameters.Add("@DocumentExtensionId", SqlDbType.Int).Value = documentExtensionId
				cmd.Parameters.Add("@Extension", SqlDbType.NVarChar, 100).Value = extension
				cmd.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue

				cmd.CommandType = CommandType.StoredProcedure
				cn.Open()
				cmd.ExecuteNonQuery()
				res = CBool(cmd.Parameters("@ReturnResult").Value)
			Finally
				cn.Close()
			End Try

			Return res
		End Function

		''' <summary>
		''' Reports whether the procedure considers the extension used. Delete relies on this check
		''' to refuse removal.
		''' </summary>
		Public Overrides Function InUse(ByVal extension As String) As Boolean
			Dim cn As New SQLConnection(Me.DatabaseProvider.ConnectionString)
			Dim cmd As New SQLCommand("DocumentExtension_InUse", cn)

			Try
				cmd.Parameters.Add("@Extension", SqlDbType.NVarChar, 100).Value = extension
				cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

				cmd.CommandType = CommandType.StoredProcedure
				cn.Open()
				cmd.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try

			' The return-value parameter keeps its value after the connection is closed, so it can
			' be read outside the Try. As in CheckName, 0 gives False and any nonzero code gives
			' True.
			Return CBool(cmd.Parameters("@ReturnResult").Value)
		End Function


		''' <summary>
		''' Wraps the LoadAll reader. Each underscore field holds a column ordinal, not a column
		''' value, which is why all of them are Integer.
		''' </summary>
		Private Class DocumentExtensionLoadAll
			Inherits Provider.StoredProcedureWrapperBase
			Private _ID As Integer
			Private _Extension As Integer
			Private _DisplayName As Integer
			Private _UseInIndexing As Integer
			Private _ReadOnly As Integer
			Private _UseInImageIndexing As Integer
			Private _DisableMerge As Integer
			Private _ExcludeFromMRU As Integer
			Private _OpenWithSupport As Integer
			Private _EditWithSupport As Integer

			Public Sub New(ByVal dataReader As SQLDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Resolves every column by name against the current result set. If the procedure stops
			''' returning any of these columns, GetOrdinal throws IndexOutOfRangeException.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_ID = SQLDataReader.GetOrdinal("ID")
				_Extension = SQLDataReader.GetOrdinal("Extension")
				_DisplayName = SQLDataReader.GetOrdinal("DisplayName")
				_UseInIndexing = SQLDataReader.GetOrdinal("UseInIndexing")
				_ReadOnly = SQLDataReader.GetOrdinal("ReadOnly")
				_UseInImageIndexing = SQLDataReader.GetOrdinal("UseInImageIndexing")
				_DisableMerge = SQLDataReader.GetOrdinal("DisableMerge")
				_ExcludeFromMRU = SQLDataReader.GetOrdinal("ExcludeFromMRU")
				_OpenWithSupport = SQLDataReader.GetOrdinal("OpenWithSupport")
				_EditWithSupport = SQLDataReader.GetOrdinal("EditWithSupport")
			End Sub

			''' <summary>
			''' Each getter passes its cached ordinal to a base class helper. The value it returns
			''' belongs to whichever row the last successful Read moved to.
			''' </summary>
			Public ReadOnly Property ID() As Integer
				Get
					Return GetInteger(_ID)
				End Get
			End Property

			Public ReadOnly Property Extension() As String
				Get
					Return GetString(_Extension)
				End Get
			End Property

			Public ReadOnly Property DisplayName() As String
				Get
					Return GetString(_DisplayName)
				End Get
			End Property

			Public ReadOnly Property UseInIndexing() As Boolean
				Get
					Return GetBoolean(_UseInIndexing)
				End Get
			End Property

			''' <summary>
			''' Brackets let the VB keyword ReadOnly serve as a property name; callers still write
			''' dr.ReadOnly.
			''' </summary>
			Public ReadOnly Property [ReadOnly]() As Boolean
				Get
					Return GetBoolean(_ReadOnly)
				End Get
			End Property

			Public ReadOnly Property UseInImageIndexing() As Boolean
				Get
					Return GetBoolean(_UseInImageIndexing)
				End Get
			End Property

			Public ReadOnly Property DisableMerge() As Boolean
				Get
					Return GetBoolean(_DisableMerge)
				End Get
			End Property

			Public ReadOnly Property ExcludeFromMRU() As Boolean
				Get
					Return GetBoolean(_ExcludeFromMRU)
				End Get
			End Property
			Public ReadOnly Property OpenWithSupport() As Boolean
				Get
					Return GetBoolean(_OpenWithSupport)
				End Get
			End Property

			Public ReadOnly Property EditWithSupport() As Boolean
				Get
					Return GetBoolean(_EditWithSupport)
				End Get
			End Property
		End Class

		''' <summary>
		''' Has the same shape as DocumentExtensionLoadAll minus the ExcludeFromMRU column, which is
		''' why LoadById fills that flag separately.
		''' </summary>
		Private Class DocumentExtensionLoadById
			Inherits Provider.StoredProcedureWrapperBase
			Private _ID As Integer
			Private _Extension As Integer
			Private _DisplayName As Integer
			Private _UseInIndexing As Integer
			Private _ReadOnly As Integer
			Private _UseInImageIndexing As Integer
			Private _DisableMerge As Integer
			Private _OpenWithSupport As Integer
			Private _EditWithSupport As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_ID = SQLDataReader.GetOrdinal("ID")
				_Extension = SQLDataReader.GetOrdinal("Extension")
				_DisplayName = SQLDataReader.GetOrdinal("DisplayName")
				_UseInIndexing = SQLDataReader.GetOrdinal("UseInIndexing")
				_ReadOnly = SQLDataReader.GetOrdinal("ReadOnly")
				_UseInImageIndexing = SQLDataReader.GetOrdinal("UseInImageIndexing")
				_DisableMerge = SQLDataReader.GetOrdinal("DisableMerge")
				_OpenWithSupport = SQLDataReader.GetOrdinal("OpenWithSupport")
				_EditWithSupport = SQLDataReader.GetOrdinal("EditWithSupport")
			End Sub

			Public ReadOnly Property ID() As Integer
				Get
					Return GetInteger(_ID)
				End Get
			End Property

			Public ReadOnly Property Extension() As String
				Get
					Return GetString(_Extension)
				End Get
			End Property

			Public ReadOnly Property DisplayName() As String
				Get
					Return GetString(_DisplayName)
				End Get
			End Property

			Public ReadOnly Property UseInIndexing() As Boolean
				Get
					Return GetBoolean(_UseInIndexing)
				End Get
			End Property

			Public ReadOnly Property [ReadOnly]() As Boolean
				Get
					Return GetBoolean(_ReadOnly)
				End Get
			End Property

			Public ReadOnly Property UseInImageIndexing() As Boolean
				Get
					Return GetBoolean(_UseInImageIndexing)
				End Get
			End Property

			Public ReadOnly Property DisableMerge() As Boolean
				Get
					Return GetBoolean(_DisableMerge)
				End Get
			End Property

			Public ReadOnly Property OpenWithSupport() As Boolean
				Get
					Return GetBoolean(_OpenWithSupport)
				End Get
			End Property

			Public ReadOnly Property EditWithSupport() As Boolean
				Get
					Return GetBoolean(_EditWithSupport)
				End Get
			End Property
		End Class

		''' <summary>
		''' Uses the same column set as DocumentExtensionLoadById and serves the lookup by extension
		''' text.
		''' </summary>
		Private Class DocumentExtensionLoadByExtension
			Inherits Provider.StoredProcedureWrapperBase
			Private _ID As Integer
			Private _Extension As Integer
			Private _DisplayName As Integer
			Private _UseInIndexing As Integer
			Private _ReadOnly As Integer
			Private _UseInImageIndexing As Integer
			Private _DisableMerge As Integer
			Private _OpenWithSupport As Integer
			Private _EditWithSupport As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_ID = SQLDataReader.GetOrdinal("ID")
				_Extension = SQLDataReader.GetOrdinal("Extension")
				_DisplayName = SQLDataReader.GetOrdinal("DisplayName")
				_UseInIndexing = SQLDataReader.GetOrdinal("UseInIndexing")
				_ReadOnly = SQLDataReader.GetOrdinal("ReadOnly")
				_UseInImageIndexing = SQLDataReader.GetOrdinal("UseInImageIndexing")
				_DisableMerge = SQLDataReader.GetOrdinal("DisableMerge")
				_OpenWithSupport = SQLDataReader.GetOrdinal("OpenWithSupport")
				_EditWithSupport = SQLDataReader.GetOrdinal("EditWithSupport")
			End Sub

			Public ReadOnly Property ID() As Integer
				Get
					Return GetInteger(_ID)
				End Get
			End Property

			Public ReadOnly Property Extension() As String
				Get
					Return GetString(_Extension)
				End Get
			End Property

			Public ReadOnly Property DisplayName() As String
				Get
					Return GetString(_DisplayName)
				End Get
			End Property

			Public ReadOnly Property UseInIndexing() As Boolean
				Get
					Return GetBoolean(_UseInIndexing)
				End Get
			End Property

			Public ReadOnly Property [ReadOnly]() As Boolean
				Get
					Return GetBoolean(_ReadOnly)
				End Get
			End Property

			Public ReadOnly Property UseInImageIndexing() As Boolean
				Get
					Return GetBoolean(_UseInImageIndexing)
				End Get
			End Property

			Public ReadOnly Property DisableMerge() As Boolean
				Get
					Return GetBoolean(_DisableMerge)
				End Get
			End Property

			Public ReadOnly Property OpenWithSupport() As Boolean
				Get
					Return GetBoolean(_OpenWithSupport)
				End Get
			End Property

			Public ReadOnly Property EditWithSupport() As Boolean
				Get
					Return GetBoolean(_EditWithSupport)
				End Get
			End Property
		End Class

	End Class
End Namespace
