' Loads the activity list for one id through a stored procedure and turns each row into an
' Activity model object. LoadActivitiesByFiletId asks LoadActivitiesByFileId_DR for an open reader
' and wraps it in the nested ActivityLoadByEventDocument. FillProperties copies each row of the
' first result set into the list. The method then moves to a second result set and stamps its
' record count on every loaded item. The connection is opened in the helper but released only when
' the reader is closed, so the caller owns that close.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Workflow

Namespace Model.Providers.Database.Activity
Public Class Activity
    Inherits GartaNia.Fundamentals.Model.Providers.Activity.Activity

    Public Sub New(ByVal provider As Provider)
        MyBase.new(provider)
    End Sub

    ''' <summary>
    ''' Exposes the inherited Provider through the Provider type that supplies ConnectionString and
    ''' CurrentUser for the query.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return Me.Provider
        End Get
    End Property

    '------------------------------------------------------------------

    Public Overrides Function LoadActivitiesByFiletId(ByVal documentId As Integer, ByVal Optional selectDocuments As Boolean = True, ByVal Optional selectNotes As Boolean = True, ByVal Optional selectConversations As Boolean = True, ByVal Optional selectDocumentShortcut As Boolean = True, ByVal Optional selectDocumentIngoings As Boolean = True, ByVal Optional selectDocumentOutgoings As Boolean = True, ByVal Optional selectDocumentInternals As Boolean = True, ByVal Optional selectDocumentWorkingDocument As Boolean = True, ByVal Optional selectDocumentNone As Boolean = True, ByVal Optional maxRecordsToGet As Integer = 50) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Activity)

        ' When the first result set has no rows, the list comes back empty rather than Nothing.
        Dim retList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Activity)
        ' Declared outside the Try so Finally can see it. It stays Nothing if getting the reader
        ' throws, and in that case the helper has already disposed the connection.
        Dim dr As ActivityLoadByEventDocument = Nothing
        Try
            Dim reader As SqlDataReader = LoadActivitiesByFileId_DR(documentId, selectDocuments, selectNotes, selectConversations, selectDocumentShortcut,
                                                                    selectDocumentIngoings, selectDocumentOutgoings, selectDocumentInternals, selectDocumentWorkingDocument, selectDocumentNone, maxRecordsToGet)
            dr = New ActivityLoadByEventDocument(reader)
            While dr.Read
                Dim obj As New GartaNia.Fundamentals.Model.Activity
                FillProperties(obj, dr)
                retList.Add(obj)
            End While

            'Get the next result which contains the total number of records.
            reader.NextResult()
            ' The count row arrives after all activity rows, so it can be applied only once the
            ' list is complete. For example, 50 rows read with a count of 230 give all 50 items
            ' FullRecordsCount = 230. If several count rows came back, the last one would win. If
            ' the set has no rows, items keep their default count.
            While reader.Read
                ' System.Convert.ToInt32 throws on DBNull, so the procedure must return a value here.
                Dim totalCount As Integer = System.Convert.ToInt32(reader("FullRecordsCount"))
                For Each item As GartaNia.Fundamentals.Model.Activity In retList
                    item.FullRecordsCount = totalCount
                Next
            End While

        Finally
            ' Runs on success and on failure alike, because the helper's connection is released
            ' only when its reader is closed.
            If dr IsNot Nothing Then dr.Close()
        End Try
        Return retList
    End Function


    ''' <summary>
    ''' Copies the eight mapped columns of the current row onto the Activity. FullRecordsCount is
    ''' set afterwards from the second result set, not here.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Activity, ByVal dr As ActivityLoadByEventDocument)
        objectData.ActivityId = dr.ActivityId
        objectData.ActivityTypeInstance = dr.ActivityTypeInstance
        objectData.EventDate = dr.EventDate
        objectData.EventId = dr.EventId
        objectData.EventTypeId = dr.EventTypeId
        objectData.Title = dr.Title
        objectData.UserName = dr.UserName
        objectData.ExtraData = dr.ExtraData
    End Sub

    ''' <summary>
    ''' The caller must close the returned reader, because once it is returned that is the only
    ''' thing that closes the connection opened here.
    ''' </summary>
    Private Function LoadActivitiesByFileId_DR(ByVal fileId As Integer, ByVal selectDocuments As Boolean, ByVal selectNotes As Boolean, ByVal selectConversations As Boolean, ByVal selectDocumentShortcut As Boolean, ByVal selectDocumentIngoings As Boolean, ByVal selectDocumentOutgoings As Boolean, ByVal selectDocumentInternals As Boolean, ByVal selectDocumentWorkingDocument As Boolean, ByVal selectDocumentNone As Boolean, maxRecordsToGet As Integer) As SqlDataReader
        Dim conn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        ' The id received as fileId is passed to the procedure as @CaseId.
        Dim cmd As New SqlCommand("Document_LoadActivitiesByCaseId", conn)
        ' Every call also sends the current user's id, so CurrentUser must be set on the provider
        ' before this runs.
        cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.CurrentUser.UserId
        cmd.Parameters.Add("@CaseId", SqlDbType.Int).Value = fileId
        ' The nine flags from the public method pass through unchanged as bits, with True sent as
        ' 1 and False as 0.
        cmd.Parameters.Add("@SelectDocuments", SqlDbType.Bit).Value = selectDocuments
        cmd.Parameters.Add("@SelectNotes", SqlDbType.Bit).Value = selectNotes
        cmd.Parameters.Add("@SelectConversations", SqlDbType.Bit).Value = selectConversations
        cmd.Parameters.Add("@SelectDocumentShortcut", SqlDbType.Bit).Value = selectDocumentShortcut
        cmd.Parameters.Add("@SelectDocumentIngoings", SqlDbType.Bit).Value = selectDocumentIngoings
        cmd.Parameters.Add("@SelectDocumentOutgoings", SqlDbType.Bit).Value = selectDocumentOutgoings
        cmd.Parameters.Add("@SelectDocumentInternals", SqlDbType.Bit).Value = selectDocumentInternals
        cmd.Parameters.Add("@SelectDocumentWorkingDocument", SqlDbType.Bit).Value = selectDocumentWorkingDocument
        cmd.Parameters.Add("@SelectDocumentNone", SqlDbType.Bit).Value = selectDocumentNone
        ' Caps the number of activity rows, 50 by default from the public method.
        cmd.Parameters.Add("@NumberOfEntry", SqlDbType.Int).Value = maxRecordsToGet

        ' Must be set before ExecuteReader so the name is run as a stored procedure with these
        ' parameters bound to it.
        cmd.CommandType = CommandType.StoredProcedure
        conn.Open()
        Try
            ' CloseConnection ties the connection's lifetime to the reader, so closing the reader
            ' closes the connection.
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            conn.Dispose()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Wraps the reader of the activity query. GetOrdinal records each column position by name, and
    ''' the read-only properties return typed values at those positions.
    ''' </summary>
    Private Class ActivityLoadByEventDocument
        Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase
        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub
        ' Define ordinals

        Public Property _ActivityId As Integer
        Public Property _EventId As Integer
        Public Property _ActivityTypeInstance As Integer
        Public Property _EventTypeId As Integer
        Public Property _Title As Integer
        Public Property _UserName As Integer
        Public Property _ExtraData As Integer
        Public Property _EventDate As Integer
        Public Property _FullRecordsCount As Integer

        Protected Overrides Sub GetOrdinal()
            ' Assign ordinals
            _ActivityId = GartaNiaDB.SQLDataReader.GetOrdinal("ActivityId")
            _EventId = GartaNiaDB.SQLDataReader.GetOrdinal("EventId")
            ' Column names must match the procedure's result set; the value exposed as
            ' ActivityTypeInstance comes from the column ActivityTypeId.
            _ActivityTypeInstance = GartaNiaDB.SQLDataReader.GetOrdinal("ActivityTypeId")
            _EventTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EventTypeId")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
            _ExtraData = GartaNiaDB.SQLDataReader.GetOrdinal("ExtraData")
            _EventDate = GartaNiaDB.SQLDataReader.GetOrdinal("EventDate")
        End Sub

        Public ReadOnly Property ActivityId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ActivityId)
            End Get
        End Property

        Public ReadOnly Property EventId As Integer
            Get
                Return GartaNiaDB.GetInteger(_EventId)
            End Get
        End Property

        Public ReadOnly Property ActivityTypeInstance As Model.Designer.Activity.ActivityType
            Get
                ' CType to an enum does not check the value, so an id with no matching
                ' ActivityType member passes through as a bare number.
                Return CType(GartaNiaDB.GetInteger(_ActivityTypeInstance), GartaNia.Fundamentals.Model.Designer.Activity.ActivityType)
            End Get
        End Property

        Public ReadOnly Property EventTypeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_EventTypeId)
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property

        Public ReadOnly Property UserName As String
            Get
                Return GartaNiaDB.GetString(_UserName)
            End Get
        End Property

        Public ReadOnly Property ExtraData As String
            Get
                Return GartaNiaDB.GetString(_ExtraData)
            End Get
        End Property

        Public ReadOnly Property EventDate As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_EventDate)
            End Get
        End Property
    End Class




End Class
End Namespace
