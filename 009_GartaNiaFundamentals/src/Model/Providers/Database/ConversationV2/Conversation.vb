' Stores and loads conversation entries that belong to one record of a given table, using SQL
' Server stored procedures. Save, Delete and UpdateMentionedUsersIDs each open their own
' connection, run one procedure and close the connection again. SaveListForObject walks a list and
' sends each item to Save or Delete according to its CreationState. LoadByParent and
' LoadByParentAndPaging run a procedure that returns rows and wrap the reader in the nested
' ConversationLoad class, which resolves the column ordinals. Each row then becomes a Conversation
' through FillProperties, which also looks up the creator's and editor's display names. The paging
' load also passes the procedure's output counters back through a ByRef ConversationLoadingInfo.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.ConversationV2
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Log

Namespace Model.Providers.Database.ConversationV2
    ''' <summary>
    ''' Database implementation of the ConversationV2 provider; every shown member overrides the
    ''' base provider and uses the connection string of the Database.Provider given to the
    ''' constructor.
    ''' </summary>
    Public Class Conversation
        Inherits GartaNia.Fundamentals.Model.Providers.ConversationV2.Conversation

        Public Sub New(ByVal provider As Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the base Provider as a Database.Provider through an implicit narrowing
        ''' conversion; the constructor accepts only a Database.Provider, so this is the type it
        ''' hands to the base.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Database.Provider
            Get
                Return Me.Provider
            End Get
        End Property

        ''' <summary>
        ''' Sends the whole conversation to Conversation_Save along with the parent object's log
        ''' entry ids and returns the procedure's RETURN value, which SaveListForObject stores as
        ''' the ConversationId. Exceptions from Open or ExecuteNonQuery reach the caller after the
        ''' Finally has closed the connection.
        ''' </summary>
        Public Overrides Function Save(ByVal conversation As Fundamentals.Model.ConversationV2.Conversation, ByVal parentObjectLogEntryId As Integer, ByVal parentObjectLogEntryDataId As Integer) As Integer
            Dim ret As Integer = 0

            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlCommand("Conversation_Save", oConn)

            Try
                oCmd.Parameters.Add("@ConversationId", SqlDbType.Int).Value = conversation.ConversationId
                oCmd.Parameters.Add("@TableId", SqlDbType.Int).Value = conversation.TableId
                oCmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = conversation.RecordId

                oCmd.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = conversation.CreatedBy
                oCmd.Parameters.Add("@Created", SqlDbType.DateTime).Value = Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(conversation.Created)
                ' LastEditedBy and LastEdited are added only when set, meaning an id above 0 or a
                ' date other than Date.MinValue; otherwise the parameter is left out of the call
                ' entirely.
                If conversation.LastEditedBy > 0 Then
                    oCmd.Parameters.Add("@LastEditedBy", SqlDbType.Int).Value = conversation.LastEditedBy
                End If
                If conversation.LastEdited <> Date.MinValue Then
                    oCmd.Parameters.Add("@LastEdited", SqlDbType.DateTime).Value = Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(conversation.LastEdited)
                End If

                ' Size -1 maps the parameter to nvarchar(max), so Body is not cut to a fixed
                ' length.
                oCmd.Parameters.Add("@Body", SqlDbType.NVarChar, -1).Value = conversation.Body
                oCmd.Parameters.Add("@LogEntryId", SqlDbType.Int).Value = parentObjectLogEntryId
                oCmd.Parameters.Add("@LogEntryDataId", SqlDbType.Int).Value = parentObjectLogEntryDataId

                oCmd.Parameters.Add("@DiscardingState", SqlDbType.TinyInt).Value = conversation.DiscardingState
                oCmd.Parameters.Add("@DiscardedDate", SqlDbType.DateTime).Value = Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(conversation.DiscardedDate)

                oCmd.Parameters.Add("@MentionedUsersIds", SqlDbType.NVarChar, -1).Value = conversation.MentionedUsersIDsString


                ' A ReturnValue parameter receives the integer from the procedure's RETURN
                ' statement; its name only serves to read it back below.
                oCmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                oCmd.CommandType = CommandType.StoredProcedure

                oConn.Open()

                oCmd.ExecuteNonQuery()
                ret = oCmd.Parameters("@ReturnId").Value

            Finally
                ' Closes only a connection that actually opened; if Open itself threw, there is
                ' nothing to close.
                If oConn.State = ConnectionState.Open Then
                    oConn.Close()
                End If

            End Try

            Return ret
        End Function
        Public Overrides Sub UpdateMentionedUsersIDs(ByVal recordId As Integer, ByVal IDs As String)

            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlCommand("Conversation_UpdateMentionedUsersIDs", oConn)

            Try

                oCmd.Parameters.Add("@conversationId", SqlDbType.Int).Value = recordId
                oCmd.Parameters.Add("@mentionedUsersIds", SqlDbType.NVarChar, -1).Value = IDs

                oCmd.CommandType = CommandType.StoredProcedure

                oConn.Open()

                oCmd.ExecuteNonQuery()

            Finally
                If oConn.State = ConnectionState.Open Then
                    oConn.Close()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Writes back each changed conversation of a parent record: New items are first tied to
        ''' recordId and tableId, New and Edited items go to Save, Deleted items go to Delete, and
        ''' NotTouched items are skipped. A Nothing list does nothing.
        ''' </summary>
        Public Overrides Sub SaveListForObject(ByVal provider As Fundamentals.Model.Provider, ByVal recordId As Integer, ByVal tableId As Fundamentals.Enums.TableId, ByVal conversationItems As GartaNiaObjectList(Of Fundamentals.Model.ConversationV2.Conversation), ByVal parentObjectLogEntryId As Integer, ByVal parentObjectLogEntryDataId As Integer)
            If Not conversationItems Is Nothing Then

                For Each currConv As Fundamentals.Model.ConversationV2.Conversation In conversationItems


                    Select Case currConv.CreationState
                        Case Fundamentals.Model.ConversationV2.Conversation.CreationStateEnum.New

                            ' Only New items get the parent's ids here; Edited items keep the
                            ' RecordId and TableId they already carry.
                            currConv.RecordId = recordId
                            currConv.TableId = tableId
                            currConv.ConversationId = Save(currConv, parentObjectLogEntryId, parentObjectLogEntryDataId)

                        Case Fundamentals.Model.ConversationV2.Conversation.CreationStateEnum.Edited
                            currConv.ConversationId = Save(currConv, parentObjectLogEntryId, parentObjectLogEntryDataId)

                        Case Fundamentals.Model.ConversationV2.Conversation.CreationStateEnum.Deleted
                            ' ConversationId is overwritten with whatever Delete returns.
                            currConv.ConversationId = Delete(currConv.ConversationId, parentObjectLogEntryId, parentObjectLogEntryDataId)

                        Case Fundamentals.Model.ConversationV2.Conversation.CreationStateEnum.NotTouched
                            Continue For

                    End Select

                    ' The state returns to NotTouched only when the resulting id is above 0, so an
                    ' item whose call returned 0 keeps its state and is sent again on the next
                    ' call. Example: a New item with ConversationId 0 whose Save returns 57 ends
                    ' with ConversationId 57 and NotTouched.
                    If currConv.ConversationId > 0 Then
                        currConv.CreationState = Fundamentals.Model.ConversationV2.Conversation.CreationStateEnum.NotTouched
                    End If

                Next
            End If
        End Sub

        ''' <summary>
        ''' Calls Conversation_Delete with the id and the parent log entry ids and returns the
        ''' procedure's RETURN value. Any exception is rethrown as a plain Exception with the same
        ''' message and the original as InnerException, so callers that catch SqlException see only
        ''' the wrapper.
        ''' </summary>
        Public Overrides Function Delete(ByVal conversationId As Integer, ByVal parentObjectLogEntryId As Integer, ByVal parentObjectLogEntryDataId As Integer) As Integer
            Dim ret As Integer = 0
            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlCommand("Conversation_Delete", oConn)

            Try
                With oCmd.Parameters
                    .Add("@ConversationId", SqlDbType.Int).Value = conversationId
                    .Add("@LogEntryId", SqlDbType.Int).Value = parentObjectLogEntryId
                    .Add("@LogEntryDataId", SqlDbType.Int).Value = parentObjectLogEntryDataId

                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                oCmd.CommandType = CommandType.StoredProcedure
                oConn.Open()

                oCmd.ExecuteNonQuery()
                ret = oCmd.Parameters("@ReturnId").Value

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)

            Finally
                ' Close runs whenever the connection object exists; SqlConnection.Close on a
                ' connection that never opened does not throw.
                If Not oConn Is Nothing Then
                    oConn.Close()
                End If
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Returns the conversations of the given record and table in the order the procedure
        ''' delivers them; no rows yields an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadByParent(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of Fundamentals.Model.ConversationV2.Conversation)
            Dim ret As New GartaNiaObjectList(Of Fundamentals.Model.ConversationV2.Conversation)

            Dim conversationReader As ConversationLoad

            Try
                ' The reader was opened with CloseConnection, so the Finally, which closes this
                ' wrapper, handles the only reference left to the reader and its connection.
                conversationReader = New ConversationLoad(LoadConversationListForObject_DR(recordId, tableId))

                Do While conversationReader.Read

                    Dim comment As New Fundamentals.Model.ConversationV2.Conversation(Me.DatabaseProvider)
                    FillProperties(comment, conversationReader)

                    ret.Add(comment)

                Loop

            Finally
                If Not conversationReader Is Nothing Then
                    conversationReader.Close()
                End If
            End Try

            Return ret
        End Function
        ''' <summary>
        ''' Opens a connection and returns an open reader over Conversation_LoadByParent; closing
        ''' the reader also closes the connection, so the caller owns both.
        ''' </summary>
        Private Function LoadConversationListForObject_DR(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As SqlDataReader
            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlCommand("Conversation_LoadByParent", oConn)

            oCmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            oCmd.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            oCmd.CommandType = CommandType.StoredProcedure
            oConn.Open()

            Try
                LoadConversationListForObject_DR = oCmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                oConn.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Copies the current reader row into a Conversation and resolves the creator's and
        ''' editor's display names through UserInformation.LoadById, passing the name column from
        ''' the same row.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Fundamentals.Model.ConversationV2.Conversation, ByVal dr As ConversationLoad)

            With objectData

                .ConversationId = dr.ConversationId
                .TableId = dr.TableId
                .RecordId = dr.RecordId
                .CreatedBy = dr.CreatedBy
                ' This lookup sits outside any Try, so an exception here ends the whole load and
                ' reaches the caller of LoadByParent or LoadByParentAndPaging.
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name()).DisplayName
                .Created = dr.Created

                .LastEditedBy = dr.LastEditedBy
                ' The editor lookup runs only for ids above 0 and tolerates a Nothing result.
                ' Exceptions are logged instead of thrown, so the row still loads with
                ' LastEditedBy_DisplayName unset.
                Try
                    If dr.LastEditedBy > 0 Then
                        Dim lastEditedBy_UserInfo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name())
                        If Not lastEditedBy_UserInfo Is Nothing Then
                            .LastEditedBy_DisplayName = lastEditedBy_UserInfo.DisplayName
                        End If
                    End If
                Catch ex As Exception
                    'not available maybe because user was created with password export and reset pwd then by some reason does not exist on the server
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(Me.Provider, ex, True)

                End Try

                .LastEdited = dr.LastEdited
                .Body = dr.Body
                .MentionedUsersIDsString = dr.MentionedUsersIds

                .DiscardingState = dr.DiscardingState
                .DiscardedDate = dr.DiscardedDate

            End With
        End Sub

        ''' <summary>
        ''' Runs Conversation_LoadByParentAndPaging with the page size and previousLoadedPageMinDate
        ''' and builds conversations the same way as LoadByParent. It then copies the five output
        ''' values into conversationLoadingInfo.
        ''' </summary>
        Public Overrides Function LoadByParentAndPaging(ByVal recordId As Integer, ByVal tableId As TableId, ByVal amountPerPage As Integer, ByVal previousLoadedPageMinDate As Date, ByRef conversationLoadingInfo As Fundamentals.Model.ConversationV2.ConversationLoadingInfo) As GartaNiaObjectList(Of Fundamentals.Model.ConversationV2.Conversation)
            Dim ret As New GartaNiaObjectList(Of Fundamentals.Model.ConversationV2.Conversation)

            Dim conversationReader As ConversationLoad
            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlCommand("Conversation_LoadByParentAndPaging", oConn)

            oCmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            oCmd.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            oCmd.Parameters.Add("@AmountOfConversationEntriesPerPage", SqlDbType.Int).Value = amountPerPage
            oCmd.Parameters.Add("@PreviousLoadedPageMinDate", SqlDbType.DateTime).Value = previousLoadedPageMinDate

            oCmd.Parameters.Add("@TotalCountInDB", SqlDbType.Int).Direction = ParameterDirection.Output
            oCmd.Parameters.Add("@CountLoadedFromDB", SqlDbType.Int).Direction = ParameterDirection.Output
            oCmd.Parameters.Add("@CountNotLoadedYet", SqlDbType.Int).Direction = ParameterDirection.Output
            oCmd.Parameters.Add("@MinimalConversationIdInBunch", SqlDbType.Int).Direction = ParameterDirection.Output
            oCmd.Parameters.Add("@MinimalDateInBunch", SqlDbType.DateTime).Direction = ParameterDirection.Output

            oCmd.CommandType = CommandType.StoredProcedure

            Dim dr As SqlDataReader
            Try
                oConn.Open()
                ' CloseConnection ties the connection to the reader; the Finally still closes both
                ' explicitly, and closing an already closed reader or connection does not throw.
                dr = oCmd.ExecuteReader(CommandBehavior.CloseConnection)
                conversationReader = New ConversationLoad(dr)

                Do While conversationReader.Read

                    Dim comment As New Fundamentals.Model.ConversationV2.Conversation(Me.DatabaseProvider)
                    FillProperties(comment, conversationReader)

                    ret.Add(comment)

                Loop

            Finally

                If Not dr Is Nothing Then
                    dr.Close()
                    dr = Nothing
                End If
                If Not oConn Is Nothing Then
                    oConn.Close()
                    oConn = Nothing
                End If

                If Not conversationReader Is Nothing Then
                    conversationReader.Close()
                    conversationReader = Nothing
                End If
            End Try


            ' Because the parameter is ByRef, a caller can pass Nothing and get a new
            ' ConversationLoadingInfo back, while an existing object is updated in place.
            If conversationLoadingInfo Is Nothing Then
                conversationLoadingInfo = New Fundamentals.Model.ConversationV2.ConversationLoadingInfo(Me.DatabaseProvider)
            End If

            ' SqlClient fills output parameters only after the reader is closed, so these reads
            ' must stay after the Finally. Each field changes only when the value is not DBNull,
            ' so a reused info object keeps its previous value for a NULL output.
            If oCmd.Parameters("@TotalCountInDB").Value IsNot DBNull.Value Then
                conversationLoadingInfo.TotalCountInDB = System.Convert.ToInt32(oCmd.Parameters("@TotalCountInDB").Value)
            End If
            If oCmd.Parameters("@CountLoadedFromDB").Value IsNot DBNull.Value Then
                conversationLoadingInfo.CountLoadedFromDB = System.Convert.ToInt32(oCmd.Parameters("@CountLoadedFromDB").Value)
            End If
            If oCmd.Parameters("@CountNotLoadedYet").Value IsNot DBNull.Value Then
                conversationLoadingInfo.CountNotLoadedYet = System.Convert.ToInt32(oCmd.Parameters("@CountNotLoadedYet").Value)
            End If
            If oCmd.Parameters("@MinimalConversationIdInBunch").Value IsNot DBNull.Value Then
                conversationLoadingInfo.MinimalConversationIdInBunch = System.Convert.ToInt32(oCmd.Parameters("@MinimalConversationIdInBunch").Value)
            End If
            If oCmd.Parameters("@MinimalDateInBunch").Value IsNot DBNull.Value Then
                conversationLoadingInfo.MinimalDateInBunch = System.Convert.ToDateTime(oCmd.Parameters("@MinimalDateInBunch").Value)
            End If

            If Not oCmd Is Nothing Then
                oCmd = Nothing
            End If

            Return ret
        End Function

