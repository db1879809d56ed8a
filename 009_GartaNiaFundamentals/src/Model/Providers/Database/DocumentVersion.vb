' Reads and writes document versions in SQL Server by calling one stored procedure per operation.
' Each load method gets an open SqlDataReader from a private _DR function, which opens it with
' CommandBehavior.CloseConnection. The load wraps that reader in a nested class that finds column
' positions by name and exposes typed properties. It then passes each row to the FillProperties
' overload that matches the wrapper type, and that overload copies columns onto a model object.
' Single-row loads return Nothing when no row comes back, and list loads return an empty list. The
' write methods build a connection from the provider's connection string on every call, run
' ExecuteNonQuery and close the connection in a Finally block, and some of them read a return
' value or output parameters afterwards.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database implementation of the document version provider. Each public override maps to one
    ''' named stored procedure. The class declares no fields of its own, so every call starts from a
    ''' fresh SqlConnection built from DatabaseProvider.ConnectionString.
    ''' </summary>
    Public Class DocumentVersion
        Inherits Fundamentals.Model.Providers.DocumentVersion

        ''' <summary>
        ''' The provider is passed unchanged to the base constructor. DatabaseProvider below expects
        ''' the inherited Provider to hold this same database type.
        ''' </summary>
        Public Sub New(provider As Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Narrows the inherited Provider to Database.Provider so that ConnectionString can be
        ''' reached. The conversion is implicit, so it throws InvalidCastException at run time if
        ''' Provider holds some other provider type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return Me.Provider
            End Get
        End Property

#Region "LoadById()"
        ''' <summary>
        ''' Loads one version by its version id. Only the first row of the result is read; if the
        ''' procedure returned several rows the rest are ignored, and if it returned none the result
        ''' is Nothing. The Finally block calls Close on the wrapper whether or not reading
        ''' succeeded. The connection was handed to the reader through
        ''' CommandBehavior.CloseConnection, so it is released only when that reader is closed.
        ''' </summary>
        Public Overrides Function LoadById(id As Integer) As Fundamentals.Model.DocumentVersion
            Dim objectData As Model.DocumentVersion = Nothing
            ' Declared outside the Try so that the Finally block can see it.
            Dim dr As DocumentVersionLoadById = Nothing
            Try
                ' If the _DR call throws, dr is still Nothing at this point. That is why the
                ' Finally block tests for Nothing before calling Close.
                dr = New DocumentVersionLoadById(DocumentVersionLoadById_DR(id))
                If dr.Read() Then
                    ' The new model gets DatabaseProvider, the same provider instance this class
                    ' was constructed with.
                    objectData = New Model.DocumentVersion(DatabaseProvider)
                    ' Overload resolution chooses the FillProperties that takes
                    ' DocumentVersionLoadById, because dr is declared with that wrapper type.
                    FillProperties(objectData, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            ' Nothing here means the procedure returned no row for this id, so callers have to
            ' test for it before use.
            Return objectData
        End Function

        ''' <summary>
        ''' Copies one row of DocumentVersion_SelectSingleVersion onto the model. A version such as
        ''' 2.3 arrives as MajorVersion 2 and MinorVersion 3 in two separate integer columns and is
        ''' stored the same way on the model.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.DocumentVersion, dr As DocumentVersionLoadById)
            ObjectData.Id = dr.DocumentVersionId
            ObjectData.Guid = dr.GUID
            ObjectData.DocumentStoreId = dr.DocumentStoreId
            ObjectData.Created = dr.Created
            ' The raw creator id and name are kept on the model as well as the resolved user
            ' object two lines below.
            ObjectData.CreatedById = dr.CreatedBy
            ObjectData.CreatedByName = dr.CreatedBy_Name
            ' The creator is resolved through UserInformation.LoadById using both the numeric id
            ' and the name from the row. The display name on the next line comes from a second
            ' call with the same arguments, so any change to the lookup arguments has to be made
            ' in both lines.
            ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ' RefDocumentId in the result set is the id of the owning document, and it becomes
            ' DocumentId on the model.
            ObjectData.DocumentId = dr.RefDocumentId
            ObjectData.MajorVersion = dr.MajorVersion
            ObjectData.MinorVersion = dr.MinorVersion
            ' Active and ActiveDraft are copied as two independent flags, each taken as read.
            ObjectData.Active = dr.Active
            ObjectData.ActiveDraft = dr.ActiveDraft
            ObjectData.Path = dr.Path
            ObjectData.Description = dr.Description
            ' FileSize is read as a Long, while ImageSize and Length are carried as strings, so no
            ' numeric parsing happens on this path.
            ObjectData.FileSize = dr.FileSize
            ObjectData.ImageSize = dr.ImageSize
            ' PathToPdf and PathToPdfA are two separate stored paths. Save sends each of them back
            ' only when it is not Nothing.
            ObjectData.PathToPdf = dr.PathToPdf
            ObjectData.PathToPdfA = dr.PathToPdfA
            ObjectData.PathToH264Video = dr.PathToH264Video
            ObjectData.Length = dr.Length
            ' IsSourceH264Video is a flag of its own, separate from PathToH264Video; both are
            ' copied exactly as read.
            ObjectData.IsSourceH264Video = dr.IsSourceH264Video
            ' Among the load methods here, only this by-id load copies MD5Hash onto the model.
            ObjectData.MD5Hash = dr.MD5Hash
        End Sub

        ''' <summary>
        ''' Typed view over the reader returned by DocumentVersion_SelectSingleVersion. Each private
        ''' Integer field holds a column position, not a data value. The properties pass those
        ''' positions to the base class's typed getters, which read the reader's current row.
        ''' </summary>
        Private Class DocumentVersionLoadById
            Inherits Database.Provider.StoredProcedureWrapperBase
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Position slots, one for each column name looked up in GetOrdinal. They are
            ''' zero-based indexes into the result set.
            ''' </summary>
            Private _DocumentVersionId As Integer
            Private _RefDocumentId As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Active As Integer
            Private _ActiveDraft As Integer
            Private _Path As Integer
            Private _GUID As Integer
            Private _Description As Integer
            Private _DocumentStoreId As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _IndexErrorMessage As Integer
            Private _IndexLastError As Integer
            Private _IndexErrorCount As Integer
            Private _FileSize As Integer
            Private _HasHtmVersion As Integer
            Private _HasPdfVersion As Integer
            Private _HtmErrorMessage As Integer
            Private _ImageSize As Integer
            Private _PathToPdf As Integer
            Private _PathToPdfA As Integer
            Private _PathToH264Video As Integer
            Private _Length As Integer
            Private _IsSourceH264Video As Integer
            Private _MD5Hash As Integer

            ''' <summary>
            ''' Finds every column position by name once, so that property reads use positions
            ''' instead of repeated name lookups. SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException for a name the result set does not contain. A column
            ''' dropped from or renamed in the procedure therefore makes the whole load fail here,
            ''' not only the property that reads that column.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
                _RefDocumentId = SQLDataReader.GetOrdinal("RefDocumentId")
                _MajorVersion = SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = SQLDataReader.GetOrdinal("MinorVersion")
                _Active = SQLDataReader.GetOrdinal("Active")
                _ActiveDraft = SQLDataReader.GetOrdinal("ActiveDraft")
                _Path = SQLDataReader.GetOrdinal("Path")
                _GUID = SQLDataReader.GetOrdinal("GUID")
                _Description = SQLDataReader.GetOrdinal("Description")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _IndexErrorMessage = SQLDataReader.GetOrdinal("IndexErrorMessage")
                _IndexLastError = SQLDataReader.GetOrdinal("IndexLastError")
                _IndexErrorCount = SQLDataReader.GetOrdinal("IndexErrorCount")
                _FileSize = SQLDataReader.GetOrdinal("FileSize")
                _HasHtmVersion = SQLDataReader.GetOrdinal("HasHtmVersion")
                _HasPdfVersion = SQLDataReader.GetOrdinal("HasPdfVersion")
                _HtmErrorMessage = SQLDataReader.GetOrdinal("HtmErrorMessage")
                _ImageSize = SQLDataReader.GetOrdinal("ImageSize")
                _PathToPdf = SQLDataReader.GetOrdinal("PathToPdf")
                _PathToPdfA = SQLDataReader.GetOrdinal("PathToPdfA")
                _PathToH264Video = SQLDataReader.GetOrdinal("PathToH264Video")
                _Length = SQLDataReader.GetOrdinal("Length")
                _IsSourceH264Video = SQLDataReader.GetOrdinal("IsSourceH264Video")
                _MD5Hash = SQLDataReader.GetOrdinal("MD5Hash")
            End Sub

            ''' <summary>
            ''' Reads the current row, so the value changes after each call to Read on the reader.
            ''' </summary>
            Public ReadOnly Property DocumentVersionId As Integer
                Get
                    Return GetInteger(_DocumentVersionId)
                End Get
            End Property

            Public ReadOnly Property RefDocumentId As Integer
                Get
                    Return GetInteger(_RefDocumentId)
                End Get
            End Property

            Public ReadOnly Property MajorVersion As Integer
                Get
                    Return GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion As Integer
                Get
                    Return GetInteger(_MinorVersion)
                End Get
            End Property

            ''' <summary>
            ''' Read through GetBoolean. The field _Active is an Integer like all the others because
            ''' it holds a position, not the flag itself.
            ''' </summary>
            Public ReadOnly Property Active As Boolean
                Get
                    Return GetBoolean(_Active)
                End Get
            End Property

            Public ReadOnly Property ActiveDraft As Boolean
                Get
                    Return GetBoolean(_ActiveDraft)
                End Get
            End Property

            Public ReadOnly Property Path As String
                Get
                    Return GetString(_Path)
                End Get
            End Property

            ''' <summary>
            ''' Skips the typed getters: the raw value at the GUID position is turned into text with
            ''' ToString. The model therefore receives the identifier as a string, and Save parses
            ''' it back into a Guid.
            ''' </summary>
            Public ReadOnly Property [GUID] As String
                Get
                    Return SQLDataReader(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId As Integer
                Get
                    Return GetInteger(_DocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' Read with GetDateTime. How a database null becomes a Date is decided by that base
            ''' helper.
            ''' </summary>
            Public ReadOnly Property Created As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            ''' <summary>
            ''' The creator's numeric id. FillProperties passes it together with CreatedBy_Name to
            ''' UserInformation.LoadById.
            ''' </summary>
            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property IndexErrorMessage() As String
                Get
                    Return GetString(_IndexErrorMessage)
                End Get
            End Property

            ''' <summary>
            ''' Read with GetDateTime, the same as the Created column.
            ''' </summary>
            Public ReadOnly Property IndexLastError() As Date
                Get
                    Return GetDateTime(_IndexLastError)
                End Get
            End Property

            Public ReadOnly Property IndexErrorCount() As Integer
                Get
                    Return GetInteger(_IndexErrorCount)
                End Get
            End Property

            ''' <summary>
            ''' Read with GetLong, which matches the bigint parameter that Save sends for the same
            ''' value.
            ''' </summary>
            Public ReadOnly Property FileSize() As Long
                Get
                    Return GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property HasHtmVersion() As Boolean
                Get
                    Return GetBoolean(_HasHtmVersion)
                End Get
            End Property

            Public ReadOnly Property HasPdfVersion() As Boolean
                Get
                    Return GetBoolean(_HasPdfVersion)
                End Get
            End Property

            Public ReadOnly Property HtmErrorMessage() As String
                Get
                    Return GetString(_HtmErrorMessage)
                End Get
            End Property

            ''' <summary>
            ''' ImageSize is text, not a number, and Save writes it back as an nvarchar of size 50.
            ''' </summary>
            Public ReadOnly Property ImageSize() As String
                Get
                    Return GetString(_ImageSize)
                End Get
            End Property

            Public ReadOnly Property PathToPdf As String
                Get
                    Return GetString(_PathToPdf)
                End Get
            End Property

            Public ReadOnly Property PathToPdfA As String
                Get
                    Return GetString(_PathToPdfA)
                End Get
            End Property

            Public ReadOnly Property PathToH264Video As String
                Get
                    Return GetString(_PathToH264Video)
                End Get
            End Property

            ''' <summary>
            ''' Length is handled as a string everywhere in this class, so any unit or format it
            ''' carries stays inside the text.
            ''' </summary>
            Public ReadOnly Property Length As String
                Get
                    Return GetString(_Length)
                End Get
            End Property

            Public ReadOnly Property IsSourceH264Video As Boolean
                Get
                    Return GetBoolean(_IsSourceH264Video)
                End Get
            End Property

            Public ReadOnly Property MD5Hash As String
                Get
                    Return GetString(_MD5Hash)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Opens a connection, runs DocumentVersion_SelectSingleVersion for one version id and
        ''' returns the open reader. CommandBehavior.CloseConnection makes the reader own the
        ''' connection, so the caller must close the reader to release it. If ExecuteReader throws,
        ''' nothing owns the connection yet, so the Catch closes it before rethrowing.
        ''' </summary>
        Private Function DocumentVersionLoadById_DR(Id As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_SelectSingleVersion", conn)

            'Setup Parameters
            cmd.Parameters.Add("@DocumentVersionId", SqlDbType.Int).Value = Id
            ' StoredProcedure makes SqlClient call the procedure by name and bind
            ' @DocumentVersionId as its argument.
            cmd.CommandType = CommandType.StoredProcedure

            ' Open sits before the Try, so a failed Open throws straight to the caller and leaves
            ' no open connection to clean up.
            conn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                ' A bare Throw passes the original exception on with its stack trace unchanged.
                Throw
            End Try
        End Function
#End Region

#Region "MakeDraft()"
        ''' <summary>
        ''' Runs Document_MakeDraft with the owning document id and the version id, both taken from
        ''' the passed object, so documentVersion must already carry DocumentId and Id. The
        ''' parameters are set inside the Try, so even a Nothing argument reaches the Finally.
        ''' Calling Close on a connection that was never opened does not throw.
        ''' </summary>
        Public Overrides Sub MakeDraft(documentVersion As Model.DocumentVersion)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Document_MakeDraft", conn)

            Try
                'Setup Parameters
                cmd.Parameters.Add("@RefDocumentId", SqlDbType.Int).Value = documentVersion.DocumentId
                cmd.Parameters.Add("@DocumentVersionId", SqlDbType.Int).Value = documentVersion.Id
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandType = CommandType.StoredProcedure
                ' Open is inside the Try here, unlike in the reader functions, so the Finally also
                ' runs after a failed Open.
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub
#End Region

#Region "DocumentVersion_MakeActive()"
        ''' <summary>
        ''' Public entry point; all the work is done in MakeActiveVersion_DR.
        ''' </summary>
        Public Overrides Function DocumentVersion_MakeActive(documentId As Integer, version As Integer) As Boolean
            Return MakeActiveVersion_DR(documentId, version)
        End Function

        Private Function MakeActiveVersion_DR(documentId As Integer, version As Integer) As Boolean
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_MakeActiveVersion", conn)

            'Setup Parameters
            cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
            cmd.Parameters.Add("@Version", SqlDbType.Int).Value = version
            cmd.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = Provider.UserId
            ' ReturnValue direction captures the procedure's RETURN status. Its value is filled in
            ' only after ExecuteNonQuery completes.
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure

            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
            'return 1 if successful
            Dim result As Boolean = CBool(cmd.Parameters("@ReturnId").Value)
            ' Dispose after Close releases the connection object. The value read just above is
            ' held on the parameter, not on the connection, so this order keeps it.
            conn.Dispose()
            Return result
        End Function
#End Region

#Region "LoadActive()"
        ''' <summary>
        ''' Loads the version marked active for a document through
        ''' DocumentVersion_SelectActiveVersion. It follows the same single-row pattern as LoadById:
        ''' only the first row is used, and Nothing is returned when the document has no row.
        ''' </summary>
        Public Overrides Function LoadActive(documentId As Integer) As Model.DocumentVersion
            Dim objectData As Model.DocumentVersion = Nothing
            Dim dr As DocumentVersionLoadActive = Nothing
            Try
                dr = New DocumentVersionLoadActive(DocumentVersionLoadActive_DR(documentId))
                If dr.Read() Then
                    ' The model is created only after Read returns True, so no half-filled object
                    ' is ever returned.
                    objectData = New Model.DocumentVersion(DatabaseProvider)
                    FillProperties(objectData, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return objectData
        End Function

        ''' <summary>
        ''' Copies the active-version row, which carries more columns than the by-id load: index and
        ''' image error details, the text and image extraction dates, and the PDF preview path.
        ''' MD5Hash is not part of this result set and is not set here.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.DocumentVersion, dr As DocumentVersionLoadActive)
            ObjectData.Id = dr.DocumentVersionId
            ObjectData.Guid = dr.GUID
            ObjectData.DocumentStoreId = dr.DocumentStoreId
            ObjectData.Created = dr.Created
            ObjectData.CreatedById = dr.CreatedBy
            ObjectData.CreatedByName = dr.CreatedBy_Name
            ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
            ' A second user lookup with the same id and name as the line above supplies the
            ' display name. Keep both lines in step if the lookup changes.
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.DocumentId = dr.RefDocumentId
            ObjectData.MajorVersion = dr.MajorVersion
            ObjectData.MinorVersion = dr.MinorVersion
            ObjectData.Active = dr.Active
            ObjectData.ActiveDraft = dr.ActiveDraft
            ObjectData.Path = dr.Path
            ObjectData.Description = dr.Description
            ObjectData.FileSize = dr.FileSize
            ObjectData.ImageSize = dr.ImageSize
            ' IndexErrorMessage and IndexLastError fill the same model properties that Save writes
            ' back as @IndexErrorMessage and @IndexLastError.
            ObjectData.IndexErrorMessage = dr.IndexErrorMessage
            ObjectData.IndexLastError = dr.IndexLastError
            ' ImageErrorMessage and ImageLastError exist only in this result set. Save sends
            ' ImageLastError back only when it passes the shared date check.
            ObjectData.ImageErrorMessage = dr.ImageErrorMessage
            ObjectData.ImageLastError = dr.ImageLastError
            ObjectData.PathToPdf = dr.PathToPdf
            ObjectData.PathToPdfA = dr.PathToPdfA
            ' The extraction dates come through GetDateTime like the other date columns, so their
            ' handling of database nulls is whatever that helper does.
            ObjectData.TextExtractionDate = dr.TextExtractionDate
            ObjectData.ImageExtractionDate = dr.ImageExtractionDate
            ObjectData.PathToH264Video = dr.PathToH264Video
            ObjectData.Length = dr.Length
            ObjectData.IsSourceH264Video = dr.IsSourceH264Video
            ' PathToPdfPreview is filled only by this load. Save adds @PathToPdfPreview only when
            ' the property is not Nothing.
            ObjectData.PathToPdfPreview = dr.PathToPdfPreview
        End Sub

        ''' <summary>
        ''' Reader wrapper for DocumentVersion_SelectActiveVersion. Compared with the by-id wrapper,
        ''' it adds the image error, extraction date and PathToPdfPreview columns and does not read
        ''' MD5Hash.
        ''' </summary>
        Private Class DocumentVersionLoadActive
            Inherits Database.Provider.StoredProcedureWrapperBase
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Private _DocumentVersionId As Integer
            Private _RefDocumentId As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Active As Integer
            Private _ActiveDraft As Integer
            Private _Path As Integer
            Private _GUID As Integer
            Private _Description As Integer
            Private _DocumentStoreId As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _IndexErrorMessage As Integer
            Private _IndexLastError As Integer
            Private _IndexErrorCount As Integer
            Private _FileSize As Integer
            Private _HasHtmVersion As Integer
            Private _HasPdfVersion As Integer
            Private _HtmErrorMessage As Integer
            Private _ImageSize As Integer
            Private _ImageErrorMessage As Integer
            Private _ImageLastError As Integer
            Private _PathToPdf As Integer
            Private _PathToPdfA As Integer
            Private _TextExtractionDate As Integer
            Private _ImageExtractionDate As Integer
            Private _PathToH264Video As Integer
            Private _Length As Integer
            Private _IsSourceH264Video As Integer
            Private _PathToPdfPreview As Integer

            ''' <summary>
            ''' Every column named here must be returned by DocumentVersion_SelectActiveVersion. One
            ''' missing name makes GetOrdinal throw, and then no active version can be loaded at
            ''' all.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
                _RefDocumentId = SQLDataReader.GetOrdinal("RefDocumentId")
                _MajorVersion = SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = SQLDataReader.GetOrdinal("MinorVersion")
                _Active = SQLDataReader.GetOrdinal("Active")
                _ActiveDraft = SQLDataReader.GetOrdinal("ActiveDraft")
                _Path = SQLDataReader.GetOrdinal("Path")
                _GUID = SQLDataReader.GetOrdinal("GUID")
                _Description = SQLDataReader.GetOrdinal("Description")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _IndexErrorMessage = SQLDataReader.GetOrdinal("IndexErrorMessage")
                _IndexLastError = SQLDataReader.GetOrdinal("IndexLastError")
                _IndexErrorCount = SQLDataReader.GetOrdinal("IndexErrorCount")
                _FileSize = SQLDataReader.GetOrdinal("FileSize")
                _HasHtmVersion = SQLDataReader.GetOrdinal("HasHtmVersion")
                _HasPdfVersion = SQLDataReader.GetOrdinal("HasPdfVersion")
                _HtmErrorMessage = SQLDataReader.GetOrdinal("HtmErrorMessage")
                _ImageSize = SQLDataReader.GetOrdinal("ImageSize")
                ' The image error columns are looked up only in this wrapper, so only the
                ' active-version procedure has to return them.
                _ImageErrorMessage = SQLDataReader.GetOrdinal("ImageErrorMessage")
                _ImageLastError = SQLDataReader.GetOrdinal("ImageLastError")
                _PathToPdf = SQLDataReader.GetOrdinal("PathToPdf")
                _PathToPdfA = SQLDataReader.GetOrdinal("PathToPdfA")
                ' The extraction date columns must be present in the active-version result, even
                ' where their values are null.
                _TextExtractionDate = SQLDataReader.GetOrdinal("TextExtractionDate")
                _ImageExtractionDate = SQLDataReader.GetOrdinal("ImageExtractionDate")
                _PathToH264Video = SQLDataReader.GetOrdinal("PathToH264Video")
                _Length = SQLDataReader.GetOrdinal("Length")
                _IsSourceH264Video = SQLDataReader.GetOrdinal("IsSourceH264Video")
                _PathToPdfPreview = SQLDataReader.GetOrdinal("PathToPdfPreview")
            End Sub

            ''' <summary>
            ''' Version id at the stored position, read from whatever row the reader is on.
            ''' </summary>
            Public ReadOnly Property DocumentVersionId As Integer
                Get
                    Return GetInteger(_DocumentVersionId)
                End Get
            End Property

            Public ReadOnly Property RefDocumentId As Integer
                Get
                    Return GetInteger(_RefDocumentId)
                End Get
            End Property

            Public ReadOnly Property MajorVersion As Integer
                Get
                    Return GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion As Integer
                Get
                    Return GetInteger(_MinorVersion)
                End Get
            End Property

            Public ReadOnly Property Active As Boolean
                Get
                    Return GetBoolean(_Active)
                End Get
            End Property

            Public ReadOnly Property ActiveDraft As Boolean
                Get
                    Return GetBoolean(_ActiveDraft)
                End Get
            End Property

            Public ReadOnly Property Path As String
                Get
                    Return GetString(_Path)
                End Get
            End Property

            Public ReadOnly Property [GUID] As String
                Get
                    Return SQLDataReader(_GUID).ToString()
                End Get
            End Property


            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId As Integer
                Get
                    Return GetInteger(_DocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property IndexErrorMessage() As String
                Get
                    Return GetString(_IndexErrorMessage)
                End Get
            End Property

            Public ReadOnly Property IndexLastError() As Date
                Get
                    Return GetDateTime(_IndexLastError)
                End Get
            End Property

            Public ReadOnly Property IndexErrorCount() As Integer
                Get
                    Return GetInteger(_IndexErrorCount)
                End Get
            End Property

            Public ReadOnly Property FileSize() As Long
                Get
                    Return GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property HasHtmVersion() As Boolean
                Get
                    Return GetBoolean(_HasHtmVersion)
                End Get
            End Property

            Public ReadOnly Property HasPdfVersion() As Boolean
                Get
                    Return GetBoolean(_HasPdfVersion)
                End Get
            End Property

            Public ReadOnly Property HtmErrorMessage() As String
                Get
                    Return GetString(_HtmErrorMessage)
                End Get
            End Property

            Public ReadOnly Property ImageSize() As String
                Get
                    Return GetString(_ImageSize)
                End Get
            End Property

            Public ReadOnly Property ImageErrorMessage() As String
                Get
                    Return GetString(_ImageErrorMessage)
                End Get
            End Property

            ''' <summary>
            ''' Declared as DateTime, which is the same type as the Date used by the other date
            ''' properties in this class.
            ''' </summary>
            Public ReadOnly Property ImageLastError() As DateTime
                Get
                    Return GetDateTime(_ImageLastError)
                End Get
            End Property

            Public ReadOnly Property PathToPdf As String
                Get
                    Return GetString(_PathToPdf)
                End Get
            End Property

            Public ReadOnly Property PathToPdfA As String
                Get
                    Return GetString(_PathToPdfA)
                End Get
            End Property

            ''' <summary>
            ''' Read with GetDateTime like ImageExtractionDate below.
            ''' </summary>
            Public ReadOnly Property TextExtractionDate As DateTime
                Get
                    Return GetDateTime(_TextExtractionDate)
                End Get
            End Property

            Public ReadOnly Property ImageExtractionDate As DateTime
                Get
                    Return GetDateTime(_ImageExtractionDate)
                End Get
            End Property

            Public ReadOnly Property PathToH264Video As String
                Get
                    Return GetString(_PathToH264Video)
                End Get
            End Property

            Public ReadOnly Property Length As String
                Get
                    Return GetString(_Length)
                End Get
            End Property

            Public ReadOnly Property IsSourceH264Video As Boolean
                Get
                    Return GetBoolean(_IsSourceH264Video)
                End Get
            End Property

            ''' <summary>
            ''' PathToPdfPreview is read only by this wrapper.
            ''' </summary>
            Public ReadOnly Property PathToPdfPreview() As String
                Get
                    Return GetString(_PathToPdfPreview)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Same ownership rules as DocumentVersionLoadById_DR: the returned reader owns the
        ''' connection, and the Catch closes it only when ExecuteReader itself fails. The key here
        ''' is a document id, not a version id.
        ''' </summary>
        Private Function DocumentVersionLoadActive_DR(documentId As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_SelectActiveVersion", conn)

            'Setup Parameters
            cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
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

#Region "LoadLatest()"
        ''' <summary>
        ''' Loads the newest version row of a document through DocumentVersion_SelectLatestVersion.
        ''' Which row counts as the newest is decided by the procedure. Returns Nothing when the
        ''' document has no versions.
        ''' </summary>
        Public Overrides Function LoadLatest(documentId As Integer) As Model.DocumentVersion
            Dim objectData As Model.DocumentVersion = Nothing
            Dim dr As DocumentVersionLoadLatest = Nothing
            Try
                dr = New DocumentVersionLoadLatest(DocumentVersionLoadLatest_DR(documentId))
                If dr.Read() Then
                    objectData = New Model.DocumentVersion(DatabaseProvider)
                    FillProperties(objectData, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return objectData
        End Function

        ''' <summary>
        ''' Same copy as the by-id load, except that MD5Hash is not set and the Approved flag is
        ''' added. Approved comes only from the latest and all-versions result sets.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.DocumentVersion, dr As DocumentVersionLoadLatest)
            ObjectData.Id = dr.DocumentVersionId
            ObjectData.Guid = dr.GUID
            ObjectData.DocumentStoreId = dr.DocumentStoreId
            ObjectData.Created = dr.Created
            ObjectData.CreatedById = dr.CreatedBy
            ObjectData.CreatedByName = dr.CreatedBy_Name
            ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
            ' Display name from a second lookup with the same arguments as the line above, so the
            ' two calls must change together.
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.DocumentId = dr.RefDocumentId
            ObjectData.MajorVersion = dr.MajorVersion
            ObjectData.MinorVersion = dr.MinorVersion
            ObjectData.Active = dr.Active
            ObjectData.ActiveDraft = dr.ActiveDraft
            ObjectData.Path = dr.Path
            ObjectData.Description = dr.Description
            ObjectData.FileSize = dr.FileSize
            ObjectData.ImageSize = dr.ImageSize
            ObjectData.PathToPdf = dr.PathToPdf
            ObjectData.PathToPdfA = dr.PathToPdfA
            ObjectData.PathToH264Video = dr.PathToH264Video
            ObjectData.Length = dr.Length
            ObjectData.IsSourceH264Video = dr.IsSourceH264Video
            ' Approved comes from the wrapper's GetBoolean read of the Approved column.
            ObjectData.Approved = dr.Approved
        End Sub

        ''' <summary>
        ''' Reader wrapper for DocumentVersion_SelectLatestVersion. Approved is among the column
        ''' names it looks up.
        ''' </summary>
        Private Class DocumentVersionLoadLatest
            Inherits Database.Provider.StoredProcedureWrapperBase
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Private _DocumentVersionId As Integer
            Private _RefDocumentId As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Active As Integer
            Private _ActiveDraft As Integer
            Private _Path As Integer
            Private _GUID As Integer
            Private _Description As Integer
            Private _DocumentStoreId As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _IndexErrorMessage As Integer
            Private _IndexLastError As Integer
            Private _IndexErrorCount As Integer
            Private _FileSize As Integer
            Private _HasHtmVersion As Integer
            Private _HasPdfVersion As Integer
            Private _HtmErrorMessage As Integer
            Private _ImageSize As Integer
            Private _PathToPdf As Integer
            Private _PathToPdfA As Integer
            Private _PathToH264Video As Integer
            Private _Length As Integer
            Private _IsSourceH264Video As Integer
            Private _Approved As Integer

            ''' <summary>
            ''' The Approved lookup at the end makes this procedure's result set differ from the
            ''' by-id and draft ones. Dropping Approved there would make this method throw.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
                _RefDocumentId = SQLDataReader.GetOrdinal("RefDocumentId")
                _MajorVersion = SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = SQLDataReader.GetOrdinal("MinorVersion")
                _Active = SQLDataReader.GetOrdinal("Active")
                _ActiveDraft = SQLDataReader.GetOrdinal("ActiveDraft")
                _Path = SQLDataReader.GetOrdinal("Path")
                _GUID = SQLDataReader.GetOrdinal("GUID")
                _Description = SQLDataReader.GetOrdinal("Description")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _IndexErrorMessage = SQLDataReader.GetOrdinal("IndexErrorMessage")
                _IndexLastError = SQLDataReader.GetOrdinal("IndexLastError")
                _IndexErrorCount = SQLDataReader.GetOrdinal("IndexErrorCount")
                _FileSize = SQLDataReader.GetOrdinal("FileSize")
                _HasHtmVersion = SQLDataReader.GetOrdinal("HasHtmVersion")
                _HasPdfVersion = SQLDataReader.GetOrdinal("HasPdfVersion")
                _HtmErrorMessage = SQLDataReader.GetOrdinal("HtmErrorMessage")
                _ImageSize = SQLDataReader.GetOrdinal("ImageSize")
                _PathToPdf = SQLDataReader.GetOrdinal("PathToPdf")
                _PathToPdfA = SQLDataReader.GetOrdinal("PathToPdfA")
                _PathToH264Video = SQLDataReader.GetOrdinal("PathToH264Video")
                _Length = SQLDataReader.GetOrdinal("Length")
                _IsSourceH264Video = SQLDataReader.GetOrdinal("IsSourceH264Video")
                _Approved = SQLDataReader.GetOrdinal("Approved")
            End Sub

            ''' <summary>
            ''' Reads the version id at the resolved position of the current row.
            ''' </summary>
            Public ReadOnly Property DocumentVersionId As Integer
                Get
                    Return GetInteger(_DocumentVersionId)
                End Get
            End Property

            Public ReadOnly Property RefDocumentId As Integer
                Get
                    Return GetInteger(_RefDocumentId)
                End Get
            End Property

            Public ReadOnly Property MajorVersion As Integer
                Get
                    Return GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion As Integer
                Get
                    Return GetInteger(_MinorVersion)
                End Get
            End Property

            Public ReadOnly Property Active As Boolean
                Get
                    Return GetBoolean(_Active)
                End Get
            End Property

            Public ReadOnly Property ActiveDraft As Boolean
                Get
                    Return GetBoolean(_ActiveDraft)
                End Get
            End Property

            Public ReadOnly Property Path As String
                Get
                    Return GetString(_Path)
                End Get
            End Property

            Public ReadOnly Property [GUID] As String
                Get
                    Return SQLDataReader(_GUID).ToString()
                End Get
            End Property


            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId As Integer
                Get
                    Return GetInteger(_DocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property IndexErrorMessage() As String
                Get
                    Return GetString(_IndexErrorMessage)
                End Get
            End Property

            Public ReadOnly Property IndexLastError() As Date
                Get
                    Return GetDateTime(_IndexLastError)
                End Get
            End Property

            Public ReadOnly Property IndexErrorCount() As Integer
                Get
                    Return GetInteger(_IndexErrorCount)
                End Get
            End Property

            Public ReadOnly Property FileSize() As Long
                Get
                    Return GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property HasHtmVersion() As Boolean
                Get
                    Return GetBoolean(_HasHtmVersion)
                End Get
            End Property

            Public ReadOnly Property HasPdfVersion() As Boolean
                Get
                    Return GetBoolean(_HasPdfVersion)
                End Get
            End Property

            Public ReadOnly Property HtmErrorMessage() As String
                Get
                    Return GetString(_HtmErrorMessage)
                End Get
            End Property

            Public ReadOnly Property ImageSize() As String
                Get
                    Return GetString(_ImageSize)
                End Get
            End Property

            Public ReadOnly Property PathToPdf As String
                Get
                    Return GetString(_PathToPdf)
                End Get
            End Property

            Public ReadOnly Property PathToPdfA As String
                Get
                    Return GetString(_PathToPdfA)
                End Get
            End Property

            Public ReadOnly Property PathToH264Video As String
                Get
                    Return GetString(_PathToH264Video)
                End Get
            End Property

            Public ReadOnly Property Length As String
                Get
                    Return GetString(_Length)
                End Get
            End Property

            Public ReadOnly Property IsSourceH264Video As Boolean
                Get
                    Return GetBoolean(_IsSourceH264Video)
                End Get
            End Property

            ''' <summary>
            ''' Boolean flag read with GetBoolean. Only this wrapper and the all-versions wrapper
            ''' supply it.
            ''' </summary>
            Public ReadOnly Property Approved As Boolean
                Get
                    Return GetBoolean(_Approved)
                End Get
            End Property

        End Class
        Private Function DocumentVersionLoadLatest_DR(documentId As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_SelectLatestVersion", conn)

            'Setup Parameters
            cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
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

#Region "LoadDraft()"
        ''' <summary>
        ''' Loads the draft version of a document through DocumentVersion_SelectDraftVersion.
        ''' Returns Nothing when no draft row comes back.
        ''' </summary>
        Public Overrides Function LoadDraft(documentId As Integer) As Model.DocumentVersion
            Dim objectData As Model.DocumentVersion = Nothing
            Dim dr As DocumentVersionLoadDraft = Nothing
            Try
                dr = New DocumentVersionLoadDraft(DocumentVersionLoadDraft_DR(documentId))
                If dr.Read() Then
                    objectData = New Model.DocumentVersion(DatabaseProvider)
                    ' Resolves to the DocumentVersionLoadDraft overload of FillProperties through
                    ' dr's declared type.
                    FillProperties(objectData, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return objectData
        End Function

        ''' <summary>
        ''' Copies the draft row. Of the index error fields, only IndexLastError is carried over,
        ''' and neither MD5Hash nor Approved exists in this result set.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.DocumentVersion, dr As DocumentVersionLoadDraft)
            ObjectData.Id = dr.DocumentVersionId
            ObjectData.Guid = dr.GUID
            ObjectData.DocumentStoreId = dr.DocumentStoreId
            ObjectData.Created = dr.Created
            ObjectData.CreatedById = dr.CreatedBy
            ObjectData.CreatedByName = dr.CreatedBy_Name
            ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.DocumentId = dr.RefDocumentId
            ObjectData.MajorVersion = dr.MajorVersion
            ObjectData.MinorVersion = dr.MinorVersion
            ObjectData.Active = dr.Active
            ObjectData.ActiveDraft = dr.ActiveDraft
            ObjectData.Path = dr.Path
            ObjectData.Description = dr.Description
            ObjectData.FileSize = dr.FileSize
            ObjectData.ImageSize = dr.ImageSize
            ' IndexLastError is copied here, while IndexErrorMessage is left as the model's
            ' constructor set it.
            ObjectData.IndexLastError = dr.IndexLastError
            ObjectData.PathToPdf = dr.PathToPdf
            ObjectData.PathToPdfA = dr.PathToPdfA
            ObjectData.PathToH264Video = dr.PathToH264Video
            ObjectData.Length = dr.Length
            ObjectData.IsSourceH264Video = dr.IsSourceH264Video
        End Sub

        ''' <summary>
        ''' Wrapper for the draft result set, which also returns a DocumentData column that the
        ''' wrapper exposes as a string.
        ''' </summary>
        Private Class DocumentVersionLoadDraft
            Inherits Database.Provider.StoredProcedureWrapperBase
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Private _DocumentVersionId As Integer
            Private _RefDocumentId As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Active As Integer
            Private _ActiveDraft As Integer
            Private _Path As Integer
            Private _GUID As Integer
            Private _Description As Integer
            Private _DocumentStoreId As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            ''' <summary>
            ''' Position of the DocumentData column. GetOrdinal looks it up with the others, so the
            ''' draft procedure must return it.
            ''' </summary>
            Private _DocumentData As Integer
            Private _IndexErrorMessage As Integer
            Private _IndexLastError As Integer
            Private _IndexErrorCount As Integer
            Private _FileSize As Integer
            Private _HasHtmVersion As Integer
            Private _HasPdfVersion As Integer
            Private _HtmErrorMessage As Integer
            Private _ImageSize As Integer
            Private _PathToPdf As Integer
            Private _PathToPdfA As Integer
            Private _PathToH264Video As Integer
            Private _Length As Integer
            Private _IsSourceH264Video As Integer

            ''' <summary>
            ''' Besides the shared columns, DocumentData must be present here, or every draft load
            ''' throws at this point.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
                _RefDocumentId = SQLDataReader.GetOrdinal("RefDocumentId")
                _MajorVersion = SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = SQLDataReader.GetOrdinal("MinorVersion")
                _Active = SQLDataReader.GetOrdinal("Active")
                _ActiveDraft = SQLDataReader.GetOrdinal("ActiveDraft")
                _Path = SQLDataReader.GetOrdinal("Path")
                _GUID = SQLDataReader.GetOrdinal("GUID")
                _Description = SQLDataReader.GetOrdinal("Description")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _DocumentData = SQLDataReader.GetOrdinal("DocumentData")
                _IndexErrorMessage = SQLDataReader.GetOrdinal("IndexErrorMessage")
                _IndexLastError = SQLDataReader.GetOrdinal("IndexLastError")
                _IndexErrorCount = SQLDataReader.GetOrdinal("IndexErrorCount")
                _FileSize = SQLDataReader.GetOrdinal("FileSize")
                _HasHtmVersion = SQLDataReader.GetOrdinal("HasHtmVersion")
                _HasPdfVersion = SQLDataReader.GetOrdinal("HasPdfVersion")
                _HtmErrorMessage = SQLDataReader.GetOrdinal("HtmErrorMessage")
                _ImageSize = SQLDataReader.GetOrdinal("ImageSize")
                _PathToPdf = SQLDataReader.GetOrdinal("PathToPdf")
                _PathToPdfA = SQLDataReader.GetOrdinal("PathToPdfA")
                _PathToH264Video = SQLDataReader.GetOrdinal("PathToH264Video")
                _Length = SQLDataReader.GetOrdinal("Length")
                _IsSourceH264Video = SQLDataReader.GetOrdinal("IsSourceH264Video")
            End Sub

            Public ReadOnly Property DocumentVersionId As Integer
                Get
                    Return GetInteger(_DocumentVersionId)
                End Get
            End Property

            Public ReadOnly Property RefDocumentId As Integer
                Get
                    Return GetInteger(_RefDocumentId)
                End Get
            End Property

            Public ReadOnly Property MajorVersion As Integer
                Get
                    Return GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion As Integer
                Get
                    Return GetInteger(_MinorVersion)
                End Get
            End Property

            Public ReadOnly Property Active As Boolean
                Get
                    Return GetBoolean(_Active)
                End Get
            End Property

            Public ReadOnly Property ActiveDraft As Boolean
                Get
                    Return GetBoolean(_ActiveDraft)
                End Get
            End Property

            Public ReadOnly Property Path As String
                Get
                    Return GetString(_Path)
                End Get
            End Property

            Public ReadOnly Property [GUID] As String
                Get
                    Return SQLDataReader(_GUID).ToString()
                End Get
            End Property


            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId As Integer
                Get
                    Return GetInteger(_DocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' DocumentData is read as text through GetString.
            ''' </summary>
            Public ReadOnly Property DocumentData() As String
                Get
                    Return GetString(_DocumentData)
                End Get
            End Property

            Public ReadOnly Property IndexErrorMessage() As String
                Get
                    Return GetString(_IndexErrorMessage)
                End Get
            End Property

            Public ReadOnly Property IndexLastError() As Date
                Get
                    Return GetDateTime(_IndexLastError)
                End Get
            End Property

            Public ReadOnly Property IndexErrorCount() As Integer
                Get
                    Return GetInteger(_IndexErrorCount)
                End Get
            End Property

            Public ReadOnly Property FileSize() As Long
                Get
                    Return GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property HasHtmVersion() As Boolean
                Get
                    Return GetBoolean(_HasHtmVersion)
                End Get
            End Property

            Public ReadOnly Property HasPdfVersion() As Boolean
                Get
                    Return GetBoolean(_HasPdfVersion)
                End Get
            End Property

            Public ReadOnly Property HtmErrorMessage() As String
                Get
                    Return GetString(_HtmErrorMessage)
                End Get
            End Property

            Public ReadOnly Property ImageSize() As String
                Get
                    Return GetString(_ImageSize)
                End Get
            End Property

            Public ReadOnly Property PathToPdf As String
                Get
                    Return GetString(_PathToPdf)
                End Get
            End Property

            Public ReadOnly Property PathToPdfA As String
                Get
                    Return GetString(_PathToPdfA)
                End Get
            End Property

            Public ReadOnly Property PathToH264Video As String
                Get
                    Return GetString(_PathToH264Video)
                End Get
            End Property

            Public ReadOnly Property Length As String
                Get
                    Return GetString(_Length)
                End Get
            End Property

            Public ReadOnly Property IsSourceH264Video As Boolean
                Get
                    Return GetBoolean(_IsSourceH264Video)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Opens the reader for DocumentVersion_SelectDraftVersion, with the same connection
        ''' ownership as the other _DR functions.
        ''' </summary>
        Private Function DocumentVersionLoadDraft_DR(documentId As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_SelectDraftVersion", conn)

            'Setup Parameters
            cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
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

#Region "LoadAll()"
        ''' <summary>
        ''' Returns every row of DocumentVersion_GetVersions for a document as a list, in the order
        ''' the procedure returns them. The list exists before the query runs, so a document with no
        ''' rows gives an empty list, not Nothing. An exception propagates after the wrapper is
        ''' closed, and no partial list is returned.
        ''' </summary>
        Public Overrides Function LoadAll(documentId As Integer) As GartaNiaObjectList(Of Model.DocumentVersion)
            Dim result As New GartaNiaObjectList(Of Model.DocumentVersion)
            Dim dr As DocumentVersionLoadAll = Nothing
            Try
                dr = New DocumentVersionLoadAll(DocumentVersionLoadAll_DR(documentId))
                ' Read moves forward one row per pass and returns False after the last row, which
                ' ends the loop.
                While dr.Read()
                    ' A fresh model is created for every row. Reusing one object would make every
                    ' list entry the same instance, holding the last row.
                    Dim objectData As New Model.DocumentVersion(DatabaseProvider)
                    FillProperties(objectData, dr)
                    result.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Copies one history row. Its columns differ from the other loads: the creation time comes
        ''' from CreatedTime, and the archive period name comes from a column called PeriodName. The
        ''' row also adds MissingVersion, BaseId, ActionId, the archive period, Approved and
        ''' QueueEntryId.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.DocumentVersion, dr As DocumentVersionLoadAll)
            ObjectData.Id = dr.DocumentVersionId
            ObjectData.Guid = dr.GUID
            ObjectData.DocumentStoreId = dr.DocumentStoreId
            ' Created is filled from CreatedTime here, while the other loads use a column named
            ' Created.
            ObjectData.Created = dr.CreatedTime
            ObjectData.CreatedById = dr.CreatedBy
            ObjectData.CreatedByName = dr.CreatedBy_Name
            ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.DocumentId = dr.RefDocumentId
            ObjectData.MajorVersion = dr.MajorVersion
            ObjectData.MinorVersion = dr.MinorVersion
            ObjectData.Active = dr.Active
            ObjectData.ActiveDraft = dr.ActiveDraft
            ObjectData.Path = dr.Path
            ObjectData.Description = dr.Description
            ObjectData.FileSize = dr.FileSize
            ObjectData.ImageSize = dr.ImageSize
            ObjectData.MissingVersion = dr.MissingVersion
            ObjectData.BaseId = dr.BaseId
            ' ActionId arrives as a plain integer and is cast to DocumentVersionLogAction. CType
            ' to an enum does not check the value, so a number with no matching member is kept as
            ' it is.
            ObjectData.ActionId = CType(dr.ActionId, Enums.DocumentVersionLogAction)
            ObjectData.PathToPdf = dr.PathToPdf
            ObjectData.PathToPdfA = dr.PathToPdfA
            ' The model property is named ArchivePeriodName, but it is filled from the wrapper's
            ' ArchivingPeriodName.
            ObjectData.ArchivePeriodName = dr.ArchivingPeriodName
            ObjectData.ArchivePeriodId = dr.ArchivingPeriodId
            ObjectData.Approved = dr.Approved
            ' Read with GetInteger like the other id columns.
            ObjectData.QueueEntryId = dr.QueueEntryId
        End Sub

        ''' <summary>
        ''' Wrapper for DocumentVersion_GetVersions. It looks up Domain and Account as well as the
        ''' creator columns.
        ''' </summary>
        Private Class DocumentVersionLoadAll
            Inherits Database.Provider.StoredProcedureWrapperBase
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Private _DocumentVersionId As Integer
            Private _RefDocumentId As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Active As Integer
            Private _ActiveDraft As Integer
            Private _Path As Integer
            Private _GUID As Integer
            Private _Description As Integer
            Private _DocumentStoreId As Integer
            Private _CreatedTime As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _IndexErrorMessage As Integer
            Private _IndexLastError As Integer
            Private _IndexErrorCount As Integer
            Private _FileSize As Integer
            Private _ImageSize As Integer
            Private _Domain As Integer
            Private _Account As Integer
            Private _ActionId As Integer
            Private _BaseId As Integer
            Private _MissingVersion As Integer
            Private _PathToPdf As Integer
            Private _PathToPdfA As Integer
            Private _ArchivingPeriodId As Integer
            Private _ArchivingPeriodName As Integer
            Private _Approved As Integer
            Private _QueueEntryId As Integer

            ''' <summary>
            ''' Every name here, Domain and Account included, must be returned by
            ''' DocumentVersion_GetVersions, or GetOrdinal throws before the first row is read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
                _RefDocumentId = SQLDataReader.GetOrdinal("RefDocumentId")
                _MajorVersion = SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = SQLDataReader.GetOrdinal("MinorVersion")
                _Active = SQLDataReader.GetOrdinal("Active")
                _ActiveDraft = SQLDataReader.GetOrdinal("ActiveDraft")
                _Path = SQLDataReader.GetOrdinal("Path")
                _GUID = SQLDataReader.GetOrdinal("GUID")
                _Description = SQLDataReader.GetOrdinal("Description")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                _CreatedTime = SQLDataReader.GetOrdinal("CreatedTime")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _IndexErrorMessage = SQLDataReader.GetOrdinal("IndexErrorMessage")
                _IndexLastError = SQLDataReader.GetOrdinal("IndexLastError")
                _IndexErrorCount = SQLDataReader.GetOrdinal("IndexErrorCount")
                _FileSize = SQLDataReader.GetOrdinal("FileSize")
                _ImageSize = SQLDataReader.GetOrdinal("ImageSize")
                _Domain = SQLDataReader.GetOrdinal("Domain")
                _Account = SQLDataReader.GetOrdinal("Account")
                _ActionId = SQLDataReader.GetOrdinal("ActionId")
                _BaseId = SQLDataReader.GetOrdinal("BaseId")
                _MissingVersion = SQLDataReader.GetOrdinal("MissingVersion")
                _PathToPdf = SQLDataReader.GetOrdinal("PathToPdf")
                _PathToPdfA = SQLDataReader.GetOrdinal("PathToPdfA")
                _ArchivingPeriodId = SQLDataReader.GetOrdinal("ArchivingPeriodId")
                ' The ordinal field is named after ArchivingPeriodName, but the column it reads is
                ' PeriodName. Renaming either side breaks this lookup.
                _ArchivingPeriodName = SQLDataReader.GetOrdinal("PeriodName")
                _Approved = SQLDataReader.GetOrdinal("Approved")
                _QueueEntryId = SQLDataReader.GetOrdinal("QueueEntryId")
            End Sub

            Public ReadOnly Property DocumentVersionId As Integer
                Get
                    Return GetInteger(_DocumentVersionId)
                End Get
            End Property

            Public ReadOnly Property RefDocumentId As Integer
                Get
                    Return GetInteger(_RefDocumentId)
                End Get
            End Property

            Public ReadOnly Property MajorVersion As Integer
                Get
                    Return GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion As Integer
                Get
                    Return GetInteger(_MinorVersion)
                End Get
            End Property

            Public ReadOnly Property Active As Boolean
                Get
                    Return GetBoolean(_Active)
                End Get
            End Property

            Public ReadOnly Property ActiveDraft As Boolean
                Get
                    Return GetBoolean(_ActiveDraft)
                End Get
            End Property

            Public ReadOnly Property Path As String
                Get
                    Return GetString(_Path)
                End Get
            End Property

            Public ReadOnly Property [GUID] As String
                Get
                    Return SQLDataReader(_GUID).ToString()
                End Get
            End Property


            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId As Integer
                Get
                    Return GetInteger(_DocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' CreatedTime is this result set's name for the creation time.
            ''' </summary>
            Public ReadOnly Property CreatedTime As Date
                Get
                    Return GetDateTime(_CreatedTime)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property IndexErrorMessage() As String
                Get
                    Return GetString(_IndexErrorMessage)
                End Get
            End Property

            Public ReadOnly Property IndexLastError() As Date
                Get
                    Return GetDateTime(_IndexLastError)
                End Get
            End Property

            Public ReadOnly Property IndexErrorCount() As Integer
                Get
                    Return GetInteger(_IndexErrorCount)
                End Get
            End Property

            Public ReadOnly Property FileSize() As Long
                Get
                    Return GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property ImageSize() As String
                Get
                    Return GetString(_ImageSize)
                End Get
            End Property

            Public ReadOnly Property Domain() As String
                Get
                    Return GetString(_Domain)
                End Get
            End Property

            Public ReadOnly Property Account() As String
                Get
                    Return GetString(_Account)
                End Get
            End Property

            ''' <summary>
            ''' Raw integer; FillProperties turns it into a DocumentVersionLogAction.
            ''' </summary>
            Public ReadOnly Property ActionId() As Integer
                Get
                    Return GetInteger(_ActionId)
                End Get
            End Property

            ''' <summary>
            ''' BaseId is read as a string, unlike the integer id columns.
            ''' </summary>
            Public ReadOnly Property BaseId() As String
                Get
                    Return GetString(_BaseId)
                End Get
            End Property

            ''' <summary>
            ''' Boolean read through GetBoolean, copied to the model's MissingVersion.
            ''' </summary>
            Public ReadOnly Property MissingVersion() As Boolean
                Get
                    Return GetBoolean(_MissingVersion)
                End Get
            End Property

            Public ReadOnly Property PathToPdf As String
                Get
                    Return GetString(_PathToPdf)
                End Get
            End Property

            Public ReadOnly Property PathToPdfA As String
                Get
                    Return GetString(_PathToPdfA)
                End Get
            End Property

            ''' <summary>
            ''' Archive period id, read as an integer.
            ''' </summary>
            Public ReadOnly Property ArchivingPeriodId As Integer
                Get
                    Return GetInteger(_ArchivingPeriodId)
                End Get
            End Property

            Public ReadOnly Property ArchivingPeriodName As String
                Get
                    Return GetString(_ArchivingPeriodName)
                End Get
            End Property

            Public ReadOnly Property Approved As Boolean
                Get
                    Return GetBoolean(_Approved)
                End Get
            End Property

            Public ReadOnly Property QueueEntryId As Integer
                Get
                    Return GetInteger(_QueueEntryId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Reader over all versions of one document from DocumentVersion_GetVersions. The caller's
        ''' While loop consumes it, and the caller's Finally closes it, which also closes the
        ''' connection.
        ''' </summary>
        Private Function DocumentVersionLoadAll_DR(documentId As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_GetVersions", conn)

            'Setup Parameters
            cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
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

#Region "LoadAllForDocumentDataMove()"
        ''' <summary>
        ''' Loads every row from DocumentVersion_LoadAllForDocumentDataMove, a procedure that takes
        ''' no parameters, into DocumentVersionForDocumentDataMove objects. The whole result is held
        ''' in memory before the method returns. An empty result gives an empty list.
        ''' </summary>
        Public Overrides Function LoadAllForDocumentDataMove() As GartaNiaObjectList(Of Model.DocumentVersionForDocumentDataMove)
            Dim result As New GartaNiaObjectList(Of Model.DocumentVersionForDocumentDataMove)
            Dim dr As DocumentVersionLoadAllForDocumentDataMove = Nothing
            Try
                ' The _DR function is named without parentheses; VB still calls it and passes the
                ' returned reader.
                dr = New DocumentVersionLoadAllForDocumentDataMove(DocumentVersionLoadAllForDocumentDataMove_DR)
                While dr.Read()
                    ' One new object per row, so list entries never share state.
                    Dim objectData As New Model.DocumentVersionForDocumentDataMove(DatabaseProvider)
                    FillProperties(objectData, dr)
                    result.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' The command has no parameters, but CommandType.StoredProcedure is still needed so that
        ''' the text is treated as a procedure name. Connection ownership is the same as in the
        ''' other _DR functions.
        ''' </summary>
        Private Function DocumentVersionLoadAllForDocumentDataMove_DR() As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_LoadAllForDocumentDataMove", conn)

            'Setup Parameters
            cmd.CommandType = CommandType.StoredProcedure

            conn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Copies the five columns this move uses: the version id, the document data and its path,
        ''' and the image data and its path. The data columns arrive as strings.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.DocumentVersionForDocumentDataMove, dr As DocumentVersionLoadAllForDocumentDataMove)
            ObjectData.DocumentVersionId = dr.DocumentVersionId
            ObjectData.DocumentDataPath = dr.DocumentDataPath
            ObjectData.DocumentData = dr.DocumentData
            ObjectData.ImageDataPath = dr.ImageDataPath
            ObjectData.ImageData = dr.ImageData
        End Sub

        ''' <summary>
        ''' Wrapper with five column positions for the document data move result set.
        ''' </summary>
        Private Class DocumentVersionLoadAllForDocumentDataMove
            Inherits Database.Provider.StoredProcedureWrapperBase
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Private _DocumentVersionId As Integer
            Private _DocumentDataPath As Integer
            Private _DocumentData As Integer
            Private _ImageDataPath As Integer
            Private _ImageData As Integer

            ''' <summary>
            ''' All five names must be present in the procedure's result, or GetOrdinal throws.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
                _DocumentDataPath = SQLDataReader.GetOrdinal("DocumentDataPath")
                _DocumentData = SQLDataReader.GetOrdinal("DocumentData")
                _ImageDataPath = SQLDataReader.GetOrdinal("ImageDataPath")
                _ImageData = SQLDataReader.GetOrdinal("ImageData")
            End Sub

            Public ReadOnly Property DocumentVersionId As Integer
                Get
                    Return GetInteger(_DocumentVersionId)
                End Get
            End Property

            Public ReadOnly Property DocumentDataPath() As String
                Get
                    Return GetString(_DocumentDataPath)
                End Get
            End Property

            ''' <summary>
            ''' The document data is read as text through GetString, not as bytes.
            ''' </summary>
            Public ReadOnly Property DocumentData() As String
                Get
                    Return GetString(_DocumentData)
                End Get
            End Property

            Public ReadOnly Property ImageDataPath() As String
                Get
                    Return GetString(_ImageDataPath)
                End Get
            End Property

            Public ReadOnly Property ImageData() As String
                Get
                    Return GetString(_ImageData)
                End Get
            End Property

        End Class

#End Region

#Region "UpdateDocumentData()"
        ''' <summary>
        ''' The ids travel as one comma-separated string, so versions 12, 15 and 40 go as
        ''' "12,15,40"; splitting it is left to the stored procedure. Every exception, including a
        ''' failed connection, is passed on to the caller once the connection is closed.
        ''' </summary>
        Public Overrides Sub UpdateDocumentData(idListDividedByComma As String)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_UpdateDocumentDataForDocumentDataMove", conn)

            Try
                'Setup Parameters
                cmd.Parameters.Add("@IdListDividedByComma", SqlDbType.NVarChar).Value = idListDividedByComma
                ' The @IdListDividedByComma parameter above declares no size, so SqlClient sizes
                ' it from the string it carries.
                cmd.CommandType = CommandType.StoredProcedure


                conn.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            Finally
                ' Runs on every path, including after the rethrow in the Catch.
                conn.Close()
            End Try
        End Sub
#End Region

#Region "Delete()"
        ''' <summary>
        ''' Deletes one version by id through DocumentVersion_Delete and passes queueEntryId with
        ''' it. Both values go to the procedure unchecked, and exceptions reach the caller after the
        ''' connection is closed.
        ''' </summary>
        Public Overrides Sub Delete(documentVersionId As Integer, queueEntryId As Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_Delete", conn)
            'Setup Parameters
            cmd.Parameters.Add("@DocumentVersionId", SqlDbType.Int).Value = documentVersionId
            cmd.Parameters.Add("@QueueEntryId", SqlDbType.Int).Value = queueEntryId
            cmd.CommandType = CommandType.StoredProcedure

            Try
                ' Open is inside the Try, so a failed Open still reaches the Finally, where Close
                ' on an unopened connection does not throw.
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub
#End Region

#Region "GetNextVersion"
        Public Overrides Sub GetNextVersion(documentId As Integer, ByRef majorVersion As Integer, ByRef minorVersion As Integer, actionType As Fundamentals.Enums.ActionType)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_GetNextVersion", conn)
            Dim param As SqlParameter

            cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
            cmd.Parameters.Add("@ActionType", SqlDbType.Int).Value = actionType

            ' The output parameters are built separately so that their Direction can be set.
            ' Without Output, the values the procedure assigns would not be copied back.
            param = New SqlParameter("@MajorVersion", SqlDbType.Int)
            param.Direction = ParameterDirection.Output
            cmd.Parameters.Add(param)

            param = New SqlParameter("@MinorVersion", SqlDbType.Int)
            param.Direction = ParameterDirection.Output
            cmd.Parameters.Add(param)

            cmd.CommandType = CommandType.StoredProcedure

            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

            ' Output values stay on the parameters after ExecuteNonQuery, so they can be read
            ' after the connection has been closed.
            Dim major As Object = cmd.Parameters("@MajorVersion").Value
            Dim minor As Object = cmd.Parameters("@MinorVersion").Value

            ' Any value that is not an Integer, DBNull included, is skipped, so the caller's
            ' starting values act as defaults.
            If TypeOf major Is Integer Then
                majorVersion = CInt(major)
            End If

            If TypeOf minor Is Integer Then
                minorVersion = CInt(minor)
            End If
        End Sub
#End Region

#Region "SaveLatest()"
        ''' <summary>
        ''' Sends a document id and a size to DocumentVersion_SaveLatestVersionSize. Which version
        ''' row receives the size is decided by the procedure.
        ''' </summary>
        Public Overrides Sub SaveLatestVersionSize(documentId As Integer, size As Long)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_SaveLatestVersionSize", conn)

            'Setup Parameters
            cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
            ' @size is bigint, matching the Long argument, so every Long value fits without
            ' narrowing.
            cmd.Parameters.Add("@size", SqlDbType.BigInt).Value = size
            cmd.CommandType = CommandType.StoredProcedure

            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub
#End Region

#Region "Save()"
        ''' <summary>
        ''' Inserts or updates a version through DocumentVersion_Save and returns the integer the
        ''' procedure gives as its RETURN value. Some parameters are added only under conditions,
        ''' and then the procedure receives no argument for them from here: the two error dates only
        ''' when IsCorrectDBDate accepts them, and the three PDF paths only when they are not
        ''' Nothing. Any exception, including a failed Open, is caught, and the Catch returns False,
        ''' which converts to 0, so callers see 0 on any failure.
        ''' </summary>
        Public Overrides Function Save(documentVersion As Model.DocumentVersion) As Integer
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_Save", conn)
            Dim ReturnId As Integer = 0
            ' Local Guid for @GUID. It keeps its default value unless the parse below succeeds.
            Dim documentVersionId As Guid
            Try
                'Setup Parameters
                With cmd.Parameters
                    ' Id and DocumentId are both sent, so the procedure gets the version id and
                    ' the owning document id together.
                    .Add("@DocumentVersionId", SqlDbType.Int).Value = documentVersion.Id
                    .Add("@RefDocumentId", SqlDbType.Int).Value = documentVersion.DocumentId
                    .Add("@MajorVersion", SqlDbType.Int).Value = documentVersion.MajorVersion
                    .Add("@MinorVersion", SqlDbType.Int).Value = documentVersion.MinorVersion
                    .Add("@Active", SqlDbType.Bit).Value = documentVersion.Active
                    .Add("@ActiveDraft", SqlDbType.Bit).Value = documentVersion.ActiveDraft
                    ' Declared with size 255, the same size used for the PDF path parameters.
                    .Add("@Path", SqlDbType.NVarChar, 255).Value = documentVersion.Path
                    Try
                        ' The model holds the identifier as text, as the GUID reader properties
                        ' produce it, and New Guid parses it here. A parse failure is caught by
                        ' the empty Catch and leaves documentVersionId as it was declared.
                        documentVersionId = New Guid(documentVersion.Guid)
                    Catch ex As Exception
                    End Try
                    ' Added on every call, whether or not the parse above succeeded.
                    .Add("@GUID", SqlDbType.UniqueIdentifier).Value = documentVersionId
                    .Add("@Description", SqlDbType.NText).Value = documentVersion.Description
                    .Add("@DocumentStoreId", SqlDbType.Int).Value = documentVersion.DocumentStoreId
                    ' IndexErrorMessage is always sent, unlike IndexLastError below, which depends
                    ' on the date check.
                    .Add("@IndexErrorMessage", SqlDbType.NVarChar).Value = documentVersion.IndexErrorMessage

                    ' IndexLastError is sent only when the shared IsCorrectDBDate check accepts
                    ' it. Otherwise @IndexLastError is not added at all.
                    If Fundamentals.General.IsCorrectDBDate(documentVersion.IndexLastError) Then
                        .Add("@IndexLastError", SqlDbType.DateTime).Value = documentVersion.IndexLastError
                    End If
                    ' Sent as bigint, the same type the loads read back with GetLong.
                    .Add("@FileSize", SqlDbType.BigInt).Value = documentVersion.FileSize
                    ' @EncryptContractId is always 0 from this method, whatever the model holds.
                    .Add("@EncryptContractId", SqlDbType.Int).Value = 0
                    ' ImageSize is text on the model and goes out as an nvarchar of size 50.
                    .Add("@ImageSize", SqlDbType.NVarChar, 50).Value = documentVersion.ImageSize

                    ' ImageLastError follows the same rule as IndexLastError: it is added only
                    ' when the date check accepts it.
                    If Fundamentals.General.IsCorrectDBDate(documentVersion.ImageLastError) Then
                        .Add("@ImageLastError", SqlDbType.DateTime).Value = documentVersion.ImageLastError
                    End If

                    ' Each PDF path is added only when it is not Nothing, so an unset path sends
                    ' no value.
                    If documentVersion.PathToPdf IsNot Nothing Then
                        .Add("@PathToPdf", SqlDbType.NVarChar, 255).Value = documentVersion.PathToPdf
                    End If
                    If documentVersion.PathToPdfA IsNot Nothing Then
                        .Add("@PathToPdfA", SqlDbType.NVarChar, 255).Value = documentVersion.PathToPdfA
                    End If

                    ' PathToPdfPreview, which only the active-version load reads, follows the same
                    ' not-Nothing rule.
                    If documentVersion.PathToPdfPreview IsNot Nothing Then
                        .Add("@PathToPdfPreview", SqlDbType.NVarChar, 255).Value = documentVersion.PathToPdfPreview
                    End If

                    ' ReturnValue direction captures the procedure's RETURN. It is read right
                    ' after ExecuteNonQuery, while still inside the Try.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                cmd.CommandType = CommandType.StoredProcedure

                conn.Open()
                cmd.ExecuteNonQuery()
                ' If this conversion throws, the Catch below handles it like any other failure and
                ' the method returns 0.
                ReturnId = CInt(cmd.Parameters("@ReturnId").Value)
            Catch ex As Exception
                ' The Finally block still runs before the function returns from here.
                Return False
            Finally
                conn.Close()
            End Try

            ' Reached only when no exception was thrown; the failure path returns from inside the
            ' Catch.
            Return ReturnId
        End Function
#End Region

#Region "DeleteAll()"
        Public Overrides Sub DeleteAll(documentId As Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_DeleteAll", conn)

            'Setup Parameters
            cmd.Parameters.Add("@RefDocumentId", SqlDbType.Int).Value = documentId
            cmd.CommandType = CommandType.StoredProcedure

            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub
#End Region

#Region "SaveDescription()"
        Public Overrides Sub SaveDescription(documentVersionId As Integer, description As String, Optional replaceAllDescription As Boolean = False)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_SaveDescription", conn)
            Try
                'Setup Parameters
                With cmd.Parameters
                    .Add("@DocumentVersionId", SqlDbType.Int).Value = documentVersionId
                    ' NText carries a description of any length, and no size is declared.
                    .Add("@Description", SqlDbType.NText).Value = description
                    .Add("@ReplaceAll", SqlDbType.Bit).Value = replaceAllDescription
                End With
                cmd.CommandType = CommandType.StoredProcedure

                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
                ' Close and then Dispose are both called on the same connection, and SqlConnection
                ' allows that sequence.
                conn.Dispose()
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Records a signing type against a version through DocumentVersion_SaveCertifiedBySigning
        ''' and returns the procedure's RETURN value. Unlike Save, there is no Catch here, so a
        ''' failure reaches the caller after the Finally closes and disposes the connection.
        ''' </summary>
        Public Overrides Function SaveCertifiedBySigning(documentVersionId As Integer, signingType As SigningEnums.SigningType) As Integer
            Dim conn = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd = New SqlCommand("DocumentVersion_SaveCertifiedBySigning", conn)
            Dim ReturnId = 0
            Try
                'Setup Parameters
                With cmd.Parameters
                    .Add("@DocumentVersionId", SqlDbType.Int).Value = documentVersionId
                    ' CInt gives the enum's underlying integer, so renumbering SigningType members
                    ' changes what is stored.
                    .Add("@CertifiedBySigning", SqlDbType.Int).Value = CInt(signingType)
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                cmd.CommandType = CommandType.StoredProcedure

                conn.Open()
                cmd.ExecuteNonQuery()
                ' Read while still inside the Try, right after the procedure has run.
                ReturnId = CInt(cmd.Parameters("@ReturnId").Value)
            Finally
                conn.Close()
                conn.Dispose()
            End Try

            Return ReturnId
        End Function

        Public Overrides Function VerifyDocumentVersion(documentVersionId As Integer) As Boolean
            Throw New NotImplementedException("Not implemented")
        End Function

        Public Overrides Sub MakeDraft(documentVersionId As Integer, actionId As Enums.DocumentVersionLogAction, mergeRequired As Boolean)

        End Sub

        Public Overrides Function Publish(documentVersionId As Integer, actionId As Enums.DocumentVersionLogAction, mergeRequired As Boolean, changedOnDocumentFlow As Boolean) As Integer

        End Function

        Public Overrides Function Rollback(documentVersionId As Integer, actionType As Enums.ActionType, description As String) As String

        End Function

#Region "LoadLatestPublishFromLog()"
        ''' <summary>
        ''' Loads the latest publish entry of a document through
        ''' DocumentVersion_LoadLatestPublishFromLog. The result is a DocumentVersion with only the
        ''' version id, document id and version numbers set. Returns Nothing when there is no row.
        ''' </summary>
        Public Overrides Function LoadLatestPublishFromLog(documentId As Integer) As Model.DocumentVersion
            Dim objectData As Model.DocumentVersion = Nothing
            Dim dr As DocumentVersionLoadLatestPublishFromLog = Nothing
            Try
                dr = New DocumentVersionLoadLatestPublishFromLog(DocumentVersionLoadLatestPublishFromLog_DR(documentId))
                ' Only the first row is used, the same as in the other single-row loads.
                If dr.Read() Then
                    objectData = New Model.DocumentVersion(DatabaseProvider)
                    FillProperties(objectData, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return objectData
        End Function

        ''' <summary>
        ''' Reader for the log query. Closing it closes its connection, and a failed ExecuteReader
        ''' closes the connection before rethrowing.
        ''' </summary>
        Private Function DocumentVersionLoadLatestPublishFromLog_DR(documentId As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentVersion_LoadLatestPublishFromLog", conn)

            'Setup Parameters
            cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
            cmd.CommandType = CommandType.StoredProcedure

            conn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Only four fields are copied. Every other property of the returned object keeps what the
        ''' Model.DocumentVersion constructor gave it, so its paths, flags and creator data do not
        ''' come from the database.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.DocumentVersion, dr As DocumentVersionLoadLatestPublishFromLog)
            ObjectData.Id = dr.DocumentVersionId
            ' This result set names the owning document column DocumentId, where the other loads
            ' use RefDocumentId.
            ObjectData.DocumentId = dr.DocumentId
            ObjectData.MajorVersion = dr.MajorVersion
            ObjectData.MinorVersion = dr.MinorVersion
        End Sub

        ''' <summary>
        ''' Four-column wrapper for the log query; GetOrdinal throws if any of the four names is
        ''' missing.
        ''' </summary>
        Private Class DocumentVersionLoadLatestPublishFromLog
            Inherits Database.Provider.StoredProcedureWrapperBase
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Private _DocumentVersionId As Integer
            Private _DocumentId As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer

            Protected Overrides Sub GetOrdinal()
                _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
                _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
                _MajorVersion = SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = SQLDataReader.GetOrdinal("MinorVersion")
            End Sub

            Public ReadOnly Property DocumentVersionId As Integer
                Get
                    Return GetInteger(_DocumentVersionId)
                End Get
            End Property


            ''' <summary>
            ''' Reads DocumentId, this result set's name for the owning document, which
            ''' FillProperties copies to the model's DocumentId.
            ''' </summary>
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property MajorVersion As Integer
                Get
                    Return GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion As Integer
                Get
                    Return GetInteger(_MinorVersion)
                End Get
            End Property

        End Class
#End Region

    End Class
End Namespace
