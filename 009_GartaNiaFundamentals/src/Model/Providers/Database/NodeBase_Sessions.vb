' Stores and reads notes attached to records through SQL Server stored procedures, and holds
' private reader wrappers and a load-type enum for NodeBase. Note opens a fresh connection per
' call and closes it in a Finally block. Save stamps the audit fields, XML-encodes subject and
' body, and takes the new id from the procedure's return value. The two loaders get a reader from
' a _DR helper, wrap it in a typed column wrapper, and map each row through FillProperties, which
' decodes the XML and normalizes line breaks. Delete, Save and LoadList (unless told to skip)
' write a log entry only after the database call succeeds.
Option Strict On
Imports System.Data
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interface
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Model.Providers.Database

	Partial Public Class NodeBase
		Inherits GartaNia.Fundamentals.Model.Providers.Nodes.NodeBase

		''' <summary>
		''' Typed view over a reader whose rows carry MenuId, Title and Type columns. GetOrdinal
		''' looks up each column's position by name once, and the properties read the current row by
		''' those positions, so a missing or renamed column fails at the lookup rather than at a
		''' property read.
		''' </summary>
		Private Class GlobalMenuNodeTreeLevel
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

#Region "DataReader getOrdinal"
			''' <summary>
			''' These hold column positions in the reader, not row values.
			''' </summary>
			Private _MenuId As Integer
			Private _Title As Integer
			Private _Type As Integer

			Protected Overrides Sub GetOrdinal()
				_MenuId = GartaNiaDB.SQLDataReader.GetOrdinal("MenuId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				_Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
			End Sub

#End Region

#Region "Properties"
			''' <summary>
			''' Reads the current row, so the value changes as the wrapped reader advances.
			''' </summary>
			Public ReadOnly Property MenuId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_MenuId)
				End Get
			End Property

			Public ReadOnly Property Title() As String
				Get
					Return GartaNiaDB.GetString(_Title)
				End Get
			End Property

			Public ReadOnly Property Type() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Type)
				End Get
			End Property