#Region "Load Conversation as smal wrapper of DataReader"
        ''' <summary>
        ''' Typed view of the conversation result set. GetOrdinal stores each column's position by
        ''' name, and each property reads the current row at that stored position. Both loading
        ''' procedures must therefore return all thirteen columns under these names.
        ''' </summary>
        Private Class ConversationLoad
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each field holds a column ordinal, not a column value; the trailing As Integer
            ''' applies to every name in the list.
            ''' </summary>
            Private _ConversationId,
                    _TableId,
                    _RecordId,
                    _CreatedBy,
                    _CreatedBy_Name,
                    _Created,
                    _LastEditedBy,
                    _LastEditedBy_Name,
                    _LastEdited,
                    _Body,
                    _MentionedUsersIds,
                    _DiscardingState,
                    _DiscardedDate As Integer

            Protected Overrides Sub GetOrdinal()
                _ConversationId = GartaNiaDB.SQLDataReader.GetOrdinal("ConversationId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _Body = GartaNiaDB.SQLDataReader.GetOrdinal("Body")
                _MentionedUsersIds = GartaNiaDB.SQLDataReader.GetOrdinal("MentionedUsersIds")
                _DiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingState")
                _DiscardedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardedDate")
            End Sub

            Public ReadOnly Property ConversationId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ConversationId)
                End Get
            End Property
            Public ReadOnly Property TableId() As Fundamentals.Enums.TableId
                Get
                    ' The value from GetInteger is converted implicitly to the TableId enum; the
                    ' conversion does not check the range, so an undefined number passes through
                    ' unchanged.
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property RecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property
            Public ReadOnly Property Created() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastEdited() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property
            Public ReadOnly Property Body() As String
                Get
                    Return GartaNiaDB.GetString(_Body)
                End Get
            End Property
            Public ReadOnly Property MentionedUsersIds() As String
                Get
                    Return GartaNiaDB.GetString(_MentionedUsersIds)
                End Get
            End Property

            Public ReadOnly Property DiscardingState() As Enums.DiscardingState
                Get
                    ' Converted to DiscardingState the same way as TableId, with no range check.
                    Return GartaNiaDB.GetInteger(_DiscardingState)
                End Get
            End Property

            Public ReadOnly Property DiscardedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_DiscardedDate)
                End Get
            End Property

        End Class

#End Region

    End Class
End Namespace
