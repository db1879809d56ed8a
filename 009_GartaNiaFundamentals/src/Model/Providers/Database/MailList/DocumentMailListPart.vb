' Reads and writes the links between a document and the parts of its mail list through SQL Server
' stored procedures, using the connection string that DatabaseProvider exposes. Delete and Save
' each open a connection, run one non-query procedure and close it in Finally. The two load
' methods share one pattern. A private _DR helper opens a connection and returns a reader bound to
' it by CloseConnection. A nested wrapper class maps column names to ordinals and typed getters,
' and an overloaded FillProperties copies each row into a new model object added to the returned
' list.
Imports GartaNia.Fundamentals.Enums
Imports GartaNiaDBExtension
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.MailList
    ''' <summary>
    ''' Database implementation of the DocumentMailListPart provider; each operation creates its own
    ''' SqlConnection, so no connection or reader is shared between calls.
    ''' </summary>
    Public Class DocumentMailListPart
        Inherits Providers.MailList.DocumentMailListPart

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base class's Provider to the database Provider type to reach ConnectionString;
        ''' CType throws InvalidCastException if the provider held by the base is of another type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#Region "Delete"
        ''' <summary>
        ''' Removes the link identified by four values together: document, part type, part table and
        ''' part record. The enum arguments go to the procedure as their underlying Integer values,
        ''' so the stored numbers must match the enum members.
        ''' </summary>
        Public Overrides Sub Delete(ByVal documentId As Integer, ByVal partMailListType As PartMailListType, ByVal partTableId As TableId, ByVal partRecordId As Integer)
            Dim sqlDBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlDBCommand As New SqlCommand("DocumentMailListPart_Delete", sqlDBConnection)

            ' The connection is closed in Finally whether adding parameters, opening or executing
            ' throws; any exception from the procedure still reaches the caller.
            Try
                sqlDBCommand.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
                sqlDBCommand.Parameters.Add("@PartMailListType", SqlDbType.Int).Value = partMailListType
                sqlDBCommand.Parameters.Add("@PartTableId", SqlDbType.Int).Value = partTableId
                sqlDBCommand.Parameters.Add("@PartRecordId", SqlDbType.Int).Value = partRecordId
                sqlDBCommand.CommandType = CommandType.StoredProcedure

                sqlDBConnection.Open()
                sqlDBCommand.ExecuteNonQuery()
            Finally
                sqlDBConnection.Close()
            End Try
        End Sub
#End Region

#Region "Save"
        ''' <summary>
        ''' Sends the same four key values that Delete uses, taken from the model object; what the
        ''' procedure does with a link that already exists is decided in the database, and
        ''' DisplayName is not sent.
        ''' </summary>
        Public Overrides Sub Save(ByVal documentMailListPart As Model.MailList.DocumentMailListPart)
            Dim sqlDBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlDBCommand As SqlCommand = New SqlCommand("DocumentMailListPart_Save", sqlDBConnection)
            With sqlDBCommand.Parameters
                .Add("@DocumentId", SqlDbType.Int).Value = documentMailListPart.DocumentId
                .Add("@PartMailListType", SqlDbType.Int).Value = documentMailListPart.PartMailListType
                .Add("@PartTableId", SqlDbType.Int).Value = documentMailListPart.PartTableId
                .Add("@PartRecordId", SqlDbType.Int).Value = documentMailListPart.PartRecordId
            End With
            sqlDBCommand.CommandType = CommandType.StoredProcedure

            Try
                sqlDBConnection.Open()
                sqlDBCommand.ExecuteNonQuery()
            Finally
                sqlDBConnection.Close()
                sqlDBConnection.Dispose()
            End Try
        End Sub
#End Region

#Region "LoadByDocumentId"
        ''' <summary>
        ''' Builds one model object per row the procedure returns for the document, in the order
        ''' returned; a document with no rows yields an empty list, never Nothing.
        ''' </summary>
        Public Overrides Function LoadByDocumentId(ByVal documentId As Integer) As GartaNiaObjectList(Of Model.MailList.DocumentMailListPart)
            Dim objectList As New GartaNiaObjectList(Of Model.MailList.DocumentMailListPart)

            Dim dataReader As DocumentMailListPartLoadByDocumentId = Nothing
            Try
                ' The _DR helper opens the connection before this wrapper is created; if the
                ' helper throws, dataReader stays Nothing and the Finally skips Close.
                dataReader = New DocumentMailListPartLoadByDocumentId(DocumentMailListPartLoadByDocumentId_DR(documentId))
                While dataReader.Read
                    Dim mailListPart As New Model.MailList.DocumentMailListPart(DatabaseProvider)
                    FillProperties(mailListPart, dataReader)

                    objectList.Add(mailListPart)
                End While
            Finally
                ' The reader was opened with CloseConnection, so its connection stays open until
                ' the reader is closed; this Finally is where that happens, also when Read or
                ' FillProperties throws.
                If dataReader IsNot Nothing Then dataReader.Close()
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' Copies the current row into the model. The two integer columns become enums by CType,
        ''' which does not check range, so a stored value of 7 is kept as PartMailListType 7 even if
        ''' no member has that value.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.MailList.DocumentMailListPart, ByVal dr As DocumentMailListPartLoadByDocumentId)
            ObjectData.DocumentId = dr.DocumentId
            ObjectData.PartMailListType = CType(dr.PartMailListType, PartMailListType)
            ObjectData.PartTableId = CType(dr.PartTableId, TableId)
            ObjectData.PartRecordId = dr.PartRecordId
            ObjectData.DisplayName = dr.DisplayName
        End Sub

        ''' <summary>
        ''' Opens the connection here and returns the live reader; CommandBehavior.CloseConnection
        ''' makes closing that reader also close this connection, so from here on the caller owns
        ''' both.
        ''' </summary>
        Private Function DocumentMailListPartLoadByDocumentId_DR(ByVal documentId As Integer) As SqlDataReader
            Dim sqlDBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlDBCommand As New SqlCommand("DocumentMailListPart_LoadByDocumentId", sqlDBConnection)
            sqlDBCommand.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
            sqlDBCommand.CommandType = CommandType.StoredProcedure
            sqlDBConnection.Open()

            Return sqlDBCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed view over the LoadByDocumentId result set: the base class receives the
        ''' SqlDataReader, and GetOrdinal stores each column's position by name so the getters below
        ''' can read by index.
        ''' </summary>
        Private Class DocumentMailListPartLoadByDocumentId
            Inherits Provider.StoredProcedureWrapperBase
            ' include each value returned
            Private _DocumentId As Integer
            Private _PartMailListType As Integer
            Private _PartTableId As Integer
            Private _PartRecordId As Integer
            Private _Title As Integer
            Private _Created As Integer
            Private _Number As Integer
            Private _DocumentTypeName As Integer
            Private _DisplayName As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Positions are looked up by name, so every column listed here must be present in the
            ''' procedure's result set, not only the five that FillProperties copies.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' return value for each column
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _PartMailListType = GartaNiaDB.SQLDataReader.GetOrdinal("PartMailListType")
                _PartTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PartTableId")
                _PartRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PartRecordId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _DocumentTypeName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeName")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
            End Sub

            ''' <summary>
            ''' The getters read the current row, so their values only mean something after Read has
            ''' returned True.
            ''' </summary>
            Public ReadOnly Property DocumentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property
            Public ReadOnly Property PartMailListType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartMailListType)
                End Get
            End Property
            Public ReadOnly Property PartTableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartTableId)
                End Get
            End Property
            Public ReadOnly Property PartRecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartRecordId)
                End Get
            End Property
            Public ReadOnly Property Title() As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property
            Public ReadOnly Property Created() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property Number() As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property
            Public ReadOnly Property DocumentTypeName() As String
                Get
                    Return GartaNiaDB.GetString(_DocumentTypeName)
                End Get
            End Property
            Public ReadOnly Property DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property
        End Class
