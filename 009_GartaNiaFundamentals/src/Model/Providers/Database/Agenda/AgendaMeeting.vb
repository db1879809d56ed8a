' Persists and loads agenda meetings, and queued e-mail notifications, against SQL Server, always
' through stored procedures. Write methods build a parameter list, open a fresh SqlConnection, run
' ExecuteNonQuery, and close the connection in Finally; any failure is rewrapped in a plain
' Exception. Each read method calls a private *_DR function, which opens its own connection and
' returns a SqlDataReader opened with CommandBehavior.CloseConnection. The reader is wrapped in a
' nested StoredProcedureWrapperBase subclass that maps column names to ordinals and exposes typed
' getters, and each row goes to the FillProperties overload chosen by that wrapper's type. The
' overloads differ in which columns they copy, and the Upcoming, Completed and ById ones also load
' the responsible user row by row while the reader is still open. The connection string and the
' current user id both come from the Provider passed to the constructor.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database.Agenda
	''' <summary>
	''' Holds no fields of its own beyond what the base class keeps. Every call builds, opens and
	''' releases its own connection, so nothing carries over between calls except the provider.
	''' </summary>
	Public Class AgendaMeeting
		Inherits Providers.Agenda.AgendaMeeting

		''' <summary>
		''' The provider goes straight to the base constructor. DatabaseProvider reads it back
		''' through the inherited Provider member, so this one object supplies ConnectionString and
		''' UserId to every method below.
		''' </summary>
		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub
		''' <summary>
		''' Returns the inherited Provider typed as this namespace's Provider. That type is where
		''' ConnectionString, UserId and the nested StoredProcedureWrapperBase come from, and every
		''' database call in the class goes through it instead of caching a connection string
		''' locally.
		''' </summary>
		Private ReadOnly Property DatabaseProvider() As Provider
			Get
				Return Provider
			End Get
		End Property

		'********************************************************************************
		'** Save 
		'********************************************************************************
		Public Overrides Function Save(ByVal meeting As Model.Agenda.AgendaMeeting) As Integer
			' A new connection per call, left closed while parameters are built and opened only
			' just before execution. A failure while reading meeting properties therefore never
			' leaves an open connection behind.
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			' The command text is just the stored procedure name. It is only treated as a
			' procedure because CommandType is switched to StoredProcedure before ExecuteNonQuery
			' runs.
			Dim sqlComm As New SqlCommand("AgendaMeeting_Save", conn)
			' Everything up to reading the return value sits in this Try. Any failure, from a
			' property getter on the meeting to a SQL error, is rethrown wrapped, and the Finally
			' still closes the connection.
			Try
				' Parameters are added through this alias to the command's own collection. For a
				' stored-procedure call SqlClient binds them by name, so each name must match a
				' declared procedure parameter, while their order here does not matter.
				Dim parameters As SqlParameterCollection = sqlComm.Parameters
				'* MeetingId as Int
				parameters.Add("@MeetingId", SqlDbType.Int).Value = meeting.AgendaMeetingId
				'* CommitteeId Int, Title nEVARCHAR(300), Info nVARCHAR(2000), Location nVARCHAR(300), Start DateTime, [End] DateTime, Ended DateTime, Responsible Int
				parameters.Add("@committeeId", SqlDbType.Int).Value = meeting.AgendaCommitteeId
				' The explicit sizes on Title, Info and Location fix how SqlClient declares these
				' parameters to the server, instead of inferring a size from each string's length
				' on every call.
				parameters.Add("@Title", SqlDbType.NVarChar, 300).Value = meeting.Title
				parameters.Add("@Info", SqlDbType.NVarChar, 2000).Value = meeting.Info
				parameters.Add("@Location", SqlDbType.NVarChar, 300).Value = meeting.Location
				' Start, End and Ended are passed through Functions.DateTime.GetSqlDateOrDBNull
				' rather than assigned directly. The choice between sending a date and sending
				' DBNull is made in that one helper for all three fields.
				parameters.Add("@Start", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(meeting.Start)
				parameters.Add("@End", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(meeting.End)
				parameters.Add("@Ended", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(meeting.Ended)
				' Responsible is a user id. The Upcoming, Completed and ById loaders later read it
				' back and, when it is greater than zero, load the matching user into
				' ResponsibleUser.
				parameters.Add("@Responsible", SqlDbType.Int).Value = meeting.Responsible
				' @CreatedBy is taken from the provider's current UserId on every save, not from
				' any value on the meeting object. The id sent is that of whoever is saving on
				' this call.
				parameters.Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
				'* Publish Info
				parameters.Add("@DecisionsAreJournalized", SqlDbType.Bit).Value = meeting.DecisionsAreJournalized
				' The publish flags go out as Bit in three groups (agenda, appendix and minutes)
				' across internal, external and first-agenda publishing. Every meeting
				' FillProperties overload copies these nine flags back when loading.
				parameters.Add("@AgendaPublishedInternally", SqlDbType.Bit).Value = meeting.AgendaPublishedInternally
				parameters.Add("@AppendixPublishedInternally", SqlDbType.Bit).Value = meeting.AppendixPublishedInternally
				parameters.Add("@MinutesPublishedInternally", SqlDbType.Bit).Value = meeting.MinutesPublishedInternally
				parameters.Add("@AgendaPublishedExternally", SqlDbType.Bit).Value = meeting.AgendaPublishedExternally
				parameters.Add("@AppendixPublishedExternally", SqlDbType.Bit).Value = meeting.AppendixPublishedExternally
				parameters.Add("@MinutesPublishedExternally", SqlDbType.Bit).Value = meeting.MinutesPublishedExternally
				parameters.Add("@AgendaPublishedToFirstAgenda ", SqlDbType.Bit).Value = meeting.AgendaPublishedToFirstAgenda
				parameters.Add("@AppendixPublishedToFirstAgenda ", SqlDbType.Bit).Value = meeting.AppendixPublishedToFirstAgenda
				parameters.Add("@MinutesPublishedToFirstAgenda ", SqlDbType.Bit).Value = meeting.MinutesPublishedToFirstAgenda

				' Declared with ParameterDirection.ReturnValue, so it carries the procedure's
				' RETURN integer rather than sending anything. It holds no value until the command
				' has finished executing.
				parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

				' Must be set before execution. Left at its default of Text, the procedure name
				' would be sent as a plain text batch instead of a procedure call with these
				' arguments.
				sqlComm.CommandType = CommandType.StoredProcedure
				' Opening here, after every parameter exists, keeps the connection open only for
				' the execute itself.
				conn.Open()
				' Any result sets or row counts the procedure produces are discarded; only the
				' return value matters to this method.
				sqlComm.ExecuteNonQuery()

				' Read after ExecuteNonQuery returns, which is when SqlClient fills return-value
				' parameters. The Object is converted implicitly to the Integer result, so if the
				' procedure ends with RETURN 57, Save returns 57.
				Return sqlComm.Parameters("@ReturnId").Value
			Catch ex As Exception
				' Rewraps the failure with the same message and the original as InnerException.
				' Callers see a plain Exception and must look at InnerException to find, for
				' example, a SqlException and its error number.
				Throw New Exception(ex.Message, ex)
			Finally
				' Close runs on success, on exception, and after the Return value above has been
				' evaluated, so the connection opened for this save is released on every path.
				If conn IsNot Nothing Then
					conn.Close()
				End If
			End Try
		End Function

		'********************************************************************************
		'** Delete 
		'********************************************************************************
		Public Overrides Sub Delete(ByVal meetingId As Integer)
			' Same open, execute, close pattern as Save, but no return value is read. From this
			' side, a procedure that finds nothing to delete completes without any error.
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlComm As New SqlCommand("AgendaMeeting_Delete", conn)
			Try
				Dim parameters As SqlParameterCollection = sqlComm.Parameters
				' meetingId is sent as is, with no check here. A zero or unknown id reaches the
				' procedure unchanged, and what happens then depends on the procedure alone.
				parameters.Add("@MeetingId", SqlDbType.Int).Value = meetingId
				' The current provider user is passed alongside the id, so the procedure receives
				' who requested the deletion on every call.
				parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

				sqlComm.CommandType = CommandType.StoredProcedure
				conn.Open()
				' The rows-affected count that ExecuteNonQuery returns is ignored.
				sqlComm.ExecuteNonQuery()
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
				If conn IsNot Nothing Then
					' Closing in Finally means a failed delete still releases its connection
					' before the rewrapped exception reaches the caller.
					conn.Close()
				End If
			End Try
		End Sub

		'********************************************************************************
		'** Save Status
		'********************************************************************************
		Public Overrides Sub SaveStatus(ByVal meetingId As Integer, ByVal status As Model.Agenda.AgendaMeetingStatus)
			' Records a status change for one meeting. Unlike Save, it sends both the current
			' user's id and that user's display name, which needs an extra lookup first.
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlComm As New SqlCommand("AgendaMeeting_SaveStatus", conn)
			Try
				Dim parameters As SqlParameterCollection = sqlComm.Parameters
				parameters.Add("@MeetingId", SqlDbType.Int).Value = meetingId
				' The enum goes out as its underlying Int via CInt. The numeric values of
				' AgendaMeetingStatus must therefore match what the procedure stores, because the
				' loaders read Status back as a plain Integer.
				parameters.Add("@Status", SqlDbType.Int).Value = CInt(status)
				parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
				' This lookup is a separate load of the current user's information, done before
				' this method's own connection opens. Because it sits inside the Try, a failure
				' there is rewrapped just like a SQL error, and Finally still closes the unopened
				' connection.
				Dim userName As String = Model.Users.UserInformation.LoadById(DatabaseProvider, DatabaseProvider.UserId).DisplayName
				' The display name parameter is declared as NVarChar with size 50.
				parameters.Add("@UserName", SqlDbType.NVarChar, 50).Value = userName

				sqlComm.CommandType = CommandType.StoredProcedure
				conn.Open()
				' Runs once all four parameters are bound; nothing is read back from the
				' procedure.
				sqlComm.ExecuteNonQuery()
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
				If conn IsNot Nothing Then
					conn.Close()
				End If
			End Try
		End Sub

		'********************************************************************************
		'** Load All
		'********************************************************************************
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			' The list is created before querying, so a procedure that returns no rows yields an
			' empty list rather than Nothing.
			Dim objectList As New GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			' Starts as Nothing so Finally can tell whether the wrapper was ever created. If
			' AgendaMeetingLoadAll_DR throws, there is nothing to close here, because that
			' function has already closed its own connection.
			Dim dr As AgendaMeetingLoadAll = Nothing
			Try
				' The factory returns a reader that is already executing on an open connection it
				' owns. That connection stays open from here until the wrapper is closed in
				' Finally.
				dr = New AgendaMeetingLoadAll(AgendaMeetingLoadAll_DR)
				' Each Read advances the wrapped reader by one row. Rows are appended in the order
				' the procedure returns them, and the list keeps that order.
				While dr.Read
					' A fresh model object per row, constructed with the same provider this data
					' access class uses.
					Dim ObjectData As New GartaNia.Fundamentals.Model.Agenda.AgendaMeeting(DatabaseProvider)
					' Overload resolution on dr's declared type picks the LoadAll version of
					' FillProperties, which copies only the basic columns.
					FillProperties(ObjectData, dr)
					objectList.Add(ObjectData)
				End While
			Finally
				If dr IsNot Nothing Then
					' Close is called on every path, including when FillProperties throws
					' mid-loop. On the success path the connection opened in
					' AgendaMeetingLoadAll_DR has no other close call, since that function handed
					' it to the reader through CommandBehavior.CloseConnection.
					dr.Close()
				End If
			End Try
			Return objectList
		End Function
		''' <summary>
		''' Copies the 22 columns the LoadAll wrapper exposes. Item counts, generated flags,
		''' ResponsibleUser and closed-item flags are not set here, so objects from LoadAll keep
		''' whatever the model holds for those after construction.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting, ByVal dr As AgendaMeetingLoadAll)
			ObjectData.AgendaMeetingId = dr.MeetingId
			ObjectData.AgendaCommitteeId = dr.CommitteeId
			ObjectData.Title = dr.Title
			ObjectData.Location = dr.Location
			ObjectData.Info = dr.Info
			' The three dates come from GartaNiaDB.GetDateTime getters, so whatever that helper
			' yields for a database NULL is what lands in Start, End and Ended.
			ObjectData.Start = dr.Start
			ObjectData.End = dr.End
			ObjectData.Ended = dr.Ended
			' Only the responsible user's id is copied. Unlike the Upcoming, Completed and ById
			' overloads, no user is loaded, so this mapping costs no extra query per row.
			ObjectData.Responsible = dr.Responsible
			' Status arrives as a raw Integer from the Status column and is assigned straight to
			' the model.
			ObjectData.Status = dr.Status
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.Created = dr.Created
			ObjectData.DecisionsAreJournalized = dr.DecisionsAreJournalized
			ObjectData.AgendaPublishedInternally = dr.AgendaPublishedInternally
			ObjectData.AppendixPublishedInternally = dr.AppendixPublishedInternally
			ObjectData.MinutesPublishedInternally = dr.MinutesPublishedInternally
			ObjectData.AgendaPublishedExternally = dr.AgendaPublishedExternally
			ObjectData.AppendixPublishedExternally = dr.AppendixPublishedExternally
			ObjectData.MinutesPublishedExternally = dr.MinutesPublishedExternally
			ObjectData.AgendaPublishedToFirstAgenda = dr.AgendaPublishedToFirstAgenda
			ObjectData.AppendixPublishedToFirstAgenda = dr.AppendixPublishedToFirstAgenda
			ObjectData.MinutesPublishedToFirstAgenda = dr.MinutesPublishedToFirstAgenda
		End Sub
		''' <summary>
		''' Opens a dedicated connection and returns the live reader; from here on the caller owns
		''' both the reader and, through it, the connection.
		''' </summary>
		Private Function AgendaMeetingLoadAll_DR() As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim comm As New SqlCommand("AgendaMeeting_LoadAll", conn)
			' Set before execution. This procedure takes no parameters, so the result is whatever
			' rows AgendaMeeting_LoadAll returns.
			comm.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()
				' CommandBehavior.CloseConnection ties the connection's lifetime to the reader.
				' Closing the reader closes this connection, even though the local conn variable
				' goes out of scope when the function returns.
				Return comm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				' Only the failure path closes conn here. If Open or ExecuteReader throws, no
				' reader exists to own the connection, so without this it would stay open until
				' collected.
				conn.Close()
				' A bare Throw rethrows the original exception with its stack trace intact, unlike
				' the rewrapping done in Save, Delete and SaveStatus.
				Throw
			End Try
		End Function
		''' <summary>
		''' Typed view over the AgendaMeeting_LoadAll result set. One Integer field per column holds
		''' that column's ordinal, and each read-only property passes its ordinal to a GartaNiaDB
		''' getter for the current row.
		''' </summary>
		Private Class AgendaMeetingLoadAll
			Inherits Provider.StoredProcedureWrapperBase

			''' <summary>
			''' Hands the reader from AgendaMeetingLoadAll_DR to StoredProcedureWrapperBase. This
			''' class adds only the ordinal map and the typed getters.
			''' </summary>
			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			''' <summary>
			''' Despite the Integer type of fields such as _Title, each one holds a column position,
			''' not the column's value.
			''' </summary>
			Private _MeetingId As Integer
			Private _Title As Integer
			Private _Location As Integer
			Private _Start As Integer
			Private _End As Integer
			Private _Ended As Integer
			Private _Info As Integer
			Private _Responsible As Integer
			Private _Status As Integer
			Private _CommitteeId As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _DecisionsAreJournalized As Integer
			Private _AgendaPublishedInternally As Integer
			Private _AppendixPublishedInternally As Integer
			Private _MinutesPublishedInternally As Integer
			Private _AgendaPublishedExternally As Integer
			Private _AppendixPublishedExternally As Integer
			Private _MinutesPublishedExternally As Integer
			Private _AgendaPublishedToFirstAgenda As Integer
			Private _AppendixPublishedToFirstAgenda As Integer
			Private _MinutesPublishedToFirstAgenda As Integer
			''' <summary>
			''' Resolves every ordinal by column name through GartaNiaDB.SQLDataReader. Each name
			''' here must match a column that AgendaMeeting_LoadAll returns; renaming a column in
			''' the procedure breaks this lookup instead of quietly reading another column.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				_Location = GartaNiaDB.SQLDataReader.GetOrdinal("Location")
				_Start = GartaNiaDB.SQLDataReader.GetOrdinal("Start")
				' The column is named End, a reserved word in both T-SQL and Visual Basic. As a
				' string here it needs no escaping, while the matching property below has to be
				' written [End].
				_End = GartaNiaDB.SQLDataReader.GetOrdinal("End")
				_Ended = GartaNiaDB.SQLDataReader.GetOrdinal("Ended")
				_Info = GartaNiaDB.SQLDataReader.GetOrdinal("Info")
				_Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
				_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				_CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_DecisionsAreJournalized = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionsAreJournalized")
				_AgendaPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedInternally")
				_AppendixPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedInternally")
				_MinutesPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedInternally")
				_AgendaPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedExternally")
				_AppendixPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedExternally")
				_MinutesPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedExternally")
				_AgendaPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedToFirstAgenda")
				_AppendixPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedToFirstAgenda")
				_MinutesPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedToFirstAgenda")
			End Sub
			''' <summary>
			''' Each getter reads from the current row, so it only gives a meaningful value between
			''' a successful Read and the next one.
			''' </summary>
			Public ReadOnly Property MeetingId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_MeetingId)
				End Get
			End Property
			''' <summary>
			''' String columns go through GartaNiaDB.GetString; the model receives whatever that
			''' helper returns when the column is NULL.
			''' </summary>
			Public ReadOnly Property Title() As String
				Get
					Return GartaNiaDB.GetString(_Title)
				End Get
			End Property
			Public ReadOnly Property Location() As String
				Get
					Return GartaNiaDB.GetString(_Location)
				End Get
			End Property
			Public ReadOnly Property Start() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Start)
				End Get
			End Property
			''' <summary>
			''' Bracketed because End is a Visual Basic keyword; FillProperties still reaches it as
			''' dr.End.
			''' </summary>
			Public ReadOnly Property [End]() As Date
				Get
					Return GartaNiaDB.GetDateTime(_End)
				End Get
			End Property
			Public ReadOnly Property Ended() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Ended)
				End Get
			End Property
			Public ReadOnly Property Info() As String
				Get
					Return GartaNiaDB.GetString(_Info)
				End Get
			End Property
			Public ReadOnly Property Responsible() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Responsible)
				End Get
			End Property
			''' <summary>
			''' Exposed as Integer, not as AgendaMeetingStatus, so any conversion to the status type
			''' happens in the model's Status property.
			''' </summary>
			Public ReadOnly Property Status() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Status)
				End Get
			End Property
			Public ReadOnly Property CommitteeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CommitteeId)
				End Get
			End Property
			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			''' <summary>
			''' Bit columns come back as Boolean through GartaNiaDB.GetBoolean; the nine
			''' publish-flag getters that follow use the same pattern.
			''' </summary>
			Public ReadOnly Property DecisionsAreJournalized() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_DecisionsAreJournalized)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedToFirstAgenda)
				End Get
			End Property
		End Class

		'********************************************************************************
		'** Load By Status
		'********************************************************************************
		Public Overrides Function LoadByStatus() As GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			Return Nothing
		End Function

		'********************************************************************************
		'** Load Upcoming By CommitteeId
		'********************************************************************************
		Public Overrides Function LoadUpcoming(ByVal committeeId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			' Meetings of one committee as selected by AgendaMeeting_LoadUpcoming. What counts as
			' upcoming is decided inside that procedure, not in this method.
			Dim objectList As New GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			Dim dr As AgendaMeetingLoadUpcoming = Nothing
			Try
				' committeeId is passed through unchanged; if the procedure returns no rows for
				' it, the caller gets an empty list.
				dr = New AgendaMeetingLoadUpcoming(AgendaMeetingLoadUpcoming_DR(committeeId))
				While dr.Read
					Dim ObjectData As New GartaNia.Fundamentals.Model.Agenda.AgendaMeeting(DatabaseProvider)
					' This overload adds the item counts, generated flags and responsible user
					' that the LoadAll version leaves out.
					FillProperties(ObjectData, dr)
					objectList.Add(ObjectData)
				End While
			Finally
				If dr IsNot Nothing Then
					' The reader, and with it the connection, stays open until here. That span
					' includes every per-row user load made inside FillProperties.
					dr.Close()
				End If
			End Try
			Return objectList
		End Function
		''' <summary>
		''' Fills the richer Upcoming shape from the row LoadUpcoming has just read. It only reads
		''' getters and never calls Read, so the loop's position on the reader is left alone.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting, ByVal dr As AgendaMeetingLoadUpcoming)
			With ObjectData
				.AgendaMeetingId = dr.MeetingId
				.AgendaCommitteeId = dr.CommitteeId
				.Title = dr.Title
				.Location = dr.Location
				.Info = dr.Info
				.Start = dr.Start
				.End = dr.End
				.Ended = dr.Ended
				.Responsible = dr.Responsible
				' A responsible id above zero triggers one User.LoadById call for this row, so 20
				' meetings with responsible users mean 20 such calls while this reader's
				' connection is held. An id of 0 or less leaves ResponsibleUser untouched. The
				' call uses Provider, the same object DatabaseProvider returns.
				If .Responsible > 0 Then .ResponsibleUser(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Provider, .Responsible, False, False)
				.Status = dr.Status
				.CreatedBy = dr.CreatedBy
				.Created = dr.Created
				.DecisionsAreJournalized = dr.DecisionsAreJournalized
				' The Has flags are derived from the counts. AgendaItemsCount 3 gives
				' HasAgendaItems True; 0, or any negative value, gives False.
				.HasAgendaItems = dr.AgendaItemsCount > 0
				.HasAppendixItems = dr.AppendixItemsCount > 0
				.HasadhocItems = dr.AdhocItemsCount > 0
				' The raw counts are stored as well. Because both come from the same row values,
				' Has flags and counts always agree on objects built here.
				.AgendaItemsCount = dr.AgendaItemsCount
				.AppendixItemsCount = dr.AppendixItemsCount
				.AdhocItemsCount = dr.AdhocItemsCount
				' DecisionCount is copied without any derived flag.
				.DecisionCount = dr.DecisionCount
				' Generated flags are copied straight from bit columns. LoadById also reads the
				' External variants, which this overload does not set.
				.MinutesAreGenerated = dr.MinutesAreGenerated
				.AgendaIsGenerated = dr.AgendaIsGenerated
				.AppendixIsGenerated = dr.AppendixIsGenerated
				.AgendaPublishedInternally = dr.AgendaPublishedInternally
				.AppendixPublishedInternally = dr.AppendixPublishedInternally
				.MinutesPublishedInternally = dr.MinutesPublishedInternally
				.AgendaPublishedExternally = dr.AgendaPublishedExternally
				.AppendixPublishedExternally = dr.AppendixPublishedExternally
				.MinutesPublishedExternally = dr.MinutesPublishedExternally
				.AgendaPublishedToFirstAgenda = dr.AgendaPublishedToFirstAgenda
				.AppendixPublishedToFirstAgenda = dr.AppendixPublishedToFirstAgenda
				.MinutesPublishedToFirstAgenda = dr.MinutesPublishedToFirstAgenda
			End With
		End Sub
		''' <summary>
		''' Same ownership pattern as AgendaMeetingLoadAll_DR, with the committee id bound as an Int
		''' parameter.
		''' </summary>
		Private Function AgendaMeetingLoadUpcoming_DR(ByVal committeeId As Integer) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim comm As New SqlCommand("AgendaMeeting_LoadUpcoming", conn)
			' The parameter and CommandType can go in either order, as long as both are set before
			' ExecuteReader.
			comm.Parameters.Add("@committeeId", SqlDbType.Int).Value = committeeId
			comm.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()
				Return comm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				' On a failed Open or ExecuteReader this is the only close this connection ever
				' gets, since no reader was created to take ownership.
				conn.Close()
				Throw
			End Try
		End Function
		''' <summary>
		''' Wrapper for the Upcoming result set: the 22 basic columns plus seven summary columns for
		''' item counts, decision count and generated-document flags, 29 ordinals in all.
		''' </summary>
		Private Class AgendaMeetingLoadUpcoming
			Inherits Provider.StoredProcedureWrapperBase

			''' <summary>
			''' Receives the reader from AgendaMeetingLoadUpcoming_DR; the base class keeps it for
			''' the GartaNiaDB getters used below.
			''' </summary>
			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			Private _MeetingId As Integer
			Private _Title As Integer
			Private _Location As Integer
			Private _Start As Integer
			Private _End As Integer
			Private _Ended As Integer
			Private _Info As Integer
			Private _Responsible As Integer
			Private _Status As Integer
			Private _CommitteeId As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _DecisionsAreJournalized As Integer
			Private _AgendaPublishedInternally As Integer
			Private _AppendixPublishedInternally As Integer
			Private _MinutesPublishedInternally As Integer
			Private _AgendaPublishedExternally As Integer
			Private _AppendixPublishedExternally As Integer
			Private _MinutesPublishedExternally As Integer
			''' <summary>
			''' These seven ordinals exist only in the Upcoming, Completed and ById wrappers, so
			''' AgendaMeeting_LoadUpcoming has to return these columns as well.
			''' </summary>
			Private _AgendaItemsCount As Integer
			Private _AppendixItemsCount As Integer
			Private _AdhocItemsCount As Integer
			Private _DecisionCount As Integer
			Private _MinutesAreGenerated As Integer
			Private _AgendaIsGenerated As Integer
			Private _AppendixIsGenerated As Integer
			Private _AgendaPublishedToFirstAgenda As Integer
			Private _AppendixPublishedToFirstAgenda As Integer
			Private _MinutesPublishedToFirstAgenda As Integer
			''' <summary>
			''' Adds the seven summary columns to the names looked up. A procedure that omits any
			''' one of them makes the lookup fail for the whole call, not just for that property.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				_Location = GartaNiaDB.SQLDataReader.GetOrdinal("Location")
				_Start = GartaNiaDB.SQLDataReader.GetOrdinal("Start")
				_End = GartaNiaDB.SQLDataReader.GetOrdinal("End")
				_Ended = GartaNiaDB.SQLDataReader.GetOrdinal("Ended")
				_Info = GartaNiaDB.SQLDataReader.GetOrdinal("Info")
				_Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
				_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				_CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_DecisionsAreJournalized = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionsAreJournalized")
				_AgendaPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedInternally")
				_AppendixPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedInternally")
				_MinutesPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedInternally")
				_AgendaPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedExternally")
				_AppendixPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedExternally")
				_MinutesPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedExternally")
				' The summary columns are looked up by name like the rest, so their position in
				' the procedure's SELECT list can change freely.
				_AgendaItemsCount = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemsCount")
				_AppendixItemsCount = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixItemsCount")
				_AdhocItemsCount = GartaNiaDB.SQLDataReader.GetOrdinal("AdhocItemsCount")
				_DecisionCount = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionCount")
				_MinutesAreGenerated = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesAreGenerated")
				_AgendaIsGenerated = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaIsGenerated")
				_AppendixIsGenerated = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixIsGenerated")
				_AgendaPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedToFirstAgenda")
				_AppendixPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedToFirstAgenda")
				_MinutesPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedToFirstAgenda")
			End Sub
			Public ReadOnly Property MeetingId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_MeetingId)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GartaNiaDB.GetString(_Title)
				End Get
			End Property
			Public ReadOnly Property Location() As String
				Get
					Return GartaNiaDB.GetString(_Location)
				End Get
			End Property
			Public ReadOnly Property Start() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Start)
				End Get
			End Property
			''' <summary>
			''' Same bracketed End property as in the LoadAll wrapper; it reads the ordinal resolved
			''' from the End column.
			''' </summary>
			Public ReadOnly Property [End]() As Date
				Get
					Return GartaNiaDB.GetDateTime(_End)
				End Get
			End Property
			Public ReadOnly Property Ended() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Ended)
				End Get
			End Property
			Public ReadOnly Property Info() As String
				Get
					Return GartaNiaDB.GetString(_Info)
				End Get
			End Property
			Public ReadOnly Property Responsible() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Responsible)
				End Get
			End Property
			Public ReadOnly Property Status() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Status)
				End Get
			End Property
			Public ReadOnly Property CommitteeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CommitteeId)
				End Get
			End Property
			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property DecisionsAreJournalized() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_DecisionsAreJournalized)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedExternally)
				End Get
			End Property
			''' <summary>
			''' Item counts are read as Integer. FillProperties compares them with zero to set the
			''' model's Has flags and also stores them unchanged.
			''' </summary>
			Public ReadOnly Property AgendaItemsCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_AgendaItemsCount)
				End Get
			End Property
			Public ReadOnly Property AppendixItemsCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_AppendixItemsCount)
				End Get
			End Property
			Public ReadOnly Property AdhocItemsCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_AdhocItemsCount)
				End Get
			End Property
			Public ReadOnly Property DecisionCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DecisionCount)
				End Get
			End Property
			''' <summary>
			''' Generated flags are Boolean bit columns copied straight onto the model.
			''' </summary>
			Public ReadOnly Property MinutesAreGenerated() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesAreGenerated)
				End Get
			End Property
			Public ReadOnly Property AgendaIsGenerated() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaIsGenerated)
				End Get
			End Property
			Public ReadOnly Property AppendixIsGenerated() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixIsGenerated)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedToFirstAgenda)
				End Get
			End Property
		End Class

		'********************************************************************************
		'** Load Completed By CommitteeId
		'********************************************************************************
		Public Overrides Function LoadCompleted(ByVal committeeId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			' Mirrors LoadUpcoming but runs AgendaMeeting_LoadCompleted. The two share no code, so
			' a change to one FillProperties overload or wrapper has to be repeated in the other.
			Dim objectList As New GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			Dim dr As AgendaMeetingLoadCompleted = Nothing
			Try
				' The reader factory binds committeeId and returns a reader that owns its
				' connection until the Finally below.
				dr = New AgendaMeetingLoadCompleted(AgendaMeetingLoadCompleted_DR(committeeId))
				While dr.Read
					Dim ObjectData As New GartaNia.Fundamentals.Model.Agenda.AgendaMeeting(DatabaseProvider)
					' Resolves to the Completed overload, which copies the same fields as the
					' Upcoming one.
					FillProperties(ObjectData, dr)
					objectList.Add(ObjectData)
				End While
			Finally
				If dr IsNot Nothing Then
					' As in the other loaders, closing here releases the connection that
					' AgendaMeetingLoadCompleted_DR handed to the reader.
					dr.Close()
				End If
			End Try
			Return objectList
		End Function
		''' <summary>
		''' Same mapping as the Upcoming overload. A separate overload is needed only because the
		''' wrapper type differs and overload resolution selects on it.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting, ByVal dr As AgendaMeetingLoadCompleted)
			With ObjectData
				.AgendaMeetingId = dr.MeetingId
				.AgendaCommitteeId = dr.CommitteeId
				.Title = dr.Title
				.Location = dr.Location
				.Info = dr.Info
				.Start = dr.Start
				.End = dr.End
				.Ended = dr.Ended
				.Responsible = dr.Responsible
				' Same per-row user load as in the Upcoming overload, made while the Completed
				' reader is still open; rows with Responsible 0 skip it.
				If .Responsible > 0 Then .ResponsibleUser(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Provider, .Responsible, False, False)
				.Status = dr.Status
				.CreatedBy = dr.CreatedBy
				.Created = dr.Created
				.DecisionsAreJournalized = dr.DecisionsAreJournalized

				' Counts above zero become True: an AppendixItemsCount of 1 gives HasAppendixItems
				' True, 0 gives False.
				.HasAgendaItems = dr.AgendaItemsCount > 0
				.HasAppendixItems = dr.AppendixItemsCount > 0
				.HasadhocItems = dr.AdhocItemsCount > 0
				.AgendaItemsCount = dr.AgendaItemsCount
				.AppendixItemsCount = dr.AppendixItemsCount
				.AdhocItemsCount = dr.AdhocItemsCount
				.DecisionCount = dr.DecisionCount
				.MinutesAreGenerated = dr.MinutesAreGenerated
				.AgendaIsGenerated = dr.AgendaIsGenerated
				.AppendixIsGenerated = dr.AppendixIsGenerated
				.AgendaPublishedInternally = dr.AgendaPublishedInternally
				.AppendixPublishedInternally = dr.AppendixPublishedInternally
				.MinutesPublishedInternally = dr.MinutesPublishedInternally
				.AgendaPublishedExternally = dr.AgendaPublishedExternally
				.AppendixPublishedExternally = dr.AppendixPublishedExternally
				.MinutesPublishedExternally = dr.MinutesPublishedExternally
				.AgendaPublishedToFirstAgenda = dr.AgendaPublishedToFirstAgenda
				.AppendixPublishedToFirstAgenda = dr.AppendixPublishedToFirstAgenda
				.MinutesPublishedToFirstAgenda = dr.MinutesPublishedToFirstAgenda
			End With
		End Sub
		Private Function AgendaMeetingLoadCompleted_DR(ByVal committeeId As Integer) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim comm As New SqlCommand("AgendaMeeting_LoadCompleted", conn)
			comm.Parameters.Add("@committeeId", SqlDbType.Int).Value = committeeId
			comm.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()
				Return comm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Close()
				Throw
			End Try
		End Function
		''' <summary>
		''' Column layout identical to AgendaMeetingLoadUpcoming, 29 ordinals in all, read from the
		''' AgendaMeeting_LoadCompleted result set.
		''' </summary>
		Private Class AgendaMeetingLoadCompleted
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			Private _MeetingId As Integer
			Private _Title As Integer
			Private _Location As Integer
			Private _Start As Integer
			Private _End As Integer
			Private _Ended As Integer
			Private _Info As Integer
			Private _Responsible As Integer
			Private _Status As Integer
			Private _CommitteeId As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _DecisionsAreJournalized As Integer
			Private _AgendaPublishedInternally As Integer
			Private _AppendixPublishedInternally As Integer
			Private _MinutesPublishedInternally As Integer
			Private _AgendaPublishedExternally As Integer
			Private _AppendixPublishedExternally As Integer
			Private _MinutesPublishedExternally As Integer
			Private _AgendaItemsCount As Integer
			Private _AppendixItemsCount As Integer
			Private _AdhocItemsCount As Integer
			Private _DecisionCount As Integer
			Private _MinutesAreGenerated As Integer
			Private _AgendaIsGenerated As Integer
			Private _AppendixIsGenerated As Integer
			Private _AgendaPublishedToFirstAgenda As Integer
			Private _AppendixPublishedToFirstAgenda As Integer
			Private _MinutesPublishedToFirstAgenda As Integer
			''' <summary>
			''' The names must match AgendaMeeting_LoadCompleted's columns, including the seven
			''' summary columns that FillProperties depends on.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				_Location = GartaNiaDB.SQLDataReader.GetOrdinal("Location")
				_Start = GartaNiaDB.SQLDataReader.GetOrdinal("Start")
				_End = GartaNiaDB.SQLDataReader.GetOrdinal("End")
				_Ended = GartaNiaDB.SQLDataReader.GetOrdinal("Ended")
				_Info = GartaNiaDB.SQLDataReader.GetOrdinal("Info")
				_Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
				_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				_CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_DecisionsAreJournalized = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionsAreJournalized")
				_AgendaPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedInternally")
				_AppendixPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedInternally")
				_MinutesPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedInternally")
				_AgendaPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedExternally")
				_AppendixPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedExternally")
				_MinutesPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedExternally")
				_AgendaItemsCount = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemsCount")
				_AppendixItemsCount = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixItemsCount")
				_AdhocItemsCount = GartaNiaDB.SQLDataReader.GetOrdinal("AdhocItemsCount")
				_DecisionCount = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionCount")
				_MinutesAreGenerated = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesAreGenerated")
				_AgendaIsGenerated = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaIsGenerated")
				_AppendixIsGenerated = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixIsGenerated")
				_AgendaPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedToFirstAgenda")
				_AppendixPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedToFirstAgenda")
				_MinutesPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedToFirstAgenda")
			End Sub
			Public ReadOnly Property MeetingId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_MeetingId)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GartaNiaDB.GetString(_Title)
				End Get
			End Property
			Public ReadOnly Property Location() As String
				Get
					Return GartaNiaDB.GetString(_Location)
				End Get
			End Property
			Public ReadOnly Property Start() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Start)
				End Get
			End Property
			Public ReadOnly Property [End]() As Date
				Get
					Return GartaNiaDB.GetDateTime(_End)
				End Get
			End Property
			Public ReadOnly Property Ended() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Ended)
				End Get
			End Property
			Public ReadOnly Property Info() As String
				Get
					Return GartaNiaDB.GetString(_Info)
				End Get
			End Property
			Public ReadOnly Property Responsible() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Responsible)
				End Get
			End Property
			Public ReadOnly Property Status() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Status)
				End Get
			End Property
			Public ReadOnly Property CommitteeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CommitteeId)
				End Get
			End Property
			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property DecisionsAreJournalized() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_DecisionsAreJournalized)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AgendaItemsCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_AgendaItemsCount)
				End Get
			End Property
			Public ReadOnly Property AppendixItemsCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_AppendixItemsCount)
				End Get
			End Property
			Public ReadOnly Property AdhocItemsCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_AdhocItemsCount)
				End Get
			End Property
			Public ReadOnly Property DecisionCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DecisionCount)
				End Get
			End Property
			Public ReadOnly Property MinutesAreGenerated() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesAreGenerated)
				End Get
			End Property
			Public ReadOnly Property AgendaIsGenerated() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaIsGenerated)
				End Get
			End Property
			Public ReadOnly Property AppendixIsGenerated() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixIsGenerated)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedToFirstAgenda)
				End Get
			End Property
		End Class

		'********************************************************************************
		'** Load Years By CommitteeId
		'********************************************************************************
		Public Overrides Function LoadYearsByCommitteeId(ByVal committeeId As Integer) As GartaNiaObjectList(Of Integer)
			' Returns bare integers rather than meetings. The list keeps the procedure's row order
			' and any repeated value it returns.
			Dim objectList As New GartaNiaObjectList(Of Integer)
			Dim dr As AgendaMeetingLoadYearsByCommitteeId = Nothing
			Try
				' The wrapper is created around the reader returned for this committee; from here
				' the Finally is responsible for closing it.
				dr = New AgendaMeetingLoadYearsByCommitteeId(AgendaMeetingLoadYearsByCommitteeId_DR(committeeId))
				While dr.Read
					' Only the Year column is used from each row, and no model object is created.
					objectList.Add(dr.Year)
				End While
			Finally
				If dr IsNot Nothing Then
					' Closing the wrapper releases the connection, even when the loop stops early
					' on an exception.
					dr.Close()
				End If
			End Try
			Return objectList
		End Function
		''' <summary>
		''' Single-parameter reader factory for the years list, following the same open,
		''' return-reader, close-on-failure pattern as the meeting loaders.
		''' </summary>
		Private Function AgendaMeetingLoadYearsByCommitteeId_DR(ByVal committeeId As Integer) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim comm As New SqlCommand("AgendaMeeting_LoadYearsByCommitteeId", conn)
			comm.Parameters.Add("@CommitteeId", SqlDbType.Int).Value = committeeId
			comm.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()
				Return comm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Close()
				Throw
			End Try
		End Function
		''' <summary>
		''' Smallest wrapper in the class: one ordinal, for the Year column.
		''' </summary>
		Private Class AgendaMeetingLoadYearsByCommitteeId
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			Private _Year As Integer
			Protected Overrides Sub GetOrdinal()
				' AgendaMeeting_LoadYearsByCommitteeId must return a column named Year; other
				' columns in its result are ignored.
				_Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
			End Sub
			Public ReadOnly Property Year() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Year)
				End Get
			End Property
		End Class

		'********************************************************************************
		'** Load By CommitteeId
		'********************************************************************************
		Public Overrides Function LoadByCommitteeId(ByVal committeeId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			' All meetings of one committee in the basic 22-column shape. With no per-row user
			' load, this costs a single query however many rows come back.
			Dim objectList As New GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			Dim dr As AgendaMeetingLoadByCommitteeId = Nothing
			Try
				' The committee id goes to AgendaMeeting_LoadByCommitteeId, and the returned
				' reader is wrapped before the first Read.
				dr = New AgendaMeetingLoadByCommitteeId(AgendaMeetingLoadByCommitteeId_DR(committeeId))
				While dr.Read
					Dim ObjectData As New GartaNia.Fundamentals.Model.Agenda.AgendaMeeting(DatabaseProvider)
					' Resolves to the ByCommitteeId overload, which copies the same fields as the
					' LoadAll one.
					FillProperties(ObjectData, dr)
					objectList.Add(ObjectData)
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return objectList
		End Function
		''' <summary>
		''' Same mapping as the LoadAll overload. ResponsibleUser stays unset even when Responsible
		''' is greater than zero.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting, ByVal dr As AgendaMeetingLoadByCommitteeId)
			ObjectData.AgendaMeetingId = dr.MeetingId
			ObjectData.AgendaCommitteeId = dr.CommitteeId
			ObjectData.Title = dr.Title
			ObjectData.Location = dr.Location
			ObjectData.Info = dr.Info
			ObjectData.Start = dr.Start
			ObjectData.End = dr.End
			ObjectData.Ended = dr.Ended
			ObjectData.Responsible = dr.Responsible
			ObjectData.Status = dr.Status
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.Created = dr.Created
			ObjectData.DecisionsAreJournalized = dr.DecisionsAreJournalized
			ObjectData.AgendaPublishedInternally = dr.AgendaPublishedInternally
			ObjectData.AppendixPublishedInternally = dr.AppendixPublishedInternally
			ObjectData.MinutesPublishedInternally = dr.MinutesPublishedInternally
			ObjectData.AgendaPublishedExternally = dr.AgendaPublishedExternally
			ObjectData.AppendixPublishedExternally = dr.AppendixPublishedExternally
			ObjectData.MinutesPublishedExternally = dr.MinutesPublishedExternally
			ObjectData.AgendaPublishedToFirstAgenda = dr.AgendaPublishedToFirstAgenda
			ObjectData.AppendixPublishedToFirstAgenda = dr.AppendixPublishedToFirstAgenda
			ObjectData.MinutesPublishedToFirstAgenda = dr.MinutesPublishedToFirstAgenda
		End Sub
		''' <summary>
		''' Opens its own connection and returns a reader that owns it; nothing else in the class
		''' reuses this connection.
		''' </summary>
		Private Function AgendaMeetingLoadByCommitteeId_DR(ByVal committeeId As Integer) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim comm As New SqlCommand("AgendaMeeting_LoadByCommitteeId", conn)
			comm.Parameters.Add("@CommitteeId", SqlDbType.Int).Value = committeeId
			comm.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()
				Return comm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Close()
				Throw
			End Try
		End Function
		''' <summary>
		''' Same 22-ordinal layout as the LoadAll wrapper, applied to the
		''' AgendaMeeting_LoadByCommitteeId result set.
		''' </summary>
		Private Class AgendaMeetingLoadByCommitteeId
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			Private _MeetingId As Integer
			Private _Title As Integer
			Private _Location As Integer
			Private _Start As Integer
			Private _End As Integer
			Private _Ended As Integer
			Private _Info As Integer
			Private _Responsible As Integer
			Private _Status As Integer
			Private _CommitteeId As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _DecisionsAreJournalized As Integer
			Private _AgendaPublishedInternally As Integer
			Private _AppendixPublishedInternally As Integer
			Private _MinutesPublishedInternally As Integer
			Private _AgendaPublishedExternally As Integer
			Private _AppendixPublishedExternally As Integer
			Private _MinutesPublishedExternally As Integer
			Private _AgendaPublishedToFirstAgenda As Integer
			Private _AppendixPublishedToFirstAgenda As Integer
			Private _MinutesPublishedToFirstAgenda As Integer
			''' <summary>
			''' Every name here must be a column of AgendaMeeting_LoadByCommitteeId; the summary
			''' columns are not needed for this shape.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				_Location = GartaNiaDB.SQLDataReader.GetOrdinal("Location")
				_Start = GartaNiaDB.SQLDataReader.GetOrdinal("Start")
				_End = GartaNiaDB.SQLDataReader.GetOrdinal("End")
				_Ended = GartaNiaDB.SQLDataReader.GetOrdinal("Ended")
				_Info = GartaNiaDB.SQLDataReader.GetOrdinal("Info")
				_Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
				_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				_CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_DecisionsAreJournalized = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionsAreJournalized")
				_AgendaPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedInternally")
				_AppendixPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedInternally")
				_MinutesPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedInternally")
				_AgendaPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedExternally")
				_AppendixPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedExternally")
				_MinutesPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedExternally")
				_AgendaPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedToFirstAgenda")
				_AppendixPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedToFirstAgenda")
				_MinutesPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedToFirstAgenda")
			End Sub
			Public ReadOnly Property MeetingId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_MeetingId)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GartaNiaDB.GetString(_Title)
				End Get
			End Property
			Public ReadOnly Property Location() As String
				Get
					Return GartaNiaDB.GetString(_Location)
				End Get
			End Property
			Public ReadOnly Property Start() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Start)
				End Get
			End Property
			Public ReadOnly Property [End]() As Date
				Get
					Return GartaNiaDB.GetDateTime(_End)
				End Get
			End Property
			Public ReadOnly Property Ended() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Ended)
				End Get
			End Property
			Public ReadOnly Property Info() As String
				Get
					Return GartaNiaDB.GetString(_Info)
				End Get
			End Property
			Public ReadOnly Property Responsible() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Responsible)
				End Get
			End Property
			Public ReadOnly Property Status() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Status)
				End Get
			End Property
			Public ReadOnly Property CommitteeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CommitteeId)
				End Get
			End Property
			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property DecisionsAreJournalized() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_DecisionsAreJournalized)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedToFirstAgenda)
				End Get
			End Property
		End Class

		'********************************************************************************
		'** Load By CommitteeId with internal published data
		'********************************************************************************
		Public Overrides Function LoadByCommitteeIdWithInternalPublishData(committeeId As Integer, ByVal forMobile As Boolean) As GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			Throw New NotImplementedException("DataBase provider shouldn't call LoadByCommitteeIdWithInternalPublishData method")
		End Function

		'********************************************************************************
		'** Load By CommitteeId and Year
		'********************************************************************************
		Public Overrides Function LoadByCommitteeAndYear(ByVal committeeId As Integer, ByVal year As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			' Narrows the committee's meetings to one year; a value from LoadYearsByCommitteeId
			' can be passed as year.
			Dim objectList As New GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			Dim dr As AgendaMeetingLoadByCommitteeAndYear = Nothing
			Try
				' Both ids go to the reader factory, which calls
				' AgendaMeeting_LoadByCommitteeIdAndYear, a procedure name that differs from this
				' method's name.
				dr = New AgendaMeetingLoadByCommitteeAndYear(AgendaMeetingLoadByCommitteeAndYear_DR(committeeId, year))
				While dr.Read
					Dim ObjectData As New GartaNia.Fundamentals.Model.Agenda.AgendaMeeting(DatabaseProvider)
					' Resolves to the CommitteeAndYear overload, the basic 22-field mapping
					' without a user load.
					FillProperties(ObjectData, dr)
					objectList.Add(ObjectData)
				End While
			Finally
				If dr IsNot Nothing Then
					' Closing here releases the connection on both the normal and the exception
					' path.
					dr.Close()
				End If
			End Try
			Return objectList
		End Function
		''' <summary>
		''' Copies the same fields as the LoadAll overload, only for rows from the
		''' committee-and-year procedure.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting, ByVal dr As AgendaMeetingLoadByCommitteeAndYear)
			ObjectData.AgendaMeetingId = dr.MeetingId
			ObjectData.AgendaCommitteeId = dr.CommitteeId
			ObjectData.Title = dr.Title
			ObjectData.Location = dr.Location
			ObjectData.Info = dr.Info
			ObjectData.Start = dr.Start
			ObjectData.End = dr.End
			ObjectData.Ended = dr.Ended
			ObjectData.Responsible = dr.Responsible
			ObjectData.Status = dr.Status
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.Created = dr.Created
			ObjectData.DecisionsAreJournalized = dr.DecisionsAreJournalized
			ObjectData.AgendaPublishedInternally = dr.AgendaPublishedInternally
			ObjectData.AppendixPublishedInternally = dr.AppendixPublishedInternally
			ObjectData.MinutesPublishedInternally = dr.MinutesPublishedInternally
			ObjectData.AgendaPublishedExternally = dr.AgendaPublishedExternally
			ObjectData.AppendixPublishedExternally = dr.AppendixPublishedExternally
			ObjectData.MinutesPublishedExternally = dr.MinutesPublishedExternally
			ObjectData.AgendaPublishedToFirstAgenda = dr.AgendaPublishedToFirstAgenda
			ObjectData.AppendixPublishedToFirstAgenda = dr.AppendixPublishedToFirstAgenda
			ObjectData.MinutesPublishedToFirstAgenda = dr.MinutesPublishedToFirstAgenda
		End Sub
		''' <summary>
		''' Binds both parameters before execution; if the procedure returns no rows for that
		''' committee and year, LoadByCommitteeAndYear returns an empty list.
		''' </summary>
		Private Function AgendaMeetingLoadByCommitteeAndYear_DR(ByVal committeeId As Integer, ByVal year As Integer) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim comm As New SqlCommand("AgendaMeeting_LoadByCommitteeIdAndYear", conn)
			comm.Parameters.Add("@CommitteeId", SqlDbType.Int).Value = committeeId
			' The year goes out as a plain Int; how it is matched against meeting dates is decided
			' by the procedure.
			comm.Parameters.Add("@Year", SqlDbType.Int).Value = year
			comm.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()
				Return comm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Close()
				Throw
			End Try
		End Function
		''' <summary>
		''' Same 22-ordinal layout as the LoadAll wrapper, resolved against
		''' AgendaMeeting_LoadByCommitteeIdAndYear's columns.
		''' </summary>
		Private Class AgendaMeetingLoadByCommitteeAndYear
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			Private _MeetingId As Integer
			Private _Title As Integer
			Private _Location As Integer
			Private _Start As Integer
			Private _End As Integer
			Private _Ended As Integer
			Private _Info As Integer
			Private _Responsible As Integer
			Private _Status As Integer
			Private _CommitteeId As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _DecisionsAreJournalized As Integer
			Private _AgendaPublishedInternally As Integer
			Private _AppendixPublishedInternally As Integer
			Private _MinutesPublishedInternally As Integer
			Private _AgendaPublishedExternally As Integer
			Private _AppendixPublishedExternally As Integer
			Private _MinutesPublishedExternally As Integer
			Private _AgendaPublishedToFirstAgenda As Integer
			Private _AppendixPublishedToFirstAgenda As Integer
			Private _MinutesPublishedToFirstAgenda As Integer
			''' <summary>
			''' Each name must be a column returned by the committee-and-year procedure.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				_Location = GartaNiaDB.SQLDataReader.GetOrdinal("Location")
				_Start = GartaNiaDB.SQLDataReader.GetOrdinal("Start")
				_End = GartaNiaDB.SQLDataReader.GetOrdinal("End")
				_Ended = GartaNiaDB.SQLDataReader.GetOrdinal("Ended")
				_Info = GartaNiaDB.SQLDataReader.GetOrdinal("Info")
				_Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
				_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				_CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_DecisionsAreJournalized = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionsAreJournalized")
				_AgendaPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedInternally")
				_AppendixPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedInternally")
				_MinutesPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedInternally")
				_AgendaPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedExternally")
				_AppendixPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedExternally")
				_MinutesPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedExternally")
				_AgendaPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedToFirstAgenda")
				_AppendixPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedToFirstAgenda")
				_MinutesPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedToFirstAgenda")
			End Sub
			Public ReadOnly Property MeetingId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_MeetingId)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GartaNiaDB.GetString(_Title)
				End Get
			End Property
			Public ReadOnly Property Location() As String
				Get
					Return GartaNiaDB.GetString(_Location)
				End Get
			End Property
			Public ReadOnly Property Start() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Start)
				End Get
			End Property
			Public ReadOnly Property [End]() As Date
				Get
					Return GartaNiaDB.GetDateTime(_End)
				End Get
			End Property
			Public ReadOnly Property Ended() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Ended)
				End Get
			End Property
			Public ReadOnly Property Info() As String
				Get
					Return GartaNiaDB.GetString(_Info)
				End Get
			End Property
			Public ReadOnly Property Responsible() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Responsible)
				End Get
			End Property
			Public ReadOnly Property Status() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Status)
				End Get
			End Property
			Public ReadOnly Property CommitteeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CommitteeId)
				End Get
			End Property
			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property DecisionsAreJournalized() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_DecisionsAreJournalized)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedToFirstAgenda)
				End Get
			End Property
		End Class

		'********************************************************************************
		'** Load By Id
		'********************************************************************************
		Public Overrides Function LoadById(ByVal meetingId As Integer, ByVal loadFilteredMeetingDocuments As Boolean) As Model.Agenda.AgendaMeeting
			' There is no list here. dr stays Nothing until the factory returns, so Finally skips
			' Close when the query itself failed.
			Dim dr As AgendaMeetingLoadById = Nothing
			Try
				' The meeting id is the only input to the query; the documents flag is used only
				' after the row is mapped.
				dr = New AgendaMeetingLoadById(AgendaMeetingLoadById_DR(meetingId))
				' A While used as an If: the Return inside exits on the first row, so at most one
				' meeting is built and any further rows are never read.
				While dr.Read
					Dim ObjectData As New GartaNia.Fundamentals.Model.Agenda.AgendaMeeting(DatabaseProvider)
					' Uses the ById overload, the fullest mapping in the class, including one user
					' load when Responsible is above zero.
					FillProperties(ObjectData, dr)
					' Runs after FillProperties because it needs AgendaMeetingId, and before
					' Return, so the documents query happens while this reader's connection is
					' still open. When the flag is False, MeetingDocuments is left untouched.
					If loadFilteredMeetingDocuments Then
						ObjectData.MeetingDocuments = Model.Agenda.AgendaGeneratedDocument.LoadFilteredByMeetingId(DatabaseProvider, ObjectData.AgendaMeetingId)
					End If
					' Returning from inside Try still runs Finally, so the reader is closed before
					' the caller receives the object.
					Return ObjectData
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			' Reached only when the procedure returns no row, so an unknown id gives Nothing
			' rather than an exception.
			Return Nothing
		End Function
		''' <summary>
		''' The fullest mapping: on top of the Upcoming fields it sets the External generated flags
		''' and two closed-item flags.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting, ByVal dr As AgendaMeetingLoadById)
			With ObjectData
				.AgendaMeetingId = dr.MeetingId
				.AgendaCommitteeId = dr.CommitteeId
				.Title = dr.Title
				.Location = dr.Location
				.Info = dr.Info
				.Start = dr.Start
				.End = dr.End
				.Ended = dr.Ended
				.Responsible = dr.Responsible
				' One user load for this single meeting when Responsible is above zero;
				' ResponsibleUser stays unset for 0.
				If .Responsible > 0 Then .ResponsibleUser(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Provider, .Responsible, False, False)
				.Status = dr.Status
				.CreatedBy = dr.CreatedBy
				.Created = dr.Created
				.DecisionsAreJournalized = dr.DecisionsAreJournalized

				' AgendaItemsCount 0 gives HasAgendaItems False and 5 gives True, with the raw
				' counts stored a few lines below.
				.HasAgendaItems = dr.AgendaItemsCount > 0
				.HasAppendixItems = dr.AppendixItemsCount > 0
				.HasadhocItems = dr.AdhocItemsCount > 0
				.AgendaItemsCount = dr.AgendaItemsCount
				.AppendixItemsCount = dr.AppendixItemsCount
				.AdhocItemsCount = dr.AdhocItemsCount
				.DecisionCount = dr.DecisionCount
				.MinutesAreGenerated = dr.MinutesAreGenerated
				.AgendaIsGenerated = dr.AgendaIsGenerated
				.AppendixIsGenerated = dr.AppendixIsGenerated
				' External generated flags exist only in the ById result set; meetings returned by
				' the list loaders never have them set by this class.
				.ExternalMinutesAreGenerated = dr.ExternalMinutesAreGenerated
				.ExternalAgendaIsGenerated = dr.ExternalAgendaIsGenerated
				.ExternalAppendixIsGenerated = dr.ExternalAppendixIsGenerated
				.AgendaPublishedInternally = dr.AgendaPublishedInternally
				.AppendixPublishedInternally = dr.AppendixPublishedInternally
				.MinutesPublishedInternally = dr.MinutesPublishedInternally
				.AgendaPublishedExternally = dr.AgendaPublishedExternally
				.AppendixPublishedExternally = dr.AppendixPublishedExternally
				.MinutesPublishedExternally = dr.MinutesPublishedExternally
				.AgendaPublishedToFirstAgenda = dr.AgendaPublishedToFirstAgenda
				.AppendixPublishedToFirstAgenda = dr.AppendixPublishedToFirstAgenda
				.MinutesPublishedToFirstAgenda = dr.MinutesPublishedToFirstAgenda
				' Closed-item counts are not stored, only whether each is above zero:
				' ClosedItemsCount 2 gives HasClosedAgendaItems True, 0 gives False.
				.HasClosedAgendaItems = dr.ClosedItemsCount > 0
				' DoubleClosedItemsCount is reduced to a flag in the same way, and the count
				' itself is not kept on the model.
				.HasDoubleClosedAgendaItems = dr.DoubleClosedItemsCount > 0
			End With
		End Sub
		''' <summary>
		''' Opens the connection for a single-meeting query and returns the reader that owns it.
		''' </summary>
		Private Function AgendaMeetingLoadById_DR(ByVal meetingId As Integer) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim comm As New SqlCommand("AgendaMeeting_LoadById", conn)
			' The id is the only filter. LoadById takes only the first row, so at most one row is
			' ever used.
			comm.Parameters.Add("@meetingId", SqlDbType.Int).Value = meetingId
			comm.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()
				Return comm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Close()
				Throw
			End Try
		End Function
		''' <summary>
		''' Result-set view for AgendaMeeting_LoadById with 34 ordinals: the 29 of the Upcoming
		''' wrapper plus three External generated flags and two closed-item counts.
		''' </summary>
		Private Class AgendaMeetingLoadById
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			Private _MeetingId As Integer
			Private _Title As Integer
			Private _Location As Integer
			Private _Start As Integer
			Private _End As Integer
			Private _Ended As Integer
			Private _Info As Integer
			Private _Responsible As Integer
			Private _Status As Integer
			Private _CommitteeId As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _DecisionsAreJournalized As Integer
			Private _AgendaPublishedInternally As Integer
			Private _AppendixPublishedInternally As Integer
			Private _MinutesPublishedInternally As Integer
			Private _AgendaPublishedExternally As Integer
			Private _AppendixPublishedExternally As Integer
			Private _MinutesPublishedExternally As Integer
			Private _AgendaItemsCount As Integer
			Private _AppendixItemsCount As Integer
			Private _AdhocItemsCount As Integer
			Private _DecisionCount As Integer
			Private _MinutesAreGenerated As Integer
			Private _AgendaIsGenerated As Integer
			Private _AppendixIsGenerated As Integer
			''' <summary>
			''' These three ordinals back the External generated flags, which appear only in this
			''' wrapper.
			''' </summary>
			Private _ExternalMinutesAreGenerated As Integer
			Private _ExternalAgendaIsGenerated As Integer
			Private _ExternalAppendixIsGenerated As Integer
			''' <summary>
			''' The closed-item count ordinals also appear only here; FillProperties turns both
			''' counts into flags.
			''' </summary>
			Private _ClosedItemsCount As Integer
			Private _DoubleClosedItemsCount As Integer
			Private _AgendaPublishedToFirstAgenda As Integer
			Private _AppendixPublishedToFirstAgenda As Integer
			Private _MinutesPublishedToFirstAgenda As Integer
			''' <summary>
			''' Resolves all 34 names, so AgendaMeeting_LoadById must return every column listed,
			''' including the five that no other procedure in this class needs.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				_Location = GartaNiaDB.SQLDataReader.GetOrdinal("Location")
				_Start = GartaNiaDB.SQLDataReader.GetOrdinal("Start")
				_End = GartaNiaDB.SQLDataReader.GetOrdinal("End")
				_Ended = GartaNiaDB.SQLDataReader.GetOrdinal("Ended")
				_Info = GartaNiaDB.SQLDataReader.GetOrdinal("Info")
				_Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
				_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				_CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_DecisionsAreJournalized = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionsAreJournalized")
				_AgendaPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedInternally")
				_AppendixPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedInternally")
				_MinutesPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedInternally")
				_AgendaPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedExternally")
				_AppendixPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedExternally")
				_MinutesPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedExternally")
				_AgendaItemsCount = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemsCount")
				_AppendixItemsCount = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixItemsCount")
				_AdhocItemsCount = GartaNiaDB.SQLDataReader.GetOrdinal("AdhocItemsCount")
				_DecisionCount = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionCount")
				_MinutesAreGenerated = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesAreGenerated")
				_AgendaIsGenerated = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaIsGenerated")
				_AppendixIsGenerated = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixIsGenerated")
				' The External generated columns are looked up by name like the rest; a missing
				' one fails the lookup for the whole LoadById call.
				_ExternalMinutesAreGenerated = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalMinutesAreGenerated")
				_ExternalAgendaIsGenerated = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalAgendaIsGenerated")
				_ExternalAppendixIsGenerated = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalAppendixIsGenerated")
				' Closed-item columns, both read as Integer counts.
				_ClosedItemsCount = GartaNiaDB.SQLDataReader.GetOrdinal("ClosedItemsCount")
				_DoubleClosedItemsCount = GartaNiaDB.SQLDataReader.GetOrdinal("DoubleClosedItemsCount")
				_AgendaPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedToFirstAgenda")
				_AppendixPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedToFirstAgenda")
				_MinutesPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedToFirstAgenda")
			End Sub
			Public ReadOnly Property MeetingId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_MeetingId)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GartaNiaDB.GetString(_Title)
				End Get
			End Property
			Public ReadOnly Property Location() As String
				Get
					Return GartaNiaDB.GetString(_Location)
				End Get
			End Property
			Public ReadOnly Property Start() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Start)
				End Get
			End Property
			Public ReadOnly Property [End]() As Date
				Get
					Return GartaNiaDB.GetDateTime(_End)
				End Get
			End Property
			Public ReadOnly Property Ended() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Ended)
				End Get
			End Property
			Public ReadOnly Property Info() As String
				Get
					Return GartaNiaDB.GetString(_Info)
				End Get
			End Property
			Public ReadOnly Property Responsible() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Responsible)
				End Get
			End Property
			Public ReadOnly Property Status() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Status)
				End Get
			End Property
			Public ReadOnly Property CommitteeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CommitteeId)
				End Get
			End Property
			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property DecisionsAreJournalized() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_DecisionsAreJournalized)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AgendaItemsCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_AgendaItemsCount)
				End Get
			End Property
			Public ReadOnly Property AppendixItemsCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_AppendixItemsCount)
				End Get
			End Property
			Public ReadOnly Property AdhocItemsCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_AdhocItemsCount)
				End Get
			End Property
			Public ReadOnly Property DecisionCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DecisionCount)
				End Get
			End Property
			Public ReadOnly Property MinutesAreGenerated() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesAreGenerated)
				End Get
			End Property
			Public ReadOnly Property AgendaIsGenerated() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaIsGenerated)
				End Get
			End Property
			Public ReadOnly Property AppendixIsGenerated() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixIsGenerated)
				End Get
			End Property
			''' <summary>
			''' Boolean bit column, copied to ExternalMinutesAreGenerated in the ById overload only.
			''' </summary>
			Public ReadOnly Property ExternalMinutesAreGenerated() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ExternalMinutesAreGenerated)
				End Get
			End Property
			Public ReadOnly Property ExternalAgendaIsGenerated() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ExternalAgendaIsGenerated)
				End Get
			End Property
			Public ReadOnly Property ExternalAppendixIsGenerated() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_ExternalAppendixIsGenerated)
				End Get
			End Property
			''' <summary>
			''' Integer count that FillProperties compares with zero; any positive value sets
			''' HasClosedAgendaItems.
			''' </summary>
			Public ReadOnly Property ClosedItemsCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_ClosedItemsCount)
				End Get
			End Property
			Public ReadOnly Property DoubleClosedItemsCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DoubleClosedItemsCount)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedToFirstAgenda)
				End Get
			End Property

			Public ReadOnly Property MinutesPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedToFirstAgenda)
				End Get
			End Property
		End Class

		'********************************************************************************
		'** Load Available For AgendaItem Movement By CommitteeId
		'********************************************************************************
		Public Overrides Function LoadAvailableForAgendaItemMovement(ByVal committeeId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			' Meetings of one committee that the procedure reports as targets for moving agenda
			' items, in the basic 22-column shape.
			Dim objectList As New GartaNiaObjectList(Of Model.Agenda.AgendaMeeting)
			Dim dr As AgendaMeetingLoadAvailableForAgendaItem = Nothing
			Try
				' The wrapper type name is shorter than the method name, but it is built from
				' AgendaMeetingLoadAvailableForAgendaItem_DR, the matching factory.
				dr = New AgendaMeetingLoadAvailableForAgendaItem(AgendaMeetingLoadAvailableForAgendaItem_DR(committeeId))
				While dr.Read
					Dim ObjectData As New GartaNia.Fundamentals.Model.Agenda.AgendaMeeting(DatabaseProvider)
					' Resolves to the AvailableForAgendaItem overload, which copies the basic
					' fields without loading any user.
					FillProperties(ObjectData, dr)
					objectList.Add(ObjectData)
				End While
			Finally
				If dr IsNot Nothing Then
					' Closing the wrapper releases the connection handed over by the factory, on
					' both success and failure.
					dr.Close()
				End If
			End Try
			Return objectList
		End Function
		''' <summary>
		''' Same basic 22-field mapping as the LoadAll overload, with no counts or generated flags.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting, ByVal dr As AgendaMeetingLoadAvailableForAgendaItem)
			ObjectData.AgendaMeetingId = dr.MeetingId
			ObjectData.AgendaCommitteeId = dr.CommitteeId
			ObjectData.Title = dr.Title
			ObjectData.Location = dr.Location
			ObjectData.Info = dr.Info
			ObjectData.Start = dr.Start
			ObjectData.End = dr.End
			ObjectData.Ended = dr.Ended
			ObjectData.Responsible = dr.Responsible
			ObjectData.Status = dr.Status
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.Created = dr.Created
			ObjectData.DecisionsAreJournalized = dr.DecisionsAreJournalized
			ObjectData.AgendaPublishedInternally = dr.AgendaPublishedInternally
			ObjectData.AppendixPublishedInternally = dr.AppendixPublishedInternally
			ObjectData.MinutesPublishedInternally = dr.MinutesPublishedInternally
			ObjectData.AgendaPublishedExternally = dr.AgendaPublishedExternally
			ObjectData.AppendixPublishedExternally = dr.AppendixPublishedExternally
			ObjectData.MinutesPublishedExternally = dr.MinutesPublishedExternally
			ObjectData.AgendaPublishedToFirstAgenda = dr.AgendaPublishedToFirstAgenda
			ObjectData.AppendixPublishedToFirstAgenda = dr.AppendixPublishedToFirstAgenda
			ObjectData.MinutesPublishedToFirstAgenda = dr.MinutesPublishedToFirstAgenda
		End Sub
		''' <summary>
		''' Opens a connection, binds the committee id and returns a reader that owns that
		''' connection.
		''' </summary>
		Private Function AgendaMeetingLoadAvailableForAgendaItem_DR(ByVal committeeId As Integer) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			' This is the only place AgendaMeeting_LoadAvailableForAgendaItemMovement is named;
			' the wrapper and factory use a shorter form.
			Dim comm As New SqlCommand("AgendaMeeting_LoadAvailableForAgendaItemMovement", conn)
			comm.Parameters.Add("@committeeId", SqlDbType.Int).Value = committeeId
			comm.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()
				Return comm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Close()
				Throw
			End Try
		End Function
		''' <summary>
		''' Same 22-ordinal layout as the LoadAll wrapper, for the result set of the item-movement
		''' procedure.
		''' </summary>
		Private Class AgendaMeetingLoadAvailableForAgendaItem
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			Private _MeetingId As Integer
			Private _Title As Integer
			Private _Location As Integer
			Private _Start As Integer
			Private _End As Integer
			Private _Ended As Integer
			Private _Info As Integer
			Private _Responsible As Integer
			Private _Status As Integer
			Private _CommitteeId As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _DecisionsAreJournalized As Integer
			Private _AgendaPublishedInternally As Integer
			Private _AppendixPublishedInternally As Integer
			Private _MinutesPublishedInternally As Integer
			Private _AgendaPublishedExternally As Integer
			Private _AppendixPublishedExternally As Integer
			Private _MinutesPublishedExternally As Integer
			Private _AgendaPublishedToFirstAgenda As Integer
			Private _AppendixPublishedToFirstAgenda As Integer
			Private _MinutesPublishedToFirstAgenda As Integer
			''' <summary>
			''' Every name must be returned by the item-movement procedure, or the ordinal lookup
			''' fails for the whole call.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				_Location = GartaNiaDB.SQLDataReader.GetOrdinal("Location")
				_Start = GartaNiaDB.SQLDataReader.GetOrdinal("Start")
				_End = GartaNiaDB.SQLDataReader.GetOrdinal("End")
				_Ended = GartaNiaDB.SQLDataReader.GetOrdinal("Ended")
				_Info = GartaNiaDB.SQLDataReader.GetOrdinal("Info")
				_Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
				_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				_CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_DecisionsAreJournalized = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionsAreJournalized")
				_AgendaPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedInternally")
				_AppendixPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedInternally")
				_MinutesPublishedInternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedInternally")
				_AgendaPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedExternally")
				_AppendixPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedExternally")
				_MinutesPublishedExternally = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedExternally")
				_AgendaPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaPublishedToFirstAgenda")
				_AppendixPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("AppendixPublishedToFirstAgenda")
				_MinutesPublishedToFirstAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesPublishedToFirstAgenda")
			End Sub
			Public ReadOnly Property MeetingId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_MeetingId)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GartaNiaDB.GetString(_Title)
				End Get
			End Property
			Public ReadOnly Property Location() As String
				Get
					Return GartaNiaDB.GetString(_Location)
				End Get
			End Property
			Public ReadOnly Property Start() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Start)
				End Get
			End Property
			Public ReadOnly Property [End]() As Date
				Get
					Return GartaNiaDB.GetDateTime(_End)
				End Get
			End Property
			Public ReadOnly Property Ended() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Ended)
				End Get
			End Property
			Public ReadOnly Property Info() As String
				Get
					Return GartaNiaDB.GetString(_Info)
				End Get
			End Property
			Public ReadOnly Property Responsible() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Responsible)
				End Get
			End Property
			Public ReadOnly Property Status() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Status)
				End Get
			End Property
			Public ReadOnly Property CommitteeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CommitteeId)
				End Get
			End Property
			Public ReadOnly Property Created() As Date
				Get
					Return GartaNiaDB.GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property DecisionsAreJournalized() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_DecisionsAreJournalized)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedInternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedInternally)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedExternally() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedExternally)
				End Get
			End Property
			Public ReadOnly Property AgendaPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AgendaPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property AppendixPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_AppendixPublishedToFirstAgenda)
				End Get
			End Property
			Public ReadOnly Property MinutesPublishedToFirstAgenda() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_MinutesPublishedToFirstAgenda)
				End Get
			End Property
		End Class

		'********************************************************************************
		'********************************************************************************
		Public Overrides Sub GenerateInternalPublishedDocumentUpdatedAlerts(ByVal meetingId As Integer, ByVal publishedDocumentType As NodeType)
		End Sub

		'********************************************************************************
		'********************************************************************************
		Public Overrides Sub UpdateExternalPublishState(ByVal meetingId As Integer, ByVal publishAgenda As Boolean, ByVal publishAppendix As Boolean, ByVal publishMinutes As Boolean)
		End Sub

		'********************************************************************************
		'********************************************************************************
		Public Overrides Sub CopyExternalPdfFilesAndAttachments(ByVal meetingId As Integer, ByVal currentDateTime As Date)
		End Sub

		'********************************************************************************
		'********************************************************************************
		Public Overrides Sub UpdateFirstAgendaPublishState(ByVal meetingId As Integer, ByVal publishAgenda As Boolean, ByVal publishAppendix As Boolean, ByVal publishMinutes As Boolean)
		End Sub

		'********************************************************************************
		'********************************************************************************
		Public Overrides Sub EmailNotification_SaveForSend(ByVal meetingId As Integer, ByVal userIdList As String, ByVal publishedDocumentType As NodeType)
			' Queues notifications to be sent later. The meeting, a list of user ids packed into
			' one string, and the published document type are all passed to one procedure call.
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlComm As New SqlCommand("AgendaEmailNotification_SaveForSend", conn)
			Try
				Dim parameters As SqlParameterCollection = sqlComm.Parameters
				parameters.Add("@MeetingId", SqlDbType.Int).Value = meetingId
				' NVarChar with no size, so SqlClient sizes the parameter from the string it is
				' given. The list's format is whatever AgendaEmailNotification_SaveForSend parses.
				parameters.Add("@UserIdList", SqlDbType.NVarChar).Value = userIdList
				' The NodeType value is converted with CInt and sent as SmallInt, so it must fit
				' the SmallInt range of -32768 to 32767.
				parameters.Add("@PublishedDocumentType", SqlDbType.SmallInt).Value = CInt(publishedDocumentType)

				sqlComm.CommandType = CommandType.StoredProcedure
				conn.Open()
				' Nothing is read back, so the caller does not learn how many queue rows the
				' procedure created.
				sqlComm.ExecuteNonQuery()
			Catch ex As Exception
				' Rewrapped like the meeting writes: same message, with the original exception as
				' InnerException.
				Throw New Exception(ex.Message, ex)
			Finally
				If conn IsNot Nothing Then
					conn.Close()
				End If
			End Try
		End Sub

		''' <summary>
		''' Reads the queued notifications returned by AgendaEmailNotification_LoadItemsForSend into
		''' EmailNotification objects, one per row, in the procedure's order.
		''' </summary>
		Public Overrides Function EmailNotification_LoadForSend() As GartaNiaObjectList(Of Model.Agenda.EmailNotification)
			Dim objectList As New GartaNiaObjectList(Of Model.Agenda.EmailNotification)
			Dim dr As EmailNotificationLoadForSend = Nothing
			Try
				' Same reader-ownership pattern as the meeting loaders, with a factory that takes
				' no parameters.
				dr = New EmailNotificationLoadForSend(EmailNotificationLoadForSend_DR())
				While dr.Read
					Dim ObjectData As New Model.Agenda.EmailNotification(DatabaseProvider)
					' Overload resolution on the EmailNotificationLoadForSend type selects the
					' e-mail mapping, which also resolves each row's language.
					FillProperties(ObjectData, dr)
					objectList.Add(ObjectData)
				End While
			Finally
				If dr IsNot Nothing Then
					' Closing here releases the connection even when a settings lookup inside
					' FillProperties throws partway through the loop.
					dr.Close()
				End If
			End Try
			Return objectList
		End Function
		''' <summary>
		''' Removes queue entries by id. The ids arrive as one string in the format
		''' AgendaEmailNotification_DeleteSentItems parses.
		''' </summary>
		Public Overrides Sub EmailNotification_DeleteSentItems(ByVal idList As String)
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim sqlComm As New SqlCommand("AgendaEmailNotification_DeleteSentItems", conn)
			Try
				' No size is given, so the whole list is sent at its own length in a single round
				' trip.
				sqlComm.Parameters.Add("@IdList", SqlDbType.NVarChar).Value = idList
				sqlComm.CommandType = CommandType.StoredProcedure
				conn.Open()
				' The rows-affected count is ignored, so ids that are already gone cause no error
				' from this side.
				sqlComm.ExecuteNonQuery()
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
				If conn IsNot Nothing Then
					conn.Close()
				End If
			End Try
		End Sub
		''' <summary>
		''' Opens a connection and returns a reader over the queued notifications; on failure it
		''' closes the connection and rethrows the original exception.
		''' </summary>
		Private Function EmailNotificationLoadForSend_DR() As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim comm As New SqlCommand("AgendaEmailNotification_LoadItemsForSend", conn)
			comm.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()
				Return comm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Close()
				Throw
			End Try
		End Function
		''' <summary>
		''' Copies the five queued columns. Language is not copied raw but passed through
		''' GetUserLanguage, which can replace it.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As Model.Agenda.EmailNotification, ByVal dr As EmailNotificationLoadForSend)
			ObjectData.Id = dr.Id
			ObjectData.MeetingId = dr.MeetingId
			ObjectData.UserId = dr.UserId
			' The wrapper's getter has already converted PublishedDocumentType to NodeType.
			ObjectData.PublishedDocumentType = dr.PublishedDocumentType
			' A row with Language 10000 triggers a settings read for that row inside the loop,
			' while the reader's connection is still open.
			ObjectData.Language = GetUserLanguage(dr.Language)
		End Sub

		''' <summary>
		''' Maps a stored language code to the one used for sending: 10000 is replaced by the result
		''' of Settings.GetLanguageFromSettings for this provider, and any other value, such as 3,
		''' is returned unchanged without a range check.
		''' </summary>
		Private Function GetUserLanguage(ByVal language As Integer) As Integer
			' 10000 is default language for account
			If language = 10000 Then
				' Looked up again on every call, so ten queued rows with 10000 mean ten settings
				' reads.
				Return Settings.GetLanguageFromSettings(DatabaseProvider)
			Else
				Return language
			End If
		End Function

		''' <summary>
		''' Wrapper for the notification queue rows: five ordinals, for Id, MeetingId, UserId,
		''' PublishedDocumentType and Language.
		''' </summary>
		Private Class EmailNotificationLoadForSend
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			Private _Id As Integer
			Private _MeetingId As Integer
			Private _UserId As Integer
			Private _PublishedDocumentType As Integer
			Private _Language As Integer
			''' <summary>
			''' AgendaEmailNotification_LoadItemsForSend must return all five named columns; any
			''' others are ignored.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
				_MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_PublishedDocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedDocumentType")
				_Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
			End Sub
			Public ReadOnly Property Id() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Id)
				End Get
			End Property
			Public ReadOnly Property MeetingId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_MeetingId)
				End Get
			End Property
			Public ReadOnly Property UserId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property
			''' <summary>
			''' Declared as NodeType though it reads an Integer, so Visual Basic converts the number
			''' to the enum implicitly. A value with no matching NodeType member still converts
			''' without an error.
			''' </summary>
			Public ReadOnly Property PublishedDocumentType() As NodeType
				Get
					Return GartaNiaDB.GetInteger(_PublishedDocumentType)
				End Get
			End Property
			''' <summary>
			''' The raw language code, possibly 10000, which GetUserLanguage then interprets.
			''' </summary>
			Public ReadOnly Property Language() As Integer
				Get
					Return GartaNiaDB.GetInteger(_Language)
				End Get
			End Property
		End Class

	End Class
End Namespace
