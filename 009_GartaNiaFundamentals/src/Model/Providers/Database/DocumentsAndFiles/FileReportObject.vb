' Builds the lists behind project reports from SQL Server. Each public Load method calls a private
' _DR function that runs one stored procedure with the file id and the current user id. The
' resulting SqlDataReader is wrapped in a nested reader class, and every row goes to the
' FillProperties overload matching that reader's type. FillProperties groups rows into
' Model.DocumentsAndFiles.FileReportObject entries. A dictionary keyed by object id recognises
' rows for an entry already built, and a list keeps entries in the order they first appear. Only
' that list is returned; the dictionaries are dropped when the Load method ends.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.DocumentsAndFiles
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Providers.DocumentsAndFiles
Imports GartaNia.Fundamentals.Model.Users
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.DocumentsAndFiles
    ''' <summary>
    ''' Declares no fields of its own, so each Load method builds fresh dictionaries and a fresh
    ''' list and the methods can be called in any order.
    ''' </summary>
    Public Class FileReportObject
        Inherits Providers.DocumentsAndFiles.FileReportObject

#Region "Constructor"
        ''' <summary>
        ''' Accepts only a Database.Provider, so the provider handed to the base constructor is of
        ''' the type the DatabaseProvider property casts to.
        ''' </summary>
        Sub New(ByVal provider As Database.Provider)
            MyBase.New(provider)

        End Sub
#End Region 'Constructor

#Region "Database Provider"
        ''' <summary>
        ''' DirectCast throws InvalidCastException instead of returning Nothing if Provider is not a
        ''' Database.Provider. Every _DR function takes its connection string and user id through
        ''' this property.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Database.Provider
            Get
                Return DirectCast(Provider, Database.Provider)
            End Get
        End Property
#End Region 'Database Provider

