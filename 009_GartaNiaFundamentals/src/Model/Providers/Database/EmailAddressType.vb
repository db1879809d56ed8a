' Stores and reads email address types in SQL Server through stored procedures, using the database
' provider's connection string. Each load method gets a SqlDataReader from a private _DR helper
' that opens it with CommandBehavior.CloseConnection. It wraps that reader in a nested class that
' finds column ordinals by name, then copies each row into a model object through the
' FillProperties overload that matches the wrapper's type. Names are translated with the current
' user's language in LoadByTableId always, and in LoadAll only when asked. Save, Delete and the
' check methods open one connection per call, run one procedure and read back its integer return
' value where there is one.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Providers.AddressBook
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database

	''' <summary>
	''' Database-backed version of the address book email address type provider. Each public method
	''' opens and releases its own connection, so no connection is shared between calls.
	''' </summary>
	Public Class EmailAddressType
		Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.EmailAddressType

#Region " Fields "

#End Region

#Region " Properties "

		''' <summary>
		''' The constructor only accepts a Database.Provider, and this cast turns the base Provider
		''' back into that type. Without it, ConnectionString and CurrentUser could not be reached.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Database.Provider
			Get
				Return CType(Me.Provider, Provider)
			End Get
		End Property

#End Region

#Region " Constructor "

		''' <summary>
		''' The database provider is handed to the base class, and DatabaseProvider later reads it
		''' back through Me.Provider.
		''' </summary>
		Public Sub New(ByVal provider As Database.Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Public Methods "

		''' <summary>
		''' Returns the first row of EmailAddressType_SelectById as a new model object, or Nothing
		''' when the procedure returns no rows. The name is copied as stored, without label
		''' translation.
		''' </summary>
		Public Overrides Function LoadById(ByVal EmailAddressTypeId As Integer) As Model.AddressBook.EmailAddressType
			Dim ObjectData As Model.AddressBook.EmailAddressType = Nothing
			Dim dr As EmailAddressTypeLoadById = Nothing

			Try
				' If the _DR helper throws, dr stays Nothing, and the Finally block checks for
				' that before closing.
				dr = New EmailAddressTypeLoadById(EmailAddressTypeLoadById_DR(EmailAddressTypeId))

				' Only one Read is made, so any further rows from the procedure are ignored.
				If dr.Read Then
					ObjectData = New GartaNia.Fundamentals.Model.AddressBook.EmailAddressType(Me.DatabaseProvider)
					FillProperties(ObjectData, dr)
				End If
			Finally
				' The reader was opened with CommandBehavior.CloseConnection, so the connection is
				' meant to be released when the reader is closed here.
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return ObjectData
		End Function

		''' <summary>
		''' Builds one model object per row of EmailAddressType_SelectAll, in the order the
		''' procedure returns them. An empty result gives an empty list rather than Nothing.
		''' </summary>
		Public Overrides Function LoadAll(translateLabels As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.EmailAddressType)
			Dim GartaNiaObjectList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.EmailAddressType) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.EmailAddressType)

			Dim dr As EmailAddressType.EmailTypeLoadAll = Nothing

			Try
				' The wrapper type picks the FillProperties overload that takes translateLabels.
				dr = New EmailTypeLoadAll(EmailTypeLoadAll_DR())

				' Each object gets the database provider, so it is tied to the same connection
				' string and current user as this provider.
				While dr.Read
					Dim newObject As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType = New Model.AddressBook.EmailAddressType(Me.DatabaseProvider)
					FillProperties(newObject, dr, translateLabels)
					GartaNiaObjectList.Add(newObject)
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return GartaNiaObjectList
		End Function

		''' <summary>
		''' Copies one EmailTypeLoadAll row into the model. Only the Name step changes with
		''' translateLabels; every other column is copied straight across.
		''' </summary>
		Private Overloads Sub FillProperties(ByVal ObjectData As Model.AddressBook.EmailAddressType, ByVal dr As EmailAddressType.EmailTypeLoadAll, ByVal translateLabels As Boolean)
			With ObjectData
				.EmailAddressTypeId = dr.EmailAddressTypeId

				If translateLabels Then
					' The language id defaults to 1 and keeps that value unless every condition in
					' the next check holds.
					Dim LanguageId As Integer = 1
					' The user's language is used only if the provider and current user both exist
					' and the language is a defined member of Languages. For example, a language
					' value of 99 that is not in the enum leaves LanguageId at 1.
					If Me.DatabaseProvider IsNot Nothing AndAlso Me.DatabaseProvider.CurrentUser IsNot Nothing AndAlso [Enum].IsDefined(GetType(Enums.Languages), Me.DatabaseProvider.CurrentUser.Language) Then
						LanguageId = Me.DatabaseProvider.CurrentUser.Language
					End If

					' The stored name is passed through Label.GetLabelIfIsLabel with the chosen
					' language id, so the model holds whatever text that call returns.
					.Name = Label.GetLabelIfIsLabel(dr.Name, LanguageId)
				Else
					.Name = dr.Name
				End If

				' CType to an enum does not check the value, so an OutlookType number that is not
				' defined in OutlookEmailAddressType is kept as a raw enum value.
				.OutlookType = CType(dr.OutlookType, GartaNia.Fundamentals.Model.AddressBook.EmailAddressType.OutlookEmailAddressType)
				.ShowOnCompany = dr.ShowOnCompany
				.ShowOnPerson = dr.ShowOnPerson
				.ShowOnUser = dr.ShowOnUser
				.Locked = dr.Locked
			End With
		End Sub

		''' <summary>
		''' Overload for single-row loads by id. Name is copied without translation, unlike the
		''' LoadAll and LoadByTableId overloads.
		''' </summary>
		Private Overloads Sub FillProperties(ByVal ObjectData As Model.AddressBook.EmailAddressType, ByVal dr As EmailAddressType.EmailAddressTypeLoadById)
			With ObjectData
				.EmailAddressTypeId = dr.EmailAddressTypeId
				.Name = dr.Name
				.OutlookType = CType(dr.OutlookType, GartaNia.Fundamentals.Model.AddressBook.EmailAddressType.OutlookEmailAddressType)
				.ShowOnCompany = dr.ShowOnCompany
				.ShowOnPerson = dr.ShowOnPerson
				.ShowOnUser = dr.ShowOnUser
				.Locked = dr.Locked
			End With
		End Sub

		''' <summary>
		''' Sends every model field to EmailAddressType_Save and returns the procedure's integer
		''' return value. Whether the id means insert or update is decided inside the procedure.
		''' </summary>
		Public Overrides Function Save(emailAddressType As Model.AddressBook.EmailAddressType) As Integer
			Dim SqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim SqlCommand As New SqlCommand("EmailAddressType_Save", SqlConnection)

			' We choose the return to be Int32 in order to send back a success code
			Dim returnValue As Integer = 0

			Try
				With emailAddressType
					' The current EmailAddressTypeId is sent even for a new object, so the
					' procedure receives whatever value the model holds.
					SqlCommand.Parameters.Add("@EmailAddressTypeId", SqlDbType.Int).Value = .EmailAddressTypeId
					' Name is declared as NVarChar with size 50, matching the size used by
					' CheckName.
					SqlCommand.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = .Name
					' The enum is converted to Int here so the parameter carries its numeric
					' value.
					SqlCommand.Parameters.Add("@OutlookType", SqlDbType.Int).Value = CInt(.OutlookType)
					SqlCommand.Parameters.Add("@ShowOnCompany", SqlDbType.Bit).Value = .ShowOnCompany
					SqlCommand.Parameters.Add("@ShowOnPerson", SqlDbType.Bit).Value = .ShowOnPerson
					SqlCommand.Parameters.Add("@ShowOnUser", SqlDbType.Bit).Value = .ShowOnUser
					SqlCommand.Parameters.Add("@Locked", SqlDbType.Bit).Value = .Locked

					' The RETURN value of a stored procedure is always an integer, which is why
					' @ReturnId is declared as Int.
					SqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				End With

				SqlCommand.CommandType = CommandType.StoredProcedure
				SqlConnection.Open()
				SqlCommand.ExecuteNonQuery()

				' Return-value parameters are filled only once ExecuteNonQuery has completed. If
				' it throws, the exception propagates and the initial 0 is never returned.
				returnValue = System.Convert.ToInt32(SqlCommand.Parameters("@ReturnId").Value)
			Finally
				' Close runs on both success and failure, so the connection is released even when
				' the procedure raises an error.
				SqlConnection.Close()
			End Try

			Return returnValue
		End Function

		''' <summary>
		''' Saves items one at a time, each through a separate Save call with its own connection and
		''' no shared transaction. If one item fails, the items before it stay saved and the rest
		''' are not attempted.
		''' </summary>
		Public Overrides Sub SaveList(ByVal emailAddressTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.EmailAddressType))
			' A Nothing list or an empty list does nothing.
			If emailAddressTypeList IsNot Nothing AndAlso emailAddressTypeList.Count <> 0 Then
				For Each emailAddressTypeItem As Model.AddressBook.EmailAddressType In emailAddressTypeList
					' The integer returned by each Save is discarded.
					Me.Save(emailAddressTypeItem)
				Next
			End If
		End Sub

		''' <summary>
		''' Runs EmailAddressType_DeleteById for a single id. Nothing is returned, and any SQL error
		''' propagates to the caller.
		''' </summary>
		Public Overrides Sub Delete(ByVal emailAddressTypeId As Integer)
			Dim SqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim SqlCommand As New SqlCommand("EmailAddressType_DeleteById", SqlConnection)

			Try
				' This parameter name is lower camel case, unlike @EmailAddressTypeId in Save, and
				' it must match the procedure's declaration.
				SqlCommand.Parameters.Add("@emailAddressTypeId", SqlDbType.Int).Value = emailAddressTypeId

				SqlCommand.CommandType = CommandType.StoredProcedure
				SqlConnection.Open()
				SqlCommand.ExecuteNonQuery()
			Finally
				SqlConnection.Close()
			End Try
		End Sub

		''' <summary>
		''' Runs EmailAddressType_CheckName with an id and a name, and turns the procedure's integer
		''' return value into a Boolean.
		''' </summary>
		Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
			Dim SqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim SqlCommand As New SqlCommand("EmailAddressType_CheckName", SqlConnection)

			SqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = id
			SqlCommand.Parameters.Add("@name", SqlDbType.NVarChar, 50).Value = name
			' The return value is read after Close, which still works because the parameter was
			' filled during ExecuteNonQuery.
			SqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			SqlCommand.CommandType = CommandType.StoredProcedure
			Try
				SqlConnection.Open()
				SqlCommand.ExecuteNonQuery()
			Finally
				SqlConnection.Close()
			End Try
			' CBool maps 0 to False and any other integer to True. For example, a return of 1 or
			' -1 gives True.
			Dim returnValue = CBool(SqlCommand.Parameters("@ReturnId").Value)
			SqlConnection.Dispose()

			Return returnValue
		End Function

		''' <summary>
		''' Runs EmailAddressType_CheckOutlookType with an id, an Outlook type and a caller-built
		''' bit mask, and converts the returned integer to a Boolean.
		''' </summary>
		Public Overrides Function CheckOutlookType(ByVal id As Integer, ByVal type As Model.AddressBook.EmailAddressType.OutlookEmailAddressType, ByVal onShowBitMask As Integer) As Boolean
			Dim SqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim SqlCommand As New SqlCommand("EmailAddressType_CheckOutlookType", SqlConnection)

			SqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = id
			' The enum is assigned directly, and the explicit SqlDbType.Int makes SqlClient send
			' its numeric value.
			SqlCommand.Parameters.Add("@OutlookType", SqlDbType.Int).Value = type
			' The mask is passed through unchanged, so how its bits are combined is decided by the
			' caller.
			SqlCommand.Parameters.Add("@OnShowBitMask", SqlDbType.Int).Value = onShowBitMask
			SqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			SqlCommand.CommandType = CommandType.StoredProcedure
			Try
				SqlConnection.Open()
				SqlCommand.ExecuteNonQuery()
			Finally
				SqlConnection.Close()
			End Try
			' As in CheckName, 0 gives False and any other returned integer gives True.
			Dim returnValue = CBool(SqlCommand.Parameters("@ReturnId").Value)
			SqlConnection.Dispose()

			Return returnValue
		End Function
#End Region

#Region " Private Methods "

		''' <summary>
		''' Opens a connection and returns a reader over EmailAddressType_SelectById. From then on
		''' the reader owns the connection, and the caller must close the reader.
		''' </summary>
		Private Function EmailAddressTypeLoadById_DR(ByVal EmailAddressTypeId As Integer) As SqlDataReader
			Dim SqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim SqlCommand As New SqlCommand("EmailAddressType_SelectById", SqlConnection)

			' Setup the command and parameter
			SqlCommand.CommandType = CommandType.StoredProcedure
			SqlCommand.Parameters.Add("@EmailAddressTypeId", SqlDbType.Int).Value = EmailAddressTypeId

			' Open the connection and execute
			SqlConnection.Open()
			' Open happens before the Try, so a failed Open leaves no opened connection for the
			' Catch to close.
			Try
				Return SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				' If ExecuteReader throws, no reader exists to close the connection, so it is
				' closed here before the exception is rethrown.
				SqlConnection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Same pattern as the by-id helper, for EmailAddressType_SelectAll with no parameters. The
		''' returned reader owns the open connection.
		''' </summary>
		Private Function EmailTypeLoadAll_DR() As SqlDataReader
			Dim SqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim SqlCommand As New SqlCommand("EmailAddressType_SelectAll", SqlConnection)

			SqlCommand.CommandType = CommandType.StoredProcedure

			SqlConnection.Open()
			Try
				Return SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				SqlConnection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Asks EmailAddress_ExistByType about the given type id and returns True when the
		''' procedure's return value is nonzero.
		''' </summary>
		Public Overrides Function InUse(ByVal emailAddressTypeId As Integer) As Boolean
			Dim SqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim SqlCommand As New SqlCommand("EmailAddress_ExistByType", SqlConnection)

			SqlCommand.Parameters.Add("@EmailAddressTypeId", SqlDbType.Int).Value = emailAddressTypeId

			SqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

			SqlCommand.CommandType = CommandType.StoredProcedure
			Try
				SqlConnection.Open()
				SqlCommand.ExecuteNonQuery()
			Finally
				SqlConnection.Close()
			End Try

			' The value is read after Close, then the connection is also disposed.
			Dim returnValue = CBool(SqlCommand.Parameters("@ReturnId").Value)
			SqlConnection.Dispose()

			Return returnValue
		End Function

		''' <summary>
		''' Returns the first row from EmailAddressType_LoadEmailAddressTypeByOutlookAlias for this
		''' Outlook type and table id, or Nothing when there is no row. The name is not translated.
		''' </summary>
		Public Overrides Function LoadEmailAddressTypeByOutlookAlias(ByVal outlookEmailAddressType As Model.AddressBook.EmailAddressType.OutlookEmailAddressType, ByVal tableId As TableId) As Model.AddressBook.EmailAddressType
			Dim ObjectData As Model.AddressBook.EmailAddressType = Nothing
			Dim dr As EmailAddressTypeLoadEmailAddressTypeByOutlookAlias = Nothing

			Try
				' This wrapper type makes the call pick the untranslated FillProperties overload.
				dr = New EmailAddressTypeLoadEmailAddressTypeByOutlookAlias(EmailAddressTypeLoadEmailAddressTypeByOutlookAlias_DR(outlookEmailAddressType, tableId))

				' Only the first row is used, even if the procedure returns several.
				If dr.Read Then
					ObjectData = New GartaNia.Fundamentals.Model.AddressBook.EmailAddressType(Me.DatabaseProvider)
					FillProperties(ObjectData, dr)
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return ObjectData
		End Function

		''' <summary>
		''' Copies one alias-lookup row into the model, field for field, with Name left as stored.
		''' </summary>
		Private Overloads Sub FillProperties(ByVal ObjectData As Model.AddressBook.EmailAddressType, ByVal dr As EmailAddressType.EmailAddressTypeLoadEmailAddressTypeByOutlookAlias)
			With ObjectData
				.EmailAddressTypeId = dr.EmailAddressTypeId
				.Name = dr.Name
				.OutlookType = CType(dr.OutlookType, GartaNia.Fundamentals.Model.AddressBook.EmailAddressType.OutlookEmailAddressType)
				.ShowOnCompany = dr.ShowOnCompany
				.ShowOnPerson = dr.ShowOnPerson
				.ShowOnUser = dr.ShowOnUser
				.Locked = dr.Locked
			End With
		End Sub

		''' <summary>
		''' Builds the alias lookup with two Int parameters and hands back a reader that closes its
		''' connection when it is closed.
		''' </summary>
		Private Function EmailAddressTypeLoadEmailAddressTypeByOutlookAlias_DR(ByVal outlookEmailAddressType As Model.AddressBook.EmailAddressType.OutlookEmailAddressType, ByVal tableId As TableId) As SqlDataReader
			Dim SqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim SqlCommand As New SqlCommand("EmailAddressType_LoadEmailAddressTypeByOutlookAlias", SqlConnection)

			' Setup the command and parameter
			SqlCommand.Parameters.Add("@outlookEmailAddressType", SqlDbType.Int).Value = outlookEmailAddressType
			' TableId is assigned as its own value, and the Int parameter type makes SqlClient
			' send its numeric value.
			SqlCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId

			SqlCommand.CommandType = CommandType.StoredProcedure

			' Open the connection and execute
			SqlConnection.Open()
			Try
				Return SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				SqlConnection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Loads the email address types that EmailAddressType_LoadByTableId returns for a table
		''' id. It translates every name and sorts the list before returning it, and an empty result
		''' gives an empty list.
		''' </summary>
		Public Overrides Function LoadByTableId(ByVal tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.EmailAddressType)
			Dim GartaNiaObjectList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.EmailAddressType) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.EmailAddressType)

			Dim dr As EmailAddressTypeLoadByTableId = Nothing

			Try
				dr = New EmailAddressTypeLoadByTableId(EmailAddressTypeLoadByTableId_DR(tableId))

				While dr.Read
					Dim newObject As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType = New Model.AddressBook.EmailAddressType(Me.DatabaseProvider)
					FillProperties(newObject, dr)
					GartaNiaObjectList.Add(newObject)
				End While

				' Sorting runs after FillProperties has translated the names, so the order follows
				' the translated text rather than the stored names. NameOf keeps the sort key in
				' step if the Name property is renamed.
				GartaNiaObjectList.Sort(NameOf(Model.AddressBook.EmailAddressType.Name), System.ComponentModel.ListSortDirection.Ascending)
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return GartaNiaObjectList
		End Function

		''' <summary>
		''' Copies one by-table row into the model and always translates Name. The same language
		''' fallback to 1 applies as in the LoadAll overload.
		''' </summary>
		Private Overloads Sub FillProperties(ByVal ObjectData As Model.AddressBook.EmailAddressType, ByVal dr As EmailAddressType.EmailAddressTypeLoadByTableId)
			With ObjectData
				.EmailAddressTypeId = dr.EmailAddressTypeId

				' The language id is worked out again for every row, so a change to the current
				' user during the loop would affect the rows that follow.
				Dim LanguageId As Integer = 1
				If Me.DatabaseProvider IsNot Nothing AndAlso Me.DatabaseProvider.CurrentUser IsNot Nothing AndAlso [Enum].IsDefined(GetType(Enums.Languages), Me.DatabaseProvider.CurrentUser.Language) Then
					LanguageId = Me.DatabaseProvider.CurrentUser.Language
				End If

				.Name = Label.GetLabelIfIsLabel(dr.Name, LanguageId)
				.OutlookType = CType(dr.OutlookType, GartaNia.Fundamentals.Model.AddressBook.EmailAddressType.OutlookEmailAddressType)
				.ShowOnCompany = dr.ShowOnCompany
				.ShowOnPerson = dr.ShowOnPerson
				.ShowOnUser = dr.ShowOnUser
				.Locked = dr.Locked
			End With
		End Sub

		''' <summary>
		''' Builds the by-table query and returns its reader, which owns the open connection.
		''' </summary>
		Private Function EmailAddressTypeLoadByTableId_DR(ByVal tableId As TableId) As SqlDataReader
			Dim SqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim SqlCommand As New SqlCommand("EmailAddressType_LoadByTableId", SqlConnection)

			SqlCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId

			SqlCommand.CommandType = CommandType.StoredProcedure

			SqlConnection.Open()
			Try
				Return SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				SqlConnection.Close()
				Throw
			End Try
		End Function
