' Reads and writes agenda attachment rows in SQL Server through stored procedures, as the
' database-backed implementation of the agenda attachment provider. Each public method opens its
' own connection from the provider's connection string and closes it before returning, so no
' connection or transaction is shared between calls. Loads go in three steps: a private _DR
' function runs the procedure and returns a reader that closes its connection when the reader
' closes. A private nested wrapper then maps column names to ordinals and exposes typed row
' values, and a FillProperties overload copies those values onto a new model object. Writes set
' typed parameters, run the procedure without reading rows, and take any result from the
' procedure's return value.
Imports SqlClient = Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Agenda
Imports GartaNia.Fundamentals.Model.Providers.Database

Namespace Model.Providers.Database.Agenda
''' <summary>
''' Every model object this class creates is given the same database provider this instance was
''' built with, so loaded attachments keep a reference back to it.
''' </summary>
Public Class AgendaAttachment
    Inherits Fundamentals.Model.Providers.Agenda.AgendaAttachment

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Narrows the base class's Provider to the database Provider so that ConnectionString and
    ''' CurrentUser can be reached; the cast throws InvalidCastException if this instance was built
    ''' with a provider of another type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return CType(Me.Provider, Provider)
        End Get
    End Property

#Region " Save "

    ''' <summary>
    ''' Forwards the model's fields to AgendaAttachment_Save and returns the integer the procedure
    ''' RETURNs. Whether a row is inserted or updated, and what that number means, is decided inside
    ''' the procedure, not here.
    ''' </summary>
    Public Overrides Function Save(agendaAttachment As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment) As Integer
        Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cmd As New SqlClient.SqlCommand("AgendaAttachment_Save", conn)
        Try
            With cmd.Parameters
                .Add("@AgendaAttachmentId", SqlDbType.Int).Value = agendaAttachment.AgendaAttachmentId
                .Add("@AgendaItemId", SqlDbType.Int).Value = agendaAttachment.AgendaItemId
                .Add("@DocumentId", SqlDbType.Int).Value = agendaAttachment.DocumentId
                .Add("@OriginalDocumentId", SqlDbType.Int).Value = agendaAttachment.OriginalDocumentId
                .Add("@OriginalDocumentVersionId", SqlDbType.Int).Value = agendaAttachment.OriginalDocumentVersionId
                ' The version string goes out as NVarChar sized 30, and SqlClient sends at most
                ' that many characters for a variable-length parameter.
                .Add("@OriginalDocumentVersionString", SqlDbType.NVarChar, 30).Value = agendaAttachment.OriginalDocumentVersionString

                .Add("@Sorting", SqlDbType.Int).Value = agendaAttachment.Sorting
                .Add("@InternalPublish", SqlDbType.Bit).Value = agendaAttachment.InternalPublish
                .Add("@ExternalPublish", SqlDbType.Bit).Value = agendaAttachment.ExternalPublish

                ' A ReturnValue parameter captures the procedure's RETURN statement and is filled
                ' only when ExecuteNonQuery completes, which is why it is read after that call.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            cmd.ExecuteNonQuery()

            ' Returning from inside Try still runs the Finally block, so the connection is closed
            ' after the value has been read.
            Return CType(cmd.Parameters("@ReturnId").Value, Integer)
        Catch ex As Exception
            ' Any failure, including a SqlException, reaches the caller as a plain Exception with
            ' the same message and the original kept as InnerException. Callers that need SQL
            ' error details must look there.
            Throw New Exception(ex.Message, ex)
        Finally
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try
    End Function

#End Region

#Region " Delete "

    ''' <summary>
    ''' Deletes through AgendaAttachment_DeleteById and also passes the provider's current user id,
    ''' which is read before the connection opens. Exceptions propagate with their original type,
    ''' unlike Save and SaveSorting.
    ''' </summary>
    Public Overrides Sub Delete(agendaAttachmentId As Integer)
        Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cmd As New SqlClient.SqlCommand("AgendaAttachment_DeleteById", conn)
        cmd.Parameters.Add("@AgendaAttachmentId", SqlDbType.Int).Value = agendaAttachmentId
        cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.CurrentUser.UserId
        cmd.CommandType = CommandType.StoredProcedure
        Try
            conn.Open()
            cmd.ExecuteNonQuery()
        Finally
            ' Close runs whether or not ExecuteNonQuery succeeds.
            conn.Close()
        End Try
    End Sub

    Public Overrides Sub DeleteEntirely(agendaAttachmentId As Integer)

    End Sub

#End Region