#End Region

		End Class

		''' <summary>
		''' File and Document reuse the numbers 1 and 2 of LoadOnlyDocumentTemplates and
		''' LoadMailOnly. As integers they can't be told apart, and the procedure the value is sent
		''' to decides which meaning applies.
		''' </summary>
		Private Enum LoadType As Integer
			LoadAll = 0
			LoadOnlyDocumentTemplates = 1
			LoadMailOnly = 2
			LoadOnlyReportTemplates = 3
			LoadIncludingDocuments = 4
			LoadMeetingRequests = 5
			LoadTasks = 6
			LoadOnlyGlobalTemplates = 7
			LoadAgendaTemplates = 8
			LoadPhraseTemplates = 9
			' The organisational-unit level loader sends these as bit flags (File, or File Or
			' Document when documents are shown); they are read by that procedure alone.
			File = 1
			Document = 2
		End Enum

	End Class

	''' <summary>
	''' Database-backed note provider. Each public method runs one stored procedure on its own
	''' connection, built from the provider's connection string.
	''' </summary>
	Public Class Note
		Inherits Fundamentals.Model.Providers.Note

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Casts the provider held by the base class back to this namespace's Provider, which
		''' supplies the connection string, the user id and user lookups. CType throws
		''' InvalidCastException if the base holds another provider type.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return CType(Provider, Provider)
			End Get
		End Property

		''' <summary>
		''' Normalizes line breaks to CRLF. Every LF first becomes CRLF, then a doubled CR is
		''' collapsed. For example, "a\nb" becomes "a\r\nb", and "a\r\nb" passes through "a\r\r\nb"
		''' and returns to "a\r\nb". A lone CR is left as it is. A Nothing argument throws, but
		''' callers pass XMLDecode output, which is never Nothing.
		''' </summary>
		Private Function FixCaretReturn(text As String) As String
			Return text.Replace(vbLf, vbCrLf).Replace(vbCr & vbCr, vbCr)
		End Function


		''' <summary>
		''' Decodes note title or body
		''' </summary>
		''' <param name="text">input text to decode</param>
		''' <returns>decoded text</returns>
		Public Shared Function XMLDecode(ByVal text As String) As String

			' Parses text as XML content and returns only its character data, so "a&lt;b" gives
			' "a<b". Nothing yields an empty string. Malformed markup makes the InnerXml setter
			' throw.
			Dim d As New System.Xml.XmlDocument
			' The element is only a container, and its name never appears in the result.
			Dim e As System.Xml.XmlElement = d.CreateElement("text")

			If Not (text Is Nothing) Then

				' InnerXml parses the text as a content fragment, so entities such as &amp; are
				' resolved here.
				e.InnerXml = text

			End If

			' InnerText joins all text nodes and drops tags. For example, stored "<b>x</b> &amp;
			' y" decodes to "x & y".
			Return e.InnerText

		End Function


		''' <summary>
		''' Delete a note
		''' </summary>
		''' <param name="note">note to delete</param>
		Public Overrides Sub Delete(ByVal note As Fundamentals.Model.Note)
			' The connection is local to this call and is released in the Finally block even when
			' the procedure fails.
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("note_Delete", cn)
			' Only the note's Id reaches the procedure. The note must not be Nothing, because
			' RecordId and TableId are read again for the log.
			cm.Parameters.Add("@Id", System.Data.SqlDbType.Int).Value = note.Id
			cm.CommandType = System.Data.CommandType.StoredProcedure

			Try
				cn.Open()

				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try

			' An exception from the procedure skips this line, so only completed deletes are
			' logged. The log entry is keyed by the parent record and table, not by the note id.
			Fundamentals.Model.Log.LogEntry.Log(Me.Provider, note.RecordId, note.TableId, Me.Provider.UserId, Fundamentals.Model.Log.LogEntry.ActionType.DeleteNote, "", "", 0)

		End Sub

		''' <summary>
		''' Save a note
		''' </summary>
		''' <param name="note">note to save</param>
		''' <returns>id of saved note</returns>
		Public Overrides Function Save(ByVal note As Fundamentals.Model.Note) As Integer
			' Builds the note_Save call from the note's fields and returns the id the procedure
			' reports. Both new and existing notes go through this path.
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("note_Save", cn)
			Dim returnId As Integer = 0

			' The user lookup runs before the note is touched, so a failed lookup leaves the note
			' unchanged.
			Dim LoginName As String = DatabaseProvider.User.LoadById(DatabaseProvider.UserId, False, False).UserName

			Try
				' The audit fields on the caller's object are overwritten on every save, including
				' Created and CreatedBy, so after an edit the in-memory note shows the current
				' user and time as creator too. Whether the stored creation values change is up to
				' note_Save.
				With note
					.Created = Date.Now
					.Edited = Date.Now
					.CreatedBy = DatabaseProvider.UserId
					.EditedBy = DatabaseProvider.UserId
					.CreatedByLoginName = LoginName
					.EditedByLoginName = LoginName
					cm.Parameters.Add("@ID", SqlDbType.Int).Value = .Id
					cm.Parameters.Add("@TableId", SqlDbType.Int).Value = .TableId
					cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = .RecordId
					cm.Parameters.Add("@Type", SqlDbType.Int).Value = .Type
					cm.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = .CreatedBy
					cm.Parameters.Add("@EditedBy", SqlDbType.Int).Value = .EditedBy
					' Illegal XML characters are stripped before escaping, because XMLDecode later
					' parses the stored text with InnerXml and would throw on them.
					cm.Parameters.Add("@Subject", SqlDbType.NVarChar).Value = XMLEncode(Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(.Subject))
					cm.Parameters.Add("@Body", SqlDbType.NVarChar).Value = XMLEncode(Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(.Body))
					cm.Parameters.Add("@NoteProfileId", SqlDbType.Int).Value = .NoteProfileId
					cm.Parameters.Add("@PublicAccess", SqlDbType.Int).Value = .PublicAccess
					cm.Parameters.Add("@NoteTypeId", SqlDbType.Int).Value = .NoteTypeId
					' A SQL DateTime parameter can't hold dates before SqlDateTime.MinValue, which
					' is 1 January 1753. An unset Date (year 1), or any date up to and including
					' that minimum, is therefore sent as SQL NULL. The strict comparison sends
					' exactly MinValue as NULL too.
					If .Occurrence > SqlTypes.SqlDateTime.MinValue.Value Then
						cm.Parameters.Add("@Occurrence", SqlDbType.DateTime).Value = .Occurrence
					Else
						cm.Parameters.Add("@Occurrence", SqlDbType.DateTime).Value = SqlTypes.SqlDateTime.Null
					End If
					' The procedure's RETURN value is taken as the id of the saved note.
					cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				End With

				cm.CommandType = System.Data.CommandType.StoredProcedure

				cn.Open()

				cm.ExecuteNonQuery()

				' Read only after ExecuteNonQuery has completed, since output and return
				' parameters are filled once the command finishes.
				returnId = CInt(cm.Parameters("@ReturnId").Value)
			Finally
				cn.Close()
			End Try

			Dim type As Fundamentals.Model.Log.LogEntry.ActionType = Fundamentals.Model.Log.LogEntry.ActionType.EditNote

			' note.Id is not updated by this method, so a new note still has Id 0 here and is
			' logged as a create. The caller must use the returned id to learn the new one.
			If note.Id = 0 Then type = Fundamentals.Model.Log.LogEntry.ActionType.CreateNote

			' This runs after the connection is closed, so an exception during the save skips the
			' log entry.
			Fundamentals.Model.Log.LogEntry.Log(Me.Provider, note.RecordId, note.TableId, Me.Provider.UserId, type, "", "", 0)

			Return returnId
		End Function


		''' <summary>
		''' Check if a record have any notes.
		''' </summary>
		''' <param name="recordId">record id</param>
		''' <param name="tableId">table where record belongs to, as defined in the table TableDefinitions</param>
		''' <returns>true if the node have notes</returns>
		Public Overrides Function HasNotes(ByVal recordId As Integer, ByVal tableId As TableId) As Boolean

			' Asks Note_HasNotes whether the record has any notes. The answer comes back as the
			' procedure's return value, not as a result set.
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("Note_HasNotes", cn)

			Try
				cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
				cm.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
				cm.Parameters.Add("@ReturnValue", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
				cm.CommandType = CommandType.StoredProcedure

				cn.Open()
				cm.ExecuteNonQuery()

				' CBool turns any nonzero return into True. Returning from inside Try still runs
				' the Finally block, so the connection is closed before the caller gets the value.
				Return CBool(cm.Parameters("@ReturnValue").Value)
			Finally
				cn.Close()
			End Try

		End Function

		''' <summary>
		''' Count number of notes for a specific record
		''' </summary>
		Public Overrides Function GetCount(ByVal recordId As Integer, ByVal tableId As TableId, ByVal userId As Integer) As Integer

			' The count is whatever Note_GetCount returns for this record, table and the given
			' user id. It uses the userId argument rather than the provider's current user.
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("Note_GetCount", cn)

			Try
				cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
				cm.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
				cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
				cm.Parameters.Add("@ReturnValue", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				cm.CommandType = CommandType.StoredProcedure

				cn.Open()
				cm.ExecuteNonQuery()

				Return CInt(cm.Parameters("@ReturnValue").Value)
			Finally
				cn.Close()
			End Try

		End Function

		''' <summary>
		''' Encode Title and body for saving to DB
		''' </summary>
		''' <param name="text">input text to encode</param>
		''' <returns>encoded text</returns>
		Public Shared Function XMLEncode(ByVal text As String) As String

			' The InnerText setter escapes markup characters, so "a<b" comes back as "a&lt;b".
			' This is the counterpart of XMLDecode.
			Dim d As New System.Xml.XmlDocument

			' Only the element's content is returned, so the "text" tag never appears in the
			' result.
			Dim e As System.Xml.XmlElement = d.CreateElement("text")

			' The InnerText setter replaces the content with one text node. Reading InnerXml then
			' escapes & as well as <, so "a&b" becomes "a&amp;b".
			e.InnerText = text

			Return e.InnerXml

		End Function


		''' <summary>
		''' Load all notes for a specific record
		''' </summary>
		''' <param name="tableId">table where the record belongs to</param>
		''' <param name="recordId">the record id</param>
		''' <returns>collection of notes</returns>
		Public Overrides Function LoadList(ByVal tableId As TableId, ByVal recordId As Integer, ByVal skipLogging As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Note)

			' Stays empty when the procedure returns no rows, so the method never returns Nothing.
			Dim col As New GartaNiaObjectList(Of Fundamentals.Model.Note)
			Dim dr As NoteLoadList = Nothing

			Try
				' The reader is opened with CloseConnection, so closing the wrapper in Finally
				' also releases the connection, even if filling a note throws partway through.
				dr = New NoteLoadList(NoteLoadListByTableIdRecId_DR(tableId, recordId))
				Do While dr.Read
					' Each note is built with the database provider so it can call back into this
					' layer.
					Dim loadListClass As New Fundamentals.Model.Note(DatabaseProvider)
					FillProperties(loadListClass, dr)
					col.Add(loadListClass)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			' One ViewNotes entry is written per call, for the parent record, however many notes
			' were read. It is logged even when the list is empty.
			If skipLogging = False Then
				Fundamentals.Model.Log.LogEntry.Log(Me.Provider, recordId, tableId, Me.Provider.UserId, Fundamentals.Model.Log.LogEntry.ActionType.ViewNotes, "", "", 0)
			End If

			Return col
		End Function

		''' <summary>
		'''Handles the record to object filling
		''' </summary>
		''' <param name="ObjectData">The Note object that should be filled with content</param>
		''' <param name="dr">The data from the database</param>
		Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Note, ByVal dr As Note.NoteLoadList)
			' Maps one NoteLoadList row onto a note. The overload taking NoteLoadById does the
			' same, and the wrapper type passed in picks which one runs.
			With ObjectData
				.Id = dr.ID
				.RecordId = dr.RecordId
				.TableId = CType(dr.TableId, TableId)
				.Type = CType(dr.Type, Enums.NoteType)
				.Created = dr.Created
				.Edited = dr.Edited
				.CreatedBy = dr.CreatedBy
				.EditedBy = dr.EditedBy
				' Display names are resolved row by row through UserInformation.LoadById, with the
				' stored login name passed alongside the user id. A list therefore costs two
				' lookups per note.
				.CreatedByLoginName = Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedByLoginName).DisplayName
				.EditedByLoginName = Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.EditedBy, dr.EditedByLoginName).DisplayName
				' The subject is only decoded. The body is also run through FixCaretReturn, so it
				' always comes back with CRLF line breaks.
				.Subject = XMLDecode(dr.Subject)
				.Body = FixCaretReturn(XMLDecode(dr.Body))
				.NoteProfileId = dr.NoteProfileId
				.NoteProfileName = dr.NoteProfileName
				.PublicAccess = CType(dr.PublicAccess, PublicAccess)
				.NoteTypeId = dr.NoteTypeId
				.Occurrence = dr.Occurrence
				' ModifyUntil takes the UTC column, while ModifyUntil_ServerLocal takes the plain
				' ModifyUntil column. The names are crossed on purpose, so keep that pairing if
				' either side changes.
				.ModifyUntil = dr.ModifyUntil_UTC
				.ModifyUntil_ServerLocal = dr.ModifyUntil
				.Modifications = CType(dr.Modifications, NoteTypeModifications)
			End With
		End Sub

		''' <summary>
		''' Loads all notes related to a specific object. Returns a SqlDataReader
		''' </summary>
		Private Function NoteLoadListByTableIdRecId_DR(ByVal tableId As TableId, ByVal recordId As Integer) As SqlDataReader

			' Returns an open reader that the caller must close. Because of CloseConnection,
			' closing the reader also closes this connection.
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("Note_GetNotesByTableIdRecId", cn)

			' The TableId enum is assigned directly, and the Int parameter sends its underlying
			' integer value.
			cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
			cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
			' The current provider user is sent, so which notes come back is decided by the
			' procedure for that user.
			cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

			cm.CommandType = CommandType.StoredProcedure

			' The connection is opened outside Try. If Open fails there is nothing to close, and
			' if ExecuteReader fails the Catch closes the connection and rethrows the original
			' exception.
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function


		''' <summary>
		''' Loads a Note by passing its Id as parameters
		''' </summary>
		Public Overrides Function LoadById(ByVal Id As Integer) As Fundamentals.Model.Note

			' Stays Nothing when no row matches the id. Callers must check for it.
			Dim returnValue As Fundamentals.Model.Note = Nothing
			Dim dr As NoteLoadById = Nothing

			Try
				dr = New NoteLoadById(NoteLoadById_DR(Id))
				' Only the first row is read. Any further rows the procedure returns are ignored.
				If dr.Read Then
					returnValue = New Fundamentals.Model.Note(DatabaseProvider)
					FillProperties(returnValue, dr)
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return returnValue
		End Function

		''' <summary>
		'''Handles the record to object filling
		''' </summary>
		''' <param name="ObjectData">The Note object that should be filled with content</param>
		''' <param name="dr">The data from the database</param>
		Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Note, ByVal dr As Note.NoteLoadById)
			' Same mapping as the NoteLoadList overload. Keep the two in step when a column is
			' added, or one load path will leave the new field unset.
			With ObjectData
				.Id = dr.ID
				.RecordId = dr.RecordId
				.TableId = CType(dr.TableId, TableId)
				.Type = CType(dr.Type, Enums.NoteType)
				.Created = dr.Created
				.Edited = dr.Edited
				.CreatedBy = dr.CreatedBy
				.EditedBy = dr.EditedBy
				.CreatedByLoginName = Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedByLoginName).DisplayName
				.EditedByLoginName = Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.EditedBy, dr.EditedByLoginName).DisplayName
				.Subject = XMLDecode(dr.Subject)
				.Body = FixCaretReturn(XMLDecode(dr.Body))
				.NoteProfileId = dr.NoteProfileId
				.NoteProfileName = dr.NoteProfileName
				.PublicAccess = CType(dr.PublicAccess, PublicAccess)
				.NoteTypeId = dr.NoteTypeId
				.Occurrence = dr.Occurrence
				.ModifyUntil = dr.ModifyUntil_UTC
				.ModifyUntil_ServerLocal = dr.ModifyUntil
				.Modifications = CType(dr.Modifications, NoteTypeModifications)
			End With
		End Sub

		''' <summary>
		''' Loads a Note by passing its Id as parameters. Returns a SqlDataReader
		''' </summary>
		Private Function NoteLoadById_DR(ByVal Id As Integer) As SqlDataReader

			' Same ownership rule as NoteLoadListByTableIdRecId_DR: the caller closes the returned
			' reader, which also closes the connection.
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("Note_SelectById", cn)

			' The parameter name is "@id" here, while the other procedures use "@Id" or "@ID".
			cm.Parameters.Add("@id", SqlDbType.Int).Value = Id

			cm.CommandType = CommandType.StoredProcedure

			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function


		''' <summary>
		''' Typed row wrapper for Note_GetNotesByTableIdRecId. Every column name looked up in
		''' GetOrdinal must be present in that procedure's result set.
		''' </summary>
		Private Class NoteLoadList
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