#End Region

		''' <summary>
		''' Typed view over the reader from EmailAddressType_SelectById. Its fields hold column
		''' positions, not values.
		''' </summary>
		Private Class EmailAddressTypeLoadById
			Inherits Provider.StoredProcedureWrapperBase

#Region " Fields "

			''' <summary>
			''' Each Integer field holds the ordinal of a column, including _Name, whose column
			''' contains text.
			''' </summary>
			Private _EmailAddressTypeId As Integer
			Private _Name As Integer
			Private _OutlookType As Integer
			Private _ShowOnCompany As Integer
			Private _ShowOnPerson As Integer
			Private _ShowOnUser As Integer
			Private _Locked As Integer

#End Region

#Region " Constructor "

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

#End Region

#Region " Protected Methods "

			''' <summary>
			''' Looks up each column's position by name, so the procedure may return its columns in
			''' any order. However, every one of these seven names must be present.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_EmailAddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressTypeId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_OutlookType = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookType")
				_ShowOnCompany = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnCompany")
				_ShowOnPerson = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnPerson")
				_ShowOnUser = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnUser")
				_Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
			End Sub

#End Region

#Region " Properties "

			''' <summary>
			''' Reads the current row at the stored ordinal, so it only makes sense after Read has
			''' returned True.
			''' </summary>
			Public ReadOnly Property EmailAddressTypeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_EmailAddressTypeId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property OutlookType() As Integer
				Get
					Return GartaNiaDB.GetInteger(_OutlookType)
				End Get
			End Property

			Public ReadOnly Property ShowOnCompany() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ShowOnCompany)
				End Get
			End Property

			Public ReadOnly Property ShowOnPerson() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ShowOnPerson)
				End Get
			End Property

			Public ReadOnly Property ShowOnUser() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ShowOnUser)
				End Get
			End Property

			Public ReadOnly Property Locked() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Locked)
				End Get
			End Property

#End Region

		End Class

		''' <summary>
		''' Typed view over the reader from EmailAddressType_SelectAll, used by LoadAll. It expects
		''' the same seven column names as the other wrappers.
		''' </summary>
		Private Class EmailTypeLoadAll
			Inherits Provider.StoredProcedureWrapperBase

#Region " Fields "

			''' <summary>
			''' The same set of ordinal fields is kept separately in each wrapper, so a change to a
			''' column must be repeated in all four.
			''' </summary>
			Private _EmailAddressTypeId As Integer
			Private _Name As Integer
			Private _OutlookType As Integer
			Private _ShowOnCompany As Integer
			Private _ShowOnPerson As Integer
			Private _ShowOnUser As Integer
			Private _Locked As Integer
#End Region

#Region " Constructor "

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

#End Region

#Region " Protected Methods "

			''' <summary>
			''' Same name-based ordinal lookup, applied to the SelectAll result.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_EmailAddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressTypeId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_OutlookType = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookType")
				_ShowOnCompany = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnCompany")
				_ShowOnPerson = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnPerson")
				_ShowOnUser = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnUser")
				_Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
			End Sub

#End Region

#Region " Properties "

			Public ReadOnly Property EmailAddressTypeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_EmailAddressTypeId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property OutlookType() As Integer
				Get
					Return GartaNiaDB.GetInteger(_OutlookType)
				End Get
			End Property

			Public ReadOnly Property ShowOnCompany() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ShowOnCompany)
				End Get
			End Property

			Public ReadOnly Property ShowOnPerson() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ShowOnPerson)
				End Get
			End Property

			Public ReadOnly Property ShowOnUser() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ShowOnUser)
				End Get
			End Property

			Public ReadOnly Property Locked() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Locked)
				End Get
			End Property
#End Region

		End Class

		''' <summary>
		''' Typed view over the alias-lookup reader. LoadEmailAddressTypeByOutlookAlias reads only
		''' its first row.
		''' </summary>
		Private Class EmailAddressTypeLoadEmailAddressTypeByOutlookAlias
			Inherits Provider.StoredProcedureWrapperBase

#Region " Fields "

			Private _EmailAddressTypeId As Integer
			Private _Name As Integer
			Private _OutlookType As Integer
			Private _ShowOnCompany As Integer
			Private _ShowOnPerson As Integer
			Private _ShowOnUser As Integer
			Private _Locked As Integer

#End Region

#Region " Constructor "

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

#End Region

#Region " Protected Methods "

			''' <summary>
			''' The alias procedure must return the same seven column names, or the ordinal lookup
			''' for the missing name fails.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_EmailAddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressTypeId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_OutlookType = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookType")
				_ShowOnCompany = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnCompany")
				_ShowOnPerson = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnPerson")
				_ShowOnUser = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnUser")
				_Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
			End Sub