#End Region

#Region "LoadDailyMailByDocumentId"
        ''' <summary>
        ''' Follows the same flow as LoadByDocumentId but calls
        ''' DocumentMailListPart_LoadDailyMailByDocumentId and uses a narrower wrapper; the
        ''' FillProperties overload is chosen by the wrapper type passed.
        ''' </summary>
        Public Overrides Function LoadDailyMailByDocumentId(ByVal documentId As Integer) As GartaNiaObjectList(Of Model.MailList.DocumentMailListPart)
            Dim objectList As New GartaNiaObjectList(Of Model.MailList.DocumentMailListPart)

            Dim dataReader As LoadDailyMailParts = Nothing
            Try
                dataReader = New LoadDailyMailParts(LoadDailyMailParts_DR(documentId))
                While dataReader.Read
                    Dim mailListPart As New Model.MailList.DocumentMailListPart(DatabaseProvider)
                    FillProperties(mailListPart, dataReader)

                    objectList.Add(mailListPart)
                End While
            Finally
                If dataReader IsNot Nothing Then dataReader.Close()
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' Overload for the daily-mail wrapper; it copies the same five values and applies the same
        ''' unchecked enum casts as the other FillProperties.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.MailList.DocumentMailListPart, ByVal dr As LoadDailyMailParts)
            objectData.DocumentId = dr.DocumentId
            objectData.PartMailListType = CType(dr.PartMailListType, PartMailListType)
            objectData.PartTableId = CType(dr.PartTableId, TableId)
            objectData.PartRecordId = dr.PartRecordId
            objectData.DisplayName = dr.DisplayName
        End Sub

        ''' <summary>
        ''' Same contract as DocumentMailListPartLoadByDocumentId_DR: the returned reader owns the
        ''' opened connection through CloseConnection.
        ''' </summary>
        Private Function LoadDailyMailParts_DR(ByVal documentId As Integer) As SqlDataReader
            Dim sqlDBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlDBCommand As New SqlCommand("DocumentMailListPart_LoadDailyMailByDocumentId", sqlDBConnection)
            sqlDBCommand.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
            sqlDBCommand.CommandType = CommandType.StoredProcedure
            sqlDBConnection.Open()

            Return sqlDBCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Wrapper for the daily-mail result set, which needs only the five columns that
        ''' FillProperties copies.
        ''' </summary>
        Private Class LoadDailyMailParts
            Inherits Provider.StoredProcedureWrapperBase
            Private _DocumentId As Integer
            Private _PartMailListType As Integer
            Private _PartTableId As Integer
            Private _PartRecordId As Integer
            Private _DisplayName As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' All five column names must exist in the daily-mail result set, since their positions
            ''' are looked up by name.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _PartMailListType = GartaNiaDB.SQLDataReader.GetOrdinal("PartMailListType")
                _PartTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PartTableId")
                _PartRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PartRecordId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
            End Sub

            Public ReadOnly Property DocumentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property
            Public ReadOnly Property PartMailListType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartMailListType)
                End Get
            End Property
            Public ReadOnly Property PartTableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartTableId)
                End Get
            End Property
            Public ReadOnly Property PartRecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartRecordId)
                End Get
            End Property
            Public ReadOnly Property DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property
        End Class
#End Region

    End Class
End Namespace
