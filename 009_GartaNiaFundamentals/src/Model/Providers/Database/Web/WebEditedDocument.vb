' Maps edited-document records to SQL Server stored procedures and back, with one connection
' opened per call from the provider's connection string. Writes (Delete,
' DeleteObsoleteEditedDocuments, Save) build a command, run ExecuteNonQuery and close the
' connection in a Finally block. Each read goes through three layers: a private _DR function opens
' the connection and returns a SqlDataReader bound to it, a nested wrapper class caches column
' positions and exposes typed row values, and a FillProperties overload copies those values onto a
' Model.Web.WebEditedDocument. The public Load methods combine these layers and close the wrapper
' when they finish, which also closes the connection.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web
	''' <summary>
	''' Database implementation of the edited-document provider operations; every public member
	''' overrides a base member and talks to the database only through named stored procedures.
	''' </summary>
	Public Class WebEditedDocument
		Inherits Providers.Web.WebEditedDocument

		''' <summary>
		''' Passes the provider to the base class, which keeps it for the DatabaseProvider property
		''' below.
		''' </summary>
		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub 'New

		''' <summary>
		''' Narrows the inherited Provider to this namespace's Provider so ConnectionString and
		''' UserId can be read; CType throws InvalidCastException if the stored provider is of an
		''' incompatible type.
		''' </summary>
		Private ReadOnly Property DatabaseProvider() As Provider
			Get
				Return CType(Provider, Provider)
			End Get
		End Property

		''' <summary>
		''' Removes one record by its key; the stored procedure alone decides what happens when no
		''' row matches, since the return value and the affected-row count are ignored.
		''' </summary>
		Public Overrides Sub Delete(ByVal webEditedDocumentId As Integer)
			Dim dbCnDelete As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim spCommand As SqlCommand = New SqlCommand("WebEditedDocument_Delete", dbCnDelete)
			' The id is sent as an Int parameter, so zero or negative values reach the procedure
			' unchanged.
			spCommand.Parameters.Add("@WebEditedDocumentId", SqlDbType.Int).Value = webEditedDocumentId

			spCommand.CommandType = CommandType.StoredProcedure

			' Open comes before Try so the Finally block only ever closes a connection that
			' actually opened; if Open throws, there is nothing to close.
			dbCnDelete.Open()
			Try
				spCommand.ExecuteNonQuery()
			Finally
				dbCnDelete.Close()
			End Try
		End Sub 'Delete

		''' <summary>
		''' Runs a parameterless procedure; which rows count as obsolete is decided entirely on the
		''' server, and LoadObsoleteEditedDocuments can be called first to see the candidates.
		''' </summary>
		Public Overrides Sub DeleteObsoleteEditedDocuments()
			Dim dbConDelete As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim spCommand As SqlCommand = New SqlCommand("WebEditedDocument_DeleteObsoleteRecords", dbConDelete)

			spCommand.CommandType = CommandType.StoredProcedure

			dbConDelete.Open()
			Try
				spCommand.ExecuteNonQuery()
			Finally
				dbConDelete.Close()
			End Try
		End Sub 'DeleteObsoleteEditedDocuments

		''' <summary>
		''' Inserts or updates one record and returns its key; the key is also written back into the
		''' passed object, so the caller's instance matches the stored row afterwards.
		''' </summary>
		Public Overrides Function Save(ByVal webEditedDocument As Model.Web.WebEditedDocument) As Integer
			Dim dbConSave As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
			Dim spCommand As SqlCommand = New SqlCommand("WebEditedDocument_Save", dbConSave)
			With spCommand.Parameters
				' A key of zero marks a record that has not been stored yet; the same value also
				' selects the Created timestamp two parameters below.
				.Add("@WebEditedDocumentId", SqlDbType.Int).Value = webEditedDocument.WebEditedDocumentId
				.Add("@DocumentId", SqlDbType.NVarChar).Value = webEditedDocument.DocumentId
				' The user comes from the provider, not from webEditedDocument.UserId, so the row
				' is saved under the provider's current user whatever the object holds.
				.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
				.Add("@DocumentVersionId", SqlDbType.Int).Value = webEditedDocument.DocumentVersionId
				' Declared size 40 means SqlClient sends at most 40 characters of the token.
				.Add("@Token", SqlDbType.NVarChar, 40).Value = webEditedDocument.Token
				.Add("@Locks", SqlDbType.Int).Value = webEditedDocument.Locks
				.Add("@Unlocks", SqlDbType.Int).Value = webEditedDocument.Unlocks
				.Add("@Gets", SqlDbType.Int).Value = webEditedDocument.Gets
				.Add("@Puts", SqlDbType.Int).Value = webEditedDocument.Puts
				.Add("@RequestAgain", SqlDbType.Bit).Value = webEditedDocument.RequestAgain
				' Every optional timestamp passes through the same helper so a value the helper
				' treats as unset can reach the procedure as a database null rather than as a
				' date.
				.Add("@HeadProceeded", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(webEditedDocument.HeadProceeded)
				' For a new record (key 0) the creation time is set here to the current UTC time
				' and the object's Created value is ignored; for an existing record, e.g. key 57,
				' the object's Created is sent through the helper. CObj makes both branches Object
				' so If can return either one.
				.Add("@Created", SqlDbType.DateTime).Value = If(webEditedDocument.WebEditedDocumentId = 0, CObj(Date.UtcNow), Functions.DateTime.GetSqlDateOrDBNull(webEditedDocument.Created))
				.Add("@FirstLocked", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(webEditedDocument.FirstLocked)
				.Add("@FirstUnlocked", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(webEditedDocument.FirstUnlocked)
				.Add("@LastLocked", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(webEditedDocument.LastLocked)
				.Add("@LastUnlocked", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(webEditedDocument.LastUnlocked)
				.Add("@Obsolete", SqlDbType.Bit).Value = webEditedDocument.Obsolete
				' Receives the integer returned by the procedure's RETURN statement; no value is
				' set because ReturnValue parameters are filled only after execution.
				.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			End With

			spCommand.CommandType = CommandType.StoredProcedure

			dbConSave.Open()
			Try
				' ExecuteNonQuery fills the ReturnValue parameter when it completes, so the value
				' can still be read after the connection closes.
				spCommand.ExecuteNonQuery()
			Finally
				dbConSave.Close()
			End Try

			' Example: saving a new object with key 0 whose procedure returns 57 leaves the object
			' holding 57, so a later Save of the same object sends 57 and no longer sets Created
			' to the current time.
			webEditedDocument.WebEditedDocumentId = CInt(spCommand.Parameters("@ReturnId").Value)
			dbConSave.Dispose()

			Return webEditedDocument.WebEditedDocumentId
		End Function 'Save

		''' <summary>
		''' Typed view over the rows of WebEditedDocument_LoadByToken; the base class holds the
		''' reader, and this class adds the column lookups and one read-only property per column.
		''' </summary>
		Private Class WebEditedDocumentLoadByToken
			Inherits Provider.StoredProcedureWrapperBase

			''' <summary>
			''' Each field holds a column's ordinal in the result set, not a value, which is why all
			''' of them are Integer even for text, date and bit columns.
			''' </summary>
			Private _WebEditedDocumentId As Integer
			Private _DocumentId As Integer
			Private _UserId As Integer
			Private _DocumentVersionId As Integer
			Private _Token As Integer
			Private _Locks As Integer
			Private _Unlocks As Integer
			Private _Gets As Integer
			Private _Puts As Integer
			Private _RequestAgain As Integer
			Private _HeadProceeded As Integer
			Private _Created As Integer
			Private _FirstLocked As Integer
			Private _FirstUnlocked As Integer
			Private _LastLocked As Integer
			Private _LastUnlocked As Integer
			Private _Obsolete As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub 'New

			''' <summary>
			''' Looks each column up by name, so the procedure may return columns in any order, but
			''' every one of these seventeen names has to be present in its result.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_WebEditedDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebEditedDocumentId")
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
				_Token = GartaNiaDB.SQLDataReader.GetOrdinal("Token")
				_Locks = GartaNiaDB.SQLDataReader.GetOrdinal("Locks")
				_Unlocks = GartaNiaDB.SQLDataReader.GetOrdinal("Unlocks")
				_Gets = GartaNiaDB.SQLDataReader.GetOrdinal("Gets")
				_Puts = GartaNiaDB.SQLDataReader.GetOrdinal("Puts")
				_RequestAgain = GartaNiaDB.SQLDataReader.GetOrdinal("RequestAgain")
				_HeadProceeded = GartaNiaDB.SQLDataReader.GetOrdinal("HeadProceeded")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_FirstLocked = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLocked")
				_FirstUnlocked = GartaNiaDB.SQLDataReader.GetOrdinal("FirstUnlocked")
				_LastLocked = GartaNiaDB.SQLDataReader.GetOrdinal("LastLocked")
				_LastUnlocked = GartaNiaDB.SQLDataReader.GetOrdinal("LastUnlocked")
				_Obsolete = GartaNiaDB.SQLDataReader.GetOrdinal("Obsolete")
			End Sub

			''' <summary>
			''' Like each property below, reads the current row at the cached ordinal, so it is
			''' valid only after Read has returned True and before the reader moves on or closes.
			''' </summary>
			Public ReadOnly Property WebEditedDocumentId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebEditedDocumentId)
				End Get
			End Property

			Public ReadOnly Property DocumentId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentId)
				End Get
			End Property

			Public ReadOnly Property UserId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property

			Public ReadOnly Property DocumentVersionId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentVersionId)
				End Get
			End Property

			''' <summary>
			''' The only text column; its ordinal field is Integer like the rest, and only the
			''' getter returns String.
			''' </summary>
			Public ReadOnly Property Token() As String
				Get
					Return GartaNiaDB.GetString(_Token)
				End Get
			End Property

			Public ReadOnly Property Locks() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Locks)
				End Get
			End Property

			Public ReadOnly Property Unlocks() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Unlocks)
				End Get
			End Property

			Public ReadOnly Property Gets() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Gets)
				End Get
			End Property

			Public ReadOnly Property Puts() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Puts)
				End Get
			End Property

			Public ReadOnly Property RequestAgain() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_RequestAgain)
				End Get
			End Property

			''' <summary>
			''' The date columns go through GetDateTime; how a null value comes back is decided by
			''' that helper, not here.
			''' </summary>
			Public ReadOnly Property HeadProceeded() As Date
				Get
					Return GartaNiaDB.GetDateTime(_HeadProceeded)
				End Get
			End Property

			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property

			Public ReadOnly Property FirstLocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_FirstLocked)
				End Get
			End Property

			Public ReadOnly Property FirstUnlocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_FirstUnlocked)
				End Get
			End Property

			Public ReadOnly Property LastLocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastLocked)
				End Get
			End Property

			Public ReadOnly Property LastUnlocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastUnlocked)
				End Get
			End Property

			Public ReadOnly Property Obsolete() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Obsolete)
				End Get
			End Property
		End Class

		''' <summary>
		''' Copies all seventeen columns of the current row onto the model object, overwriting
		''' whatever it held; the overloads below differ only in the wrapper type, so the compiler
		''' picks one from the type of dr.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.Web.WebEditedDocument, ByVal dr As WebEditedDocumentLoadByToken)
			ObjectData.WebEditedDocumentId = dr.WebEditedDocumentId
			ObjectData.DocumentId = dr.DocumentId
			ObjectData.UserId = dr.UserId
			ObjectData.DocumentVersionId = dr.DocumentVersionId
			ObjectData.Token = dr.Token
			ObjectData.Locks = dr.Locks
			ObjectData.Unlocks = dr.Unlocks
			ObjectData.Gets = dr.Gets
			ObjectData.Puts = dr.Puts
			ObjectData.RequestAgain = dr.RequestAgain
			ObjectData.HeadProceeded = dr.HeadProceeded
			ObjectData.Created = dr.Created
			ObjectData.FirstLocked = dr.FirstLocked
			ObjectData.FirstUnlocked = dr.FirstUnlocked
			ObjectData.LastLocked = dr.LastLocked
			ObjectData.LastUnlocked = dr.LastUnlocked
			ObjectData.Obsolete = dr.Obsolete
		End Sub 'FillProperties

		''' <summary>
		''' Returns a reader that owns its connection; the caller has to close it, and closing it
		''' also closes the connection.
		''' </summary>
		Private Function WebEditedDocumentLoadByToken_DR(ByVal token As String) As SqlDataReader
			Dim dbCnGetList As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim spCommand As SqlCommand = New SqlCommand("WebEditedDocument_LoadByToken", dbCnGetList) With {.CommandType = CommandType.StoredProcedure}
			' The token is sent as Text here but as NVarChar(40) in Save; the procedure's own
			' parameter type decides how the two are matched.
			spCommand.Parameters.Add("@Token", SqlDbType.Text).Value = token
			dbCnGetList.Open()
			Try
				' CloseConnection ties the connection's lifetime to the reader, because this
				' method exits before the rows are read and can't close the connection itself.
				Return spCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				dbCnGetList.Close()
				Throw
			End Try
		End Function 'WebEditedDocumentLoadByToken_DR

		''' <summary>
		''' Returns the record for a token, or Nothing when the procedure returns no rows; callers
		''' have to check for Nothing.
		''' </summary>
		Public Overrides Function LoadByToken(ByVal token As String) As Model.Web.WebEditedDocument
			Dim newObject As Model.Web.WebEditedDocument = Nothing
			Dim dr As WebEditedDocumentLoadByToken = Nothing
			Try
				dr = New WebEditedDocumentLoadByToken(WebEditedDocumentLoadByToken_DR(token))
				' Only the first row is read; any further rows with the same token are ignored and
				' closed along with the reader.
				If dr.Read() Then
					newObject = New Model.Web.WebEditedDocument(DatabaseProvider)
					FillProperties(newObject, dr)
				End If
			Finally
				' dr is still Nothing when the _DR call threw, and in that case the _DR function
				' has already closed the connection.
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return newObject
		End Function 'LoadByToken

		''' <summary>
		''' Wrapper for WebEditedDocument_LoadLatestByDocumentId with the same seventeen columns; a
		''' separate class is kept so that each procedure's column lookups stay with their own
		''' reader.
		''' </summary>
		Private Class WebEditedDocumentLoadLatestByDocumentId
			Inherits Provider.StoredProcedureWrapperBase

			Private _WebEditedDocumentId As Integer
			Private _DocumentId As Integer
			Private _UserId As Integer
			Private _DocumentVersionId As Integer
			Private _Token As Integer
			Private _Locks As Integer
			Private _Unlocks As Integer
			Private _Gets As Integer
			Private _Puts As Integer
			Private _RequestAgain As Integer
			Private _HeadProceeded As Integer
			Private _Created As Integer
			Private _FirstLocked As Integer
			Private _FirstUnlocked As Integer
			Private _LastLocked As Integer
			Private _LastUnlocked As Integer
			Private _Obsolete As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub 'New

			''' <summary>
			''' The same name lookups as the other wrappers, so a column renamed in this procedure's
			''' result only breaks this load.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_WebEditedDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebEditedDocumentId")
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
				_Token = GartaNiaDB.SQLDataReader.GetOrdinal("Token")
				_Locks = GartaNiaDB.SQLDataReader.GetOrdinal("Locks")
				_Unlocks = GartaNiaDB.SQLDataReader.GetOrdinal("Unlocks")
				_Gets = GartaNiaDB.SQLDataReader.GetOrdinal("Gets")
				_Puts = GartaNiaDB.SQLDataReader.GetOrdinal("Puts")
				_RequestAgain = GartaNiaDB.SQLDataReader.GetOrdinal("RequestAgain")
				_HeadProceeded = GartaNiaDB.SQLDataReader.GetOrdinal("HeadProceeded")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_FirstLocked = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLocked")
				_FirstUnlocked = GartaNiaDB.SQLDataReader.GetOrdinal("FirstUnlocked")
				_LastLocked = GartaNiaDB.SQLDataReader.GetOrdinal("LastLocked")
				_LastUnlocked = GartaNiaDB.SQLDataReader.GetOrdinal("LastUnlocked")
				_Obsolete = GartaNiaDB.SQLDataReader.GetOrdinal("Obsolete")
			End Sub

			Public ReadOnly Property WebEditedDocumentId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebEditedDocumentId)
				End Get
			End Property

			Public ReadOnly Property DocumentId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentId)
				End Get
			End Property

			Public ReadOnly Property UserId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property

			Public ReadOnly Property DocumentVersionId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentVersionId)
				End Get
			End Property

			Public ReadOnly Property Token() As String
				Get
					Return GartaNiaDB.GetString(_Token)
				End Get
			End Property

			Public ReadOnly Property Locks() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Locks)
				End Get
			End Property

			Public ReadOnly Property Unlocks() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Unlocks)
				End Get
			End Property

			Public ReadOnly Property Gets() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Gets)
				End Get
			End Property

			Public ReadOnly Property Puts() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Puts)
				End Get
			End Property

			Public ReadOnly Property RequestAgain() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_RequestAgain)
				End Get
			End Property

			Public ReadOnly Property HeadProceeded() As Date
				Get
					Return GartaNiaDB.GetDateTime(_HeadProceeded)
				End Get
			End Property

			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property

			Public ReadOnly Property FirstLocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_FirstLocked)
				End Get
			End Property

			Public ReadOnly Property FirstUnlocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_FirstUnlocked)
				End Get
			End Property

			Public ReadOnly Property LastLocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastLocked)
				End Get
			End Property

			Public ReadOnly Property LastUnlocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastUnlocked)
				End Get
			End Property

			Public ReadOnly Property Obsolete() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Obsolete)
				End Get
			End Property
		End Class

		''' <summary>
		''' Overload for the latest-by-document wrapper; the body copies the same columns in the
		''' same order as the other overloads.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.Web.WebEditedDocument, ByVal dr As WebEditedDocumentLoadLatestByDocumentId)
			ObjectData.WebEditedDocumentId = dr.WebEditedDocumentId
			ObjectData.DocumentId = dr.DocumentId
			ObjectData.UserId = dr.UserId
			ObjectData.DocumentVersionId = dr.DocumentVersionId
			ObjectData.Token = dr.Token
			ObjectData.Locks = dr.Locks
			ObjectData.Unlocks = dr.Unlocks
			ObjectData.Gets = dr.Gets
			ObjectData.Puts = dr.Puts
			ObjectData.RequestAgain = dr.RequestAgain
			ObjectData.HeadProceeded = dr.HeadProceeded
			ObjectData.Created = dr.Created
			ObjectData.FirstLocked = dr.FirstLocked
			ObjectData.FirstUnlocked = dr.FirstUnlocked
			ObjectData.LastLocked = dr.LastLocked
			ObjectData.LastUnlocked = dr.LastUnlocked
			ObjectData.Obsolete = dr.Obsolete
		End Sub 'FillProperties

		''' <summary>
		''' Sends the document key as an Int and hands back a reader that closes its connection when
		''' it is closed.
		''' </summary>
		Private Function WebEditedDocumentLoadLatestByDocumentId_DR(ByVal documentId As Integer) As SqlDataReader
			Dim dbCnGetList As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim spCommand As SqlCommand = New SqlCommand("WebEditedDocument_LoadLatestByDocumentId", dbCnGetList) With {.CommandType = CommandType.StoredProcedure}
			spCommand.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
			dbCnGetList.Open()
			Try
				Return spCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				dbCnGetList.Close()
				Throw
			End Try
		End Function 'WebEditedDocumentLoadLatestByDocumentId_DR

		''' <summary>
		''' Returns the record the procedure lists first for a document, or Nothing if the document
		''' has none; what makes a row the latest is decided by the procedure's ordering, not here.
		''' </summary>
		Public Overrides Function LoadLatestByDocumentId(ByVal documentId As Integer) As Model.Web.WebEditedDocument
			Dim newObject As Model.Web.WebEditedDocument = Nothing
			Dim dr As WebEditedDocumentLoadLatestByDocumentId = Nothing
			Try
				dr = New WebEditedDocumentLoadLatestByDocumentId(WebEditedDocumentLoadLatestByDocumentId_DR(documentId))
				' Read is called once, so only the first row counts even if the procedure returns
				' several.
				If dr.Read() Then
					newObject = New Model.Web.WebEditedDocument(DatabaseProvider)
					FillProperties(newObject, dr)
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return newObject
		End Function 'LoadLatestByDocumentId

		''' <summary>
		''' Wrapper for WebEditedDocument_LoadObsolete, with the same columns as the other wrappers.
		''' </summary>
		Private Class WebEditedDocumentLoadObsolete
			Inherits Provider.StoredProcedureWrapperBase

			Private _WebEditedDocumentId As Integer
			Private _DocumentId As Integer
			Private _UserId As Integer
			Private _DocumentVersionId As Integer
			Private _Token As Integer
			Private _Locks As Integer
			Private _Unlocks As Integer
			Private _Gets As Integer
			Private _Puts As Integer
			Private _RequestAgain As Integer
			Private _HeadProceeded As Integer
			Private _Created As Integer
			Private _FirstLocked As Integer
			Private _FirstUnlocked As Integer
			Private _LastLocked As Integer
			Private _LastUnlocked As Integer
			Private _Obsolete As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub 'New

			Protected Overrides Sub GetOrdinal()
				_WebEditedDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebEditedDocumentId")
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
				_Token = GartaNiaDB.SQLDataReader.GetOrdinal("Token")
				_Locks = GartaNiaDB.SQLDataReader.GetOrdinal("Locks")
				_Unlocks = GartaNiaDB.SQLDataReader.GetOrdinal("Unlocks")
				_Gets = GartaNiaDB.SQLDataReader.GetOrdinal("Gets")
				_Puts = GartaNiaDB.SQLDataReader.GetOrdinal("Puts")
				_RequestAgain = GartaNiaDB.SQLDataReader.GetOrdinal("RequestAgain")
				_HeadProceeded = GartaNiaDB.SQLDataReader.GetOrdinal("HeadProceeded")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_FirstLocked = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLocked")
				_FirstUnlocked = GartaNiaDB.SQLDataReader.GetOrdinal("FirstUnlocked")
				_LastLocked = GartaNiaDB.SQLDataReader.GetOrdinal("LastLocked")
				_LastUnlocked = GartaNiaDB.SQLDataReader.GetOrdinal("LastUnlocked")
				_Obsolete = GartaNiaDB.SQLDataReader.GetOrdinal("Obsolete")
			End Sub

			Public ReadOnly Property WebEditedDocumentId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebEditedDocumentId)
				End Get
			End Property

			Public ReadOnly Property DocumentId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentId)
				End Get
			End Property

			Public ReadOnly Property UserId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property

			Public ReadOnly Property DocumentVersionId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentVersionId)
				End Get
			End Property

			Public ReadOnly Property Token() As String
				Get
					Return GartaNiaDB.GetString(_Token)
				End Get
			End Property

			Public ReadOnly Property Locks() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Locks)
				End Get
			End Property

			Public ReadOnly Property Unlocks() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Unlocks)
				End Get
			End Property

			Public ReadOnly Property Gets() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Gets)
				End Get
			End Property

			Public ReadOnly Property Puts() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Puts)
				End Get
			End Property

			Public ReadOnly Property RequestAgain() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_RequestAgain)
				End Get
			End Property

			Public ReadOnly Property HeadProceeded() As Date
				Get
					Return GartaNiaDB.GetDateTime(_HeadProceeded)
				End Get
			End Property

			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property

			Public ReadOnly Property FirstLocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_FirstLocked)
				End Get
			End Property

			Public ReadOnly Property FirstUnlocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_FirstUnlocked)
				End Get
			End Property

			Public ReadOnly Property LastLocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastLocked)
				End Get
			End Property

			Public ReadOnly Property LastUnlocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastUnlocked)
				End Get
			End Property

			Public ReadOnly Property Obsolete() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Obsolete)
				End Get
			End Property
		End Class

		''' <summary>
		''' Overload used for each row of the obsolete list.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.Web.WebEditedDocument, ByVal dr As WebEditedDocumentLoadObsolete)
			ObjectData.WebEditedDocumentId = dr.WebEditedDocumentId
			ObjectData.DocumentId = dr.DocumentId
			ObjectData.UserId = dr.UserId
			ObjectData.DocumentVersionId = dr.DocumentVersionId
			ObjectData.Token = dr.Token
			ObjectData.Locks = dr.Locks
			ObjectData.Unlocks = dr.Unlocks
			ObjectData.Gets = dr.Gets
			ObjectData.Puts = dr.Puts
			ObjectData.RequestAgain = dr.RequestAgain
			ObjectData.HeadProceeded = dr.HeadProceeded
			ObjectData.Created = dr.Created
			ObjectData.FirstLocked = dr.FirstLocked
			ObjectData.FirstUnlocked = dr.FirstUnlocked
			ObjectData.LastLocked = dr.LastLocked
			ObjectData.LastUnlocked = dr.LastUnlocked
			ObjectData.Obsolete = dr.Obsolete
		End Sub 'FillProperties

		''' <summary>
		''' Unlike the two keyed _DR functions, this one stores the reader in a local variable and
		''' returns it after the Try block; the effect is the same, since the Catch always rethrows.
		''' </summary>
		Private Function WebEditedDocumentLoadObsolete_DR() As SqlDataReader
			Dim dbCnGetList As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim spCommand As SqlCommand = New SqlCommand("WebEditedDocument_LoadObsolete", dbCnGetList)
			spCommand.CommandType = CommandType.StoredProcedure
			dbCnGetList.Open()
			Dim dr As SqlDataReader = Nothing
			Try
				dr = spCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				dbCnGetList.Close()
				Throw
			End Try

			Return dr
		End Function 'WebEditedDocumentLoadObsolete_DR

		''' <summary>
		''' Builds a list holding one object per row from the obsolete-records procedure; when the
		''' procedure returns no rows, the result is an empty list, never Nothing.
		''' </summary>
		Public Overrides Function LoadObsoleteEditedDocuments() As GartaNiaObjectList(Of Model.Web.WebEditedDocument)
			Dim objectList As GartaNiaObjectList(Of Model.Web.WebEditedDocument) = New GartaNiaObjectList(Of Model.Web.WebEditedDocument)
			Dim dr As WebEditedDocumentLoadObsolete = Nothing
			Try
				dr = New WebEditedDocumentLoadObsolete(WebEditedDocumentLoadObsolete_DR())
				While dr.Read()
					' List items come from the Create factory, while the single-record loads call
					' the constructor directly; both take the same provider.
					Dim newObject As Model.Web.WebEditedDocument = Model.Web.WebEditedDocument.Create(DatabaseProvider)
					FillProperties(newObject, dr)
					' A fresh object is made for every row before it is filled, so list entries
					' never share an instance.
					objectList.Add(newObject)
				End While
			Finally
				' Closing the wrapper ends the reader and, through CloseConnection, the
				' connection, whether the loop finished or threw part-way through.
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return objectList
		End Function 'LoadObsoleteEditedDocuments

		''' <summary>
		''' Wrapper for WebEditedDocument_LoadCorrectRecords, with the same columns as the other
		''' wrappers.
		''' </summary>
		Private Class WebEditedDocumentLoadCorrect
			Inherits Provider.StoredProcedureWrapperBase

			Private _WebEditedDocumentId As Integer
			Private _DocumentId As Integer
			Private _UserId As Integer
			Private _DocumentVersionId As Integer
			Private _Token As Integer
			Private _Locks As Integer
			Private _Unlocks As Integer
			Private _Gets As Integer
			Private _Puts As Integer
			Private _RequestAgain As Integer
			Private _HeadProceeded As Integer
			Private _Created As Integer
			Private _FirstLocked As Integer
			Private _FirstUnlocked As Integer
			Private _LastLocked As Integer
			Private _LastUnlocked As Integer
			Private _Obsolete As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub 'New

			Protected Overrides Sub GetOrdinal()
				_WebEditedDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebEditedDocumentId")
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
				_Token = GartaNiaDB.SQLDataReader.GetOrdinal("Token")
				_Locks = GartaNiaDB.SQLDataReader.GetOrdinal("Locks")
				_Unlocks = GartaNiaDB.SQLDataReader.GetOrdinal("Unlocks")
				_Gets = GartaNiaDB.SQLDataReader.GetOrdinal("Gets")
				_Puts = GartaNiaDB.SQLDataReader.GetOrdinal("Puts")
				_RequestAgain = GartaNiaDB.SQLDataReader.GetOrdinal("RequestAgain")
				_HeadProceeded = GartaNiaDB.SQLDataReader.GetOrdinal("HeadProceeded")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_FirstLocked = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLocked")
				_FirstUnlocked = GartaNiaDB.SQLDataReader.GetOrdinal("FirstUnlocked")
				_LastLocked = GartaNiaDB.SQLDataReader.GetOrdinal("LastLocked")
				_LastUnlocked = GartaNiaDB.SQLDataReader.GetOrdinal("LastUnlocked")
				_Obsolete = GartaNiaDB.SQLDataReader.GetOrdinal("Obsolete")
			End Sub

			Public ReadOnly Property WebEditedDocumentId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_WebEditedDocumentId)
				End Get
			End Property

			Public ReadOnly Property DocumentId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentId)
				End Get
			End Property

			Public ReadOnly Property UserId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property

			Public ReadOnly Property DocumentVersionId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentVersionId)
				End Get
			End Property

			Public ReadOnly Property Token() As String
				Get
					Return GartaNiaDB.GetString(_Token)
				End Get
			End Property

			Public ReadOnly Property Locks() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Locks)
				End Get
			End Property

			Public ReadOnly Property Unlocks() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Unlocks)
				End Get
			End Property

			Public ReadOnly Property Gets() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Gets)
				End Get
			End Property

			Public ReadOnly Property Puts() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Puts)
				End Get
			End Property

			Public ReadOnly Property RequestAgain() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_RequestAgain)
				End Get
			End Property

			Public ReadOnly Property HeadProceeded() As Date
				Get
					Return GartaNiaDB.GetDateTime(_HeadProceeded)
				End Get
			End Property

			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property

			Public ReadOnly Property FirstLocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_FirstLocked)
				End Get
			End Property

			Public ReadOnly Property FirstUnlocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_FirstUnlocked)
				End Get
			End Property

			Public ReadOnly Property LastLocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastLocked)
				End Get
			End Property

			Public ReadOnly Property LastUnlocked() As Date
				Get
					Return GartaNiaDB.GetDateTime(_LastUnlocked)
				End Get
			End Property

			Public ReadOnly Property Obsolete() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Obsolete)
				End Get
			End Property
		End Class

		''' <summary>
		''' Overload used for each row of the correct-records list.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.Web.WebEditedDocument, ByVal dr As WebEditedDocumentLoadCorrect)
			ObjectData.WebEditedDocumentId = dr.WebEditedDocumentId
			ObjectData.DocumentId = dr.DocumentId
			ObjectData.UserId = dr.UserId
			ObjectData.DocumentVersionId = dr.DocumentVersionId
			ObjectData.Token = dr.Token
			ObjectData.Locks = dr.Locks
			ObjectData.Unlocks = dr.Unlocks
			ObjectData.Gets = dr.Gets
			ObjectData.Puts = dr.Puts
			ObjectData.RequestAgain = dr.RequestAgain
			ObjectData.HeadProceeded = dr.HeadProceeded
			ObjectData.Created = dr.Created
			ObjectData.FirstLocked = dr.FirstLocked
			ObjectData.FirstUnlocked = dr.FirstUnlocked
			ObjectData.LastLocked = dr.LastLocked
			ObjectData.LastUnlocked = dr.LastUnlocked
			ObjectData.Obsolete = dr.Obsolete
		End Sub 'FillProperties

		''' <summary>
		''' Parameterless, like the obsolete variant; which rows count as correct is decided only by
		''' the procedure.
		''' </summary>
		Private Function WebEditedDocumentLoadCorrect_DR() As SqlDataReader
			Dim dbCnGetList As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim spCommand As SqlCommand = New SqlCommand("WebEditedDocument_LoadCorrectRecords", dbCnGetList)
			spCommand.CommandType = CommandType.StoredProcedure
			dbCnGetList.Open()
			Dim dr As SqlDataReader = Nothing
			Try
				dr = spCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				dbCnGetList.Close()
				Throw
			End Try

			Return dr
		End Function 'WebEditedDocumentLoadCorrect_DR

		''' <summary>
		''' Same pattern as LoadObsoleteEditedDocuments with a different procedure; it returns an
		''' empty list when there are no rows and rethrows any database error after closing the
		''' reader.
		''' </summary>
		Public Overrides Function LoadCorrectEditedDocuments() As GartaNiaObjectList(Of Model.Web.WebEditedDocument)
			Dim objectList As GartaNiaObjectList(Of Model.Web.WebEditedDocument) = New GartaNiaObjectList(Of Model.Web.WebEditedDocument)
			Dim dr As WebEditedDocumentLoadCorrect = Nothing
			Try
				dr = New WebEditedDocumentLoadCorrect(WebEditedDocumentLoadCorrect_DR())
				While dr.Read()
					' Each row gets its own factory-created object, filled from the current row
					' before it is added.
					Dim newObject As Model.Web.WebEditedDocument = Model.Web.WebEditedDocument.Create(DatabaseProvider)
					FillProperties(newObject, dr)
					objectList.Add(newObject)
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return objectList
		End Function 'LoadCorrectEditedDocuments

	End Class 'WebEditedDocument
End Namespace
