' Loads agenda items and their attachment documents from SQL Server stored procedures and copies
' each result row onto the model objects used for merging. Each public loader asks a private _DR
' function for an already executing SqlDataReader and wraps it in a nested typed wrapper that
' reads columns by position. It then copies each row through the matching FillProperties overload
' and closes the wrapper in a Finally block. Every connection is handed to its reader with
' CommandBehavior.CloseConnection, so closing the reader is what frees the connection. Load can
' call the internal or external attachment loader for each item while its own reader is still
' open, so two connections are live at the same time. Every query also sends the provider's
' current user id.
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database.Agenda
    ''' <summary>
    ''' Database implementation of the agenda-merge provider. Every query here takes its connection
    ''' string and current user from the Database.Provider passed to the constructor. Nothing is
    ''' cached between calls, so each public loader runs its procedures again.
    ''' </summary>
    Public Class AgendaItemForMerge
        Inherits Fundamentals.Model.Providers.Agenda.AgendaItemForMerge

#Region " Constructors "
        ''' <summary>
        ''' Accepts only the concrete Database.Provider, so the DatabaseProvider cast below matches
        ''' the provider handed to the base constructor.
        ''' </summary>
        Public Sub New(provider As Database.Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region " Properties "
        ''' <summary>
        ''' Typed view of the base Provider that gives access to ConnectionString and CurrentUser.
        ''' CType throws InvalidCastException if Provider holds anything other than a
        ''' Database.Provider.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return CType(Provider, Database.Provider)
            End Get
        End Property
#End Region

#Region " Methods "

        ''' <summary>
        ''' Returns the agenda items of one meeting and agenda type in the row order the
        ''' AgendaItem_LoadForMerge procedure yields, because this list is never sorted here. When
        ''' loadAttachments is False, Attachments on each item is left as the new model object has
        ''' it. When it is True, loadForExternalPublish picks the attachment procedure. An empty
        ''' result set gives an empty list, never Nothing.
        ''' </summary>
        Public Overrides Function Load(meetingId As Integer, agendaType As AgendaItemType, loadAttachments As Boolean, loadForExternalPublish As Boolean) As GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            Dim res As New GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            ' Starts as Nothing so the Finally block can tell whether a reader was ever obtained.
            ' If opening the connection or executing the command throws, there is nothing to close
            ' here, and the _DR function has already disposed the connection.
            Dim dr As AgendaItem_LoadAgendaItemsForMerge = Nothing
            Try
                ' The _DR function returns a reader that is already executing and owns its
                ' connection. The wrapper adds typed access by column position to the current row.
                dr = New AgendaItem_LoadAgendaItemsForMerge(AgendaItem_LoadAgendaItemsForMerge_DR(meetingId, agendaType))
                While (dr.Read())
                    ' A new model object for each row, because the wrapper's properties reflect
                    ' only the current row and change on the next Read.
                    Dim data As New Fundamentals.Model.Agenda.AgendaItemForMerge
                    ' Overload resolution picks the item overload from the wrapper's type. That
                    ' overload also runs one user lookup for each row.
                    FillProperties(data, dr)

                    ' Example: with loadAttachments True and loadForExternalPublish False, an item
                    ' with AgendaItemId 7 runs
                    ' AgendaAttachment_LoadByAgendaItemId_ForMerge_Internal with @AgendaItemId 7.
                    ' With loadForExternalPublish True the _External procedure runs instead. This
                    ' step comes after FillProperties because AgendaItemId must already be filled
                    ' in.
                    If loadAttachments Then
                        If loadForExternalPublish Then
                            ' Each attachment call opens its own connection and reader while the
                            ' items reader is still open, so a meeting with 10 items makes 11
                            ' procedure calls.
                            data.Attachments = LoadAgendaAttachmentsForMerge_External(data.AgendaItemId)
                        Else
                            data.Attachments = LoadAgendaAttachmentsForMerge_Internal(data.AgendaItemId)
                        End If
                    End If

                    res.Add(data)
                End While
            Finally
                ' The wrapper's Close is the only release point for the reader opened above, and
                ' through CloseConnection for its connection. Placing it in Finally also covers
                ' exceptions thrown mid-loop by mapping, the user lookup or an attachment load.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            ' The caller receives every mapped item. No item is dropped or deduplicated, so two
            ' rows with the same AgendaItemId give two entries.
            Return res
        End Function

        ''' <summary>
        ''' Copies one item row into the model, then fills the responsible user's display details
        ''' from the Responsible id.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.Agenda.AgendaItemForMerge, ByVal dr As AgendaItem_LoadAgendaItemsForMerge)
            objectData.AgendaItemId = dr.AgendaItemId
            ' CType from Integer to an enum does not check the value, so a number with no matching
            ' member is kept as an undefined enum value instead of raising an error.
            objectData.AgendaItemType = CType(dr.AgendaType, AgendaItemType)
            objectData.DecisionId = dr.DecisionId
            objectData.Description = dr.AgendaItemDescription
            objectData.DocumentId = dr.DocumentId
            objectData.DocumentNumber = dr.DocumentNumber
            objectData.Extension = dr.Extension
            objectData.FileNumber = dr.FileNumber
            objectData.FileId = dr.FileId
            ' Same unchecked conversion from integer to enum as for AgendaItemType above.
            objectData.LockedType = CType(dr.LockedType, AgendaLockedType)
            objectData.Responsible = dr.Responsible
            ' Looks the responsible user up through the base Provider once for each row. A meeting
            ' with 20 items therefore makes 20 lookups on top of the item query, even when items
            ' share the same Responsible id.
            Dim objUserInfo = Model.Users.UserInformation.LoadById(Provider, objectData.Responsible)
            ' When no user is found, the three responsible-user fields keep the values the new
            ' model object starts with. The rest of the row is still copied.
            If objUserInfo IsNot Nothing Then
                objectData.ResponsibleUserName = objUserInfo.DisplayName
                objectData.ResponsibleUserAccount = objUserInfo.Account
                objectData.ResponsibleUserInitails = objUserInfo.Initials
            End If
            objectData.Title = dr.AgendaItemTitle
            objectData.Sorting = dr.Sorting
            objectData.ClosedTitle = dr.ClosedTitle
            objectData.Notes = dr.Notes
            objectData.Annotated = dr.Annotated
            objectData.PageBreak = dr.PageBreak
        End Sub

        ''' <summary>
        ''' Builds and runs the item query. On success the connection is not disposed, because the
        ''' returned reader still needs it; ownership passes to the reader and so to the caller.
        ''' </summary>
        Private Function AgendaItem_LoadAgendaItemsForMerge_DR(meetingId As Integer, agendaType As AgendaItemType) As Microsoft.Data.SqlClient.SqlDataReader
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("AgendaItem_LoadForMerge", cn)
            ' Parameter names must match the procedure's declared parameters. The enum is sent as
            ' its integer value.
            cmd.Parameters.Add("@MeetingId", Data.SqlDbType.Int).Value = meetingId
            cmd.Parameters.Add("@AgendaItemType", Data.SqlDbType.Int).Value = CInt(agendaType)
            ' The procedure receives the current user's id along with the meeting key and agenda
            ' type.
            cmd.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            ' Tells SqlClient to treat the command text as a procedure name and to bind the
            ' parameters above to it.
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                ' CloseConnection ties the connection's lifetime to the reader, so closing the
                ' reader also closes the connection. This is how the caller's Finally releases it.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' If Open or ExecuteReader fails, no reader exists to close the connection later,
                ' so it is disposed here before the exception is rethrown unchanged.
                cn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Loads the attachments of a single agenda item through
        ''' AgendaAttachment_LoadByAgendaItemId_ForMerge and returns them ordered by Sorting. It
        ''' uses the same sequence as Load: get the reader, copy each row, close in Finally.
        ''' </summary>
        Public Overrides Function LoadAgendaAttachmentsForMerge(agendaItemId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Dim res As New GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Dim dr As AgendaItem_LoadAgendaAttachmentsForMerge = Nothing
            Try
                dr = New AgendaItem_LoadAgendaAttachmentsForMerge(AgendaItem_LoadAgendaAttachmentsForMerge_DR(agendaItemId))
                While (dr.Read())
                    Dim data As New Fundamentals.Model.Agenda.AgendaAttachmentForMerge
                    FillProperties(data, dr)
                    res.Add(data)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            ' Sorts after the reader is closed, by the Sorting property in ascending order. Rows
            ' that arrive with Sorting 3, 1, 2 come back as 1, 2, 3, whatever order the procedure
            ' used.
            res.Sort("Sorting", ListSortDirection.Ascending)
            Return res
        End Function

        ''' <summary>
        ''' Copies an attachment row. The reader's Number becomes DocumentNumber and DocumentTitle
        ''' becomes Title. Both publish flags are copied as read from the row.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.Agenda.AgendaAttachmentForMerge, ByVal dr As AgendaItem_LoadAgendaAttachmentsForMerge)
            objectData.AgendaItemId = dr.AgendaItemId
            objectData.DocumentId = dr.DocumentId
            objectData.DocumentNumber = dr.Number
            objectData.Extension = dr.Extension
            objectData.Title = dr.DocumentTitle
            objectData.Sorting = dr.Sorting
            objectData.InternalPublish = dr.InternalPublish
            objectData.ExternalPublish = dr.ExternalPublish
        End Sub

        ''' <summary>
        ''' Same open-reader pattern as the item query, keyed by agenda item id. The returned reader
        ''' owns its connection, and the connection is disposed here only when opening or executing
        ''' fails.
        ''' </summary>
        Private Function AgendaItem_LoadAgendaAttachmentsForMerge_DR(agendaItemId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("AgendaAttachment_LoadByAgendaItemId_ForMerge", cn)
            cmd.Parameters.Add("@AgendaItemId", Data.SqlDbType.Int).Value = agendaItemId
            cmd.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Internal-publish loader that Load uses when loadForExternalPublish is False. It follows
        ''' the same read, copy, close and sort sequence as the other per-item loader, but calls the
        ''' _Internal procedure.
        ''' </summary>
        Public Overrides Function LoadAgendaAttachmentsForMerge_Internal(agendaItemId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Dim res As New GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Dim dr As AgendaItem_LoadAgendaAttachmentsForMerge_Internal = Nothing
            Try
                ' The wrapper type chosen here decides which FillProperties overload runs below,
                ' so the reader, the wrapper and the overload must stay matched.
                dr = New AgendaItem_LoadAgendaAttachmentsForMerge_Internal(AgendaItem_LoadAgendaAttachmentsForMerge_Internal_DR(agendaItemId))
                While (dr.Read())
                    Dim data As New Fundamentals.Model.Agenda.AgendaAttachmentForMerge
                    FillProperties(data, dr)
                    res.Add(data)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            ' Sorted by Sorting in ascending order, so the items' Attachments lists come back in
            ' Sorting order whatever order the procedure returned.
            res.Sort("Sorting", ListSortDirection.Ascending)
            Return res
        End Function

        ''' <summary>
        ''' Copies the attachment id together with the document fields, so each result can be traced
        ''' back to its attachment row.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.Agenda.AgendaAttachmentForMerge, ByVal dr As AgendaItem_LoadAgendaAttachmentsForMerge_Internal)
            objectData.AgendaAttachmentId = dr.AgendaAttachmentId
            objectData.AgendaItemId = dr.AgendaItemId
            objectData.DocumentId = dr.DocumentId
            objectData.DocumentNumber = dr.Number
            objectData.Extension = dr.Extension
            objectData.Title = dr.DocumentTitle
            objectData.Sorting = dr.Sorting
            objectData.InternalPublish = dr.InternalPublish
            objectData.ExternalPublish = dr.ExternalPublish
        End Sub

        ''' <summary>
        ''' Runs the _Internal procedure with the agenda item id and the current user id. On failure
        ''' the connection is disposed before the exception is rethrown.
        ''' </summary>
        Private Function AgendaItem_LoadAgendaAttachmentsForMerge_Internal_DR(agendaItemId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("AgendaAttachment_LoadByAgendaItemId_ForMerge_Internal", cn)
            cmd.Parameters.Add("@AgendaItemId", Data.SqlDbType.Int).Value = agendaItemId
            cmd.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' External-publish loader that Load uses when loadForExternalPublish is True. It follows
        ''' the same flow as the internal loader and differs only in the procedure it calls.
        ''' </summary>
        Public Overrides Function LoadAgendaAttachmentsForMerge_External(agendaItemId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Dim res As New GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Dim dr As AgendaItem_LoadAgendaAttachmentsForMerge_External = Nothing
            Try
                ' The result is wrapped in the _External wrapper, and that type is what selects
                ' the matching FillProperties overload.
                dr = New AgendaItem_LoadAgendaAttachmentsForMerge_External(AgendaItem_LoadAgendaAttachmentsForMerge_External_DR(agendaItemId))
                While (dr.Read())
                    Dim data As New Fundamentals.Model.Agenda.AgendaAttachmentForMerge
                    FillProperties(data, dr)
                    res.Add(data)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            ' Sorted by Sorting in ascending order, the same as the internal per-item list.
            res.Sort("Sorting", ListSortDirection.Ascending)
            Return res
        End Function

        ''' <summary>
        ''' Same copying as the internal overload. Both flags come from the row here, so
        ''' ExternalPublish reflects the stored value and is not forced to True.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.Agenda.AgendaAttachmentForMerge, ByVal dr As AgendaItem_LoadAgendaAttachmentsForMerge_External)
            objectData.AgendaAttachmentId = dr.AgendaAttachmentId
            objectData.AgendaItemId = dr.AgendaItemId
            objectData.DocumentId = dr.DocumentId
            objectData.DocumentNumber = dr.Number
            objectData.Extension = dr.Extension
            objectData.Title = dr.DocumentTitle
            objectData.Sorting = dr.Sorting
            objectData.InternalPublish = dr.InternalPublish
            objectData.ExternalPublish = dr.ExternalPublish
        End Sub

        ''' <summary>
        ''' Runs the _External procedure for one agenda item. The returned reader owns its
        ''' connection through CloseConnection.
        ''' </summary>
        Private Function AgendaItem_LoadAgendaAttachmentsForMerge_External_DR(agendaItemId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("AgendaAttachment_LoadByAgendaItemId_ForMerge_External", cn)
            cmd.Parameters.Add("@AgendaItemId", Data.SqlDbType.Int).Value = agendaItemId
            cmd.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Loads the externally published attachments of a whole meeting and agenda type in a
        ''' single query, where Load runs one query per agenda item. Each result keeps its
        ''' AgendaItemId, which is its only link back to an item.
        ''' </summary>
        Public Overrides Function LoadAgendaAttachmentsByMeetingId_External(meetingId As Integer, agendaType As AgendaItemType) As GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Dim res As New GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Dim dr As AgendaMeeting_LoadAgendaAttachmentsForMerge_External = Nothing
            Try
                dr = New AgendaMeeting_LoadAgendaAttachmentsForMerge_External(AgendaMeeting_LoadAgendaAttachmentsForMerge_External_DR(meetingId, agendaType))
                While (dr.Read())
                    Dim data As New Fundamentals.Model.Agenda.AgendaAttachmentForMerge
                    FillProperties(data, dr)
                    res.Add(data)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            ' Unlike the per-item loaders, this list is not sorted. Its order is the procedure's
            ' row order, so any ordering by item or by Sorting has to come from the procedure or
            ' from the caller.
            Return res
        End Function

        ''' <summary>
        ''' The meeting-level reader has no publish-flag or number columns, so DocumentNumber and
        ''' InternalPublish keep the values the new model object starts with.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.Agenda.AgendaAttachmentForMerge, ByVal dr As AgendaMeeting_LoadAgendaAttachmentsForMerge_External)
            objectData.AgendaAttachmentId = dr.AgendaAttachmentId
            objectData.AgendaItemId = dr.AgendaItemId
            objectData.DocumentId = dr.DocumentId
            objectData.Extension = dr.Extension
            objectData.Title = dr.DocumentTitle
            objectData.Sorting = dr.Sorting
            ' Set to True directly, because these rows come from the external procedure and carry
            ' no ExternalPublish column of their own.
            objectData.ExternalPublish = True
        End Sub

        ''' <summary>
        ''' Sends the meeting id, the agenda type as an integer and the current user id to
        ''' AgendaAttachment_LoadByMeetingId_External. The connection is disposed here only if
        ''' opening or executing fails.
        ''' </summary>
        Private Function AgendaMeeting_LoadAgendaAttachmentsForMerge_External_DR(meetingId As Integer, agendaType As AgendaItemType) As Microsoft.Data.SqlClient.SqlDataReader
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("AgendaAttachment_LoadByMeetingId_External", cn)
            cmd.Parameters.Add("@MeetingId", Data.SqlDbType.Int).Value = meetingId
            cmd.Parameters.Add("@AgendaItemType", Data.SqlDbType.Int).Value = CInt(agendaType)
            cmd.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function

        Public Overrides Function LoadSortedList(meetingId As Integer, agendaType As AgendaItemType, loadAttachments As Boolean) As GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            Throw New Exception("LoadSortedList is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function LoadSortedListWithPdfDecisions(meetingId As Integer, agendaType As AgendaItemType) As GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            Throw New Exception("LoadSortedListWithPdfDecisions is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function LoadSortedListWithDecisions(meetingId As Integer, agendaType As AgendaItemType) As GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            Throw New Exception("LoadSortedListWithDecisions is not implemented in DatabaseProvider")
        End Function

#Region " Classes "

        ''' <summary>
        ''' Typed wrapper over the item query's reader. Its fields hold column positions and its
        ''' properties read the current row at those positions.
        ''' </summary>
        Private Class AgendaItem_LoadAgendaItemsForMerge
            Inherits Database.Provider.StoredProcedureWrapperBase

#Region " Ordinal Members "
            ' DocumentBase
            Private _DocumentId As Integer
            ''' <summary>
            ''' Each Integer field in this region holds a column position in the result set, not a
            ''' column value. GetOrdinal fills them.
            ''' </summary>
            Private _DocumentTitle As Integer
            Private _Extension As Integer

            ' RegardingObject
            Private _Summary As Integer

            ' FileBase
            Private _FileId As Integer

            ' Document
            Private _DocumentNumber As Integer
            Private _DocumentDescription As Integer
            Private _Type As Integer
            Private _Status As Integer

            ' AgendaItem
            Private _AgendaItemId As Integer
            Private _MeetingId As Integer
            Private _AgendaType As Integer
            Private _LockedType As Integer
            Private _AgendaItemTitle As Integer
            Private _AgendaItemDescription As Integer
            Private _Responsible As Integer
            Private _DecisionId As Integer
            Private _Sorting As Integer
            Private _ClosedTitle As Integer
            Private _FixedAgendaItemId As Integer

            Private _FileNumber As Integer
            Private _FileTitle As Integer

            Private _Notes As Integer
            Private _Annotated As Integer
            Private _PageBreak As Integer
#End Region

            ''' <summary>
            ''' Passes the open reader to the base wrapper. This class keeps no other reference to
            ''' it.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves each listed column name to its position. On a SqlDataReader, GetOrdinal
            ''' throws IndexOutOfRangeException for a name the result does not contain, so every
            ''' name here must be returned by AgendaItem_LoadForMerge.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                ' DocumentBase
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _DocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTitle")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")

                ' RegardingObject
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")

                ' FileBase
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")

                ' Document
                _DocumentNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNumber")
                _DocumentDescription = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentDescription")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")

                ' AgendaItem
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
                _AgendaType = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaType")
                _LockedType = GartaNiaDB.SQLDataReader.GetOrdinal("LockedType")
                _AgendaItemTitle = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemTitle")
                _AgendaItemDescription = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemDescription")
                _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
                _DecisionId = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionId")
                _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
                _ClosedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("ClosedTitle")
                _FixedAgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("FixedAgendaItemId")

                _FileNumber = GartaNiaDB.SQLDataReader.GetOrdinal("FileNumber")
                _FileTitle = GartaNiaDB.SQLDataReader.GetOrdinal("FileTitle")

                ' Note
                _Notes = GartaNiaDB.SQLDataReader.GetOrdinal("Notes")
                _Annotated = GartaNiaDB.SQLDataReader.GetOrdinal("Annotated")
                _PageBreak = GartaNiaDB.SQLDataReader.GetOrdinal("PageBreak")
            End Sub

            Public ReadOnly Property DocumentId As Integer
                Get
                    ' Reads the current row at the stored position. This only works after
                    ' GetOrdinal has run and while the reader is positioned on a row.
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property DocumentTitle As String
                Get
                    ' String columns are read the same way, through the helper's GetString at the
                    ' stored position.
                    Return GartaNiaDB.GetString(_DocumentTitle)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property Summary As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property DocumentNumber As String
                Get
                    Return GartaNiaDB.GetString(_DocumentNumber)
                End Get
            End Property

            Public ReadOnly Property DocumentDescription As String
                Get
                    Return GartaNiaDB.GetString(_DocumentDescription)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property Status As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            Public ReadOnly Property AgendaItemId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

            Public ReadOnly Property MeetingId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MeetingId)
                End Get
            End Property

            Public ReadOnly Property AgendaType As Integer
                Get
                    ' Returned as a raw Integer. The conversion to AgendaItemType happens in
                    ' FillProperties.
                    Return GartaNiaDB.GetInteger(_AgendaType)
                End Get
            End Property

            Public ReadOnly Property LockedType As Integer
                Get
                    ' Raw Integer that FillProperties converts to AgendaLockedType.
                    Return GartaNiaDB.GetInteger(_LockedType)
                End Get
            End Property

            Public ReadOnly Property AgendaItemTitle As String
                Get
                    Return GartaNiaDB.GetString(_AgendaItemTitle)
                End Get
            End Property

            Public ReadOnly Property AgendaItemDescription As String
                Get
                    Return GartaNiaDB.GetString(_AgendaItemDescription)
                End Get
            End Property

            Public ReadOnly Property Responsible As Integer
                Get
                    ' User id that FillProperties passes to UserInformation.LoadById.
                    Return GartaNiaDB.GetInteger(_Responsible)
                End Get
            End Property

            Public ReadOnly Property DecisionId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DecisionId)
                End Get
            End Property

            Public ReadOnly Property Sorting As Integer
                Get
                    ' Sorting value copied onto the item. Load does not sort items by it.
                    Return GartaNiaDB.GetInteger(_Sorting)
                End Get
            End Property

            Public ReadOnly Property ClosedTitle As String
                Get
                    Return GartaNiaDB.GetString(_ClosedTitle)
                End Get
            End Property

            Public ReadOnly Property FixedAgendaItemId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FixedAgendaItemId)
                End Get
            End Property

            Public ReadOnly Property FileNumber As String
                Get
                    Return GartaNiaDB.GetString(_FileNumber)
                End Get
            End Property

            Public ReadOnly Property FileTitle As String
                Get
                    Return GartaNiaDB.GetString(_FileTitle)
                End Get
            End Property

            Public ReadOnly Property Notes As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Notes)
                End Get
            End Property

            Public ReadOnly Property Annotated As Boolean
                Get
                    ' Boolean columns go through GetBoolean at their stored position, like the
                    ' other typed getters.
                    Return GartaNiaDB.GetBoolean(_Annotated)
                End Get
            End Property

            Public ReadOnly Property PageBreak As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PageBreak)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wrapper for the generic per-item attachment procedure. It exposes the same fourteen
        ''' columns as the _Internal and _External wrappers below, and each must be kept in step
        ''' with its own procedure.
        ''' </summary>
        Private Class AgendaItem_LoadAgendaAttachmentsForMerge
            Inherits Database.Provider.StoredProcedureWrapperBase

#Region " Ordinal Members "
            ' AgendaAttachment
            Private _AgendaAttachmentId As Integer
            ''' <summary>
            ''' Column positions for the attachment's own columns, including the original document
            ''' and version columns. GetOrdinal fills them.
            ''' </summary>
            Private _AgendaItemId As Integer
            Private _DocumentId As Integer
            Private _OriginalDocumentId As Integer
            Private _OriginalDocumentVersionId As Integer
            Private _OriginalDocumentVersionString As Integer
            Private _Sorting As Integer
            Private _InternalPublish As Integer
            Private _ExternalPublish As Integer

            ' Document (id) 
            ' DocumentBase
            Private _DocumentTitle As Integer
            Private _Extension As Integer

            ' Document
            Private _DocumentType As Integer
            Private _Number As Integer
            Private _Description As Integer
#End Region

            ''' <summary>
            ''' Passes the attachment reader to the base wrapper unchanged.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' All fourteen names must appear in the result of
            ''' AgendaAttachment_LoadByAgendaItemId_ForMerge, or resolving the missing one fails.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                ' AgendaAttachment
                _AgendaAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaAttachmentId")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _OriginalDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentId")
                _OriginalDocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentVersionId")
                _OriginalDocumentVersionString = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentVersionString")
                _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
                _InternalPublish = GartaNiaDB.SQLDataReader.GetOrdinal("InternalPublish")
                _ExternalPublish = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublish")

                ' DocumentBase
                _DocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTitle")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")

                ' Document
                _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")

            End Sub

            ' AgendaAttachment

            Public ReadOnly Property AgendaAttachmentId As Integer
                Get
                    ' Value at the AgendaAttachmentId position of the current row.
                    Return GartaNiaDB.GetInteger(_AgendaAttachmentId)
                End Get
            End Property

            Public ReadOnly Property AgendaItemId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property OriginalDocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OriginalDocumentId)
                End Get
            End Property

            Public ReadOnly Property OriginalDocumentVersionId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OriginalDocumentVersionId)
                End Get
            End Property

            Public ReadOnly Property OriginalDocumentVersionString As String
                Get
                    ' The version string is read as text. It has no numeric relation to
                    ' OriginalDocumentVersionId in this code.
                    Return GartaNiaDB.GetString(_OriginalDocumentVersionString)
                End Get
            End Property

            Public ReadOnly Property Sorting As Integer
                Get
                    ' Key that the per-item loader sorts by after the reader is closed.
                    Return GartaNiaDB.GetInteger(_Sorting)
                End Get
            End Property

            Public ReadOnly Property InternalPublish As Boolean
                Get
                    ' Publish flags read straight from the row. FillProperties copies both onto
                    ' the model.
                    Return GartaNiaDB.GetBoolean(_InternalPublish)
                End Get
            End Property

            Public ReadOnly Property ExternalPublish As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ExternalPublish)
                End Get
            End Property

            ' Document (id) 
            ' DocumentBase

            Public ReadOnly Property DocumentTitle As String
                Get
                    Return GartaNiaDB.GetString(_DocumentTitle)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            ' Document

            Public ReadOnly Property DocumentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentType)
                End Get
            End Property

            Public ReadOnly Property Number As String
                Get
                    ' Document number as text. FillProperties stores it as DocumentNumber.
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wrapper for the _Internal attachment procedure. Its columns and getters are the same as
        ''' the generic attachment wrapper, but it is a separate type, so the overload choice
        ''' follows the procedure.
        ''' </summary>
        Private Class AgendaItem_LoadAgendaAttachmentsForMerge_Internal
            Inherits Database.Provider.StoredProcedureWrapperBase

#Region " Ordinal Members "
            ' AgendaAttachment
            Private _AgendaAttachmentId As Integer
            Private _AgendaItemId As Integer
            Private _DocumentId As Integer
            Private _OriginalDocumentId As Integer
            Private _OriginalDocumentVersionId As Integer
            Private _OriginalDocumentVersionString As Integer
            Private _Sorting As Integer
            Private _InternalPublish As Integer
            Private _ExternalPublish As Integer

            ' Document (id) 
            ' DocumentBase
            Private _DocumentTitle As Integer
            Private _Extension As Integer

            ' Document
            Private _DocumentType As Integer
            Private _Number As Integer
            Private _Description As Integer
#End Region

            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The same fourteen column names, resolved against the result of the _Internal
            ''' procedure.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                ' AgendaAttachment
                _AgendaAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaAttachmentId")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _OriginalDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentId")
                _OriginalDocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentVersionId")
                _OriginalDocumentVersionString = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentVersionString")
                _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
                _InternalPublish = GartaNiaDB.SQLDataReader.GetOrdinal("InternalPublish")
                _ExternalPublish = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublish")

                ' DocumentBase
                _DocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTitle")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")

                ' Document
                _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")

            End Sub

            ' AgendaAttachment

            Public ReadOnly Property AgendaAttachmentId As Integer
                Get
                    ' The attachment id, which this procedure's FillProperties overload copies
                    ' onto the model.
                    Return GartaNiaDB.GetInteger(_AgendaAttachmentId)
                End Get
            End Property

            Public ReadOnly Property AgendaItemId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property OriginalDocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OriginalDocumentId)
                End Get
            End Property

            Public ReadOnly Property OriginalDocumentVersionId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OriginalDocumentVersionId)
                End Get
            End Property

            Public ReadOnly Property OriginalDocumentVersionString As String
                Get
                    Return GartaNiaDB.GetString(_OriginalDocumentVersionString)
                End Get
            End Property

            Public ReadOnly Property Sorting As Integer
                Get
                    ' Sorting value used by the internal loader's ascending sort.
                    Return GartaNiaDB.GetInteger(_Sorting)
                End Get
            End Property

            Public ReadOnly Property InternalPublish As Boolean
                Get
                    ' Publish flags from the _Internal procedure's row, copied as they are.
                    Return GartaNiaDB.GetBoolean(_InternalPublish)
                End Get
            End Property

            Public ReadOnly Property ExternalPublish As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ExternalPublish)
                End Get
            End Property

            ' Document (id) 
            ' DocumentBase

            Public ReadOnly Property DocumentTitle As String
                Get
                    Return GartaNiaDB.GetString(_DocumentTitle)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            ' Document

            Public ReadOnly Property DocumentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentType)
                End Get
            End Property

            Public ReadOnly Property Number As String
                Get
                    ' Text document number that becomes DocumentNumber on the model.
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wrapper for the _External attachment procedure. It has the same columns as the internal
        ''' wrapper, and a separate type so the external overload of FillProperties is chosen.
        ''' </summary>
        Private Class AgendaItem_LoadAgendaAttachmentsForMerge_External
            Inherits Database.Provider.StoredProcedureWrapperBase

#Region " Ordinal Members "
            ' AgendaAttachment
            Private _AgendaAttachmentId As Integer
            Private _AgendaItemId As Integer
            Private _DocumentId As Integer
            Private _OriginalDocumentId As Integer
            Private _OriginalDocumentVersionId As Integer
            Private _OriginalDocumentVersionString As Integer
            Private _Sorting As Integer
            Private _InternalPublish As Integer
            Private _ExternalPublish As Integer

            ' Document (id) 
            ' DocumentBase
            Private _DocumentTitle As Integer
            Private _Extension As Integer

            ' Document
            Private _DocumentType As Integer
            Private _Number As Integer
            Private _Description As Integer
#End Region

            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The same fourteen column names, resolved against the result of the _External
            ''' procedure.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                ' AgendaAttachment
                _AgendaAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaAttachmentId")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _OriginalDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentId")
                _OriginalDocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentVersionId")
                _OriginalDocumentVersionString = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentVersionString")
                _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
                _InternalPublish = GartaNiaDB.SQLDataReader.GetOrdinal("InternalPublish")
                _ExternalPublish = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublish")

                ' DocumentBase
                _DocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTitle")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")

                ' Document
                _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")

            End Sub

            ' AgendaAttachment

            Public ReadOnly Property AgendaAttachmentId As Integer
                Get
                    ' Attachment id for the external per-item result.
                    Return GartaNiaDB.GetInteger(_AgendaAttachmentId)
                End Get
            End Property

            Public ReadOnly Property AgendaItemId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property OriginalDocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OriginalDocumentId)
                End Get
            End Property

            Public ReadOnly Property OriginalDocumentVersionId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OriginalDocumentVersionId)
                End Get
            End Property

            Public ReadOnly Property OriginalDocumentVersionString As String
                Get
                    Return GartaNiaDB.GetString(_OriginalDocumentVersionString)
                End Get
            End Property

            Public ReadOnly Property Sorting As Integer
                Get
                    ' Sorting value used by the external loader's ascending sort.
                    Return GartaNiaDB.GetInteger(_Sorting)
                End Get
            End Property

            Public ReadOnly Property InternalPublish As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_InternalPublish)
                End Get
            End Property

            Public ReadOnly Property ExternalPublish As Boolean
                Get
                    ' Stored ExternalPublish flag. Unlike the meeting-level loader, the per-item
                    ' external loader keeps this value as read.
                    Return GartaNiaDB.GetBoolean(_ExternalPublish)
                End Get
            End Property

            ' Document (id) 
            ' DocumentBase

            Public ReadOnly Property DocumentTitle As String
                Get
                    Return GartaNiaDB.GetString(_DocumentTitle)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            ' Document

            Public ReadOnly Property DocumentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentType)
                End Get
            End Property

            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Smaller wrapper for the meeting-level external procedure. It has six columns and no
        ''' publish flags, document number or original-version data.
        ''' </summary>
        Private Class AgendaMeeting_LoadAgendaAttachmentsForMerge_External
            Inherits Database.Provider.StoredProcedureWrapperBase

