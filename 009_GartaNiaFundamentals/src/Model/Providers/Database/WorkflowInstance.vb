' Reads and writes workflow instance rows through stored procedures on the provider's SQL Server
' database, one connection per call. Each load follows the same path: a private function opens a
' SqlDataReader with CommandBehavior.CloseConnection, and a nested wrapper class resolves column
' ordinals by name and exposes typed getters over the current row. A FillProperties overload then
' copies those getters onto a Model.Workflow.WorkflowInstance built by Create. The three save
' methods send parameters, run the procedure, and copy a value returned by the database back onto
' the passed instance before returning it.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Database
	''' <summary>
	''' Each public method builds its own SqlConnection from DatabaseProvider.ConnectionString, so
	''' no connection or reader is kept in fields between calls.
	''' </summary>
	Public Class WorkflowInstance
		Inherits Providers.WorkflowInstance

		''' <summary>
		''' The provider is stored by the base class and read back through DatabaseProvider, which
		''' every method uses for the connection string and for Create.
		''' </summary>
		Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Returns the base class's Provider typed as the Provider taken by the constructor, which
		''' is the type whose ConnectionString the methods below read.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return MyBase.Provider
			End Get
		End Property

#Region " LoadById "
		''' <summary>
		''' Yields Nothing when the procedure returns no row; if it returns several, each row builds
		''' a fresh object and the last one read is returned.
		''' </summary>
		Public Overrides Function LoadById(workflowInstanceId As Integer) As Model.Workflow.WorkflowInstance
			Dim objectData As Model.Workflow.WorkflowInstance = Nothing

			' A local reference variable starts as Nothing in VB, so when opening the reader
			' throws, the Finally block sees Nothing and skips Close.
			Dim dr As WorkflowLoadById
			Try
				' The reader is opened with CommandBehavior.CloseConnection, so the connection
				' stays open until this reader is closed in Finally.
				dr = New WorkflowLoadById(WorkflowInstanceLoadById_DR(workflowInstanceId))
				While dr.Read
					objectData = Model.Workflow.WorkflowInstance.Create(DatabaseProvider)
					FillProperties(objectData, dr)
				End While
			Finally
				If Not dr Is Nothing Then
					dr.Close()
				End If
			End Try

			Return objectData
		End Function

		''' <summary>
		''' Overloads of FillProperties differ only in the wrapper type, so the compile-time type of
		''' dr picks the mapping; Shadows hides any base-class member of this name, so calls here
		''' bind only to these overloads. objectData is only mutated, never reassigned.
		''' </summary>
		Private Shadows Sub FillProperties(ByRef objectData As Model.Workflow.WorkflowInstance, dr As WorkflowLoadById)
			With objectData
				.WorkflowInstanceId = dr.WorkflowInstanceId
				.WorkflowId = dr.WorkflowId
				.TableId = dr.TableId
				.RecordId = dr.RecordId
				.Initiated = dr.Initiated
				.InitiatedBy = dr.InitiatedBy
				.InitiatedBy_Name = dr.InitiatedBy_Name
				' Runs one more lookup per row while the reader and its connection are still open;
				' the name read from the row is passed along with the id.
				.InitiatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.InitiatedBy, dr.InitiatedBy_Name).DisplayName
				.WorkflowVersionId = dr.WorkflowVersionId
				.WorkflowVersion = dr.WorkflowVersion
				' WorkflowInstance takes the WorkflowInstance text column. This is the same value LoadByGUID
				' looks up and SaveStartedInformation writes back as @WorkflowInstance, so the
				' three must stay in step.
				.WorkflowInstance = dr.WorkflowInstance
				.Started = dr.Started
				.Completed = dr.Completed
				.State = dr.State
				' The column is read as an Integer and turned into a Boolean by comparing with
				' zero: 0 gives False, while 1 or any other nonzero value such as 2 gives True.
				.Deleted = (dr.Deleted <> 0)
				.LastError = dr.LastError
				.IsNewWorkflow = dr.IsNewWorkflow
			End With
		End Sub

		''' <summary>
		''' Hands ownership of the connection to the returned reader; the caller must close that
		''' reader or the connection stays open.
		''' </summary>
		Private Function WorkflowInstanceLoadById_DR(Id As Integer) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("WorkflowInstance_LoadById", conn)
			' The id goes out as a typed Int parameter rather than being concatenated into SQL
			' text.
			cmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id
			cmd.CommandType = CommandType.StoredProcedure

			conn.Open()
			Dim dr As SqlDataReader
			Try
				' CloseConnection ties the connection's lifetime to the reader, which is why the
				' connection is not closed here on success.
				dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				' On failure there is no reader to own the connection, so it is disposed here; the
				' bare Throw rethrows the original exception with its stack intact.
				conn.Dispose()
				Throw
			End Try

			Return dr
		End Function

		''' <summary>
		''' Holds the column positions of the WorkflowInstance_LoadById result set and reads the
		''' current row through the GartaNiaDB helpers, converting each column to the type its
		''' property declares.
		''' </summary>
		Private Class WorkflowLoadById
			Inherits Provider.StoredProcedureWrapperBase
			''' <summary>
			''' Every underscore field is an ordinal index into the result set, so it is an Integer
			''' even where the column holds text or a date.
			''' </summary>
			Private _WorkflowInstanceId As Integer
			Private _WorkflowInstance As Integer
			Private _TableId As Integer
			Private _RecordId As Integer
			Private _Started As Integer
			Private _InitiatedBy As Integer
			Private _State As Integer
			Private _Completed As Integer
			Private _Initiated As Integer
			Private _WorkflowId As Integer
			Private _WorkflowVersion As Integer
			Private _LastError As Integer
			Private _WorkflowVersionId As Integer
			Private _Deleted As Integer
			Private _InitiatedBy_Name As Integer
			Private _IsNewWorkflow As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Looks up each column by name, so the order of assignments does not matter; a name
			''' absent from the result set makes the lookup fail instead of leaving a field at zero.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_WorkflowInstanceId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowInstanceId")
				_WorkflowInstance = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowInstance")
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_Started = GartaNiaDB.SQLDataReader.GetOrdinal("Started")
				_InitiatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("InitiatedBy")
				_State = GartaNiaDB.SQLDataReader.GetOrdinal("State")
				_Completed = GartaNiaDB.SQLDataReader.GetOrdinal("Completed")
				_Initiated = GartaNiaDB.SQLDataReader.GetOrdinal("Initiated")
				_WorkflowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowId")
				_WorkflowVersion = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersion")
				_LastError = GartaNiaDB.SQLDataReader.GetOrdinal("LastError")
				_WorkflowVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionId")
				_Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
				_InitiatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("InitiatedBy_Name")
				_IsNewWorkflow = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewWorkflow")
			End Sub

			Public ReadOnly Property WorkflowInstanceId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowInstanceId)
				End Get
			End Property

			''' <summary>
			''' The string value comes from the column whose ordinal sits in _WorkflowInstance; the
			''' field itself is only a position.
			''' </summary>
			Public ReadOnly Property WorkflowInstance As String
				Get
					Return GartaNiaDB.GetString(_WorkflowInstance)
				End Get
			End Property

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

			''' <summary>
			''' Started, Completed and Initiated are all read through GetDateTime, so their handling
			''' of empty columns is whatever that helper does.
			''' </summary>
			Public ReadOnly Property Started As Date
				Get
					Return GartaNiaDB.GetDateTime(_Started)
				End Get
			End Property

			Public ReadOnly Property InitiatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_InitiatedBy)
				End Get
			End Property

			Public ReadOnly Property State As Integer
				Get
					Return GartaNiaDB.GetInteger(_State)
				End Get
			End Property

			Public ReadOnly Property Completed As Date
				Get
					Return GartaNiaDB.GetDateTime(_Completed)
				End Get
			End Property

			Public ReadOnly Property Initiated As Date
				Get
					Return GartaNiaDB.GetDateTime(_Initiated)
				End Get
			End Property

			Public ReadOnly Property WorkflowId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowId)
				End Get
			End Property

			Public ReadOnly Property WorkflowVersion As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowVersion)
				End Get
			End Property

			Public ReadOnly Property LastError As String
				Get
					Return GartaNiaDB.GetString(_LastError)
				End Get
			End Property

			Public ReadOnly Property WorkflowVersionId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowVersionId)
				End Get
			End Property

			''' <summary>
			''' Returned as the raw Integer; the conversion to Boolean happens in FillProperties.
			''' </summary>
			Public ReadOnly Property Deleted As Integer
				Get
					Return GartaNiaDB.GetInteger(_Deleted)
				End Get
			End Property

			Public ReadOnly Property InitiatedBy_Name As String
				Get
					Return GartaNiaDB.GetString(_InitiatedBy_Name)
				End Get
			End Property

			''' <summary>
			''' Read through GetBoolean, unlike Deleted, which is read as an Integer.
			''' </summary>
			Public ReadOnly Property IsNewWorkflow As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_IsNewWorkflow)
				End Get
			End Property
		End Class