#Region " SaveSorting "

    ''' <summary>
    ''' Updates only the sort position of one attachment through AgendaAttachment_SaveSorting,
    ''' wrapping failures the same way Save does.
    ''' </summary>
    Public Overrides Sub SaveSorting(agendaAttachmentId As Integer, sorting As Integer)
        Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cmd As New SqlClient.SqlCommand("AgendaAttachment_SaveSorting", conn)
        Try
            With cmd.Parameters
                .Add("@AgendaAttachmentId", SqlDbType.Int).Value = agendaAttachmentId
                .Add("@Sorting", SqlDbType.Int).Value = sorting
            End With
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Applies a whole ordering in which each key is the sort position and each value the
    ''' attachment id. For {1: 42, 2: 0, 3: 17} it calls SaveSorting(42, 1) and SaveSorting(17, 3)
    ''' and skips the zero id. Each call opens its own connection with no surrounding transaction,
    ''' so if one fails, earlier positions stay saved and later ones are not attempted. A Nothing or
    ''' empty dictionary does nothing.
    ''' </summary>
    Public Overrides Sub SaveSortingList(sortingList As GartaNiaDictionary(Of Integer, Integer))
        If sortingList IsNot Nothing AndAlso sortingList.Count > 0 Then
            For Each key As Integer In sortingList.Keys
                Dim agendaAttachmentId As Integer = sortingList.Item(key)
                ' Ids of zero or below are skipped, so placeholder entries touch no row.
                If agendaAttachmentId > 0 Then
                    Me.SaveSorting(agendaAttachmentId, key)
                End If
            Next
        End If
    End Sub

#End Region

#Region " LoadById "

    ''' <summary>
    ''' Returns Nothing when the procedure yields no row, because ObjectData is only assigned inside
    ''' the If; if several rows come back, only the first is used.
    ''' </summary>
    Public Overrides Function LoadById(agendaAttachmentId As Integer) As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment
        Dim ObjectData As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment
        Dim dr As AgendaAttachmentLoadById
        Try
            ' The reader from AgendaAttachmentLoadById_DR closes its connection only when the
            ' reader itself is closed, which is why dr is closed in Finally even if FillProperties
            ' throws.
            dr = New AgendaAttachmentLoadById(Me.AgendaAttachmentLoadById_DR(agendaAttachmentId))
            If dr.Read() Then
                ObjectData = New GartaNia.Fundamentals.Model.Agenda.AgendaAttachment(Me.DatabaseProvider)
                Me.FillProperties(ObjectData, dr)
            End If
        Finally
            ' dr is still Nothing if the _DR call or the wrapper constructor throws, and the check
            ' keeps that original exception from being replaced by a NullReferenceException.
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return ObjectData
    End Function

    ''' <summary>
    ''' Typed view over the reader from AgendaAttachment_LoadById. GetOrdinal resolves each column's
    ''' position by name, and the properties read the current row at those positions. The Integer
    ''' fields hold ordinals, not values, which is why even the string and boolean columns are
    ''' declared As Integer. A column missing from the result makes SqlDataReader.GetOrdinal throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Class AgendaAttachmentLoadById
        Inherits Provider.StoredProcedureWrapperBase

        Private _AgendaAttachmentId As Integer
        Private _AgendaItemId As Integer
        Private _DocumentId As Integer
        Private _OriginalDocumentId As Integer
        Private _OriginalDocumentVersionId As Integer
        Private _OriginalDocumentVersionString As Integer
        Private _Sorting As Integer
        Private _InternalPublish As Integer
        Private _ExternalPublish As Integer

        Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _AgendaAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaAttachmentId")
            _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
            _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
            _OriginalDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentId")
            _OriginalDocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentVersionId")
            _OriginalDocumentVersionString = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentVersionString")
            _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
            _InternalPublish = GartaNiaDB.SQLDataReader.GetOrdinal("InternalPublish")
            _ExternalPublish = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublish")
        End Sub

        ''' <summary>
        ''' Each property reads the row the reader currently sits on, so it gives row data only
        ''' after Read has returned True.
        ''' </summary>
        Public ReadOnly Property AgendaAttachmentId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_AgendaAttachmentId)
            End Get
        End Property

        Public ReadOnly Property AgendaItemId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_AgendaItemId)
            End Get
        End Property

        Public ReadOnly Property DocumentId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentId)
            End Get
        End Property

        Public ReadOnly Property OriginalDocumentId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_OriginalDocumentId)
            End Get
        End Property

        Public ReadOnly Property OriginalDocumentVersionId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_OriginalDocumentVersionId)
            End Get
        End Property

        Public ReadOnly Property OriginalDocumentVersionString() As String
            Get
                Return GartaNiaDB.GetString(_OriginalDocumentVersionString)
            End Get
        End Property

        Public ReadOnly Property Sorting() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Sorting)
            End Get
        End Property

        Public ReadOnly Property InternalPublish() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_InternalPublish)
            End Get
        End Property

        Public ReadOnly Property ExternalPublish() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ExternalPublish)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Overload picked by the LoadById wrapper type. It copies only the columns that procedure
    ''' returns, so DocumentTitle, Extension, DocumentType, OutlookItemKind and
    ''' CurrentDocumentVersionString keep whatever values the new object starts with.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment, dr As AgendaAttachmentLoadById)
        ObjectData.AgendaAttachmentId = dr.AgendaAttachmentId
        ObjectData.AgendaItemId = dr.AgendaItemId
        ObjectData.DocumentId = dr.DocumentId
        ObjectData.OriginalDocumentId = dr.OriginalDocumentId
        ObjectData.OriginalDocumentVersionId = dr.OriginalDocumentVersionId
        ObjectData.OriginalDocumentVersionString = dr.OriginalDocumentVersionString

        ObjectData.Sorting = dr.Sorting
        ObjectData.InternalPublish = dr.InternalPublish
        ObjectData.ExternalPublish = dr.ExternalPublish
    End Sub

    ''' <summary>
    ''' The connection is opened before Try, so a failed Open propagates with nothing to close. Once
    ''' ExecuteReader succeeds, CloseConnection hands the connection's lifetime to the reader; only
    ''' when ExecuteReader itself throws is the connection closed here before rethrowing.
    ''' </summary>
    Private Function AgendaAttachmentLoadById_DR(agendaAttachmentId As Integer) As SqlClient.SqlDataReader
        Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cmd As New SqlClient.SqlCommand("AgendaAttachment_LoadById", conn)
        cmd.Parameters.Add("@AgendaAttachmentId", SqlDbType.Int).Value = agendaAttachmentId
        cmd.CommandType = CommandType.StoredProcedure
        conn.Open()
        Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            conn.Close()
            Throw
        End Try
    End Function

#End Region

#Region " LoadByAgendaItemId "

    ''' <summary>
    ''' Returns every attachment row the procedure yields for the agenda item, in the order the
    ''' procedure returns them; an item with no attachments gives an empty list rather than Nothing.
    ''' </summary>
    Public Overrides Function LoadByAgendaItemId(agendaItemId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment)

        Dim objects As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment)
        Dim dr As AgendaAttachment_LoadByAgendaItemId
        Try
            dr = New AgendaAttachment_LoadByAgendaItemId(Me.AgendaAttachment_LoadByAgendaItemId_DR(agendaItemId))
            While dr.Read()
                Dim ObjectData As New GartaNia.Fundamentals.Model.Agenda.AgendaAttachment(Me.DatabaseProvider)
                Me.FillProperties(ObjectData, dr)
                objects.Add(ObjectData)
            End While

        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return objects

    End Function

    ''' <summary>
    ''' Same ordinal pattern as AgendaAttachmentLoadById, widened with the document title,
    ''' extension, type, item kind and current major and minor version columns that this procedure's
    ''' result also carries. The two wrappers are separate, so a column change has to be made in
    ''' each.
    ''' </summary>
    Private Class AgendaAttachment_LoadByAgendaItemId
        Inherits Provider.StoredProcedureWrapperBase

        Private _AgendaAttachmentId As Integer
        Private _AgendaItemId As Integer
        Private _DocumentId As Integer
        Private _OriginalDocumentId As Integer
        Private _OriginalDocumentVersionId As Integer
        Private _OriginalDocumentVersionString As Integer
        Private _Sorting As Integer
        Private _InternalPublish As Integer
        Private _ExternalPublish As Integer
        Private _DocumentTitle As Integer
        Private _Extension As Integer
        Private _DocumentType As Integer
        Private _OutlookItemKind As Integer
        Private _CurrentDocumentVersion_MajorVersion As Integer
        Private _CurrentDocumentVersion_MinorVersion As Integer

        Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _AgendaAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaAttachmentId")
            _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
            _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
            _OriginalDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentId")
            _OriginalDocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentVersionId")
            _OriginalDocumentVersionString = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalDocumentVersionString")
            _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
            _InternalPublish = GartaNiaDB.SQLDataReader.GetOrdinal("InternalPublish")
            _ExternalPublish = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublish")
            _DocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTitle")
            _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
            _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
            _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
            _CurrentDocumentVersion_MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("CurrentDocumentVersion_MajorVersion")
            _CurrentDocumentVersion_MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("CurrentDocumentVersion_MinorVersion")
        End Sub

        Public ReadOnly Property AgendaAttachmentId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_AgendaAttachmentId)
            End Get
        End Property

        Public ReadOnly Property AgendaItemId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_AgendaItemId)
            End Get
        End Property

        Public ReadOnly Property DocumentId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentId)
            End Get
        End Property

        Public ReadOnly Property OriginalDocumentId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_OriginalDocumentId)
            End Get
        End Property

        Public ReadOnly Property OriginalDocumentVersionId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_OriginalDocumentVersionId)
            End Get
        End Property

        Public ReadOnly Property OriginalDocumentVersionString() As String
            Get
                Return GartaNiaDB.GetString(_OriginalDocumentVersionString)
            End Get
        End Property

        Public ReadOnly Property Sorting() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Sorting)
            End Get
        End Property

        Public ReadOnly Property InternalPublish() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_InternalPublish)
            End Get
        End Property

        Public ReadOnly Property ExternalPublish() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ExternalPublish)
            End Get
        End Property

        Public ReadOnly Property DocumentTitle() As String
            Get
                Return GartaNiaDB.GetString(_DocumentTitle)
            End Get
        End Property

        Public ReadOnly Property Extension() As String
            Get
                Return GartaNiaDB.GetString(_Extension)
            End Get
        End Property

        Public ReadOnly Property DocumentType() As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentType)
            End Get
        End Property

        Public ReadOnly Property OutlookItemKind() As Integer
            Get
                Return GartaNiaDB.GetInteger(_OutlookItemKind)
            End Get
        End Property

        Public ReadOnly Property CurrentDocumentVersion_MajorVersion() As Integer
            Get
                Return GartaNiaDB.GetInteger(_CurrentDocumentVersion_MajorVersion)
            End Get
        End Property

        Public ReadOnly Property CurrentDocumentVersion_MinorVersion() As Integer
            Get
                Return GartaNiaDB.GetInteger(_CurrentDocumentVersion_MinorVersion)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Overload for the per-item load; unlike the single-row overload, it also fills the document
    ''' details and the current version text.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment, dr As AgendaAttachment_LoadByAgendaItemId)
        ObjectData.AgendaAttachmentId = dr.AgendaAttachmentId
        ObjectData.AgendaItemId = dr.AgendaItemId
        ObjectData.DocumentId = dr.DocumentId
        ObjectData.Extension = dr.Extension
        ' CType to the enum does not check that the stored number is a defined member, so an
        ' unknown value is kept as is.
        ObjectData.DocumentType = CType(dr.DocumentType, GartaNia.Fundamentals.Enums.DocumentType)
        ObjectData.OutlookItemKind = CType(dr.OutlookItemKind, GartaNia.Fundamentals.Enums.OutlookItemKind)

        ObjectData.OriginalDocumentId = dr.OriginalDocumentId
        ObjectData.OriginalDocumentVersionId = dr.OriginalDocumentVersionId
        ObjectData.DocumentTitle = dr.DocumentTitle
        ObjectData.OriginalDocumentVersionString = dr.OriginalDocumentVersionString
        ' Builds the current version text from two integer columns; for example, major 3 and minor
        ' 12 give "3.12", with & converting each number to a string.
        ObjectData.CurrentDocumentVersionString = dr.CurrentDocumentVersion_MajorVersion & "." & dr.CurrentDocumentVersion_MinorVersion

        ObjectData.Sorting = dr.Sorting
        ObjectData.InternalPublish = dr.InternalPublish
        ObjectData.ExternalPublish = dr.ExternalPublish
    End Sub

    ''' <summary>
    ''' Same connection-ownership pattern as AgendaAttachmentLoadById_DR, keyed by agenda item id
    ''' instead of attachment id.
    ''' </summary>
    Private Function AgendaAttachment_LoadByAgendaItemId_DR(agendaItemId As Integer) As SqlClient.SqlDataReader
        Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cmd As New SqlClient.SqlCommand("AgendaAttachment_LoadByAgendaItemId", conn)
        cmd.Parameters.Add("@AgendaItemId", SqlDbType.Int).Value = agendaItemId
        cmd.CommandType = CommandType.StoredProcedure
        conn.Open()
        Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            conn.Close()
            Throw
        End Try
    End Function

#End Region

    Public Overrides Sub UpdateAttachments(agendaItemId As Integer, addedAttachments As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment), deletedAttachments As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment), editedAttachments As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment), updatedAttachments As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment), sortingList As GartaNiaDictionary(Of Integer, Integer))

    End Sub

    Public Overrides Function UpdateAttachmentToTheLatestVersion(agendaAttachmentId As Integer) As String
        Return String.Empty
    End Function

    Public Overrides Function CreateAttachment(addedAttachment As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment, agendaItemId As Integer) As String
        Return String.Empty
    End Function

    Public Overrides Function SaveTitle(attachment As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment) As String
        Return String.Empty
    End Function

End Class
End Namespace