#End Region

#Region " Properties "

			Public ReadOnly Property EmailAddressTypeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_EmailAddressTypeId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property OutlookType() As Integer
				Get
					Return GartaNiaDB.GetInteger(_OutlookType)
				End Get
			End Property

			Public ReadOnly Property ShowOnCompany() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ShowOnCompany)
				End Get
			End Property

			Public ReadOnly Property ShowOnPerson() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ShowOnPerson)
				End Get
			End Property

			Public ReadOnly Property ShowOnUser() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ShowOnUser)
				End Get
			End Property

			Public ReadOnly Property Locked() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Locked)
				End Get
			End Property

#End Region

		End Class

		''' <summary>
		''' Typed view over the EmailAddressType_LoadByTableId reader. Its type selects the
		''' FillProperties overload that always translates Name.
		''' </summary>
		Private Class EmailAddressTypeLoadByTableId
			Inherits Provider.StoredProcedureWrapperBase

#Region " Fields "

			Private _EmailAddressTypeId As Integer
			Private _Name As Integer
			Private _OutlookType As Integer
			Private _ShowOnCompany As Integer
			Private _ShowOnPerson As Integer
			Private _ShowOnUser As Integer
			Private _Locked As Integer

#End Region

#Region " Constructor "

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

#End Region

#Region " Protected Methods "

			''' <summary>
			''' Column positions for the by-table result are looked up by name, as in the other
			''' three wrappers.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_EmailAddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressTypeId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_OutlookType = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookType")
				_ShowOnCompany = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnCompany")
				_ShowOnPerson = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnPerson")
				_ShowOnUser = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnUser")
				_Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
			End Sub

#End Region

#Region " Properties "

			''' <summary>
			''' As with the other getters, this returns the value for whichever row the reader is
			''' currently on.
			''' </summary>
			Public ReadOnly Property EmailAddressTypeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_EmailAddressTypeId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property OutlookType() As Integer
				Get
					Return GartaNiaDB.GetInteger(_OutlookType)
				End Get
			End Property

			Public ReadOnly Property ShowOnCompany() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ShowOnCompany)
				End Get
			End Property

			Public ReadOnly Property ShowOnPerson() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ShowOnPerson)
				End Get
			End Property

			Public ReadOnly Property ShowOnUser() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ShowOnUser)
				End Get
			End Property

			Public ReadOnly Property Locked() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Locked)
				End Get
			End Property

#End Region

		End Class

	End Class

End Namespace
