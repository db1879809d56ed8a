' Stores, deletes and loads agenda generated document records in SQL Server through stored
' procedures. Each record links a document to a meeting and a committee, with a type, a locked
' status and a proforma flag. For loading, a private helper opens a connection and returns a
' reader that closes the connection when it is closed. A private wrapper class exposes that
' reader's columns as typed properties, and FillProperties copies them onto the model, also
' loading the linked Document. LoadFilteredByMeetingId builds on LoadByMeetingId and the meeting's
' status to choose which of a meeting's documents are returned.
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Agenda
    Public Class AgendaGeneratedDocument
        Inherits Providers.Agenda.AgendaGeneratedDocument

        ''' <summary>
        ''' Returns the base class's Provider typed as Database.Provider, which the constructor
        ''' hands to the base, so the methods here can reach ConnectionString.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Sub New(provider As Database.Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function Save(agendaDocument As Model.Agenda.AgendaGeneratedDocument) As Integer
            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlCommand("AgendaGeneratedDocument_Save", oConn)
            Try
                With oCmd.Parameters
                    .Add("@AgendaDocumentId", SqlDbType.Int).Value = agendaDocument.AgendaGeneratedDocumentId
                    .Add("@DocumentId", SqlDbType.Int).Value = agendaDocument.DocumentId
                    .Add("@MeetingId", SqlDbType.Int).Value = agendaDocument.MeetingId
                    .Add("@CommitteeId", SqlDbType.Int).Value = agendaDocument.CommitteeId
                    ' The enums go in as their Integer values, and FillProperties casts them back
                    ' with CType. Stored values and enum members must therefore keep the same
                    ' numbers, or loaded records will carry the wrong type or status.
                    .Add("@AgendaDocumentType", SqlDbType.Int).Value = CInt(agendaDocument.AgendaDocumentType)
                    .Add("@LockedStatus", SqlDbType.Int).Value = CInt(agendaDocument.LockedStatus)
                    .Add("@IsProforma", SqlDbType.Bit).Value = agendaDocument.IsProforma
                    ' A ReturnValue parameter is only filled once the command has run, so it is
                    ' read after ExecuteNonQuery and not before.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                oCmd.CommandType = CommandType.StoredProcedure
                oConn.Open()
                oCmd.ExecuteNonQuery()
                ' For a stored procedure, SQL Server supplies 0 as the return value when the
                ' procedure does not return one explicitly, so that is what the caller receives in
                ' that case.
                Return CInt(oCmd.Parameters("@ReturnId").Value)
            Finally
                If oConn IsNot Nothing Then
                    oConn.Close()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Removes the single record with this id through the delete procedure, closing the
        ''' connection in Finally as Save does.
        ''' </summary>
        Public Overrides Sub Delete(agendaGeneratedDocumentId As Integer)
            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlCommand("AgendaGeneratedDocument_Delete", oConn)
            Try
                oCmd.Parameters.Add("@AgendaDocumentId", SqlDbType.Int).Value = agendaGeneratedDocumentId
                oCmd.CommandType = CommandType.StoredProcedure
                oConn.Open()
                oCmd.ExecuteNonQuery()
            Finally
                If oConn IsNot Nothing Then
                    oConn.Close()
                End If
            End Try
        End Sub

        Public Overrides Sub DeleteEntirely(agendaGeneratedDocumentId As Integer)
        End Sub

        Public Overrides Sub DeleteEntirelyByMeetingId(meetingId As Integer, agendaType As AgendaItemType)
        End Sub

        ''' <summary>
        ''' Reads at most one row. If the procedure returns no row, _object stays Nothing and
        ''' Nothing is returned, so callers must handle a missing record.
        ''' </summary>
        Public Overrides Function LoadById(agendaGeneratedDocumentId As Integer) As Model.Agenda.AgendaGeneratedDocument
            Dim _object As Model.Agenda.AgendaGeneratedDocument = Nothing
            Dim dr As AgendaGeneratedDocumentLoadById = Nothing
            Try
                ' If the helper throws, dr is still Nothing and the Finally block skips Close. The
                ' helper has already closed its own connection in that case.
                dr = New AgendaGeneratedDocumentLoadById(AgendaGeneratedDocumentLoadById_DR(agendaGeneratedDocumentId))
                If dr.Read Then
                    _object = New Model.Agenda.AgendaGeneratedDocument(DatabaseProvider)
                    FillProperties(_object, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return _object
        End Function

        ''' <summary>
        ''' Copies the current row onto the model and then loads the linked Document by its id, with
        ''' all seven flags passed as False. There is a second overload for the other wrapper type
        ''' with identical body, so a change to the mapping must be made in both.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Agenda.AgendaGeneratedDocument, ByVal dr As AgendaGeneratedDocumentLoadById)
            With ObjectData
                .AgendaGeneratedDocumentId = dr.AgendaDocumentId
                .DocumentId = dr.DocumentId
                .MeetingId = dr.MeetingId
                .CommitteeId = dr.CommitteeId
                .AgendaDocumentType = CType(dr.AgendaDocumentType, AgendaItemType)
                .LockedStatus = CType(dr.LockedStatus, AgendaLockedType)
                ' .DocumentId is set two lines above, so this load depends on that assignment
                ' coming first.
                .Document = Model.Document.LoadById(DatabaseProvider, .DocumentId, False, False, False, False, False, False, False)
                .IsProforma = dr.IsProforma
            End With
        End Sub

        ''' <summary>
        ''' The connection is opened outside the Try. If ExecuteReader fails, the connection is
        ''' closed and the exception rethrown. On success the reader owns the connection, and
        ''' CommandBehavior.CloseConnection makes closing the reader close it.
        ''' </summary>
        Private Function AgendaGeneratedDocumentLoadById_DR(agendaGeneratedDocumentId As Integer) As SqlDataReader
            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlCommand("AgendaGeneratedDocument_LoadById", oConn)
            oCmd.Parameters.Add("@AgendaDocumentId", SqlDbType.Int).Value = agendaGeneratedDocumentId
            oCmd.CommandType = CommandType.StoredProcedure
            oConn.Open()
            Try
                Return oCmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                oConn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Returns an empty list, never Nothing, when the meeting has no documents or the meeting
        ''' itself cannot be loaded. Otherwise it picks one of three selections based on the
        ''' meeting's status, and then drops cancelled circulations when an agenda document has been
        ''' cancelled.
        ''' </summary>
        Public Overrides Function LoadFilteredByMeetingId(meetingId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaGeneratedDocument)
            Dim meetingDocumentList As New GartaNiaObjectList(Of Model.Agenda.AgendaGeneratedDocument) 'to be returned
            Dim allDocumentList As GartaNiaObjectList(Of Model.Agenda.AgendaGeneratedDocument) = LoadByMeetingId(meetingId)
            If allDocumentList IsNot Nothing AndAlso allDocumentList.Count > 0 Then
                Dim meeting As Model.Agenda.AgendaMeeting = Model.Agenda.AgendaMeeting.LoadById(DatabaseProvider, meetingId, False)
                If meeting IsNot Nothing Then
                    Dim isMeetingEnded As Boolean = (meeting.Status = Model.Agenda.AgendaMeetingStatus.MeetingEnded OrElse meeting.Status = Model.Agenda.AgendaMeetingStatus.MinutesLocked)
                    ' Both conditions are needed for the Minutes-only view. An ended meeting with
                    ' no Minutes document skips this branch and falls to the checks below, so it
                    ' can still show its other documents.
                    If (allDocumentList.Where(Function(o) o.AgendaDocumentType = AgendaItemType.Minutes).Count > 0) AndAlso isMeetingEnded Then
                        'so MEeting Ended or Minutes Locked now
                        For Each agendaDocument In allDocumentList
                            'first add Minutes
                            If agendaDocument.AgendaDocumentType = AgendaItemType.Minutes Then
                                meetingDocumentList.Add(agendaDocument)
                            End If
                        Next
                    ElseIf meeting.Status = 0 Then
                        'meeting is only created, no other documents are generated
                        'Load the proforma of Agenda Documents
                        For Each agendaDocument In allDocumentList
                            ' When Status is 0, only documents that are both proforma and of type
                            ' Circulation are kept; everything else is hidden.
                            If agendaDocument.IsProforma AndAlso agendaDocument.AgendaDocumentType = AgendaItemType.Circulation Then
                                meetingDocumentList.Add(agendaDocument)
                            End If
                        Next
                    Else
                        'Add all others exluding Minutes
                        For Each agendaDocument In allDocumentList
                            ' This is the default view: every document except Minutes. For
                            ' example, Agenda, Circulation and Minutes documents on a meeting in
                            ' another status yield just the Agenda and Circulation.
                            If agendaDocument.AgendaDocumentType <> AgendaItemType.Minutes Then
                                meetingDocumentList.Add(agendaDocument)
                            End If
                        Next
                    End If

                    'Now Filter the case where Revision Request has occured
                    'and there is a cancelled circulation, it should not be displayed!!!
                    If allDocumentList.Where(Function(o) o.AgendaDocumentType = AgendaItemType.Agenda AndAlso o.LockedStatus = AgendaLockedType.Canceled).Count > 0 Then
                        ' Walks backwards so that RemoveAt does not shift the indices still to be
                        ' visited. Example: the result holds a cancelled Agenda, a cancelled
                        ' Circulation and an active Circulation. Only the cancelled Circulation is
                        ' removed, leaving the cancelled Agenda and the active Circulation.
                        For i As Integer = meetingDocumentList.Count - 1 To 0 Step -1
                            If meetingDocumentList.Item(i).LockedStatus = AgendaLockedType.Canceled AndAlso meetingDocumentList.Item(i).AgendaDocumentType = AgendaItemType.Circulation Then
                                meetingDocumentList.RemoveAt(i)
                            End If
                        Next
                    End If
                End If
            End If
            Return meetingDocumentList
        End Function

        ''' <summary>
        ''' Returns one model per row, but skips any row whose linked Document comes back Nothing.
        ''' The list can therefore be shorter than the procedure's result, and it is empty, not
        ''' Nothing, when there are no rows.
        ''' </summary>
        Public Overrides Function LoadByMeetingId(meetingId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaGeneratedDocument)
            Dim _objectList As New GartaNiaObjectList(Of Model.Agenda.AgendaGeneratedDocument)
            Dim dr As AgendaGeneratedDocumentLoadByMeetingId = Nothing
            Try
                dr = New AgendaGeneratedDocumentLoadByMeetingId(AgendaGeneratedDocument_LoadByMeetingId_DR(meetingId))
                While dr.Read
                    Dim _object As New Model.Agenda.AgendaGeneratedDocument(DatabaseProvider)
                    FillProperties(_object, dr)
                    ' This filter means callers of this method, including LoadFilteredByMeetingId,
                    ' can rely on Document being set on every item.
                    If _object.Document IsNot Nothing Then
                        _objectList.Add(_object)
                    End If
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return _objectList
        End Function

        ''' <summary>
        ''' Same mapping as the LoadById overload, taking the by-meeting wrapper instead. Keep the
        ''' two in step.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Agenda.AgendaGeneratedDocument, ByVal dr As AgendaGeneratedDocumentLoadByMeetingId)
            With ObjectData
                .AgendaGeneratedDocumentId = dr.AgendaDocumentId
                .DocumentId = dr.DocumentId
                .MeetingId = dr.MeetingId
                .CommitteeId = dr.CommitteeId
                .AgendaDocumentType = CType(dr.AgendaDocumentType, AgendaItemType)
                .LockedStatus = CType(dr.LockedStatus, AgendaLockedType)
                .Document = Model.Document.LoadById(DatabaseProvider, .DocumentId, False, False, False, False, False, False, False)
                .IsProforma = dr.IsProforma
            End With
        End Sub

        ''' <summary>
        ''' Works like the LoadById helper. The connection is closed here only on failure; otherwise
        ''' it closes when the returned reader is closed.
        ''' </summary>
        Private Function AgendaGeneratedDocument_LoadByMeetingId_DR(meetingId As Integer) As SqlDataReader
            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlCommand("AgendaGeneratedDocument_LoadByMeetingId", oConn)
            oCmd.Parameters.Add("@meetingId", SqlDbType.Int).Value = meetingId
            oCmd.CommandType = CommandType.StoredProcedure
            oConn.Open()
            Try
                Return oCmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                oConn.Close()
                Throw
            End Try
        End Function

        Public Overrides Sub CreateAgendaDocument(meetingId As Integer, agendaType As AgendaItemType, lockedStatus As AgendaLockedType, isProforma As Boolean)
        End Sub

        Public Overrides Function CreateAllDecisionsPdf(meetingId As Integer) As String
            Return Nothing
        End Function