#Region "LoadAllNotes"
        ''' <summary>
        ''' Returns one entry per object that has notes, with one Note added per row. Objects come
        ''' from five tables, so the outer dictionary is keyed by TableId and each inner one by
        ''' ObjectId. An id only matches within its own table: a file with ObjectId 7 and a folder
        ''' with ObjectId 7 become two separate entries.
        ''' </summary>
        Public Overrides Function LoadAllNotes(ByVal fileId As Integer) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)
            'Key First: TableId: 5 file <File Object; 4 project <Project object>, 3 Folder <folder object> 
            'Key Second ObjectId
            Dim fileReportDictionary As New GartaNiaDictionary(Of TableId, GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))

            ' All five inner dictionaries are created before reading because FillProperties only
            ' looks up the outer dictionary by the row's TableId and never adds a missing key.
            fileReportDictionary.Add(TableId.Files, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))
            fileReportDictionary.Add(TableId.Projects, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))
            fileReportDictionary.Add(TableId.ProjectFolders, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))
            fileReportDictionary.Add(TableId.FormDesign, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))
            fileReportDictionary.Add(TableId.Forms, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))

            ' Holds entries in first-seen order; the dictionaries only answer whether an object
            ' already has an entry.
            Dim fileReportObjectList As New GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)

            ' dr starts as Nothing so the Finally block can tell whether LoadAllNotes_DR returned
            ' a reader; if that call throws, there is nothing to close.
            Dim dr As LoadAllNotesDR = Nothing
            Try
                dr = New LoadAllNotesDR(LoadAllNotes_DR(fileId))
                ' One row is one note, so an object with three notes arrives as three rows and
                ' ends as one entry holding three notes.
                While dr.Read()
                    FillProperties(fileReportDictionary, dr, fileReportObjectList)
                End While
            Finally
                ' Runs even when FillProperties throws partway through the rows. The connection
                ' was opened with CommandBehavior.CloseConnection, so it is released together with
                ' the underlying reader rather than separately.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return fileReportObjectList
        End Function
        ''' <summary>
        ''' Turns one row into a Note and either appends it to the entry already built for the row's
        ''' TableId and ObjectId or creates that entry. The overload is chosen by the reader type,
        ''' so each Load method reaches only its own FillProperties.
        ''' </summary>
        Private Sub FillProperties(ByVal fileReportDictionary As GartaNiaDictionary(Of TableId, GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject)), ByVal dr As LoadAllNotesDR, ByRef fileReportObjectList As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject))

            ' A new Note is created for every row, including rows for an existing entry. Subject
            ' and body pass through Note.XMLDecode here, whereas the folder and document note
            ' loaders assign the column values as read.
            Dim newNote As GartaNia.Fundamentals.Model.Note = Global.GartaNia.Fundamentals.Model.Note.Create(DatabaseProvider)
            newNote.Subject = Note.XMLDecode(dr.Note_Subject)
            newNote.Body = Note.XMLDecode(dr.Note_Body)
            newNote.Edited = dr.Note_LastEdited
            ' Resolves the last editor's id through the provider's UserInformation and keeps only
            ' DisplayName. This is one call per row, so ten notes by the same user make ten
            ' LoadById calls.
            newNote.EditedByLoginName = DatabaseProvider.UserInformation.LoadById(dr.Note_LastEditedBy).DisplayName

            Dim currentTypeReportDictionary As GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject)

            ' Picks the inner dictionary for the row's table. There is no Case Else, so the row's
            ' TableId must be one of the five keys added in LoadAllNotes; for any other value
            ' currentTypeReportDictionary is still Nothing when ContainsKey is reached.
            Select Case CType(dr.TableId, TableId)
                Case TableId.Files
                    currentTypeReportDictionary = fileReportDictionary(TableId.Files)
                Case TableId.Projects
                    currentTypeReportDictionary = fileReportDictionary(TableId.Projects)
                Case TableId.ProjectFolders
                    currentTypeReportDictionary = fileReportDictionary(TableId.ProjectFolders)
                Case TableId.Forms
                    currentTypeReportDictionary = fileReportDictionary(TableId.Forms)
                Case TableId.FormDesign
                    currentTypeReportDictionary = fileReportDictionary(TableId.FormDesign)
            End Select

            ' An existing entry only gains the note; its name, type and path stay as the first row
            ' for that object set them.
            If currentTypeReportDictionary.ContainsKey(dr.ObjectId) Then
                currentTypeReportDictionary(dr.ObjectId).Notes.Add(newNote)
            Else
                ' First row for this TableId and ObjectId pair: name, display type and path are
                ' taken from this row only.
                Dim reportObject As New Model.DocumentsAndFiles.FileReportObject(DatabaseProvider)
                With reportObject
                    .ObjectName = dr.ObjectName
                    ' Files and projects keep ObjectType as returned by the procedure, while
                    ' folder and form rows replace it with a localised label. FormDesign rows use
                    ' their ObjectType column as the label key itself.
                    Select Case CType(dr.TableId, TableId)
                        Case TableId.Files
                            .ObjectType = dr.ObjectType
                        Case TableId.Projects
                            .ObjectType = dr.ObjectType
                        Case TableId.ProjectFolders
                            ' IsImageFolder is an Integer here and VB converts it to Boolean in
                            ' the If. Any non-zero value, such as 1, selects the media folder
                            ' label, and 0 selects the document folder label.
                            If dr.IsImageFolder Then
                                .ObjectType = Fundamentals.Label.GetLabel("@General_MediaFolder", DatabaseProvider)
                            Else
                                .ObjectType = Fundamentals.Label.GetLabel("@DocumentFolder", DatabaseProvider)
                            End If
                        Case TableId.Forms
                            .ObjectType = Fundamentals.Label.GetLabel("@General_FormFolder", DatabaseProvider)
                        Case TableId.FormDesign
                            .ObjectType = Fundamentals.Label.GetLabel(dr.ObjectType, DatabaseProvider)
                    End Select

                    ' Collapses doubled backslashes first, then turns the remaining ones into
                    ' forward slashes. For example, Proj\\Docs\Plans becomes Proj\Docs\Plans and
                    ' then Proj/Docs/Plans. Swapping the two Replace calls would turn each doubled
                    ' backslash into //. A trailing slash is kept in this loader.
                    .Path = dr.Path.Replace("\\", "\").Replace("\", "/")
                End With

                reportObject.Notes.Add(newNote)

                ' The entry goes into both collections in the same step, so the dictionary and the
                ' list always hold the same objects.
                currentTypeReportDictionary.Add(dr.ObjectId, reportObject)
                fileReportObjectList.Add(reportObject)
            End If
        End Sub

        ''' <summary>
        ''' Opens a connection and returns a reader over the notes procedure. If ExecuteReader
        ''' throws, the connection is disposed and the exception rethrown, so no open connection is
        ''' left without a reader to close it.
        ''' </summary>
        Private Function LoadAllNotes_DR(ByVal fileId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("ReportOnProject_Project_All_Notes", cn)

            ' The integer file id is assigned to @FileId and the provider's current user to
            ' @UserId. Every _DR function in this class sends these same two parameters.
            cm.Parameters.Add("@FileId", SqlDbType.NVarChar).Value = fileId
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                ' CommandBehavior.CloseConnection means closing the returned reader also closes
                ' cn. On success this function never closes cn itself, so the caller's Close is
                ' what releases it.
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Private and nested, so only LoadAllNotes and its FillProperties overload use it. Its
        ''' type is what selects that overload.
        ''' </summary>
        Private Class LoadAllNotesDR
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Column positions are looked up by name once per reader. The private fields below
            ''' hold ordinals, which the properties pass to GartaNiaDB on each read. Every name
            ''' listed must match a column the procedure returns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ObjectId = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ObjectName = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectName")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _Note_Subject = GartaNiaDB.SQLDataReader.GetOrdinal("Note_Subject")
                _Note_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Note_LastEdited")
                _Note_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Note_LastEditedBy")
                _Note_Body = GartaNiaDB.SQLDataReader.GetOrdinal("Note_Body")
                _ObjectType = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectType")
                _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
            End Sub

#Region "Properties"

            Private _ObjectId As Integer
            Public ReadOnly Property ObjectId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ObjectId)
                End Get
            End Property

            Private _TableId As Integer
            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Private _ObjectName As Integer
            Public ReadOnly Property ObjectName As String
                Get
                    Return GartaNiaDB.GetString(_ObjectName)
                End Get
            End Property

            ''' <summary>
            ''' Returned as Integer, not Boolean. FillProperties relies on VB's implicit conversion
            ''' in its If, where 0 is False and any other value True.
            ''' </summary>
            Private _IsImageFolder As Integer
            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Private _Note_Subject As Integer
            Public ReadOnly Property Note_Subject As String
                Get
                    Return GartaNiaDB.GetString(_Note_Subject)
                End Get
            End Property

            Private _Note_LastEdited As Integer
            Public ReadOnly Property Note_LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Note_LastEdited)
                End Get
            End Property

            ''' <summary>
            ''' An id, not a name; FillProperties turns it into a display name with a user lookup.
            ''' </summary>
            Private _Note_LastEditedBy As Integer
            Public ReadOnly Property Note_LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Note_LastEditedBy)
                End Get
            End Property

            Private _Note_Body As Integer
            Public ReadOnly Property Note_Body As String
                Get
                    Return GartaNiaDB.GetString(_Note_Body)
                End Get
            End Property

            ''' <summary>
            ''' Shown as it stands for files and projects, used as a label key for FormDesign rows,
            ''' and ignored for folders and forms.
            ''' </summary>
            Private _ObjectType As Integer
            Public ReadOnly Property ObjectType As String
                Get
                    Return GartaNiaDB.GetString(_ObjectType)
                End Get
            End Property

            ''' <summary>
            ''' Path as returned by the procedure; backslash normalisation happens in
            ''' FillProperties, not here.
            ''' </summary>
            Private _Path As Integer
            Public ReadOnly Property Path As String
                Get
                    Return GartaNiaDB.GetString(_Path)
                End Get
            End Property

#End Region 'Properties
        End Class
#End Region 'LoadAllNotes

#Region "LoadTasks"
        ''' <summary>
        ''' Returns one entry per file or project that has tasks, with one TaskNotification added
        ''' per row. Only the Files and Projects dictionaries are prepared, so each row's TableId
        ''' must be one of those two.
        ''' </summary>
        Public Overrides Function LoadTasks(ByVal fileId As Integer) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)
            'Key First: TableId: 4 project <Project object>, 5 file <File Object>
            'Key Second ObjectId
            Dim fileReportDictionary As New GartaNiaDictionary(Of TableId, GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))

            fileReportDictionary.Add(TableId.Files, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))
            fileReportDictionary.Add(TableId.Projects, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))

            Dim fileReportObjectList As New GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)

            Dim dr As LoadTasksDR = Nothing
            Try
                dr = New LoadTasksDR(LoadTasks_DR(fileId))
                ' Rows for the same object may carry different FileType values. FillProperties
                ' collects each distinct non-empty one on the entry.
                While dr.Read()
                    FillProperties(fileReportDictionary, dr, fileReportObjectList)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return fileReportObjectList
        End Function
        ''' <summary>
        ''' Builds a TaskNotification from the row and attaches it to the entry for the row's table
        ''' and object, creating the entry the first time that pair appears.
        ''' </summary>
        Private Sub FillProperties(ByVal fileReportDictionary As GartaNiaDictionary(Of TableId, GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject)), ByVal dr As LoadTasksDR, ByRef fileReportObjectList As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject))
            ' The value is held as the base Notification type, so setting AssignedTo and DueDate
            ' needs the DirectCast to TaskNotification below. Those casts assume Create returned a
            ' TaskNotification.
            Dim newNotification As GartaNia.Fundamentals.Model.Notification.Notification = TaskNotification.Create(DatabaseProvider)
            newNotification.Subject = dr.Notification_Subject
            ' An AssignedTo of 0 means no assignee. Instead of a user lookup, a new
            ' UserInformation is built whose DisplayName is the localised not-assigned label, so
            ' the report still has a name to show. Any other value is loaded by id.
            If dr.Notification_AssignedTo = 0 Then
                Dim notAssignedUser As GartaNia.Fundamentals.Model.Users.UserInformation = Global.GartaNia.Fundamentals.Model.Users.UserInformation.Create(DatabaseProvider)
                notAssignedUser.DisplayName = Fundamentals.Label.GetLabel("@Report_NotAssigned", DatabaseProvider)
                DirectCast(newNotification, TaskNotification).AssignedTo = notAssignedUser
            Else
                DirectCast(newNotification, TaskNotification).AssignedTo = DatabaseProvider.UserInformation.LoadById(dr.Notification_AssignedTo)
            End If
            DirectCast(newNotification, TaskNotification).DueDate = dr.Notification_DueDate

            Dim currentTypeReportDictionary As GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject)
            ' Same rule as in the notes loader: with no Case Else, a TableId other than Files or
            ' Projects leaves currentTypeReportDictionary as Nothing.
            Select Case CType(dr.TableId, TableId)
                Case TableId.Files
                    currentTypeReportDictionary = fileReportDictionary(TableId.Files)
                Case TableId.Projects
                    currentTypeReportDictionary = fileReportDictionary(TableId.Projects)
            End Select

            If currentTypeReportDictionary.ContainsKey(dr.ObjectId) Then
                currentTypeReportDictionary(dr.ObjectId).Tasks.Add(newNotification)
                ' For an existing entry, FileType is added only if it is non-empty and not already
                ' present. Rows typed pdf, docx, pdf therefore leave FileTypes as pdf, docx.
                If Not String.IsNullOrEmpty(dr.FileType) Then
                    If Not currentTypeReportDictionary(dr.ObjectId).FileTypes.Contains(dr.FileType) Then
                        currentTypeReportDictionary(dr.ObjectId).FileTypes.Add(dr.FileType)
                    End If
                End If
            Else
                Dim reportObject As New Model.DocumentsAndFiles.FileReportObject(DatabaseProvider)
                With reportObject
                    .ObjectName = dr.ObjectName
                    ' ObjectType is always the procedure's value here, with no label lookup for
                    ' any table.
                    .ObjectType = dr.ObjectType
                    ' Same backslash normalisation as the other loaders; a trailing slash is not
                    ' trimmed.
                    .Path = dr.Path.Replace("\\", "\").Replace("\", "/")
                    ' The first row's FileType is added without the Contains check applied to
                    ' later rows.
                    If Not String.IsNullOrEmpty(dr.FileType) Then
                        .FileTypes.Add(dr.FileType)
                    End If
                End With

                reportObject.Tasks.Add(newNotification)

                currentTypeReportDictionary.Add(dr.ObjectId, reportObject)
                fileReportObjectList.Add(reportObject)
            End If
        End Sub
        ''' <summary>
        ''' Same open, execute and dispose-on-failure pattern as LoadAllNotes_DR, running the tasks
        ''' procedure; the returned reader owns the connection.
        ''' </summary>
        Private Function LoadTasks_DR(ByVal fileId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("ReportOnProject_Project_Tasks", cn)

            cm.Parameters.Add("@FileId", SqlDbType.NVarChar).Value = fileId
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' GetOrdinal below also resolves IsImageFolder and Notification_Created, which
        ''' FillProperties does not read. SqlDataReader.GetOrdinal throws for a name that is not in
        ''' the result, so the tasks procedure must return those columns too.
        ''' </summary>
        Private Class LoadTasksDR
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _ObjectId = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ObjectName = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectName")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _Notification_Subject = GartaNiaDB.SQLDataReader.GetOrdinal("Notification_Subject")
                _Notification_AssignedTo = GartaNiaDB.SQLDataReader.GetOrdinal("Notification_AssignedTo")
                _Notification_DueDate = GartaNiaDB.SQLDataReader.GetOrdinal("Notification_DueDate")
                _Notification_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Notification_Created")
                _ObjectType = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectType")
                _FileType = GartaNiaDB.SQLDataReader.GetOrdinal("FileType")
                _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
            End Sub

#Region "Properties"

            Private _ObjectId As Integer
            Public ReadOnly Property ObjectId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ObjectId)
                End Get
            End Property

            Private _TableId As Integer
            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Private _ObjectName As Integer
            Public ReadOnly Property ObjectName As String
                Get
                    Return GartaNiaDB.GetString(_ObjectName)
                End Get
            End Property

            Private _IsImageFolder As Integer
            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Private _Notification_Subject As Integer
            Public ReadOnly Property Notification_Subject As String
                Get
                    Return GartaNiaDB.GetString(_Notification_Subject)
                End Get
            End Property

            ''' <summary>
            ''' Zero is the value FillProperties treats as unassigned.
            ''' </summary>
            Private _Notification_AssignedTo As Integer
            Public ReadOnly Property Notification_AssignedTo As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Notification_AssignedTo)
                End Get
            End Property

            Private _Notification_DueDate As Integer
            Public ReadOnly Property Notification_DueDate As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Notification_DueDate)
                End Get
            End Property

            Private _Notification_Created As Integer
            Public ReadOnly Property Notification_Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Notification_Created)
                End Get
            End Property

            Private _ObjectType As Integer
            Public ReadOnly Property ObjectType As String
                Get
                    Return GartaNiaDB.GetString(_ObjectType)
                End Get
            End Property

            ''' <summary>
            ''' FillProperties ignores this column whenever String.IsNullOrEmpty is true for it.
            ''' </summary>
            Private _FileType As Integer
            Public ReadOnly Property FileType As String
                Get
                    Return GartaNiaDB.GetString(_FileType)
                End Get
            End Property

            Private _Path As Integer
            Public ReadOnly Property Path As String
                Get
                    Return GartaNiaDB.GetString(_Path)
                End Get
            End Property

#End Region 'Properties
        End Class
#End Region 'LoadTasks

#Region "LoadFileFolderNotes"
        ''' <summary>
        ''' Returns one entry per folder or form folder that has notes. Only the ProjectFolders and
        ''' Forms dictionaries exist. The display type comes from the row's flags, not from its
        ''' TableId.
        ''' </summary>
        Public Overrides Function LoadFileFolderNotes(fileId As Integer) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)
            'Key First: TableId: ProjectFolder = 3,
            'Key Second ObjectId
            Dim fileReportDictionary As New GartaNiaDictionary(Of TableId, GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))

            fileReportDictionary.Add(TableId.ProjectFolders, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))
            fileReportDictionary.Add(TableId.Forms, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))

            Dim fileReportObjectList As New GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)

            Dim dr As LoadFileFolderNotesDR = Nothing
            Try
                dr = New LoadFileFolderNotesDR(LoadFileFolderNotes_DR(fileId))
                While dr.Read()
                    FillProperties(fileReportDictionary, dr, fileReportObjectList)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return fileReportObjectList
        End Function
        ''' <summary>
        ''' Groups notes like the LoadAllNotes overload, but reads subject and body without
        ''' XMLDecode and trims the trailing slash from the path.
        ''' </summary>
        Private Sub FillProperties(ByVal fileReportDictionary As GartaNiaDictionary(Of TableId, GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject)), ByVal dr As LoadFileFolderNotesDR, ByRef fileReportObjectList As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject))

            Dim newNote As GartaNia.Fundamentals.Model.Note = Global.GartaNia.Fundamentals.Model.Note.Create(DatabaseProvider)
            newNote.Subject = dr.Note_Subject
            newNote.Body = dr.Note_Body
            newNote.Edited = dr.Note_LastEdited
            ' Uses the shared UserInformation.LoadById with the base Provider rather than
            ' DatabaseProvider.UserInformation; only DisplayName is kept, one call per row.
            newNote.EditedByLoginName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.Note_LastEditedBy, "").DisplayName

            Dim currentTypeReportDictionary As GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject)

            ' With no Case Else, the row's TableId must be Forms or ProjectFolders, or
            ' currentTypeReportDictionary is still Nothing at ContainsKey.
            Select Case CType(dr.TableId, TableId)
                Case TableId.Forms
                    currentTypeReportDictionary = fileReportDictionary(TableId.Forms)
                Case TableId.ProjectFolders
                    currentTypeReportDictionary = fileReportDictionary(TableId.ProjectFolders)
            End Select

            If currentTypeReportDictionary.ContainsKey(dr.ObjectId) Then
                currentTypeReportDictionary(dr.ObjectId).Notes.Add(newNote)
            Else
                Dim reportObject As New Model.DocumentsAndFiles.FileReportObject(DatabaseProvider)
                With reportObject
                    .ObjectName = dr.ObjectName
                    ' Flags are checked in order, so IsImageFolder wins over IsFormFolder: a row
                    ' with both set is labelled a media folder. A row with neither set becomes a
                    ' document folder, even if its TableId is Forms.
                    If dr.IsImageFolder Then
                        .ObjectType = Fundamentals.Label.GetLabel("@General_MediaFolder", DatabaseProvider)
                    ElseIf dr.IsFormFolder Then
                        .ObjectType = Fundamentals.Label.GetLabel("@General_FormFolder", DatabaseProvider)
                    Else
                        .ObjectType = Fundamentals.Label.GetLabel("@DocumentFolder", DatabaseProvider)
                    End If
                    ' After normalisation, trailing slashes are removed. For example, Proj\\Docs\
                    ' becomes Proj\Docs\, then Proj/Docs/, then Proj/Docs. TrimEnd removes every
                    ' trailing slash, so Proj/Docs// also ends as Proj/Docs.
                    .Path = dr.Path.Replace("\\", "\").Replace("\", "/")
                    .Path = .Path.TrimEnd("/"c)
                End With

                reportObject.Notes.Add(newNote)

                ' Added to the dictionary and the list together so both keep the same set of
                ' entries.
                currentTypeReportDictionary.Add(dr.ObjectId, reportObject)
                fileReportObjectList.Add(reportObject)
            End If
        End Sub
        ''' <summary>
        ''' Runs the folder notes procedure with the same parameters and connection handling as the
        ''' other _DR functions.
        ''' </summary>
        Private Function LoadFileFolderNotes_DR(ByVal fileId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("ReportOnProject_Project_Folder_Notes", cn)

            cm.Parameters.Add("@FileId", SqlDbType.NVarChar).Value = fileId
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Converts both folder flags to Boolean inside the reader, whereas the other readers
        ''' return IsImageFolder as a raw Integer.
        ''' </summary>
        Private Class LoadFileFolderNotesDR
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _ObjectId = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ObjectName = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectName")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _Note_Subject = GartaNiaDB.SQLDataReader.GetOrdinal("Note_Subject")
                _Note_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Note_LastEdited")
                _Note_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Note_LastEditedBy")
                _Note_Body = GartaNiaDB.SQLDataReader.GetOrdinal("Note_Body")
                _IsFormFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsFormFolder")
                _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
            End Sub

#Region "Properties"

            Private _ObjectId As Integer
            Public ReadOnly Property ObjectId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ObjectId)
                End Get
            End Property

            Private _TableId As Integer
            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Private _ObjectName As Integer
            Public ReadOnly Property ObjectName As String
                Get
                    Return GartaNiaDB.GetString(_ObjectName)
                End Get
            End Property

            Private _IsImageFolder As Integer
            Public ReadOnly Property IsImageFolder As Boolean
                Get
                    ' CType from Integer to Boolean: 0 gives False, and any other value, such as 1
                    ' or -1, gives True.
                    Return CType(GartaNiaDB.GetInteger(_IsImageFolder), Boolean)
                End Get
            End Property

            Private _Note_Subject As Integer
            Public ReadOnly Property Note_Subject As String
                Get
                    Return GartaNiaDB.GetString(_Note_Subject)
                End Get
            End Property

            Private _Note_LastEdited As Integer
            Public ReadOnly Property Note_LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Note_LastEdited)
                End Get
            End Property

            Private _Note_LastEditedBy As Integer
            Public ReadOnly Property Note_LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Note_LastEditedBy)
                End Get
            End Property

            Private _Note_Body As Integer
            Public ReadOnly Property Note_Body As String
                Get
                    Return GartaNiaDB.GetString(_Note_Body)
                End Get
            End Property

            Private _IsFormFolder As Integer
            Public ReadOnly Property IsFormFolder As Boolean
                Get
                    ' Same conversion as IsImageFolder; FillProperties checks it only when
                    ' IsImageFolder is False.
                    Return CType(GartaNiaDB.GetInteger(_IsFormFolder), Boolean)
                End Get
            End Property

            Private _Path As Integer
            Public ReadOnly Property Path As String
                Get
                    Return GartaNiaDB.GetString(_Path)
                End Get
            End Property