#Region "DataReader getOrdinal"
			Private _ID As Integer
			Private _TableId As Integer
			Private _RecordId As Integer
			Private _Type As Integer
			Private _Created As Integer
			Private _Edited As Integer
			Private _CreatedBy As Integer
			Private _EditedBy As Integer
			Private _CreatedByLoginName As Integer
			Private _EditedByLoginName As Integer
			Private _Subject As Integer
			Private _Body As Integer
			Private _SearchData As Integer
			Private _NoteProfileId As Integer
			Private _PublicAccess As Integer
			Private _NoteTypeId As Integer
			Private _Occurrence As Integer
			Private _ModifyUntil As Integer
			Private _Modifications As Integer
			Private _ModifyUntil_UTC As Integer
			Private _NoteProfileName As Integer

			''' <summary>
			''' All names are resolved up front, so a column missing from the result set fails here
			''' even if FillProperties never reads it.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_ID = GartaNiaDB.SQLDataReader.GetOrdinal("ID")
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_Edited = GartaNiaDB.SQLDataReader.GetOrdinal("Edited")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_EditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("EditedBy")
				_CreatedByLoginName = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedByLoginName")
				_EditedByLoginName = GartaNiaDB.SQLDataReader.GetOrdinal("EditedByLoginName")
				_Subject = GartaNiaDB.SQLDataReader.GetOrdinal("Subject")
				_Body = GartaNiaDB.SQLDataReader.GetOrdinal("Body")
				_SearchData = GartaNiaDB.SQLDataReader.GetOrdinal("SearchData")
				_NoteProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("NoteProfileId")
				_PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
				_NoteTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("NoteTypeId")
				_Occurrence = GartaNiaDB.SQLDataReader.GetOrdinal("Occurrence")
				_ModifyUntil = GartaNiaDB.SQLDataReader.GetOrdinal("ModifyUntil")
				_Modifications = GartaNiaDB.SQLDataReader.GetOrdinal("Modifications")
				_ModifyUntil_UTC = GartaNiaDB.SQLDataReader.GetOrdinal("ModifyUntil_UTC")
				_NoteProfileName = GartaNiaDB.SQLDataReader.GetOrdinal("NoteProfileName")
			End Sub

#End Region

#Region "Properties"
			Public ReadOnly Property ID() As Integer
				Get
					Return GartaNiaDB.GetInteger(_ID)
				End Get
			End Property

			Public ReadOnly Property TableId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_TableId)
				End Get
			End Property

			Public ReadOnly Property RecordId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_RecordId)
				End Get
			End Property

			Public ReadOnly Property Type() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Type)
				End Get
			End Property

			''' <summary>
			''' Returns a Date, so how a NULL column is represented depends on
			''' GartaNiaDB.GetDateTime.
			''' </summary>
			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property

			Public ReadOnly Property Edited() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Edited)
				End Get
			End Property

			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property

			Public ReadOnly Property EditedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(_EditedBy)
				End Get
			End Property

			Public ReadOnly Property CreatedByLoginName() As String
				Get
					Return GartaNiaDB.GetString(_CreatedByLoginName)
				End Get
			End Property

			Public ReadOnly Property EditedByLoginName() As String
				Get
					Return GartaNiaDB.GetString(_EditedByLoginName)
				End Get
			End Property

			Public ReadOnly Property Subject() As String
				Get
					Return GartaNiaDB.GetString(_Subject)
				End Get
			End Property

			Public ReadOnly Property Body() As String
				Get
					Return GartaNiaDB.GetString(_Body)
				End Get
			End Property

			Public ReadOnly Property SearchData() As String
				Get
					Return GartaNiaDB.GetString(_SearchData)
				End Get
			End Property


			Public ReadOnly Property NoteProfileId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_NoteProfileId)
				End Get
			End Property

			Public ReadOnly Property PublicAccess() As Integer
				Get
					Return GartaNiaDB.GetInteger(_PublicAccess)
				End Get
			End Property

			Public ReadOnly Property NoteTypeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_NoteTypeId)
				End Get
			End Property

			Public ReadOnly Property Occurrence() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Occurrence)
				End Get
			End Property

			Public ReadOnly Property ModifyUntil() As Date
				Get
					Return GartaNiaDB.GetDateTime(_ModifyUntil)
				End Get
			End Property

			Public ReadOnly Property Modifications() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Modifications)
				End Get
			End Property

			''' <summary>
			''' This is the column that FillProperties assigns to the note's ModifyUntil.
			''' </summary>
			Public ReadOnly Property ModifyUntil_UTC() As Date
				Get
					Return GartaNiaDB.GetDateTime(_ModifyUntil_UTC)
				End Get
			End Property

			Public ReadOnly Property NoteProfileName() As String
				Get
					Return GartaNiaDB.GetString(_NoteProfileName)
				End Get
			End Property