#End Region

#Region " LoadByGUID "
		''' <summary>
		''' Looks an instance up by its text identifier instead of its numeric id; it returns
		''' Nothing for no match, and the last row wins if several match.
		''' </summary>
		Public Overrides Function LoadByGUID(workflowInstanceGUID As String) As Model.Workflow.WorkflowInstance
			Dim objectData As Model.Workflow.WorkflowInstance = Nothing

			Dim dr As WorkflowInstanceLoadByGUID
			Try
				' The reader is opened before the wrapper is constructed, so a failure while
				' opening leaves dr as Nothing for the Finally check.
				dr = New WorkflowInstanceLoadByGUID(WorkflowInstanceLoadByGUID_DR(workflowInstanceGUID))
				While dr.Read
					objectData = Model.Workflow.WorkflowInstance.Create(DatabaseProvider)
					FillProperties(objectData, dr)
				End While
			Finally
				If Not dr Is Nothing Then
					dr.Close()
				End If
			End Try

			Return objectData
		End Function

		''' <summary>
		''' Copies the same seventeen values as the LoadById mapping, including the per-row user
		''' lookup for the display name.
		''' </summary>
		Private Shadows Sub FillProperties(ByRef objectData As Model.Workflow.WorkflowInstance, dr As WorkflowInstanceLoadByGUID)
			With objectData
				.WorkflowInstanceId = dr.WorkflowInstanceId
				.WorkflowId = dr.WorkflowId
				.TableId = dr.TableId
				.RecordId = dr.RecordId
				.Initiated = dr.Initiated
				.InitiatedBy = dr.InitiatedBy
				.InitiatedBy_Name = dr.InitiatedBy_Name
				' As in LoadById, this queries again for each row while this reader's connection
				' stays open.
				.InitiatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.InitiatedBy, dr.InitiatedBy_Name).DisplayName
				.WorkflowVersionId = dr.WorkflowVersionId
				.WorkflowVersion = dr.WorkflowVersion
				.WorkflowInstance = dr.WorkflowInstance
				.Started = dr.Started
				.Completed = dr.Completed
				.State = dr.State
				.Deleted = (dr.Deleted <> 0)
				.LastError = dr.LastError
				.IsNewWorkflow = dr.IsNewWorkflow
			End With
		End Sub

		''' <summary>
		''' Same open-and-hand-over pattern as WorkflowInstanceLoadById_DR; only the procedure name
		''' and its single parameter differ.
		''' </summary>
		Private Function WorkflowInstanceLoadByGUID_DR(workflowInstance As String) As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("WorkflowInstance_LoadByGUID", conn)
			' The parameter has an explicit size of 255, so a longer string is cut to 255
			' characters when sent; it matches the size SaveStartedInformation uses for the same
			' value.
			cmd.Parameters.Add("@WorkflowInstance", SqlDbType.NVarChar, 255).Value = workflowInstance
			cmd.CommandType = CommandType.StoredProcedure

			conn.Open()
			Dim dr As SqlDataReader
			Try
				dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Dispose()
				Throw
			End Try

			Return dr
		End Function

		''' <summary>
		''' Exposes the same columns as WorkflowLoadById; its fields are declared in a different
		''' order, which has no effect because ordinals are resolved by name.
		''' </summary>
		Private Class WorkflowInstanceLoadByGUID
			Inherits Provider.StoredProcedureWrapperBase
			Private _WorkflowInstanceId As Integer
			Private _WorkflowVersionId As Integer
			Private _WorkflowInstance As Integer
			Private _TableId As Integer
			Private _RecordId As Integer
			Private _Started As Integer
			Private _InitiatedBy As Integer
			Private _InitiatedBy_Name As Integer
			Private _State As Integer
			Private _Completed As Integer
			Private _Initiated As Integer
			Private _WorkflowId As Integer
			Private _WorkflowVersion As Integer
			Private _LastError As Integer
			Private _Deleted As Integer
			Private _IsNewWorkflow As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' A result set from WorkflowInstance_LoadByGUID must carry all sixteen names looked up
			''' here.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_WorkflowInstanceId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowInstanceId")
				_WorkflowVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionId")
				_WorkflowInstance = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowInstance")
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_Started = GartaNiaDB.SQLDataReader.GetOrdinal("Started")
				_InitiatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("InitiatedBy")
				_InitiatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("InitiatedBy_Name")
				_State = GartaNiaDB.SQLDataReader.GetOrdinal("State")
				_Completed = GartaNiaDB.SQLDataReader.GetOrdinal("Completed")
				_Initiated = GartaNiaDB.SQLDataReader.GetOrdinal("Initiated")
				_WorkflowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowId")
				_WorkflowVersion = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersion")
				_LastError = GartaNiaDB.SQLDataReader.GetOrdinal("LastError")
				_Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
				_IsNewWorkflow = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewWorkflow")
			End Sub

			Public ReadOnly Property WorkflowInstanceId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowInstanceId)
				End Get
			End Property

			Public ReadOnly Property WorkflowVersionId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowVersionId)
				End Get
			End Property

			Public ReadOnly Property WorkflowInstance As String
				Get
					Return GartaNiaDB.GetString(_WorkflowInstance)
				End Get
			End Property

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

			Public ReadOnly Property Started As Date
				Get
					Return GartaNiaDB.GetDateTime(_Started)
				End Get
			End Property

			Public ReadOnly Property InitiatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_InitiatedBy)
				End Get
			End Property

			Public ReadOnly Property InitiatedBy_Name As String
				Get
					Return GartaNiaDB.GetString(_InitiatedBy_Name)
				End Get
			End Property

			Public ReadOnly Property State As Integer
				Get
					Return GartaNiaDB.GetInteger(_State)
				End Get
			End Property

			Public ReadOnly Property Completed As Date
				Get
					Return GartaNiaDB.GetDateTime(_Completed)
				End Get
			End Property

			Public ReadOnly Property Initiated As Date
				Get
					Return GartaNiaDB.GetDateTime(_Initiated)
				End Get
			End Property

			Public ReadOnly Property WorkflowId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowId)
				End Get
			End Property

			Public ReadOnly Property WorkflowVersion As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowVersion)
				End Get
			End Property

			Public ReadOnly Property LastError As String
				Get
					Return GartaNiaDB.GetString(_LastError)
				End Get
			End Property

			''' <summary>
			''' As in the LoadById wrapper, this is an Integer that FillProperties compares with
			''' zero.
			''' </summary>
			Public ReadOnly Property Deleted As Integer
				Get
					Return GartaNiaDB.GetInteger(_Deleted)
				End Get
			End Property

			Public ReadOnly Property IsNewWorkflow As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_IsNewWorkflow)
				End Get
			End Property
		End Class
#End Region

#Region " LoadNew "
		''' <summary>
		''' Always returns a list object; when the procedure yields no rows the list is empty rather
		''' than Nothing.
		''' </summary>
		Public Overrides Function LoadRunningNew() As GartaNiaObjectList(Of Model.Workflow.WorkflowInstance)
			Dim objectDataList As New GartaNiaObjectList(Of Model.Workflow.WorkflowInstance)

			Dim dr As WorkflowLoadRunningNew
			Try
				' LoadRunningNew_DR is called here (VB allows a parameterless call without
				' parentheses), so the reader is open before the wrapper exists.
				dr = New WorkflowLoadRunningNew(LoadRunningNew_DR)
				While dr.Read
					Dim objectData As Model.Workflow.WorkflowInstance = Model.Workflow.WorkflowInstance.Create(DatabaseProvider)
					FillProperties(objectData, dr)
					' The list keeps the row order returned by the procedure, with one new object
					' per row.
					objectDataList.Add(objectData)
				End While
			Finally
				If Not dr Is Nothing Then
					dr.Close()
				End If
			End Try

			Return objectDataList
		End Function

		''' <summary>
		''' Unlike the other overloads, this one sets WorkflowName and leaves
		''' InitiatedBy_DisplayName unset, so loading this list makes no extra user lookup per row.
		''' </summary>
		Private Shadows Sub FillProperties(ByRef objectData As Model.Workflow.WorkflowInstance, dr As WorkflowLoadRunningNew)
			With objectData
				.WorkflowInstanceId = dr.WorkflowInstanceId
				.WorkflowId = dr.WorkflowId
				.TableId = dr.TableId
				.RecordId = dr.RecordId
				.Initiated = dr.Initiated
				.InitiatedBy = dr.InitiatedBy
				.InitiatedBy_Name = dr.InitiatedBy_Name
				.WorkflowVersionId = dr.WorkflowVersionId
				.WorkflowVersion = dr.WorkflowVersion
				.WorkflowInstance = dr.WorkflowInstance
				.Started = dr.Started
				.Completed = dr.Completed
				.State = dr.State
				.Deleted = (dr.Deleted <> 0)
				.LastError = dr.LastError
				.IsNewWorkflow = dr.IsNewWorkflow
				' WorkflowName takes the wrapper's WorkflowFileName, which reads the
				' PublishedFileName column.
				.WorkflowName = dr.WorkflowFileName
			End With
		End Sub

		''' <summary>
		''' Takes no parameters; which instances count as running and new is decided entirely by the
		''' stored procedure.
		''' </summary>
		Private Function LoadRunningNew_DR() As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("WorkflowInstance_LoadRunningNew", conn)
			cmd.CommandType = CommandType.StoredProcedure

			conn.Open()
			Dim dr As SqlDataReader
			Try
				dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Dispose()
				Throw
			End Try

			Return dr
		End Function

		''' <summary>
		''' Same sixteen columns as the other wrappers plus one more, so this result set must also
		''' include PublishedFileName.
		''' </summary>
		Private Class WorkflowLoadRunningNew
			Inherits Provider.StoredProcedureWrapperBase
			Private _WorkflowInstanceId As Integer
			Private _WorkflowVersionId As Integer
			Private _WorkflowInstance As Integer
			Private _TableId As Integer
			Private _RecordId As Integer
			Private _Started As Integer
			Private _InitiatedBy As Integer
			Private _InitiatedBy_Name As Integer
			Private _State As Integer
			Private _Completed As Integer
			Private _Initiated As Integer
			Private _WorkflowId As Integer
			Private _WorkflowVersion As Integer
			Private _LastError As Integer
			Private _Deleted As Integer
			Private _IsNewWorkflow As Integer
			Private _WorkflowFileName As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_WorkflowInstanceId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowInstanceId")
				_WorkflowVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionId")
				_WorkflowInstance = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowInstance")
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_Started = GartaNiaDB.SQLDataReader.GetOrdinal("Started")
				_InitiatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("InitiatedBy")
				_InitiatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("InitiatedBy_Name")
				_State = GartaNiaDB.SQLDataReader.GetOrdinal("State")
				_Completed = GartaNiaDB.SQLDataReader.GetOrdinal("Completed")
				_Initiated = GartaNiaDB.SQLDataReader.GetOrdinal("Initiated")
				_WorkflowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowId")
				_WorkflowVersion = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersion")
				_LastError = GartaNiaDB.SQLDataReader.GetOrdinal("LastError")
				_Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
				_IsNewWorkflow = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewWorkflow")
				' The column name differs from the field and property name; renaming the column in
				' the procedure means changing this string.
				_WorkflowFileName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedFileName")
			End Sub

			Public ReadOnly Property WorkflowInstanceId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowInstanceId)
				End Get
			End Property

			Public ReadOnly Property WorkflowVersionId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowVersionId)
				End Get
			End Property

			Public ReadOnly Property WorkflowInstance As String
				Get
					Return GartaNiaDB.GetString(_WorkflowInstance)
				End Get
			End Property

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

			Public ReadOnly Property Started As Date
				Get
					Return GartaNiaDB.GetDateTime(_Started)
				End Get
			End Property

			Public ReadOnly Property InitiatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_InitiatedBy)
				End Get
			End Property

			Public ReadOnly Property InitiatedBy_Name As String
				Get
					Return GartaNiaDB.GetString(_InitiatedBy_Name)
				End Get
			End Property

			Public ReadOnly Property State As Integer
				Get
					Return GartaNiaDB.GetInteger(_State)
				End Get
			End Property

			Public ReadOnly Property Completed As Date
				Get
					Return GartaNiaDB.GetDateTime(_Completed)
				End Get
			End Property

			Public ReadOnly Property Initiated As Date
				Get
					Return GartaNiaDB.GetDateTime(_Initiated)
				End Get
			End Property

			Public ReadOnly Property WorkflowId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowId)
				End Get
			End Property

			Public ReadOnly Property WorkflowVersion As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowVersion)
				End Get
			End Property

			Public ReadOnly Property LastError As String
				Get
					Return GartaNiaDB.GetString(_LastError)
				End Get
			End Property

			Public ReadOnly Property Deleted As Integer
				Get
					Return GartaNiaDB.GetInteger(_Deleted)
				End Get
			End Property

			Public ReadOnly Property IsNewWorkflow As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_IsNewWorkflow)
				End Get
			End Property

			''' <summary>
			''' Read through GetString from the PublishedFileName column.
			''' </summary>
			Public ReadOnly Property WorkflowFileName As String
				Get
					Return GartaNiaDB.GetString(_WorkflowFileName)
				End Get
			End Property
		End Class
