' Wraps SQL Server stored procedures and turns their result rows into the shared model objects. It
' covers case archive mappings, archive folder counts and automatic-discarding folder counts. Each
' class gets its connection string and user id through DatabaseProvider, a cast of the provider
' handed to its constructor. Reads follow one path: a private ..._DR function opens a connection
' and returns a reader with CommandBehavior.CloseConnection, a private wrapper class resolves
' column ordinals and exposes typed getters, and the public method copies each row into a model
' object before closing the wrapper. Save, CheckName and Delete build, open, execute and close
' their own command within Try/Finally.
Imports System.IO
Imports System.Net.Mail
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Common
Imports GartaNia.Fundamentals.Enums.DocumentBox
Imports GartaNia.Fundamentals.Enums.FileProviders
Imports GartaNia.Fundamentals.Enums.Settings
Imports GartaNia.Fundamentals.Enums.Settings.Email
Imports GartaNia.Fundamentals.Enums.Settings.ImportEmailShare
Imports GartaNia.Fundamentals.Logging
Imports GartaNia.Fundamentals.Model.DocumentBox
Imports GartaNia.Fundamentals.Model.Linking.Execution
Imports GartaNia.Fundamentals.Model.Providers.Database.public_provider_functions
Imports Microsoft.Data.SqlClient


Namespace Model.Providers.Database

#Region "DigitalPost"
   
    ''' <summary>
    ''' Adds nothing beyond a constructor that hands the provider to the base, so every member it
    ''' exposes comes from the inherited SubscriptionInfo.
    ''' </summary>
    Public Class SubscriptionInfo
        Inherits GartaNia.Fundamentals.Model.Providers.SubscriptionInfo
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
#End Region

End Namespace

Namespace Model.Providers.Database

