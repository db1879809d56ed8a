' Stores and looks up email destination log rows, each tying an email address to a target record
' (TableId plus RecordId) with import settings, through SQL Server stored procedures. Every load
' method gets a SqlDataReader from a matching *_DR helper opened with
' CommandBehavior.CloseConnection and wraps it in a private reader class that holds column
' ordinals. It then picks a concrete DestinationLog subclass from the row's TableId and copies the
' columns with the FillProperties overload for that reader type. Closing the wrapper in Finally
' releases the connection as well. Save and DeleteObsolete each open, run and close their own
' connection, and every call takes its connection string from DatabaseProvider.
Option Explicit On
Option Strict On
Option Infer On

Imports Microsoft.Data
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNiaDB

Namespace Model.Providers.Database.Email

#Region "Base types"

	''' <summary>
	''' Database flavour of the email provider; it adds no storage of its own and hands merges
	''' straight back.
	''' </summary>
	Public Class Email
#Disable Warning BC40000 ' Type or member is obsolete
		Inherits GartaNia.Fundamentals.Model.Providers.Email.Email
#Enable Warning BC40000 ' Type or member is obsolete
		Public Sub New(provider As Model.Providers.Database.Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Typed view of the inherited Provider; the constructor accepts only a database Provider,
		''' which is the type this cast expects.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Model.Providers.Database.Provider
			Get
				Return CType(Provider, Model.Providers.Database.Provider)
			End Get
		End Property

#Disable Warning BC40000 ' Type or member is obsolete
		''' <summary>
		''' Returns the same instance it was given, with no fields changed and no database access.
		''' </summary>
		Public Overrides Function PerformMerge(Email As Model.Email.Email) As Model.Email.Email
#Enable Warning BC40000 ' Type or member is obsolete
			Return Email
		End Function

	End Class

#End Region

#Region "Class - DestinationLog"

	''' <summary>
	''' Database implementation of the destination log; every query and write goes through a stored
	''' procedure on DatabaseProvider.ConnectionString.
	''' </summary>
	Public Class DestinationLog
#Disable Warning BC40000 ' Type or member is obsolete
		Inherits GartaNia.Fundamentals.Model.Providers.Email.DestinationLog
#Enable Warning BC40000 ' Type or member is obsolete
		Public Sub New(provider As Model.Providers.Database.Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Used for ConnectionString and UserId; the cast relies on the constructor having been
		''' given a database Provider.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Model.Providers.Database.Provider
			Get
				Return CType(Provider, Model.Providers.Database.Provider)
			End Get
		End Property

#Disable Warning BC40000 ' Type or member is obsolete
		''' <summary>
		''' Reads only the first row returned for this address and the current provider user; gives
		''' Nothing when there is no row or the row's target type has no matching subclass.
		''' </summary>
		Public Overrides Function LoadExactMatch(provider As Model.Provider, emailAddress As String) As Model.Email.DestinationLog
#Enable Warning BC40000 ' Type or member is obsolete
			Dim RtnObject As Model.Email.DestinationLog = Nothing

			' Declared outside Try so Finally can test it; if GetExactMatchEmail_DR throws, dr
			' stays Nothing and nothing is closed here.
			Dim dr As GetExactMatchEmail = Nothing

			Try
				' The helper has already opened the connection, and closing this wrapper is what
				' closes it.
				dr = New GetExactMatchEmail(GetExactMatchEmail_DR(emailAddress))

				If dr.Read = True Then

					' TableId picks the subclass: Files gives DestinationLogFile and Folders gives
					' DestinationLogFileFolder. A ScannerCategories row gives
					' DestinationLogDailyMail only when its RecordId is ScannerCategoryId.Email;
					' for example a ScannerCategories row with any other RecordId leaves RtnObject
					' as Nothing.
					If dr.TableId = CInt(Enums.TableId.Files) Then
						RtnObject = New Model.Email.DestinationLogFile(provider)
					ElseIf dr.TableId = CInt(Enums.TableId.Folders) Then
						RtnObject = New Model.Email.DestinationLogFileFolder(provider)
					ElseIf dr.TableId = CInt(Enums.TableId.ScannerCategories) AndAlso dr.RecordId = CInt(Enums.ScannerCategoryId.Email) Then
						RtnObject = New Model.Email.DestinationLogDailyMail(provider)
					End If
					' Fills from the row that Read just moved to, while the reader is still open.
					If RtnObject IsNot Nothing Then FillProperties(RtnObject, dr)

				End If

			Finally
				' Closing the reader also closes the connection because of
				' CommandBehavior.CloseConnection in the helper.
				If dr IsNot Nothing Then dr.Close()

			End Try

			Return RtnObject

		End Function

#Disable Warning BC40000 ' Type or member is obsolete
		''' <summary>
		''' Builds a list from every row of the similar-address query; only Files and Folders rows
		''' become objects, and all other rows are skipped. No rows gives an empty list, never
		''' Nothing.
		''' </summary>
		Public Overrides Function LoadSimilarMatches(provider As Model.Provider, emailAddress As String) As GartaNiaObjectList(Of Model.Email.DestinationLog)
#Enable Warning BC40000 ' Type or member is obsolete
			Dim RtnObjects As New GartaNiaObjectList(Of Model.Email.DestinationLog)

			Dim dr As GetSimilarEmailList = Nothing

			Try
				dr = New GetSimilarEmailList(GetSimilarEmailList_DR(emailAddress))

				Do While dr.Read()

					Dim TempObject As Model.Email.DestinationLog = Nothing

					' This branch has no ScannerCategories case, so daily-mail rows never reach
					' the list from this method.
					If dr.TableId = CInt(Enums.TableId.Files) Then
						TempObject = New Model.Email.DestinationLogFile(provider)
					ElseIf dr.TableId = CInt(Enums.TableId.Folders) Then
						TempObject = New Model.Email.DestinationLogFileFolder(provider)
					End If

					' Rows with no matching subclass are dropped quietly instead of being added as
					' Nothing.
					If TempObject IsNot Nothing Then
						FillProperties(TempObject, dr)
						RtnObjects.Add(TempObject)
					End If

				Loop

			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If

			End Try

			Return RtnObjects

		End Function

		''' <summary>
		''' Writes one log entry through EmailDestinationLog_Save; what the procedure does with an
		''' existing entry is decided in the database.
		''' </summary>
		Public Overrides Sub Save(destinationLog As Model.Email.DestinationLog)

			' Uses a separate connection from any open reader, so Save can run on its own.
			Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("EmailDestinationLog_Save", con)

			cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = destinationLog.TableId
			cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = destinationLog.RecordId

			cmd.Parameters.Add("@Address", SqlDbType.NVarChar, 255).Value = destinationLog.EmailAddress.ToLower
			' Records the provider's current user, not destinationLog.UserId.
			cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId
			cmd.Parameters.Add("@DocumentTypeId", SqlDbType.Int).Value = destinationLog.DocumentTypeId
			cmd.Parameters.Add("@IsImportAttachment", SqlDbType.Bit).Value = destinationLog.IsImportAttachment
			cmd.Parameters.Add("@EmailImportType", SqlDbType.Int).Value = destinationLog.EmailImportType
			cmd.Parameters.Add("@EmailKey", SqlDbType.NVarChar).Value = destinationLog.EmailKey
			cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = destinationLog.DocumentId

			' Must be StoredProcedure so the command text is run as a procedure name with the
			' parameters above.
			cmd.CommandType = CommandType.StoredProcedure

			' Open sits outside Try, so if it fails there is no Close to run; once it is open,
			' Finally closes it even when the procedure throws.
			con.Open()
			Try
				cmd.ExecuteNonQuery()

			Finally
				con.Close()

			End Try

		End Sub

#Disable Warning BC40000 ' Type or member is obsolete
		''' <summary>
		''' Like LoadExactMatch but keeps every row, with the same three-way subclass choice; the
		''' helper sends only the address, with no user filter.
		''' </summary>
		Public Overrides Function LoadExactMatchList(provider As Model.Provider, emailAddress As String) As GartaNiaObjectList(Of Model.Email.DestinationLog)
#Enable Warning BC40000 ' Type or member is obsolete
			Dim RtnObjects As New GartaNiaObjectList(Of Model.Email.DestinationLog)

			Dim dr As GetExactMatchList = Nothing

			Try
				dr = New GetExactMatchList(GetExactMatchList_DR(emailAddress))

				Do While dr.Read()

					Dim TempObject As Model.Email.DestinationLog = Nothing

					If dr.TableId = CInt(Enums.TableId.Files) Then
						TempObject = New Model.Email.DestinationLogFile(provider)
					ElseIf dr.TableId = CInt(Enums.TableId.Folders) Then
						TempObject = New Model.Email.DestinationLogFileFolder(provider)
					ElseIf dr.TableId = CInt(Enums.TableId.ScannerCategories) AndAlso dr.RecordId = CInt(Enums.ScannerCategoryId.Email) Then
						TempObject = New Model.Email.DestinationLogDailyMail(provider)
					End If
					If TempObject IsNot Nothing Then
						FillProperties(TempObject, dr)
						RtnObjects.Add(TempObject)
					End If

				Loop

			Finally
				If dr IsNot Nothing Then dr.Close()

			End Try

			Return RtnObjects

		End Function

		''' <summary>
		''' Fills an object from an exact-match row; UserId comes from the provider's current user,
		''' not from the row.
		''' </summary>
		Private Overloads Sub FillProperties(ObjectData As Model.Email.DestinationLog, dr As GetExactMatchEmail)
			ObjectData.LastUsed = dr.LastUsed
			ObjectData.EmailAddress = dr.Address
			ObjectData.UserId = DatabaseProvider.UserId
			ObjectData.RecordId = dr.RecordId
			' Converts the integer column to the TableId enum; an integer that matches no enum
			' member is still kept as that value.
			ObjectData.TableId = CType(dr.TableId, TableId)
			ObjectData.DocumentTypeId = dr.DocumentTypeId
			ObjectData.IsImportAttachment = dr.IsImportAttachment
			ObjectData.EmailImportType = CType(dr.EmailImportType, Model.Email.DestinationLog.ImportType)
			ObjectData.DocumentId = dr.DocumentId
		End Sub

		''' <summary>
		''' Same mapping as the exact-match overload, used for the exact-match list reader.
		''' </summary>
		Private Overloads Sub FillProperties(ObjectData As Model.Email.DestinationLog, dr As GetExactMatchList)
			ObjectData.LastUsed = dr.LastUsed
			ObjectData.EmailAddress = dr.Address
			ObjectData.UserId = DatabaseProvider.UserId
			ObjectData.RecordId = dr.RecordId
			ObjectData.TableId = CType(dr.TableId, TableId)
			ObjectData.DocumentTypeId = dr.DocumentTypeId
			ObjectData.IsImportAttachment = dr.IsImportAttachment
			ObjectData.EmailImportType = CType(dr.EmailImportType, Model.Email.DestinationLog.ImportType)
			ObjectData.DocumentId = dr.DocumentId
		End Sub

		''' <summary>
		''' Overload for the similar-address reader; it sets no DocumentId, so the object keeps
		''' whatever default its type gives.
		''' </summary>
		Private Overloads Sub FillProperties(ObjectData As Model.Email.DestinationLog, dr As GetSimilarEmailList)
			ObjectData.LastUsed = dr.LastUsed
			ObjectData.EmailAddress = dr.Address
			ObjectData.UserId = DatabaseProvider.UserId
			ObjectData.RecordId = dr.RecordId
			ObjectData.TableId = CType(dr.TableId, TableId)
			ObjectData.DocumentTypeId = dr.DocumentTypeId
			ObjectData.IsImportAttachment = dr.IsImportAttachment
			ObjectData.EmailImportType = CType(dr.EmailImportType, Model.Email.DestinationLog.ImportType)
		End Sub

		''' <summary>
		''' Opens a reader for the exact-match procedure filtered by both address and the provider's
		''' UserId. The caller owns the reader and must close it, which also closes the connection.
		''' </summary>
		Public Function GetExactMatchEmail_DR(email As String) As SqlClient.SqlDataReader

			Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("EmailDestinationLog_SelectExactMatch", con)

			cmd.Parameters.Add("@Email", SqlDbType.NVarChar, 255).Value = email
			cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId

			cmd.CommandType = CommandType.StoredProcedure

			' The connection must be open before ExecuteReader; once the reader is returned, the
			' connection's lifetime belongs to the reader.
			con.Open()
			Try
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				' If ExecuteReader throws, no reader exists to close the connection, so it is
				' closed here before the error is rethrown to the caller.
				con.Close()
				Throw
			End Try

		End Function

		''' <summary>
		''' Same reader pattern as GetExactMatchEmail_DR, but for the similar-address procedure and
		''' with only the address as a parameter.
		''' </summary>
		Public Function GetSimilarEmailList_DR(email As String) As SqlClient.SqlDataReader

			Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("EmailAddress_SelectSimilarEmails", con)

			cmd.Parameters.Add("@Email", SqlDbType.NVarChar, 255).Value = email

			cmd.CommandType = CommandType.StoredProcedure

			con.Open()
			Try
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				con.Close()
				Throw
			End Try

		End Function

		''' <summary>
		''' Same reader pattern, for the exact-match list procedure with only the address as a
		''' parameter.
		''' </summary>
		Public Function GetExactMatchList_DR(email As String) As SqlClient.SqlDataReader

			Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("EmailDestinationLog_SelectExactMatchList", con)

			cmd.Parameters.Add("@Email", SqlDbType.NVarChar, 255).Value = email

			cmd.CommandType = CommandType.StoredProcedure

			con.Open()
			Try
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				con.Close()
				Throw
			End Try

		End Function

#Disable Warning BC40000 ' Type or member is obsolete

		''' <summary>
		''' Finds the log entry saved under an email key; only the first row is used, and the result
		''' is Nothing when there is no row or no matching subclass.
		''' </summary>
		Public Overrides Function LoadByEmailKey(emailKey As String) As Model.Email.DestinationLog
#Enable Warning BC40000 ' Type or member is obsolete
			Dim RtnObject As Model.Email.DestinationLog = Nothing

			Dim dr As GetByEmailKey = Nothing

			Try
				dr = New GetByEmailKey(GetByEmailKey_DR(emailKey))

				If dr.Read = True Then

					If dr.TableId = CInt(Enums.TableId.Files) Then
						' Uses the instance's own Provider, since this method takes no provider
						' argument.
						RtnObject = New Model.Email.DestinationLogFile(Provider)
					ElseIf dr.TableId = CInt(Enums.TableId.Folders) Then
						RtnObject = New Model.Email.DestinationLogFileFolder(Provider)
					ElseIf dr.TableId = CInt(Enums.TableId.ScannerCategories) AndAlso dr.RecordId = CInt(Enums.ScannerCategoryId.Email) Then
						RtnObject = New Model.Email.DestinationLogDailyMail(Provider)
					End If
					' FillProperties runs inside the Try, so the further user lookup it makes
					' happens while this reader's connection is still open.
					If RtnObject IsNot Nothing Then FillProperties(RtnObject, dr)

				End If

			Finally
				If dr IsNot Nothing Then dr.Close()

			End Try

			Return RtnObject

		End Function

		''' <summary>
		''' Unlike the other overloads, this one takes UserId from the row and also fills EmailKey
		''' and UserName.
		''' </summary>
		Private Overloads Sub FillProperties(ObjectData As Model.Email.DestinationLog, dr As GetByEmailKey)
			ObjectData.LastUsed = dr.LastUsed
			ObjectData.EmailAddress = dr.Address
			ObjectData.UserId = dr.UserId
			ObjectData.RecordId = dr.RecordId
			ObjectData.TableId = CType(dr.TableId, TableId)
			ObjectData.DocumentTypeId = dr.DocumentTypeId
			ObjectData.IsImportAttachment = dr.IsImportAttachment
			ObjectData.EmailImportType = CType(dr.EmailImportType, Model.Email.DestinationLog.ImportType)
			ObjectData.EmailKey = dr.EmailKey
			' Runs a further load per call to get the display name of the user stored on the row.
			ObjectData.UserName = Model.Users.UserInformation.LoadById(Provider, ObjectData.UserId).DisplayName
			ObjectData.DocumentId = dr.DocumentId
		End Sub

		''' <summary>
		''' Opens a reader for the email-key procedure; the caller must close it, which also closes
		''' the connection.
		''' </summary>
		Public Function GetByEmailKey_DR(emailKey As String) As SqlClient.SqlDataReader

			Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("EmailDestinationLog_LoadByEmailKey", con)

			' No size is given for this NVarChar parameter, unlike the 255 used for addresses.
			cmd.Parameters.Add("@EmailKey", SqlDbType.NVarChar).Value = emailKey

			cmd.CommandType = CommandType.StoredProcedure

			con.Open()
			Try
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				con.Close()
				Throw
			End Try

		End Function

		''' <summary>
		''' Runs EmailDestinationLog_DeleteObsolete with no parameters; which rows count as obsolete
		''' is decided by the procedure.
		''' </summary>
		Public Overrides Sub DeleteObsolete()

			Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("EmailDestinationLog_DeleteObsolete", con)

			cmd.CommandType = CommandType.StoredProcedure

			con.Open()
			Try
				cmd.ExecuteNonQuery()

			Finally
				con.Close()

			End Try

		End Sub

		''' <summary>
		''' Wraps the exact-match reader; each field stores a column position, and each property
		''' reads the current row's value at that position.
		''' </summary>
		Private Class GetExactMatchEmail
			Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

			''' <summary>
			''' Column ordinals, not values; they are set by GetOrdinal, so renaming a column in the
			''' procedure's result breaks the lookup there.
			''' </summary>
			Private _TableId As Integer
			Private _RecordId As Integer
			Private _UserId As Integer
			Private _LastUsed As Integer
			Private _Address As Integer
			Private _DocumentTypeId As Integer
			Private _IsImportAttachment As Integer
			Private _EmailImportType As Integer
			Private _DocumentId As Integer

			Public Sub New(dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Resolves each column name to its position once, so the properties can read by index
			''' on every row.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
				_Address = GartaNiaDB.SQLDataReader.GetOrdinal("Address")
				_DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
				_IsImportAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("IsImportAttachment")
				_EmailImportType = GartaNiaDB.SQLDataReader.GetOrdinal("EmailImportType")
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
			End Sub

			''' <summary>
			''' Value from the current row, so it changes after each Read.
			''' </summary>
			Public ReadOnly Property TableId As Integer
				Get
					Return GartaNiaDB.GetInteger(_TableId)
				End Get
			End Property

			Public ReadOnly Property RecordId As Integer
				Get
					Return GartaNiaDB.GetInteger(_RecordId)
				End Get
			End Property

			Public ReadOnly Property UserId As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property

			''' <summary>
			''' Holds a DateTime even though its ordinal field is an Integer; the field is only a
			''' column index.
			''' </summary>
			Public ReadOnly Property LastUsed As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_LastUsed)
				End Get
			End Property

			Public ReadOnly Property Address As String
				Get
					Return GartaNiaDB.GetString(_Address)
				End Get
			End Property

			Public ReadOnly Property DocumentTypeId As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentTypeId)
				End Get
			End Property

			Public ReadOnly Property IsImportAttachment As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_IsImportAttachment)
				End Get
			End Property

			Public ReadOnly Property EmailImportType As Integer
				Get
					Return GartaNiaDB.GetInteger(_EmailImportType)
				End Get
			End Property

			Public ReadOnly Property DocumentId As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentId)
				End Get
			End Property

		End Class

		''' <summary>
		''' Wrapper for the similar-address reader; it has no DocumentId column, which matches its
		''' FillProperties overload.
		''' </summary>
		Private Class GetSimilarEmailList
			Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

			Private _TableId As Integer
			Private _RecordId As Integer
			Private _UserId As Integer
			Private _LastUsed As Integer
			Private _Address As Integer
			Private _DocumentTypeId As Integer
			Private _IsImportAttachment As Integer
			Private _EmailImportType As Integer

			Public Sub New(dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
				_Address = GartaNiaDB.SQLDataReader.GetOrdinal("Address")
				_DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
				_IsImportAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("IsImportAttachment")
				_EmailImportType = GartaNiaDB.SQLDataReader.GetOrdinal("EmailImportType")
			End Sub

			Public ReadOnly Property TableId As Integer
				Get
					Return GartaNiaDB.GetInteger(_TableId)
				End Get
			End Property

			Public ReadOnly Property RecordId As Integer
				Get
					Return GartaNiaDB.GetInteger(_RecordId)
				End Get
			End Property

			Public ReadOnly Property UserId As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property

			Public ReadOnly Property LastUsed As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_LastUsed)
				End Get
			End Property

			Public ReadOnly Property Address As String
				Get
					Return GartaNiaDB.GetString(_Address)
				End Get
			End Property

			Public ReadOnly Property DocumentTypeId As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentTypeId)
				End Get
			End Property

			Public ReadOnly Property IsImportAttachment As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_IsImportAttachment)
				End Get
			End Property

			Public ReadOnly Property EmailImportType As Integer
				Get
					Return GartaNiaDB.GetInteger(_EmailImportType)
				End Get
			End Property

		End Class

		''' <summary>
		''' Wrapper for the exact-match list reader; it has the same columns as GetExactMatchEmail,
		''' including DocumentId.
		''' </summary>
		Private Class GetExactMatchList
			Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

			Private _TableId As Integer
			Private _RecordId As Integer
			Private _UserId As Integer
			Private _LastUsed As Integer
			Private _Address As Integer
			Private _DocumentTypeId As Integer
			Private _IsImportAttachment As Integer
			Private _EmailImportType As Integer
			Private _DocumentId As Integer

			Public Sub New(dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
				_Address = GartaNiaDB.SQLDataReader.GetOrdinal("Address")
				_DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
				_IsImportAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("IsImportAttachment")
				_EmailImportType = GartaNiaDB.SQLDataReader.GetOrdinal("EmailImportType")
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
			End Sub

			Public ReadOnly Property TableId As Integer
				Get
					Return GartaNiaDB.GetInteger(_TableId)
				End Get
			End Property

			Public ReadOnly Property RecordId As Integer
				Get
					Return GartaNiaDB.GetInteger(_RecordId)
				End Get
			End Property

			Public ReadOnly Property UserId As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property

			Public ReadOnly Property LastUsed As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_LastUsed)
				End Get
			End Property

			Public ReadOnly Property Address As String
				Get
					Return GartaNiaDB.GetString(_Address)
				End Get
			End Property

			Public ReadOnly Property DocumentTypeId As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentTypeId)
				End Get
			End Property

			Public ReadOnly Property IsImportAttachment As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_IsImportAttachment)
				End Get
			End Property

			Public ReadOnly Property EmailImportType As Integer
				Get
					Return GartaNiaDB.GetInteger(_EmailImportType)
				End Get
			End Property

			Public ReadOnly Property DocumentId As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentId)
				End Get
			End Property

		End Class

		''' <summary>
		''' Wrapper for the email-key reader; it adds Domain and EmailKey to the columns the other
		''' wrappers read.
		''' </summary>
		Private Class GetByEmailKey
			Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

			Private _TableId As Integer
			Private _RecordId As Integer
			Private _UserId As Integer
			Private _LastUsed As Integer
			Private _Address As Integer
			Private _DocumentTypeId As Integer
			Private _IsImportAttachment As Integer
			Private _EmailImportType As Integer
			Private _Domain As Integer
			Private _EmailKey As Integer
			Private _DocumentId As Integer

			Public Sub New(dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
				_Address = GartaNiaDB.SQLDataReader.GetOrdinal("Address")
				_DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
				_IsImportAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("IsImportAttachment")
				_EmailImportType = GartaNiaDB.SQLDataReader.GetOrdinal("EmailImportType")
				' The procedure's result must include a Domain column for this lookup to succeed,
				' even though FillProperties does not copy it.
				_Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
				_EmailKey = GartaNiaDB.SQLDataReader.GetOrdinal("EmailKey")
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
			End Sub

			Public ReadOnly Property TableId As Integer
				Get
					Return GartaNiaDB.GetInteger(_TableId)
				End Get
			End Property

			Public ReadOnly Property RecordId As Integer
				Get
					Return GartaNiaDB.GetInteger(_RecordId)
				End Get
			End Property

			Public ReadOnly Property UserId As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property

			Public ReadOnly Property LastUsed As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_LastUsed)
				End Get
			End Property

			Public ReadOnly Property Address As String
				Get
					Return GartaNiaDB.GetString(_Address)
				End Get
			End Property

			Public ReadOnly Property DocumentTypeId As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentTypeId)
				End Get
			End Property

			Public ReadOnly Property IsImportAttachment As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_IsImportAttachment)
				End Get
			End Property

			Public ReadOnly Property EmailImportType As Integer
				Get
					Return GartaNiaDB.GetInteger(_EmailImportType)
				End Get
			End Property

			Public ReadOnly Property Domain As String
				Get
					Return GartaNiaDB.GetString(_Domain)
				End Get
			End Property

			Public ReadOnly Property EmailKey As String
				Get
					Return GartaNiaDB.GetString(_EmailKey)
				End Get
			End Property

			Public ReadOnly Property DocumentId As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentId)
				End Get
			End Property

		End Class

	End Class


#End Region

End Namespace