#End Region

#Region " LoadNotStarted "
		''' <summary>
		''' Returns an empty list when no rows come back; each row becomes its own object, added in
		''' reader order.
		''' </summary>
		Public Overrides Function LoadNotStarted() As GartaNiaObjectList(Of Model.Workflow.WorkflowInstance)
			Dim objectDataList As New GartaNiaObjectList(Of Model.Workflow.WorkflowInstance)

			Dim dr As WorkflowInstanceLoadNotStarted
			Try
				' As in the other loaders, the reader is opened before the wrapper is built, and
				' Finally closes it only if that succeeded.
				dr = New WorkflowInstanceLoadNotStarted(WorkflowInstanceLoadNotStarted_DR)
				While dr.Read
					Dim objectData As Model.Workflow.WorkflowInstance = Model.Workflow.WorkflowInstance.Create(DatabaseProvider)
					FillProperties(objectData, dr)
					objectDataList.Add(objectData)
				End While
			Finally
				If Not dr Is Nothing Then
					dr.Close()
				End If
			End Try

			Return objectDataList
		End Function

		''' <summary>
		''' Same mapping as LoadById, including the display-name lookup, so a list of N rows
		''' triggers N extra lookups while the reader is open.
		''' </summary>
		Private Shadows Sub FillProperties(ByRef objectData As Model.Workflow.WorkflowInstance, dr As WorkflowInstanceLoadNotStarted)
			With objectData
				.WorkflowInstanceId = dr.WorkflowInstanceId
				.WorkflowId = dr.WorkflowId
				.TableId = dr.TableId
				.RecordId = dr.RecordId
				.Initiated = dr.Initiated
				.InitiatedBy = dr.InitiatedBy
				.InitiatedBy_Name = dr.InitiatedBy_Name
				' The lookup is given both the id and the name read from the row.
				.InitiatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.InitiatedBy, dr.InitiatedBy_Name).DisplayName
				.WorkflowVersionId = dr.WorkflowVersionId
				.WorkflowVersion = dr.WorkflowVersion
				.WorkflowInstance = dr.WorkflowInstance
				.Started = dr.Started
				.Completed = dr.Completed
				.State = dr.State
				.Deleted = (dr.Deleted <> 0)
				.LastError = dr.LastError
				.IsNewWorkflow = dr.IsNewWorkflow
			End With
		End Sub

		''' <summary>
		''' Opens the reader for WorkflowInstance_LoadNotStarted with no parameters; which rows
		''' qualify is decided by the procedure.
		''' </summary>
		Private Function WorkflowInstanceLoadNotStarted_DR() As SqlDataReader
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("WorkflowInstance_LoadNotStarted", conn)
			cmd.CommandType = CommandType.StoredProcedure

			conn.Open()
			Dim dr As SqlDataReader
			Try
				dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Dispose()
				Throw
			End Try

			Return dr
		End Function

		''' <summary>
		''' Resolves the same sixteen columns as WorkflowInstanceLoadByGUID, by name, from the
		''' WorkflowInstance_LoadNotStarted result set.
		''' </summary>
		Private Class WorkflowInstanceLoadNotStarted
			Inherits Provider.StoredProcedureWrapperBase
			Private _WorkflowInstanceId As Integer
			Private _WorkflowVersionId As Integer
			Private _WorkflowInstance As Integer
			Private _TableId As Integer
			Private _RecordId As Integer
			Private _Started As Integer
			Private _InitiatedBy As Integer
			Private _InitiatedBy_Name As Integer
			Private _State As Integer
			Private _Completed As Integer
			Private _Initiated As Integer
			Private _WorkflowId As Integer
			Private _WorkflowVersion As Integer
			Private _LastError As Integer
			Private _Deleted As Integer
			Private _IsNewWorkflow As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_WorkflowInstanceId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowInstanceId")
				_WorkflowVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionId")
				_WorkflowInstance = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowInstance")
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_Started = GartaNiaDB.SQLDataReader.GetOrdinal("Started")
				_InitiatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("InitiatedBy")
				_InitiatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("InitiatedBy_Name")
				_State = GartaNiaDB.SQLDataReader.GetOrdinal("State")
				_Completed = GartaNiaDB.SQLDataReader.GetOrdinal("Completed")
				_Initiated = GartaNiaDB.SQLDataReader.GetOrdinal("Initiated")
				_WorkflowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowId")
				_WorkflowVersion = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersion")
				_LastError = GartaNiaDB.SQLDataReader.GetOrdinal("LastError")
				_Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
				_IsNewWorkflow = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewWorkflow")
			End Sub

			Public ReadOnly Property WorkflowInstanceId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowInstanceId)
				End Get
			End Property

			Public ReadOnly Property WorkflowVersionId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowVersionId)
				End Get
			End Property

			Public ReadOnly Property WorkflowInstance As String
				Get
					Return GartaNiaDB.GetString(_WorkflowInstance)
				End Get
			End Property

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

			Public ReadOnly Property Started As Date
				Get
					Return GartaNiaDB.GetDateTime(_Started)
				End Get
			End Property

			Public ReadOnly Property InitiatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(_InitiatedBy)
				End Get
			End Property

			Public ReadOnly Property InitiatedBy_Name As String
				Get
					Return GartaNiaDB.GetString(_InitiatedBy_Name)
				End Get
			End Property

			Public ReadOnly Property State As Integer
				Get
					Return GartaNiaDB.GetInteger(_State)
				End Get
			End Property

			Public ReadOnly Property Completed As Date
				Get
					Return GartaNiaDB.GetDateTime(_Completed)
				End Get
			End Property

			Public ReadOnly Property Initiated As Date
				Get
					Return GartaNiaDB.GetDateTime(_Initiated)
				End Get
			End Property

			Public ReadOnly Property WorkflowId As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowId)
				End Get
			End Property

			Public ReadOnly Property WorkflowVersion As Integer
				Get
					Return GartaNiaDB.GetInteger(_WorkflowVersion)
				End Get
			End Property

			Public ReadOnly Property LastError As String
				Get
					Return GartaNiaDB.GetString(_LastError)
				End Get
			End Property

			Public ReadOnly Property Deleted As Integer
				Get
					Return GartaNiaDB.GetInteger(_Deleted)
				End Get
			End Property

			Public ReadOnly Property IsNewWorkflow As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_IsNewWorkflow)
				End Get
			End Property
		End Class