#End Region 'Properties
        End Class
#End Region

#Region "LoadDocumentNotes"
        ''' <summary>
        ''' Returns one entry per document that has notes. Documents come from a single table, so
        ''' one dictionary keyed by DocumentId replaces the two-level TableId/ObjectId structure.
        ''' </summary>
        Public Overrides Function LoadDocumentNotes(ByVal fileId As Integer) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)
            'Key: DocumentId
            Dim fileReportDictionary As New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject)
            Dim fileReportObjectList As New GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)

            Dim dr As LoadDocumentNotesDR = Nothing
            Try
                dr = New LoadDocumentNotesDR(LoadDocumentNotes_DR(fileId))
                While dr.Read()
                    FillProperties(fileReportDictionary, dr, fileReportObjectList)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return fileReportObjectList
        End Function
        ''' <summary>
        ''' Keyed only by DocumentId: the first row for a document sets title, type and path, and
        ''' every row adds one Note.
        ''' </summary>
        Private Sub FillProperties(ByVal fileReportDicrionary As GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject), ByVal dr As LoadDocumentNotesDR, ByRef fileReportObjectList As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject))
            Dim newNote As GartaNia.Fundamentals.Model.Note = Global.GartaNia.Fundamentals.Model.Note.Create(DatabaseProvider)
            newNote.Subject = dr.Note_Subject
            newNote.Body = dr.Note_Body
            newNote.Edited = dr.Note_LastEdited
            ' Editor id becomes a display name through the shared UserInformation.LoadById, called
            ' once per row.
            newNote.EditedByLoginName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.Note_LastEditedBy, "").DisplayName

            If fileReportDicrionary.ContainsKey(dr.DocumentId) Then
                fileReportDicrionary(dr.DocumentId).Notes.Add(newNote)
            Else
                Dim reportObject As New Model.DocumentsAndFiles.FileReportObject(DatabaseProvider)
                With reportObject
                    .ObjectName = dr.DocumentTitle
                    ' Document type text is used as it is returned, with no label lookup.
                    .ObjectType = dr.Document_DocumentType
                    ' Backslashes are normalised as elsewhere; a trailing slash is kept.
                    .Path = dr.Path.Replace("\\", "\").Replace("\", "/")
                End With
                reportObject.Notes.Add(newNote)

                fileReportDicrionary.Add(dr.DocumentId, reportObject)
                fileReportObjectList.Add(reportObject)
            End If
        End Sub
        ''' <summary>
        ''' Runs the document notes procedure; on success the caller's Close on the reader also
        ''' closes the connection.
        ''' </summary>
        Private Function LoadDocumentNotes_DR(ByVal fileId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("ReportOnProject_Project_Document_Notes", cn)

            cm.Parameters.Add("@FileId", SqlDbType.NVarChar).Value = fileId
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Reads document columns rather than ObjectId and TableId, which is why its FillProperties
        ''' overload needs only a single-level dictionary.
        ''' </summary>
        Private Class LoadDocumentNotesDR
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _DocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTitle")
                _Note_Subject = GartaNiaDB.SQLDataReader.GetOrdinal("Note_Subject")
                _Note_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Note_LastEdited")
                _Note_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Note_LastEditedBy")
                _Note_Body = GartaNiaDB.SQLDataReader.GetOrdinal("Note_Body")
                _Document_DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("Document_DocumentType")
                _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
            End Sub

#Region "Properties"

            Private _DocumentId As Integer
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Private _DocumentTitle As Integer
            Public ReadOnly Property DocumentTitle As String
                Get
                    Return GartaNiaDB.GetString(_DocumentTitle)
                End Get
            End Property


            Private _Note_Subject As Integer
            Public ReadOnly Property Note_Subject As String
                Get
                    Return GartaNiaDB.GetString(_Note_Subject)
                End Get
            End Property

            Private _Note_LastEdited As Integer
            Public ReadOnly Property Note_LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Note_LastEdited)
                End Get
            End Property

            Private _Note_LastEditedBy As Integer
            Public ReadOnly Property Note_LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Note_LastEditedBy)
                End Get
            End Property

            Private _Note_Body As Integer
            Public ReadOnly Property Note_Body As String
                Get
                    Return GartaNiaDB.GetString(_Note_Body)
                End Get
            End Property

            Private _Document_DocumentType As Integer
            Public ReadOnly Property Document_DocumentType As String
                Get
                    Return GartaNiaDB.GetString(_Document_DocumentType)
                End Get
            End Property

            Private _Path As Integer
            Public ReadOnly Property Path As String
                Get
                    Return GartaNiaDB.GetString(_Path)
                End Get
            End Property