#End Region

		End Class

		''' <summary>
		''' Same columns and lookups as NoteLoadList, read from Note_SelectById. The two result sets
		''' must keep matching column names for both FillProperties overloads to work.
		''' </summary>
		Private Class NoteLoadById
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

#Region "DataReader getOrdinal"
			Private _ID As Integer
			Private _TableId As Integer
			Private _RecordId As Integer
			Private _Type As Integer
			Private _Created As Integer
			Private _Edited As Integer
			Private _CreatedBy As Integer
			Private _EditedBy As Integer
			Private _CreatedByLoginName As Integer
			Private _EditedByLoginName As Integer
			Private _Subject As Integer
			Private _Body As Integer
			Private _SearchData As Integer
			Private _NoteProfileId As Integer
			Private _PublicAccess As Integer
			Private _NoteTypeId As Integer
			Private _Occurrence As Integer
			Private _ModifyUntil As Integer
			Private _Modifications As Integer
			Private _ModifyUntil_UTC As Integer
			Private _NoteProfileName As Integer

			''' <summary>
			''' Any column missing from Note_SelectById's result makes this lookup fail before a
			''' single row is read.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_ID = GartaNiaDB.SQLDataReader.GetOrdinal("ID")
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_Edited = GartaNiaDB.SQLDataReader.GetOrdinal("Edited")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_EditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("EditedBy")
				_CreatedByLoginName = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedByLoginName")
				_EditedByLoginName = GartaNiaDB.SQLDataReader.GetOrdinal("EditedByLoginName")
				_Subject = GartaNiaDB.SQLDataReader.GetOrdinal("Subject")
				_Body = GartaNiaDB.SQLDataReader.GetOrdinal("Body")
				_SearchData = GartaNiaDB.SQLDataReader.GetOrdinal("SearchData")
				_NoteProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("NoteProfileId")
				_PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
				_NoteTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("NoteTypeId")
				_Occurrence = GartaNiaDB.SQLDataReader.GetOrdinal("Occurrence")
				_ModifyUntil = GartaNiaDB.SQLDataReader.GetOrdinal("ModifyUntil")
				_Modifications = GartaNiaDB.SQLDataReader.GetOrdinal("Modifications")
				_ModifyUntil_UTC = GartaNiaDB.SQLDataReader.GetOrdinal("ModifyUntil_UTC")
				_NoteProfileName = GartaNiaDB.SQLDataReader.GetOrdinal("NoteProfileName")
			End Sub

#End Region

#Region "Properties"
			Public ReadOnly Property ID() As Integer
				Get
					Return GartaNiaDB.GetInteger(_ID)
				End Get
			End Property

			Public ReadOnly Property TableId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_TableId)
				End Get
			End Property

			Public ReadOnly Property RecordId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_RecordId)
				End Get
			End Property

			Public ReadOnly Property Type() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Type)
				End Get
			End Property

			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property

			Public ReadOnly Property Edited() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Edited)
				End Get
			End Property

			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property

			Public ReadOnly Property EditedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(_EditedBy)
				End Get
			End Property

			Public ReadOnly Property CreatedByLoginName() As String
				Get
					Return GartaNiaDB.GetString(_CreatedByLoginName)
				End Get
			End Property

			Public ReadOnly Property EditedByLoginName() As String
				Get
					Return GartaNiaDB.GetString(_EditedByLoginName)
				End Get
			End Property

			Public ReadOnly Property Subject() As String
				Get
					Return GartaNiaDB.GetString(_Subject)
				End Get
			End Property

			Public ReadOnly Property Body() As String
				Get
					Return GartaNiaDB.GetString(_Body)
				End Get
			End Property

			Public ReadOnly Property SearchData() As String
				Get
					Return GartaNiaDB.GetString(_SearchData)
				End Get
			End Property

			Public ReadOnly Property NoteProfileId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_NoteProfileId)
				End Get
			End Property

			Public ReadOnly Property PublicAccess() As Integer
				Get
					Return GartaNiaDB.GetInteger(_PublicAccess)
				End Get
			End Property

			Public ReadOnly Property NoteTypeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_NoteTypeId)
				End Get
			End Property

			Public ReadOnly Property Occurrence() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Occurrence)
				End Get
			End Property

			Public ReadOnly Property ModifyUntil() As Date
				Get
					Return GartaNiaDB.GetDateTime(_ModifyUntil)
				End Get
			End Property

			Public ReadOnly Property Modifications() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Modifications)
				End Get
			End Property

			''' <summary>
			''' Paired crosswise like the NoteLoadList version: this value goes to ModifyUntil, and
			''' ModifyUntil goes to ModifyUntil_ServerLocal.
			''' </summary>
			Public ReadOnly Property ModifyUntil_UTC() As Date
				Get
					Return GartaNiaDB.GetDateTime(_ModifyUntil_UTC)
				End Get
			End Property

			Public ReadOnly Property NoteProfileName() As String
				Get
					Return GartaNiaDB.GetString(_NoteProfileName)
				End Get
			End Property

#End Region

		End Class
	End Class
End Namespace