#End Region

#Region " Save "
		''' <summary>
		''' Sends the editable fields to WorkflowInstance_Save and replaces WorkflowInstanceId with
		''' the procedure's RETURN value, which is also the function result.
		''' </summary>
		Public Overrides Function Save(workflowInstance As Model.Workflow.WorkflowInstance) As Integer
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("WorkflowInstance_Save", conn)
			With cmd.Parameters
				' The current id is sent as is; whatever the procedure returns overwrites it
				' afterwards.
				.Add("@WorkflowInstanceId", SqlDbType.Int).Value = workflowInstance.WorkflowInstanceId
				.Add("@WorkflowId", SqlDbType.Int).Value = workflowInstance.WorkflowId
				' CInt converts TableId to an Integer to match the Int parameter type.
				.Add("@TableId", SqlDbType.Int).Value = CInt(workflowInstance.TableId)
				.Add("@RecordId", SqlDbType.Int).Value = workflowInstance.RecordId
				.Add("@InitiatedBy", SqlDbType.Int).Value = workflowInstance.InitiatedBy
				' The Boolean Deleted is sent as a bit, the reverse of the nonzero test used when
				' loading.
				.Add("@Deleted", SqlDbType.Bit).Value = workflowInstance.Deleted
				.Add("@LastError", SqlDbType.NVarChar, 35000).Value = workflowInstance.LastError
				' ReturnValue direction captures the integer the procedure passes to RETURN;
				' nothing is sent in through it.
				.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			End With
			cmd.CommandType = CommandType.StoredProcedure

			conn.Open()
			Try
				' ExecuteNonQuery is used because only the return parameter is read; any result
				' rows the procedure produces are ignored.
				cmd.ExecuteNonQuery()
			Finally
				' Closing in Finally frees the connection even when the procedure raises an error;
				' the parameter values stay readable after the close.
				conn.Close()
			End Try
			' The parameter's Value is an Object, so assigning it to the Integer property relies
			' on an implicit conversion.
			workflowInstance.WorkflowInstanceId = cmd.Parameters("@ReturnId").Value
			' Dispose runs only after the return value has been copied onto the instance.
			conn.Dispose()
			Return workflowInstance.WorkflowInstanceId
		End Function