#End Region 'Properties
        End Class
#End Region 'LoadDocumentNotes

#Region "LoadStructure"
        ''' <summary>
        ''' Returns one entry per object the structure procedure lists, with no notes or tasks
        ''' attached. File rows can repeat with different FileType values, which are gathered on the
        ''' entry.
        ''' </summary>
        Public Overrides Function LoadStructure(ByVal fileId As Integer) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)
            'Key First: TableId: 5 file <File Object>, 4 project <Project object>, 3 Folder <folder object> 
            'Key Second ObjectId
            Dim fileReportDictionary As New GartaNiaDictionary(Of TableId, GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))

            fileReportDictionary.Add(TableId.Files, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))
            fileReportDictionary.Add(TableId.Projects, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))
            fileReportDictionary.Add(TableId.ProjectFolders, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))
            fileReportDictionary.Add(TableId.FormDesign, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))
            fileReportDictionary.Add(TableId.Forms, New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject))

            Dim fileReportObjectList As New GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)

            Dim dr As LoadStructureDR = Nothing
            Try
                dr = New LoadStructureDR(LoadStructure_DR(fileId))
                While dr.Read()
                    ' Skips only the row whose ObjectId equals fileId and whose TableId is
                    ' Projects. With fileId 12, the row (12, Projects) is skipped, while (12,
                    ' Files) and (7, Projects) are kept. dr.TableId is an Integer compared with
                    ' the enum through its underlying value.
                    If dr.ObjectId <> fileId OrElse dr.TableId <> TableId.Projects Then
                        FillProperties(fileReportDictionary, dr, fileReportObjectList)
                    End If
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return fileReportObjectList
        End Function

        ''' <summary>
        ''' Creates an entry the first time a TableId and ObjectId pair appears; later rows for that
        ''' pair only contribute their FileType.
        ''' </summary>
        Private Sub FillProperties(ByVal fileReportDictionary As GartaNiaDictionary(Of TableId, GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject)), ByVal dr As LoadStructureDR, ByRef fileReportObjectList As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject))

            Dim currentTypeReportDictionary As GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject)

            ' Same five tables as LoadAllNotes, and the same need for the row's TableId to be one
            ' of them.
            Select Case CType(dr.TableId, TableId)
                Case TableId.Files
                    currentTypeReportDictionary = fileReportDictionary(TableId.Files)
                Case TableId.Projects
                    currentTypeReportDictionary = fileReportDictionary(TableId.Projects)
                Case TableId.ProjectFolders
                    currentTypeReportDictionary = fileReportDictionary(TableId.ProjectFolders)
                Case TableId.Forms
                    currentTypeReportDictionary = fileReportDictionary(TableId.Forms)
                Case TableId.FormDesign
                    currentTypeReportDictionary = fileReportDictionary(TableId.FormDesign)
            End Select

            If currentTypeReportDictionary.ContainsKey(dr.ObjectId) Then
                ' A non-empty FileType is appended here without a Contains check. An object whose
                ' rows carry pdf, pdf therefore lists pdf twice, while LoadTasks keeps each type
                ' once.
                If Not String.IsNullOrEmpty(dr.FileType) Then
                    currentTypeReportDictionary(dr.ObjectId).FileTypes.Add(dr.FileType)
                End If
            Else
                Dim reportObject As New Model.DocumentsAndFiles.FileReportObject(DatabaseProvider)
                With reportObject
                    .ObjectName = dr.ObjectName
                    Select Case CType(dr.TableId, TableId)
                        Case TableId.Files
                            .ObjectType = dr.ObjectType
                            ' Only file rows store a FileType when the entry is created. For other
                            ' tables the first row's FileType is dropped, though later rows for
                            ' the same object still add theirs through the branch above.
                            If Not String.IsNullOrEmpty(dr.FileType) Then
                                .FileTypes.Add(dr.FileType)
                            End If
                        Case TableId.Projects
                            .ObjectType = dr.ObjectType
                        Case TableId.ProjectFolders
                            ' Integer flag in an If: 0 gives the document folder label, and any
                            ' non-zero value the media folder label.
                            If dr.IsImageFolder Then
                                .ObjectType = Fundamentals.Label.GetLabel("@General_MediaFolder", DatabaseProvider)
                            Else
                                .ObjectType = Fundamentals.Label.GetLabel("@DocumentFolder", DatabaseProvider)
                            End If
                        Case TableId.Forms
                            .ObjectType = Fundamentals.Label.GetLabel("@General_FormFolder", DatabaseProvider)
                        Case TableId.FormDesign
                            .ObjectType = Fundamentals.Label.GetLabel(dr.ObjectType, DatabaseProvider)
                    End Select

                    ' Normalises backslashes and then trims trailing slashes, so Proj\Docs\ ends
                    ' as Proj/Docs.
                    .Path = dr.Path.Replace("\\", "\").Replace("\", "/")
                    .Path = .Path.TrimEnd("/"c)

                End With

                ' The dictionary and list receive the same object, so later FileType additions
                ' through the dictionary show up in the returned list.
                currentTypeReportDictionary.Add(dr.ObjectId, reportObject)
                fileReportObjectList.Add(reportObject)
            End If
        End Sub

        ''' <summary>
        ''' Runs the structure procedure with the same two parameters; the reader it returns closes
        ''' the connection when closed.
        ''' </summary>
        Private Function LoadStructure_DR(ByVal fileId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("ReportOnProject_Structure", cn)

            cm.Parameters.Add("@FileId", SqlDbType.NVarChar).Value = fileId
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Carries no note or task columns; its seven names in GetOrdinal are all the structure
        ''' procedure must return.
        ''' </summary>
        Private Class LoadStructureDR
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _ObjectId = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ObjectName = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectName")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _ObjectType = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectType")
                _FileType = GartaNiaDB.SQLDataReader.GetOrdinal("FileType")
                _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
            End Sub

#Region "Properties"

            Private _ObjectId As Integer
            Public ReadOnly Property ObjectId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ObjectId)
                End Get
            End Property

            Private _TableId As Integer
            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Private _ObjectName As Integer
            Public ReadOnly Property ObjectName As String
                Get
                    Return GartaNiaDB.GetString(_ObjectName)
                End Get
            End Property

            Private _IsImageFolder As Integer
            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Private _ObjectType As Integer
            Public ReadOnly Property ObjectType As String
                Get
                    Return GartaNiaDB.GetString(_ObjectType)
                End Get
            End Property

            Private _FileType As Integer
            Public ReadOnly Property FileType As String
                Get
                    Return GartaNiaDB.GetString(_FileType)
                End Get
            End Property

            Private _Path As Integer
            Public ReadOnly Property Path As String
                Get
                    Return GartaNiaDB.GetString(_Path)
                End Get
            End Property
#End Region 'Properties
        End Class
#End Region 'LoadStructure

#Region "LoadDocuments"
        ''' <summary>
        ''' Returns one entry per document with its last edit time, editor name, type, description
        ''' and the formats found across its rows.
        ''' </summary>
        Public Overrides Function LoadDocuments(ByVal fileId As Integer) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)
            'Key: DocumentId
            Dim fileReportObjectList As New GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)
            Dim fileReportDicrionary As New GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject)

            Dim dr As LoadDocumentsDR = Nothing
            Try
                dr = New LoadDocumentsDR(LoadDocuments_DR(fileId))
                While dr.Read()
                    FillProperties(fileReportDicrionary, dr, fileReportObjectList)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return fileReportObjectList
        End Function
        ''' <summary>
        ''' The first row for a DocumentId fills every field. Later rows only add a non-empty
        ''' Document_DocumentFormat, with no duplicate check, so two rows with the same format list
        ''' it twice.
        ''' </summary>
        Private Sub FillProperties(ByVal fileReportDicrionary As GartaNiaDictionary(Of Integer, Model.DocumentsAndFiles.FileReportObject), ByVal dr As LoadDocumentsDR, ByRef fileReportObjectList As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject))
            If fileReportDicrionary.ContainsKey(dr.DocumentId) Then
                If Not String.IsNullOrEmpty(dr.Document_DocumentFormat) Then
                    fileReportDicrionary(dr.DocumentId).FileTypes.Add(dr.Document_DocumentFormat)
                End If
            Else
                Dim reportObject As New Model.DocumentsAndFiles.FileReportObject(DatabaseProvider)
                With reportObject
                    .ObjectName = dr.DocumentTitle
                    .ObjectLastEdited = dr.Document_LastEdited
                    ' The editor id is resolved to a display name once per document, on its first
                    ' row, since later rows never reach this branch.
                    .ObjectLastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.Document_LastEditedBy, "").DisplayName
                    .ObjectType = dr.Document_DocumentType
                    If Not String.IsNullOrEmpty(dr.Document_DocumentFormat) Then
                        .FileTypes.Add(dr.Document_DocumentFormat)
                    End If
                    .ObjectDescription = dr.Document_Description
                    ' Same normalisation as the other loaders; the trailing slash is not trimmed
                    ' here.
                    .Path = dr.Path.Replace("\\", "\").Replace("\", "/")
                End With

                ' Keyed by DocumentId so repeated rows for one document merge into this entry
                ' instead of creating new ones.
                fileReportDicrionary.Add(dr.DocumentId, reportObject)
                fileReportObjectList.Add(reportObject)
            End If
        End Sub
        ''' <summary>
        ''' Runs the documents procedure; the caller's Finally block closing the reader is what
        ''' releases the connection.
        ''' </summary>
        Private Function LoadDocuments_DR(ByVal fileId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("ReportOnProject_Project_Documents", cn)

            cm.Parameters.Add("@FileId", SqlDbType.NVarChar).Value = fileId
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Reads document-level columns only. Document_LastEditedBy is an id that FillProperties
        ''' turns into a display name.
        ''' </summary>
        Private Class LoadDocumentsDR
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _DocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTitle")
                _Document_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Document_LastEdited")
                _Document_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Document_LastEditedBy")
                _Document_DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("Document_DocumentType")
                _Document_DocumentFormat = GartaNiaDB.SQLDataReader.GetOrdinal("Document_DocumentFormat")
                _Document_Description = GartaNiaDB.SQLDataReader.GetOrdinal("Document_Description")
                _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
            End Sub

#Region "Properties"

            Private _DocumentId As Integer
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Private _DocumentTitle As Integer
            Public ReadOnly Property DocumentTitle As String
                Get
                    Return GartaNiaDB.GetString(_DocumentTitle)
                End Get
            End Property

            Private _Document_LastEdited As Integer
            Public ReadOnly Property Document_LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Document_LastEdited)
                End Get
            End Property

            Private _Document_LastEditedBy As Integer
            Public ReadOnly Property Document_LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Document_LastEditedBy)
                End Get
            End Property

            Private _Document_DocumentType As Integer
            Public ReadOnly Property Document_DocumentType As String
                Get
                    Return GartaNiaDB.GetString(_Document_DocumentType)
                End Get
            End Property

            Private _Document_DocumentFormat As Integer
            ''' <summary>
            ''' May differ between rows for one document; FillProperties collects every non-empty
            ''' value into FileTypes.
            ''' </summary>
            Public ReadOnly Property Document_DocumentFormat As String
                Get
                    Return GartaNiaDB.GetString(_Document_DocumentFormat)
                End Get
            End Property

            Private _Document_Description As Integer
            Public ReadOnly Property Document_Description As String
                Get
                    Return GartaNiaDB.GetString(_Document_Description)
                End Get
            End Property

            Private _Path As Integer
            Public ReadOnly Property Path As String
                Get
                    Return GartaNiaDB.GetString(_Path)
                End Get
            End Property
#End Region 'Properties

        End Class
#End Region 'LoadDocuments

    End Class
End Namespace