#Region "Store Procedure Wrapper Classes"

        ''' <summary>
        ''' Gives named, typed access to the LoadById procedure's result set. GetOrdinal looks up
        ''' each column's position once, and each property passes its stored position to GartaNiaDB
        ''' to read that column from the current row.
        ''' </summary>
        Private Class AgendaGeneratedDocumentLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                ' The column names here must match what the procedure returns; a renamed column in
                ' the procedure must be renamed here too.
                _AgendaDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaDocumentId")
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
                _CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
                _AgendaDocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaDocumentType")
                _LockedStatus = GartaNiaDB.SQLDataReader.GetOrdinal("LockedStatus")
                _IsProforma = GartaNiaDB.SQLDataReader.GetOrdinal("IsProforma")
            End Sub

            ''' <summary>
            ''' These fields hold column ordinals, not row values, which is why _IsProforma is an
            ''' Integer while its property returns Boolean.
            ''' </summary>
            Private _AgendaDocumentId As Integer
            Private _DocumentId As Integer
            Private _MeetingId As Integer
            Private _CommitteeId As Integer
            Private _AgendaDocumentType As Integer
            Private _LockedStatus As Integer
            Private _IsProforma As Integer

            ''' <summary>
            ''' Each property reads from whatever row the reader is currently on, so it is only
            ''' meaningful after a Read call has returned True.
            ''' </summary>
            Public ReadOnly Property AgendaDocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaDocumentId)
                End Get
            End Property

            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property MeetingId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MeetingId)
                End Get
            End Property

            Public ReadOnly Property CommitteeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CommitteeId)
                End Get
            End Property

            Public ReadOnly Property AgendaDocumentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaDocumentType)
                End Get
            End Property

            Public ReadOnly Property LockedStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LockedStatus)
                End Get
            End Property

            Public ReadOnly Property IsProforma As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsProforma)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Mirrors the LoadById wrapper column for column for the LoadByMeetingId procedure. A
        ''' column added to that procedure needs a field, an ordinal lookup and a property here,
        ''' plus an assignment in the matching FillProperties overload.
        ''' </summary>
        Private Class AgendaGeneratedDocumentLoadByMeetingId
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the same seven column names as the LoadById wrapper, so the two procedures
            ''' must keep returning identically named columns for the shared mapping to hold.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _AgendaDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaDocumentId")
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
                _CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
                _AgendaDocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaDocumentType")
                _LockedStatus = GartaNiaDB.SQLDataReader.GetOrdinal("LockedStatus")
                _IsProforma = GartaNiaDB.SQLDataReader.GetOrdinal("IsProforma")
            End Sub

            ''' <summary>
            ''' As in the other wrapper, these are positions within the result set rather than
            ''' values.
            ''' </summary>
            Private _AgendaDocumentId As Integer
            Private _DocumentId As Integer
            Private _MeetingId As Integer
            Private _CommitteeId As Integer
            Private _AgendaDocumentType As Integer
            Private _LockedStatus As Integer
            Private _IsProforma As Integer

            Public ReadOnly Property AgendaDocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaDocumentId)
                End Get
            End Property

            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property MeetingId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MeetingId)
                End Get
            End Property

            Public ReadOnly Property CommitteeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CommitteeId)
                End Get
            End Property

            Public ReadOnly Property AgendaDocumentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaDocumentType)
                End Get
            End Property

            Public ReadOnly Property LockedStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LockedStatus)
                End Get
            End Property

            Public ReadOnly Property IsProforma As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsProforma)
                End Get
            End Property

        End Class

#End Region

    End Class
End Namespace