#End Region

#Region " SaveStartedInformation "
		''' <summary>
		''' Save the needed information when the workflow start execute
		''' </summary>
		''' <param name="workflowInstance">Workflow instance to be saved</param>
		''' <returns>The started date</returns>
		Public Overrides Function SaveStartedInformation(workflowInstance As Model.Workflow.WorkflowInstance) As Date
			' Sends the version and text identifier of an instance that is starting, and takes
			' back the start time chosen by the database through an output parameter.
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("WorkflowInstance_SaveStartedInformation", conn)
			With cmd.Parameters
				.Add("@WorkflowInstanceId", SqlDbType.Int).Value = workflowInstance.WorkflowInstanceId
				.Add("@WorkflowVersionId", SqlDbType.Int).Value = workflowInstance.WorkflowVersionId
				.Add("@WorkflowVersion", SqlDbType.Int).Value = workflowInstance.WorkflowVersion
				' This text is the key LoadByGUID searches on, so it is sent with the same
				' 255-character size.
				.Add("@WorkflowInstance", SqlDbType.NVarChar, 255).Value = workflowInstance.WorkflowInstance
				With .Add("@ReturnStartedDate", SqlDbType.DateTime)
					' MIN_DATE is only the value held before the call; after ExecuteNonQuery the
					' parameter holds whatever the procedure assigned.
					.Value = GartaNia.Fundamentals.General.MIN_DATE
					' Output direction makes the procedure's assignment to @ReturnStartedDate
					' visible on this parameter once the call completes.
					.Direction = ParameterDirection.Output
				End With
			End With
			cmd.CommandType = CommandType.StoredProcedure

			conn.Open()
			Try
				cmd.ExecuteNonQuery()
			Finally
				conn.Close()
			End Try
			' Started on the passed instance is overwritten with the database's value, so caller
			' and database agree on the same timestamp.
			workflowInstance.Started = cmd.Parameters("@ReturnStartedDate").Value
			conn.Dispose()
			Return workflowInstance.Started
		End Function
#End Region

#Region " SaveCompletedInformation "
		''' <summary>
		''' Save the completed information
		''' </summary>
		''' <param name="workflowInstance">Workflow instance that completed</param>
		''' <param name="isTerminated">A value indication the workflow has been terminate</param>
		''' <returns>The completed date time</returns>
		Public Overrides Function SaveCompletedInformation(workflowInstance As Model.Workflow.WorkflowInstance, isTerminated As Boolean) As Date
			' Records completion of an instance, passing whether it was terminated, and takes back
			' the completion time chosen by the database.
			Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("WorkflowInstance_SaveCompletedInformation", conn)
			With cmd.Parameters
				.Add("@WorkflowInstanceId", SqlDbType.Int).Value = workflowInstance.WorkflowInstanceId
				' The Boolean isTerminated goes out as a bit; the procedure decides how a
				' terminated completion differs from a normal one.
				.Add("@IsTerminated", SqlDbType.Bit).Value = isTerminated
				With .Add("@ReturnCompletedDate", SqlDbType.DateTime)
					' As in SaveStartedInformation, MIN_DATE is only the value held before the
					' call; the output direction delivers the procedure's value.
					.Value = GartaNia.Fundamentals.General.MIN_DATE
					.Direction = ParameterDirection.Output
				End With
			End With
			cmd.CommandType = CommandType.StoredProcedure

			conn.Open()
			Try
				cmd.ExecuteNonQuery()
			Finally
				conn.Close()
			End Try
			' Completed on the passed instance is overwritten with the database's timestamp, which
			' is also the function result.
			workflowInstance.Completed = cmd.Parameters("@ReturnCompletedDate").Value
			conn.Dispose()
			Return workflowInstance.Completed
		End Function
#End Region

	End Class
End Namespace