#Region " Ordinal Members "
            ' AgendaAttachment
            Private _AgendaAttachmentId As Integer
            Private _AgendaItemId As Integer
            Private _DocumentId As Integer
            Private _Sorting As Integer

            ' DocumentBase
            Private _DocumentTitle As Integer
            Private _Extension As Integer

#End Region

            ''' <summary>
            ''' Passes the meeting-level reader to the base wrapper.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Only these six names need to be present in the result of
            ''' AgendaAttachment_LoadByMeetingId_External.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                ' AgendaAttachment
                _AgendaAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaAttachmentId")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")

                ' DocumentBase
                _DocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTitle")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")

            End Sub

            ' AgendaAttachment

            Public ReadOnly Property AgendaAttachmentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaAttachmentId)
                End Get
            End Property

            Public ReadOnly Property AgendaItemId As Integer
                Get
                    ' The only column that ties a meeting-level attachment back to its agenda
                    ' item.
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property Sorting As Integer
                Get
                    ' Copied onto the model but not used for sorting by the meeting-level loader.
                    Return GartaNiaDB.GetInteger(_Sorting)
                End Get
            End Property

            Public ReadOnly Property DocumentTitle As String
                Get
                    Return GartaNiaDB.GetString(_DocumentTitle)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    ' File extension of the attachment document, copied as read.
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

        End Class

#End Region

#End Region

    End Class
End Namespace