#Region "Caso-Arkivering"
   
    ''' <summary>
    ''' Loads, checks, saves and deletes case archive mappings through the CaseArchiveMapping_*
    ''' procedures, and lists document folders per file type. LoadAll and LoadById read the same
    ''' columns through separate wrapper classes, which is why FillProperties has two overloads
    ''' chosen by the wrapper type.
    ''' </summary>
    Public Class CaseArchiveMapping
        Inherits GartaNia.Fundamentals.Model.Providers.CaseArchiveMapping
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        #Region " Private properties "
        ''' <summary>
        ''' Casts the inherited provider to the database Provider so ConnectionString is reachable;
        ''' if the base holds a provider of another type, the cast throws InvalidCastException.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#End Region

        #Region " Public methods "

        ''' <summary>
        ''' Returns every row of CaseArchiveMapping_LoadAll as a model object, in the order the
        ''' procedure returns them. An empty result gives an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping)
            Dim ADR As CaseArchiveMapping_LoadAll = Nothing
            Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping)
            Try
                ' CaseArchiveMapping_LoadAll_DR opens its own connection and returns the reader
                ' with CloseConnection. Nothing else here holds that connection, so the Finally
                ' must close the wrapper even when a row fails to map.
                ADR = New CaseArchiveMapping_LoadAll(CaseArchiveMapping_LoadAll_DR)
                While ADR.Read()
                    ' Objects are built through the Create factory with this provider rather than
                    ' with New, so each loaded mapping is tied to the same database provider.
                    Dim objectData As GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping = GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping.Create(DatabaseProvider)
                    FillProperties(objectData, ADR)
                    result.Add(objectData)
                End While
            Catch ex As Exception
                ' Rewraps any failure as a plain System.Exception with the same message and the
                ' original as InnerException, so a caller catching SqlException will not match it
                ' here. LoadById does not wrap.
                Throw New Exception(ex.Message, ex)
            Finally
                If ADR IsNot Nothing Then ADR.Close()
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Copies every mapped column from the current LoadAll row. A column added to the procedure
        ''' needs a field, a GetOrdinal line and a property in the wrapper, plus an assignment here
        ''' and in the LoadById overload.
        ''' </summary>
        Private Sub FillProperties(objectData As GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping, dr As CaseArchiveMapping_LoadAll)
            objectData.Id = dr.Id
            objectData.Name = dr.Name
            objectData.Criteria = dr.Criteria
            objectData.FileTypeIsUsed = dr.FileTypeIsUsed
            objectData.FileTypeId = dr.FileTypeId
            objectData.CustomFieldIsUsed = dr.CustomFieldIsUsed
            objectData.CustomFieldType = dr.CustomFieldType
            objectData.CustomFieldName = dr.CustomFieldName
            objectData.CustomFieldValueId = dr.CustomFieldValueId
        End Sub


        ''' <summary>
        ''' Opens the connection before executing and returns an open reader. With
        ''' CommandBehavior.CloseConnection, closing that reader closes the connection, so the
        ''' caller owns cleanup.
        ''' </summary>
        Private Function CaseArchiveMapping_LoadAll_DR() As SqlDataReader
            Dim SDR As SqlDataReader
            Dim ConnectionSQL As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim CommandSQL As New SqlCommand("CaseArchiveMapping_LoadAll", ConnectionSQL)
            CommandSQL.CommandType = CommandType.StoredProcedure

            ConnectionSQL.Open()
            SDR = CommandSQL.ExecuteReader(CommandBehavior.CloseConnection)
            Return SDR
        End Function

        ''' <summary>
        ''' Sends the mapping's id and a candidate name to CaseArchiveMapping_CheckName and reads
        ''' the procedure's RETURN value: 0 gives False, and any other value, for example 1 or 7,
        ''' gives True. What a nonzero result means about the name is decided inside the procedure.
        ''' </summary>
        Public Overrides Function CheckName(id As Integer, name As String) As Boolean
            Dim ConnectionSQL As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim CommandSQL As New SqlCommand("CaseArchiveMapping_CheckName", ConnectionSQL)
            With CommandSQL
                .Parameters.Add("@Id", SqlDbType.Int).Value = id
                .Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
                ' A ReturnValue parameter captures the integer from the procedure's RETURN
                ' statement, not a result set.
                .Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            CommandSQL.CommandType = CommandType.StoredProcedure
            Try
                ConnectionSQL.Open()
                CommandSQL.ExecuteNonQuery()
            Finally
                ConnectionSQL.Close()
                ConnectionSQL.Dispose()
            End Try
            ' Reading the return value after the connection is closed works because SqlClient
            ' fills return parameters when ExecuteNonQuery completes. If execution threw, the
            ' Finally still closes the connection and this line is never reached.
            Dim returnValue As Integer = CType(CommandSQL.Parameters("@ReturnId").Value, Integer)
            Return returnValue <> 0

        End Function

        ''' <summary>
        ''' Sends every field of the mapping to CaseArchiveMapping_Save and returns that procedure's
        ''' RETURN value as an Integer. The initial 0 is never returned on failure, because
        ''' exceptions are rethrown.
        ''' </summary>
        Public Overrides Function Save(CaseArchiveMapping As GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping) As Integer
            Dim ConnectionSQL As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim CommandSQL As New SqlCommand("CaseArchiveMapping_Save", ConnectionSQL)
            Dim Result As Integer = 0
            Try
                With CaseArchiveMapping
                    CommandSQL.Parameters.Add("@Id", SqlDbType.Int).Value = .Id
                    CommandSQL.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = .Name
                    ' Criteria and CustomFieldType are enum values; CInt passes their numeric
                    ' value, which has to fit the SmallInt parameter range of -32768 to 32767.
                    CommandSQL.Parameters.Add("@Criteria", SqlDbType.SmallInt).Value = CInt(.Criteria)
                    CommandSQL.Parameters.Add("@FileTypeIsUsed", SqlDbType.Bit).Value = .FileTypeIsUsed
                    CommandSQL.Parameters.Add("@FileTypeId", SqlDbType.NVarChar).Value = .FileTypeId
                    CommandSQL.Parameters.Add("@CustomFieldIsUsed", SqlDbType.Bit).Value = .CustomFieldIsUsed
                    CommandSQL.Parameters.Add("@CustomFieldType", SqlDbType.SmallInt).Value = CInt(.CustomFieldType)
                    CommandSQL.Parameters.Add("@CustomFieldName", SqlDbType.NVarChar, 50).Value = .CustomFieldName
                    CommandSQL.Parameters.Add("@CustomFieldValueId", SqlDbType.Int).Value = .CustomFieldValueId
                    CommandSQL.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                CommandSQL.CommandType = CommandType.StoredProcedure

                ConnectionSQL.Open()
                CommandSQL.ExecuteNonQuery()
                ' Convert.ToInt32 turns the boxed return value into an Integer; it is read while
                ' the connection is still open, before the Finally runs.
                Result = System.Convert.ToInt32(CommandSQL.Parameters("@ReturnId").Value)

            Catch ex As Exception
                ' Any exception is passed on to the caller after the Finally block closes the
                ' connection.
                Throw
            Finally
                ConnectionSQL.Close()
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Returns the mapping with the matching id, or Nothing when the procedure yields no row;
        ''' if more rows come back, only the first is read. Errors are not wrapped, so callers see
        ''' the original exception type.
        ''' </summary>
        Public Overrides Function LoadById(id As Integer) As GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping
            Dim objectData As GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping = Nothing
            Dim ADR As CaseArchiveMapping_LoadById = Nothing

            Try
                ADR = New CaseArchiveMapping_LoadById(CaseArchiveMappingLoadById_DR(id))
                If ADR.Read Then
                    objectData = GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping.Create(DatabaseProvider)
                    FillProperties(objectData, ADR)
                End If
            Finally
                If ADR IsNot Nothing Then ADR.Close()
            End Try
            Return objectData
        End Function
        ''' <summary>
        ''' Mirrors the LoadAll overload column for column; the two must stay in step so that a
        ''' mapping loaded either way has the same fields set.
        ''' </summary>
        Private Sub FillProperties(objectData As GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping, dr As CaseArchiveMapping_LoadById)
            objectData.Id = dr.id
            objectData.Name = dr.Name
            objectData.Criteria = dr.Criteria
            objectData.FileTypeIsUsed = dr.FileTypeIsUsed
            objectData.FileTypeId = dr.FileTypeId
            objectData.CustomFieldIsUsed = dr.CustomFieldIsUsed
            objectData.CustomFieldType = dr.CustomFieldType
            objectData.CustomFieldName = dr.CustomFieldName
            objectData.CustomFieldValueId = dr.CustomFieldValueId
        End Sub

        Private Function CaseArchiveMappingLoadById_DR(ByVal id As Integer) As SqlDataReader
            Dim SDR As SqlDataReader
            Dim ConnectionSQL As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim CommandSQL As New SqlCommand("CaseArchiveMapping_LoadById", ConnectionSQL)
            CommandSQL.Parameters.Add("@Id", SqlDbType.Int).Value = id
            CommandSQL.CommandType = CommandType.StoredProcedure

            ConnectionSQL.Open()
            SDR = CommandSQL.ExecuteReader(CommandBehavior.CloseConnection)
            Return SDR
        End Function

        ''' <summary>
        ''' Failures are passed on to the caller after the connection is closed.
        ''' </summary>
        Public Overrides Sub Delete(id As Integer)
            Dim ConnectionSQL As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim CommandSQL As New SqlCommand("CaseArchiveMapping_Delete", ConnectionSQL)
            ' The affected-row count from ExecuteNonQuery is discarded, so deleting an id that has
            ' no row completes without error unless the procedure itself raises one.
            Try
                CommandSQL.Parameters.Add("@Id", SqlDbType.Int).Value = id

                CommandSQL.CommandType = CommandType.StoredProcedure
                ConnectionSQL.Open()
                CommandSQL.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            Finally
                ConnectionSQL.Close()
            End Try
        End Sub


        ''' <summary>
        ''' Returns the first column of each row from CaseArchiveMapping_GetDocumentFolderList as
        ''' text for the given file type. Other columns are ignored, and no rows give an empty list.
        ''' </summary>
        Public Overrides Function GetDocumentFolderList(fileTypeId As Integer) As GartaNiaObjectList(Of String)
            Dim Result As GartaNiaObjectList(Of String) = New GartaNiaObjectList(Of String)
            Dim ConnectionSQL As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim CommandSQL As SqlCommand = New SqlCommand("CaseArchiveMapping_GetDocumentFolderList", ConnectionSQL)
            CommandSQL.CommandType = CommandType.StoredProcedure
            CommandSQL.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeId
            ' Opening happens before the Try; the Finally below guards only the reading.
            CommandSQL.Connection.Open()

            Try
                Dim SDR As SqlDataReader = CommandSQL.ExecuteReader(CommandBehavior.CloseConnection)
                While SDR.Read
                    ' ToString on a database NULL (DBNull) yields an empty string, so NULL values
                    ' appear as empty entries rather than being skipped.
                    Result.Add(SDR(0).ToString)
                End While

            Finally
                ' Closes the connection directly rather than through the reader; the reader was
                ' opened with CloseConnection, so either close ends the session.
                ConnectionSQL.Close()
            End Try

            Return Result

        End Function
        ''' <summary>
        ''' Wraps the LoadAll reader. Each Integer field holds a column ordinal, not a column value,
        ''' which is why even _Name and _CustomFieldName are Integer.
        ''' </summary>
        Private Class CaseArchiveMapping_LoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Private _Id As Integer
            Private _Name As Integer
            Private _Criteria As Integer
            Private _FileTypeIsUsed As Integer
            Private _FileTypeId As Integer
            Private _CustomFieldIsUsed As Integer
            Private _CustomFieldType As Integer
            Private _CustomFieldName As Integer
            Private _CustomFieldValueId As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up each column position by name once and keeps it in the fields, so the
            ''' property getters can read by index on every row.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Criteria = GartaNiaDB.SQLDataReader.GetOrdinal("Criteria")
                _FileTypeIsUsed = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeIsUsed")
                _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
                _CustomFieldIsUsed = GartaNiaDB.SQLDataReader.GetOrdinal("CustomFieldIsUsed")
                _CustomFieldType = GartaNiaDB.SQLDataReader.GetOrdinal("CustomFieldType")
                _CustomFieldName = GartaNiaDB.SQLDataReader.GetOrdinal("CustomFieldName")
                _CustomFieldValueId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomFieldValueId")
            End Sub

            ''' <summary>
            ''' Each getter reads the current row at the stored ordinal through GartaNiaDB's typed
            ''' helpers, so it only has meaning after Read has returned True.
            ''' </summary>
            Public ReadOnly Property Id() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Criteria() As GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping.CriteriaEnum
                Get
                    ' DirectCast does not check the integer against defined CriteriaEnum members;
                    ' a number no member defines passes through as that numeric value.
                    Return DirectCast(GartaNiaDB.GetInteger(_Criteria), GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping.CriteriaEnum)
                End Get
            End Property

            Public ReadOnly Property FileTypeIsUsed() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_FileTypeIsUsed)
                End Get
            End Property

            Public ReadOnly Property FileTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileTypeId)
                End Get
            End Property

            Public ReadOnly Property CustomFieldIsUsed() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_CustomFieldIsUsed)
                End Get
            End Property

            Public ReadOnly Property CustomFieldType() As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
                Get
                    ' As with Criteria, any stored number becomes a BaseFieldType value whether or
                    ' not a member defines it.
                    Return DirectCast(GartaNiaDB.GetInteger(_CustomFieldType), GartaNia.Fundamentals.Enums.Designer.BaseFieldType)
                End Get
            End Property

            Public ReadOnly Property CustomFieldName() As String
                Get
                    Return GartaNiaDB.GetString(_CustomFieldName)
                End Get
            End Property

            Public ReadOnly Property CustomFieldValueId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CustomFieldValueId)
                End Get
            End Property

        End Class
        ''' <summary>
        ''' This wrapper maps the single row of CaseArchiveMapping_LoadById. It covers the
        ''' columns the second FillProperties overload reads.
        ''' </summary>
        Private Class CaseArchiveMapping_LoadById
            Inherits Provider.StoredProcedureWrapperBase


            ''' <summary>
            ''' Uses the same ordinal-holding layout as the LoadAll wrapper, so both procedures must
            ''' return the same column names.
            ''' </summary>
            Private _Id As Integer
            Private _Name As Integer
            Private _Criteria As Integer
            Private _FileTypeIsUsed As Integer
            Private _FileTypeId As Integer
            Private _CustomFieldIsUsed As Integer
            Private _CustomFieldType As Integer
            Private _CustomFieldName As Integer
            Private _CustomFieldValueId As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Criteria = GartaNiaDB.SQLDataReader.GetOrdinal("Criteria")
                _FileTypeIsUsed = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeIsUsed")
                _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
                _CustomFieldIsUsed = GartaNiaDB.SQLDataReader.GetOrdinal("CustomFieldIsUsed")
                _CustomFieldType = GartaNiaDB.SQLDataReader.GetOrdinal("CustomFieldType")
                _CustomFieldName = GartaNiaDB.SQLDataReader.GetOrdinal("CustomFieldName")
                _CustomFieldValueId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomFieldValueId")
            End Sub

            ''' <summary>
            ''' Named id rather than Id; VB matches names without regard to case, so dr.id and dr.Id
            ''' reach the same member.
            ''' </summary>
            Public ReadOnly Property id() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Criteria() As GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping.CriteriaEnum
                Get
                    Return DirectCast(GartaNiaDB.GetInteger(_Criteria), GartaNia.Fundamentals.Model.DocumentBox.CaseArchiveMapping.CriteriaEnum)
                End Get
            End Property

            Public ReadOnly Property FileTypeIsUsed() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_FileTypeIsUsed)
                End Get
            End Property

            Public ReadOnly Property FileTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileTypeId)
                End Get
            End Property

            Public ReadOnly Property CustomFieldIsUsed() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_CustomFieldIsUsed)
                End Get
            End Property

            Public ReadOnly Property CustomFieldType() As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
                Get
                    Return DirectCast(GartaNiaDB.GetInteger(_CustomFieldType), GartaNia.Fundamentals.Enums.Designer.BaseFieldType)
                End Get
            End Property

            Public ReadOnly Property CustomFieldName() As String
                Get
                    Return GartaNiaDB.GetString(_CustomFieldName)
                End Get
            End Property

            Public ReadOnly Property CustomFieldValueId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CustomFieldValueId)
                End Get
            End Property

        End Class

#End Region
    End Class
#End Region


    ''' <summary>
    ''' Loads document counts per folder type for the current user from ArchiveFolder_LoadFolders
    ''' into a dictionary keyed by folder type.
    ''' </summary>
    Public Class ArchiveFolder
        Inherits GartaNia.Fundamentals.Model.Providers.ArchiveFolder
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        #Region " Private properties "
        ''' <summary>
        ''' Uses the same cast as in CaseArchiveMapping, which gives access to ConnectionString and
        ''' UserId.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#End Region

        #Region " Public methods "

        ''' <summary>
        ''' Folder types with no row in the result are absent from the dictionary, so callers need
        ''' to check for a key before reading it.
        ''' </summary>
        Public Overrides Function LoadFolders() As GartaNiaDictionary(Of GartaNia.Fundamentals.Model.ArchiveFolder.FolderTypes, GartaNia.Fundamentals.Model.ArchiveFolder)

            Dim result As New GartaNiaDictionary(Of GartaNia.Fundamentals.Model.ArchiveFolder.FolderTypes, GartaNia.Fundamentals.Model.ArchiveFolder)

            Dim dr As ArchiveFolder_LoadFolders = Nothing
            Try
                dr = New ArchiveFolder_LoadFolders(ArchiveFolder_LoadFolders_DR())
                While dr.Read()
                    Dim objectData As New GartaNia.Fundamentals.Model.ArchiveFolder(Me.DatabaseProvider)
                    ' The integer column is converted to FolderTypes without a range check. The
                    ' same conversion is repeated for the dictionary key, so the key and
                    ' FolderType always agree.
                    objectData.FolderType = CType(dr.FolderType, GartaNia.Fundamentals.Model.ArchiveFolder.FolderTypes)
                    ' The procedure's Count column becomes DocumentCount on the model.
                    objectData.DocumentCount = dr.Count
                    result.Add(CType(dr.FolderType, GartaNia.Fundamentals.Model.ArchiveFolder.FolderTypes), objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return result

        End Function


        Private Function ArchiveFolder_LoadFolders_DR() As SqlDataReader
            Dim SDR As SqlDataReader
            Dim ConnectionSQL As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim CommandSQL As New SqlCommand("ArchiveFolder_LoadFolders", ConnectionSQL)
            ' Limits results to the provider's current user, passed as an NVarChar parameter of
            ' size 30.
            CommandSQL.Parameters.Add("@UserId", SqlDbType.NVarChar, 30).Value = DatabaseProvider.UserId
            CommandSQL.CommandType = CommandType.StoredProcedure

            ConnectionSQL.Open()
            SDR = CommandSQL.ExecuteReader(CommandBehavior.CloseConnection)
            Return SDR
        End Function

        ''' <summary>
        ''' Exposes only the Count and FolderType columns, by ordinal, read as integers.
        ''' </summary>
        Private Class ArchiveFolder_LoadFolders
            Inherits Provider.StoredProcedureWrapperBase

            Private _Count As Integer
            Private _FolderType As Integer
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _Count = GartaNiaDB.SQLDataReader.GetOrdinal("Count")
                _FolderType = GartaNiaDB.SQLDataReader.GetOrdinal("FolderType")
            End Sub

            Public ReadOnly Property Count() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Count)
                End Get
            End Property

            Public ReadOnly Property FolderType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FolderType)
                End Get
            End Property
        End Class


#End Region

    End Class

    ''' <summary>
    ''' Has the same shape as ArchiveFolder, but each folder type carries folder, file and document
    ''' counts, and its query is allowed far longer to run.
    ''' </summary>
    Public Class AutomaticDiscardingArchiveFolder
        Inherits GartaNia.Fundamentals.Model.Providers.AutomaticDiscardingArchiveFolder
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        #Region " Private properties "
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#End Region

        #Region " Public methods "

        ''' <summary>
        ''' Builds one model object per returned row, keyed by folder type; a type that has no row
        ''' is missing from the dictionary.
        ''' </summary>
        Public Overrides Function LoadFolders() As GartaNiaDictionary(Of GartaNia.Fundamentals.Model.AutomaticDiscardingArchiveFolder.FolderTypes, GartaNia.Fundamentals.Model.AutomaticDiscardingArchiveFolder)

            Dim result As New GartaNiaDictionary(Of GartaNia.Fundamentals.Model.AutomaticDiscardingArchiveFolder.FolderTypes, GartaNia.Fundamentals.Model.AutomaticDiscardingArchiveFolder)

            Dim dr As AutomaticDiscardingArchiveFolder_LoadFolders = Nothing
            Try
                dr = New AutomaticDiscardingArchiveFolder_LoadFolders(AutomaticDiscardingArchiveFolder_LoadFolders_DR())
                While dr.Read()
                    Dim objectData As New GartaNia.Fundamentals.Model.AutomaticDiscardingArchiveFolder(Me.DatabaseProvider)
                    objectData.FolderType = CType(dr.FolderType, GartaNia.Fundamentals.Model.AutomaticDiscardingArchiveFolder.FolderTypes)
                    ' FolderCount, FileCount and DocumentCount come from three separate columns
                    ' and are copied one to one onto the model.
                    objectData.FolderCount = dr.FolderCount
                    objectData.FileCount = dr.FileCount
                    objectData.DocumentCount = dr.DocumentCount
                    result.Add(CType(dr.FolderType, GartaNia.Fundamentals.Model.AutomaticDiscardingArchiveFolder.FolderTypes), objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return result

        End Function


        Private Function AutomaticDiscardingArchiveFolder_LoadFolders_DR() As SqlDataReader
            Dim SDR As SqlDataReader
            ' Uses ConnectionStringWithDecupleTimeOut and a CommandTimeout of 600 seconds (10
            ' minutes) instead of the 30-second default, giving this procedure far longer than the
            ' other queries here.
            Dim ConnectionSQL As New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim CommandSQL As New SqlCommand("AutomaticDiscardingArchiveFolder_LoadFolders", ConnectionSQL) With {.CommandTimeout = 600}
            ' Here @UserId is typed Int, not NVarChar(30) as in ArchiveFolder, so the provider's
            ' UserId has to convert to an integer when the command runs.
            CommandSQL.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            CommandSQL.CommandType = CommandType.StoredProcedure

            ConnectionSQL.Open()
            SDR = CommandSQL.ExecuteReader(CommandBehavior.CloseConnection)
            Return SDR
        End Function

        ''' <summary>
        ''' Holds ordinals for the four columns this procedure returns; FileCount and FolderCount
        ''' are looked up separately and must not be swapped when mapping.
        ''' </summary>
        Private Class AutomaticDiscardingArchiveFolder_LoadFolders
            Inherits Provider.StoredProcedureWrapperBase

            Private _FolderType As Integer
            Private _FileCount As Integer
            Private _FolderCount As Integer
            Private _DocumentCount As Integer
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _FolderType = GartaNiaDB.SQLDataReader.GetOrdinal("FolderType")
                _FileCount = GartaNiaDB.SQLDataReader.GetOrdinal("FileCount")
                _FolderCount = GartaNiaDB.SQLDataReader.GetOrdinal("FolderCount")
                _DocumentCount = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentCount")
            End Sub


            Public ReadOnly Property FolderType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FolderType)
                End Get
            End Property

            Public ReadOnly Property FileCount() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileCount)
                End Get
            End Property

            Public ReadOnly Property FolderCount() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FolderCount)
                End Get
            End Property

            Public ReadOnly Property DocumentCount() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentCount)
                End Get
            End Property
        End Class

#End Region

    End Class

End Namespace
