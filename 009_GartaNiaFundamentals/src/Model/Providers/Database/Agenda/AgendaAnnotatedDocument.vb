' Stores annotated copies of agenda documents, keyed by user, original document and its version,
' through stored procedures. Save and Delete each open a short-lived connection and close it in
' Finally, and Save passes back the procedure's return value. The two load methods get an open
' reader from a private _DR helper and wrap it in AgendaAnnotatedDocumentItem, which resolves
' column ordinals by name. They then copy rows into model objects with FillProperties. The readers
' are opened with CommandBehavior.CloseConnection, so each connection lives as long as the reader
' that the loaders close in Finally.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Utility
Imports GartaNia.Fundamentals.Model.Agenda

Namespace Model.Providers.Database.Agenda
    Public Class AgendaAnnotatedDocument
        Inherits Providers.Agenda.AgendaAnnotatedDocument

        Sub New(Provider As Provider)
            MyBase.New(Provider)
        End Sub

        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return CType(Me.Provider, Database.Provider)
            End Get
        End Property

        Public Overrides Function Save(AgendaAnnotatedDocument As Model.Agenda.AgendaAnnotatedDocument) As Integer
            Dim ReturnVal As Integer
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("AgendaAnnotatedDocument_Save", cn)
            Try
                With cm.Parameters
                    .Add("@AgendaAnnotatedDocumentId", SqlDbType.Int).Value = AgendaAnnotatedDocument.AgendaAnnotatedDocumentId
                    .Add("@UserId", SqlDbType.Int).Value = AgendaAnnotatedDocument.UserId
                    .Add("@DocumentId", SqlDbType.Int).Value = AgendaAnnotatedDocument.DocumentId
                    .Add("@OriginalDocumentId", SqlDbType.Int).Value = AgendaAnnotatedDocument.OriginalDocumentId
                    .Add("@OriginalDocumentVersionId", SqlDbType.Int).Value = AgendaAnnotatedDocument.OriginalDocumentVersionId
                    ' A ReturnValue-direction parameter receives the procedure's RETURN status,
                    ' not a result column, so it can only be read after ExecuteNonQuery.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                cm.CommandType = CommandType.StoredProcedure
                cn.Open()
                cm.ExecuteNonQuery()
                ReturnVal = CInt(cm.Parameters("@ReturnId").Value)
            Catch ex As Exception
                ' Any failure is rethrown as a plain Exception with the same message. The original
                ' is kept as InnerException, which preserves its type and stack trace.
                Throw New Exception(ex.Message, ex)
            Finally
                ' Closes the connection on both the success path and the rethrow path.
                If cn IsNot Nothing Then cn.Close()
            End Try
            Return ReturnVal
        End Function

        ''' <summary>
        ''' The user id comes from the provider's CurrentUser, not from the caller. Each delete is
        ''' therefore issued for whoever the provider holds as the current user.
        ''' </summary>
        Public Overrides Sub Delete(agendaAnnotatedDocumentId As Integer)
            Const SPROC As String = "AgendaAnnotatedDocument_Delete"

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand(SPROC, cn)
            cm.Parameters.Add("@AgendaAnnotatedDocumentId", SqlDbType.Int).Value = agendaAnnotatedDocumentId
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            cm.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub

        Public Overrides Sub DeleteByMeetingId(meetingId As Integer)
            'Purposefully left blank because no database changes are needed when the meeting item is deleted.
        End Sub

        ''' <summary>
        ''' Returns an object built from the first row matching the user, original document and
        ''' version. Returns Nothing when the procedure yields no rows, and any further rows are
        ''' ignored.
        ''' </summary>
        Public Overrides Function LoadByOriginal(userId As Integer, originalDocumentId As Integer, originalDocumentVersionId As Integer) As Model.Agenda.AgendaAnnotatedDocument
            Dim AgendaAnnotatedDocument As Model.Agenda.AgendaAnnotatedDocument = Nothing
            Dim dr As AgendaAnnotatedDocumentItem = Nothing
            Try
                dr = New AgendaAnnotatedDocumentItem(AgendaAnnotatedDocumentLoadByOriginal_DR(userId, originalDocumentId, originalDocumentVersionId))
                If dr.Read Then
                    AgendaAnnotatedDocument = New Model.Agenda.AgendaAnnotatedDocument(DatabaseProvider)
                    FillProperties(AgendaAnnotatedDocument, dr)
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return AgendaAnnotatedDocument
        End Function

        ''' <summary>
        ''' Both loaders share this method, so both procedures must return all five columns that
        ''' AgendaAnnotatedDocumentItem resolves.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.Agenda.AgendaAnnotatedDocument, dr As AgendaAnnotatedDocumentItem)
            With ObjectData
                .AgendaAnnotatedDocumentId = dr.AgendaAnnotatedDocumentId
                .UserId = dr.UserId
                .DocumentId = dr.DocumentId
                .OriginalDocumentId = dr.OriginalDocumentId
                .OriginalDocumentVersionId = dr.OriginalDocumentVersionId
            End With
        End Sub


        ''' <summary>
        ''' Opens the connection before the Try, so a failed Open leaves nothing to clean up. If
        ''' ExecuteReader fails, the connection is closed before rethrowing, because the caller
        ''' never receives it.
        ''' </summary>
        Private Function AgendaAnnotatedDocumentLoadByOriginal_DR(userId As Integer, originalDocumentId As Integer, originalDocumentVersionId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("AgendaAnnotatedDocument_LoadByOriginal", cn)
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            cm.Parameters.Add("@OriginalDocumentId", SqlDbType.Int).Value = originalDocumentId
            cm.Parameters.Add("@OriginalDocumentVersionId", SqlDbType.Int).Value = originalDocumentVersionId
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
        ''' Unlike LoadByOriginal, this sends only the original document id, with no user or version
        ''' filter from this side. An empty list means the procedure returned no rows.
        ''' </summary>
        Public Overrides Function LoadAllByOriginal(originalDocumentId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaAnnotatedDocument)
            Dim List As New GartaNiaObjectList(Of Model.Agenda.AgendaAnnotatedDocument)
            Dim dr As AgendaAnnotatedDocumentItem = Nothing
            Try
                dr = New AgendaAnnotatedDocumentItem(AgendaAnnotatedDocument_LoadAllByOriginal_DR(originalDocumentId))
                Do While dr.Read
                    Dim AgendaAnnotatedDocument As New Model.Agenda.AgendaAnnotatedDocument(DatabaseProvider)
                    FillProperties(AgendaAnnotatedDocument, dr)
                    List.Add(AgendaAnnotatedDocument)
                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return List
        End Function

        Private Function AgendaAnnotatedDocument_LoadAllByOriginal_DR(originalDocumentId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("AgendaAnnotatedDocument_LoadAllByOriginal", cn)
            cm.Parameters.Add("@OriginalDocumentId", SqlDbType.Int).Value = originalDocumentId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function


#Region "Agenda Annotated Document Stored Procedures wrapper classes"

        ''' <summary>
        ''' Reads the result sets of both loaders. Each property calls GetInteger with the ordinal
        ''' cached in its backing field.
        ''' </summary>
        Private Class AgendaAnnotatedDocumentItem
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Resolves ordinals once by column name, so column order in the procedure's result
            ''' does not matter. A missing name makes GetOrdinal throw.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _AgendaAnnotatedDocumentId = SQLDataReader.GetOrdinal("AgendaAnnotatedDocumentId")
                _UserId = SQLDataReader.GetOrdinal("UserId")
                _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
                _OriginalDocumentId = SQLDataReader.GetOrdinal("OriginalDocumentId")
                _OriginalDocumentVersionId = SQLDataReader.GetOrdinal("OriginalDocumentVersionId")
            End Sub
            Public ReadOnly Property AgendaAnnotatedDocumentId() As Integer
                Get
                    Return GetInteger(_AgendaAnnotatedDocumentId)
                End Get
            End Property
            Private _AgendaAnnotatedDocumentId As Integer
            Public ReadOnly Property UserId() As Integer
                Get
                    Return GetInteger(_UserId)
                End Get
            End Property
            Private _UserId As Integer
            Public ReadOnly Property DocumentId() As Integer
                Get
                    Return GetInteger(_DocumentId)
                End Get
            End Property
            Private _DocumentId As Integer
            Public ReadOnly Property OriginalDocumentId() As Integer
                Get
                    Return GetInteger(_OriginalDocumentId)
                End Get
            End Property
            Private _OriginalDocumentId As Integer
            Public ReadOnly Property OriginalDocumentVersionId() As Integer
                Get
                    Return GetInteger(_OriginalDocumentVersionId)
                End Get
            End Property
            Private _OriginalDocumentVersionId As Integer
            Private _OriginalDocumentVersionString As Integer
            Private _Sorting As Integer
        End Class

#End Region

    End Class
End Namespace
