' Reads and writes file status records in SQL Server through stored procedures and maps result
' rows onto the model's FileStatus objects. Each load method gets an open data reader from a
' private _DR helper and wraps it in a typed nested class that finds column positions by name. It
' copies each row into a new model object with the FillProperties overload for that wrapper, then
' closes the wrapper in a Finally block. LoadAvailableStatusList also drops statuses whose XML
' condition fails for a given file, using a user-group cache that all instances share and refresh
' over time.
Imports SqlClient = Microsoft.Data.SqlClient
Imports GartaNia.GartaNiaDB
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database implementation of the file status provider; every public member opens its own
    ''' connection per call, so no connection state is kept between calls.
    ''' </summary>
    Public Class FileStatus
        Inherits Model.Providers.FileStatus

        ''' <summary>
        ''' The provider passed here is kept by the base class and read back through
        ''' DatabaseProvider for the connection string, user id and user lookups.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base class's provider to the database provider type; CType throws
        ''' InvalidCastException if the instance was built with any other provider type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Copies a LoadById row into the model; IsAvailable and IsShownInFilter are not set here,
        ''' so they keep whatever default the model object starts with.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.FileStatus, ByVal dr As FileStatusLoadById)
            With ObjectData
                .FileStatusId = dr.FileStatusId
                .Status = dr.Status
                .Sort = dr.Sort
                .IconId = dr.IconId
                .NativeStatus = dr.NativeStatus
                .Condition = dr.Condition
            End With
        End Sub

        ''' <summary>
        ''' Refuses to delete a status that is still referenced, raising ObjectIsUsed before the
        ''' delete procedure runs.
        ''' </summary>
        Public Overrides Sub Delete(ByVal fileStatusId As Integer)

            Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("FileStatus_Delete", con)

            ' InUse opens and closes its own connection, and con here has not been opened yet, so
            ' throwing at this point leaves no connection open.
            If InUse(fileStatusId) Then
                Throw New ObjectIsUsed
            End If

            com.Parameters.Add("@FileStatusId", SqlDbType.Int).Value = fileStatusId

            com.CommandType = CommandType.StoredProcedure
            Try
                con.Open()
                com.ExecuteNonQuery()
            Finally
                con.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Asks the FileStatus_InUse procedure whether the status is referenced and turns its
        ''' integer return value into a Boolean, so any nonzero value means in use.
        ''' </summary>
        Public Overrides Function InUse(ByVal fileStatusId As Integer) As Boolean

            Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("FileStatus_InUse", con)

            Try
                com.Parameters.Add("@FileStatusId", SqlDbType.Int).Value = fileStatusId
                ' The procedure's RETURN value lands in this parameter rather than in a result
                ' set, which is why ExecuteNonQuery is enough.
                com.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                com.CommandType = CommandType.StoredProcedure

                con.Open()
                com.ExecuteNonQuery()

            Finally
                con.Close()
            End Try

            ' Read after the Finally has closed the connection; the return-value parameter is
            ' already filled once ExecuteNonQuery has completed, so closing first does not lose
            ' it.
            Return CBool(com.Parameters("@ReturnResult").Value)

        End Function

        ''' <summary>
        ''' Runs FileStatus_CheckName with the status id and candidate name and returns the
        ''' procedure's bit return value as a Boolean.
        ''' </summary>
        Public Overrides Function CheckName(ByVal fileStatusId As Integer, ByVal status As String) As Boolean

            Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("FileStatus_CheckName", con)

            Try
                com.Parameters.Add("@FileStatusId", SqlDbType.Int).Value = fileStatusId
                com.Parameters.Add("@Status", SqlDbType.NVarChar, 30).Value = status
                com.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue

                com.CommandType = CommandType.StoredProcedure

                con.Open()
                com.ExecuteNonQuery()

                ' Returning from inside Try still runs the Finally, so the connection is closed
                ' before the caller receives the result.
                Return CBool(com.Parameters("@ReturnResult").Value)

            Finally
                con.Close()
            End Try

        End Function

        ''' <summary>
        ''' Returns the status with the given id, or Nothing when the procedure yields no row; only
        ''' the first row is read even if more come back.
        ''' </summary>
        Public Overrides Function LoadById(ByVal fileStatusId As Integer) As Fundamentals.Model.FileStatus

            Dim ObjectData As Fundamentals.Model.FileStatus

            Dim dr As Database.FileStatus.FileStatusLoadById
            Try
                ' If the reader helper throws, dr is still Nothing, which is why the Finally block
                ' checks it before closing.
                dr = New Database.FileStatus.FileStatusLoadById(FileStatusLoadById_DR(fileStatusId))

                If dr.Read Then
                    ObjectData = New Fundamentals.Model.FileStatus(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                End If

            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return ObjectData
        End Function

        ''' <summary>
        ''' Loads every status, with user availability and filter visibility, in the order the
        ''' FileStatus_LoadAll procedure returns them; an empty result gives an empty list, not
        ''' Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.FileStatus)

            Dim FileStatuss As New GartaNiaObjectList(Of Fundamentals.Model.FileStatus)

            Dim dr As Database.FileStatus.FileStatusLoadAll
            Try
                dr = New Database.FileStatus.FileStatusLoadAll(FileStatusLoadAll_DR)

                While dr.Read
                    Dim ObjectData = New Fundamentals.Model.FileStatus(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    FileStatuss.Add(ObjectData)
                End While

            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return FileStatuss
        End Function

        ''' <summary>
        ''' Copies a LoadAll row into the model and turns the two negative database flags into
        ''' positive model flags.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.FileStatus, ByVal dr As FileStatusLoadAll)
            With ObjectData
                .FileStatusId = dr.FileStatusId
                .Status = dr.Status
                .Sort = dr.Sort
                ' The flags are stored inverted: NotSetByUser = 1 gives IsAvailable = False, and 0
                ' gives True; HideInFilter maps to IsShownInFilter the same way.
                .IsAvailable = Not CBool(dr.NotSetByUser)
                .IsShownInFilter = Not CBool(dr.HideInFilter)
                .IconId = dr.IconId
                .NativeStatus = dr.NativeStatus
                .Condition = dr.Condition
            End With
        End Sub

        ''' <summary>
        ''' Opens a connection and returns a live reader; with CloseConnection the connection stays
        ''' open until the reader is closed, which each caller does through its wrapper in Finally.
        ''' </summary>
        Private Function FileStatusLoadAll_DR() As SqlClient.SqlDataReader

            Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("FileStatus_LoadAll", con)

            com.CommandType = CommandType.StoredProcedure
            con.Open()

            Return com.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Loads only the statuses the FileStatus_LoadAllShownInFilters procedure returns, filling
        ''' the fields its smaller result set provides.
        ''' </summary>
        Public Overrides Function LoadAllShownInFilters() As GartaNiaObjectList(Of Fundamentals.Model.FileStatus)

            Dim FileStatuss As New GartaNiaObjectList(Of Fundamentals.Model.FileStatus)

            Dim dr As Database.FileStatus.FileStatusLoadAllShownInFilters
            Try
                dr = New Database.FileStatus.FileStatusLoadAllShownInFilters(FileStatusLoadAllShownInFilters_DR)

                While dr.Read
                    Dim ObjectData = New Fundamentals.Model.FileStatus(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    FileStatuss.Add(ObjectData)
                End While

            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return FileStatuss
        End Function

        ''' <summary>
        ''' This result set has no Condition, NotSetByUser or HideInFilter column, so those model
        ''' properties are left untouched.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.FileStatus, ByVal dr As FileStatusLoadAllShownInFilters)
            With ObjectData
                .FileStatusId = dr.FileStatusId
                .Status = dr.Status
                .Sort = dr.Sort
                .IconId = dr.IconId
                .NativeStatus = dr.NativeStatus
            End With
        End Sub

        ''' <summary>
        ''' Same open-connection and CloseConnection pattern as the other reader helpers, calling
        ''' the filter-specific procedure with no parameters.
        ''' </summary>
        Private Function FileStatusLoadAllShownInFilters_DR() As SqlClient.SqlDataReader

            Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("FileStatus_LoadAllShownInFilters", con)

            com.CommandType = CommandType.StoredProcedure
            con.Open()

            Return com.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' These are shared by all instances, so the user-group list is reused across calls for
        ''' the same user.
        ''' </summary>
        Private Shared Property UserGroupCache() As List(Of String) = Nothing
        ''' <summary>
        ''' Id of the user whose groups are in UserGroupCache; a call for a different user forces a
        ''' reload.
        ''' </summary>
        Private Shared Property CacheUserId() As Integer
        ''' <summary>
        ''' Guards the check and refresh of the four shared cache properties, so concurrent callers
        ''' never see a group list paired with another user's id.
        ''' </summary>
        Private Shared ReadOnly CacheLock As New Object
        ''' <summary>
        ''' Time of the last cache fill, compared with DateTime.Now to decide when the groups are
        ''' stale.
        ''' </summary>
        Private Shared Property LoadTime() As DateTime
        ''' <summary>
        ''' Cache lifetime in minutes: a fill at minute 0 is reused by a call at minute 8, while a
        ''' call at minute 11 (11 &gt; 10) reloads.
        ''' </summary>
        Private Shared Property ReloadTime() As Integer = 10

        ''' <summary>
        ''' Returns the statuses the FileStatus_LoadAllAvailable procedure allows from the given
        ''' status and file type, then, when a file is given and the setting enables it, removes
        ''' each status whose condition evaluates to False for that file.
        ''' </summary>
        Public Overrides Function LoadAvailableStatusList(ByVal fileStatusId As Integer, ByVal fileTypeId As Integer, ByVal fileId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.FileStatus)

            Dim FileStatuss As New GartaNiaObjectList(Of Fundamentals.Model.FileStatus)

            Dim dr As Database.FileStatus.FileStatusLoadAvailableStatusList
            Try
                dr = New Database.FileStatus.FileStatusLoadAvailableStatusList(FileStatusLoadAvailableStatusList_DR(fileStatusId, fileTypeId))

                ' The condition filter is switched on by a global dropdown setting; when it is not
                ' Yes, ce stays Nothing and every loaded status is returned unfiltered.
                Dim useConditions As Boolean = Fundamentals.Model.Settings.GetDropDownValue(Model.Setting.SettingEnum.FileStatusSelectionsEvaluatedByCondition) = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.Yes
                Dim file As Model.File = Nothing
                Dim ce As ConditionEvaluator = Nothing

                ' A fileId of 0 or less means there is no file to test conditions against, so no
                ' evaluator is built.
                If fileId > 0 Then
                    If useConditions = True Then
                        file = Fundamentals.Model.File.LoadById(DatabaseProvider, fileId, False, False, True, True, False, False)

                        If file IsNot Nothing Then
                            Dim userGroups As List(Of String)
                            SyncLock CacheLock
                                ' The group list is reloaded on first use, when the provider's
                                ' user differs from the cached one, or when more than ReloadTime
                                ' minutes have passed since LoadTime.
                                If UserGroupCache Is Nothing OrElse CacheUserId <> DatabaseProvider.UserId OrElse DateTime.Now.Subtract(LoadTime).TotalMinutes > ReloadTime Then
                                    UserGroupCache = DatabaseProvider.User.GetUserSubGroups(DatabaseProvider.UserId)
                                    CacheUserId = DatabaseProvider.UserId
                                    LoadTime = DateTime.Now
                                End If
                                userGroups = UserGroupCache
                            End SyncLock

                            ' The evaluator is bound to the loaded file and given the system and
                            ' base field type lists that a condition may reference; a file id that
                            ' loads no file leaves ce as Nothing.
                            ce = ConditionEvaluator.Create(DatabaseProvider, file, Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursSummer(), Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursWinter(), Nothing, Fundamentals.Model.FileStatus.GetProjectAvailabelSystemFieldList(), Fundamentals.Model.FileStatus.GetAvailabelBaseFieldTypeList(), Nothing)
                            ' The groups are copied out of the cache under the lock and attached
                            ' here, so the evaluator does not fetch them itself on every call.
                            ce.UserGroupCache = userGroups
                        End If
                    End If
                End If

                ' Collects the distinct field names used by all conditions, so the field
                ' definitions can be loaded in one call instead of once per status.
                Dim FieldNameHash As New Hashtable
                Dim conditionCode As String

                While dr.Read
                    Dim ObjectData = New Fundamentals.Model.FileStatus(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    conditionCode = ExtractRuleCode(ObjectData.Condition)
                    ' Field names are only gathered when an evaluator exists, so FieldNameHash can
                    ' be non-empty only when ce is set, and ce is not Nothing where the fields are
                    ' assigned below.
                    If Not String.IsNullOrEmpty(conditionCode) AndAlso ce IsNot Nothing Then
                        For Each fieldName As String In GetFieldNames(conditionCode)
                            If Not FieldNameHash.ContainsKey(fieldName) Then
                                FieldNameHash.Add(fieldName, fieldName)
                            End If
                        Next
                    End If

                    FileStatuss.Add(ObjectData)
                End While
                ' Joins the collected names with semicolons, for example Amount and Owner become
                ' "Amount;Owner"; Hashtable enumeration order is unspecified, so the order of
                ' names in the string is not fixed.
                If FieldNameHash.Count > 0 Then
                    Dim listOfFieldName As New List(Of String)
                    For Each hashItem As DictionaryEntry In FieldNameHash
                        listOfFieldName.Add(hashItem.Value.ToString)
                    Next
                    ce.Fields = Field.LoadByNameList(DatabaseProvider, String.Join(";", listOfFieldName.ToArray), Nothing)
                End If


                ' Walks the list backwards so RemoveAt does not shift the items still to be
                ' checked; a forward loop would skip the item after each removal.
                For index As Integer = FileStatuss.Count - 1 To 0 Step -1
                    conditionCode = ExtractRuleCode(FileStatuss(index).Condition)
                    ' Statuses with an empty condition code, or any status when there is no
                    ' evaluator, are always kept.
                    If Not String.IsNullOrEmpty(conditionCode) AndAlso ce IsNot Nothing Then
                        If ce.CheckCondition(DatabaseProvider, conditionCode, Nothing) = False Then
                            FileStatuss.RemoveAt(index)
                        End If
                    End If

                Next
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return FileStatuss
        End Function

        ''' <summary>
        ''' Extracts every bracketed word from a condition code, for example "[Amount] &gt; 5 And
        ''' [Owner] = 'x'" gives Amount and Owner; duplicates are kept, and empty or Nothing input
        ''' gives an empty list.
        ''' </summary>
        Function GetFieldNames(ByVal code As String) As List(Of String)
            Dim fieldNames As New List(Of String)
            If Not String.IsNullOrEmpty(code) Then
                ' jetzt die Zeile in Felder verarbeiten: 
                Dim matchFields As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("\[\w+\]")
                ' \w+ matches only letters, digits and underscores, so a bracketed name with
                ' spaces or punctuation is not picked up.
                Dim matches = matchFields.Matches(code)
                For Each feldMatch As Text.RegularExpressions.Match In matches
                    ' Strips the leading bracket and then the trailing one, leaving the bare name
                    ' between them.
                    fieldNames.Add(feldMatch.Value.Trim("["c).Trim("]"c))
                Next
            End If
            Return fieldNames
        End Function


        ''' <summary>
        ''' Copies an available-status row, including the Condition XML that LoadAvailableStatusList
        ''' uses for filtering.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.FileStatus, ByVal dr As FileStatusLoadAvailableStatusList)
            With ObjectData
                .FileStatusId = dr.FileStatusId
                .Status = dr.Status
                .Sort = dr.Sort
                .IconId = dr.IconId
                .NativeStatus = dr.NativeStatus
                .Condition = dr.Condition
            End With
        End Sub
        ''' <summary>
        ''' Returns the code attribute of the Condition child element of the rule's root, or
        ''' String.Empty for an empty or Nothing rule.
        ''' </summary>
        Private Function ExtractRuleCode(rule As String) As String
            If Not String.IsNullOrEmpty(rule) Then
                Dim xmlDoc As New System.Xml.XmlDocument
                ' With no resolver, LoadXml does not fetch external DTDs or entities that the rule
                ' text names.
                xmlDoc.XmlResolver = Nothing
                xmlDoc.LoadXml(rule)
                ' The rule must parse as XML; malformed text makes LoadXml throw, and that happens
                ' in LoadAvailableStatusList even when no evaluator is in use.
                Return xmlDoc.DocumentElement("Condition").GetAttribute("code")
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Opens a reader over the statuses reachable from the given status within the given file
        ''' type; the file id is not sent to the procedure and is used only for condition filtering.
        ''' </summary>
        Private Function FileStatusLoadAvailableStatusList_DR(ByVal fileStatusId As Integer, ByVal fileTypeId As Integer) As SqlClient.SqlDataReader

            Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("FileStatus_LoadAllAvailable", con)

            com.Parameters.Add("@fileStatusId", SqlDbType.Int).Value = fileStatusId
            com.Parameters.Add("@fileTypeId", SqlDbType.Int).Value = fileTypeId

            com.CommandType = CommandType.StoredProcedure
            con.Open()


            Return com.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Inserts or updates a status through FileStatus_Save and returns the id the procedure
        ''' gives as its return value; any database error propagates after the connection is closed.
        ''' </summary>
        Public Overrides Function Save(ByVal fileStatus As Fundamentals.Model.FileStatus) As Integer

            Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("FileStatus_Save", con)
            Dim returnId As Integer = 0

            Try
                With fileStatus
                    com.Parameters.Add("@FileStatusId", SqlDbType.Int).Value = .FileStatusId
                    com.Parameters.Add("@Status", SqlDbType.NVarChar, 30).Value = .Status
                    com.Parameters.Add("@Sort", SqlDbType.Int).Value = .Sort
                    com.Parameters.Add("@IconId", SqlDbType.Int).Value = .IconId
                    com.Parameters.Add("@NativeStatus", SqlDbType.Int).Value = .NativeStatus
                    ' The Condition XML must fit the declared NVarChar(4000) parameter alongside
                    ' the 30-character Status parameter.
                    com.Parameters.Add("@Condition", SqlDbType.NVarChar, 4000).Value = .Condition
                    com.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                com.CommandType = CommandType.StoredProcedure
                con.Open()
                com.ExecuteNonQuery()
                ' The return value is read after ExecuteNonQuery completes, while the connection
                ' is still open.
                returnId = CInt(com.Parameters("@ReturnId").Value)

            Finally
                con.Close()
            End Try

            Return returnId

        End Function
        ''' <summary>
        ''' Opens a reader for one status by id; the connection closes when LoadById closes the
        ''' wrapper.
        ''' </summary>
        Private Function FileStatusLoadById_DR(ByVal fileStatusId As Integer) As SqlClient.SqlDataReader

            Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("FileStatus_LoadById", con)

            com.Parameters.Add("@FileStatusId", SqlDbType.Int).Value = fileStatusId

            com.CommandType = CommandType.StoredProcedure
            con.Open()

            Return com.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Runs FileStatus_ResetUniqueStatus for one status property, passing the enum as its
        ''' underlying integer.
        ''' </summary>
        Public Overrides Sub ResetUniqueStatus(ByVal fileStatusPropertyId As GartaNia.Fundamentals.Enums.FileStatusProperty)

            Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("FileStatus_ResetUniqueStatus", con)

            com.Parameters.Add("@fileStatusPropertyId", SqlDbType.Int).Value = CInt(fileStatusPropertyId)
            com.CommandType = CommandType.StoredProcedure
            Try
                con.Open()
                com.ExecuteNonQuery()
            Finally
                con.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Loads the statuses of one file type with their availability and filter flags; no
        ''' matching rows gives an empty list.
        ''' </summary>
        Public Overrides Function LoadByFileTypeId(ByVal fileTypeId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.FileStatus)

            Dim FileStatuss As New GartaNiaObjectList(Of Fundamentals.Model.FileStatus)

            Dim dr As Database.FileStatus.FileStatusLoadByFileTypeId
            Try
                dr = New Database.FileStatus.FileStatusLoadByFileTypeId(FileStatusLoadByFileTypeId_DR(fileTypeId))
                While dr.Read
                    Dim ObjectData = New Fundamentals.Model.FileStatus(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    FileStatuss.Add(ObjectData)
                End While

            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return FileStatuss
        End Function

        ''' <summary>
        ''' Same mapping as the LoadAll overload, including the inverted NotSetByUser and
        ''' HideInFilter flags.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.FileStatus, ByVal dr As FileStatusLoadByFileTypeId)
            With ObjectData
                .FileStatusId = dr.FileStatusId
                .Status = dr.Status
                .Sort = dr.Sort
                .IsAvailable = Not CBool(dr.NotSetByUser)
                .IsShownInFilter = Not CBool(dr.HideInFilter)
                .IconId = dr.IconId
                .NativeStatus = dr.NativeStatus
                .Condition = dr.Condition
            End With
        End Sub

        ''' <summary>
        ''' Opens a reader for the FileStatus_LoadByFileTypeId procedure with the file type id as
        ''' its only parameter.
        ''' </summary>
        Private Function FileStatusLoadByFileTypeId_DR(ByVal fileTypeId As Integer) As SqlClient.SqlDataReader

            Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("FileStatus_LoadByFileTypeId", con)

            com.Parameters.Add("@fileTypeId", SqlDbType.Int).Value = fileTypeId

            com.CommandType = CommandType.StoredProcedure
            con.Open()

            Return com.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Always returns False without querying the database.
        ''' </summary>
        Public Overrides Function FileStatusWithActivenativeStatusExists() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Typed view over the LoadAll result set; the underscore fields hold column positions, not
        ''' row values.
        ''' </summary>
        Private Class FileStatusLoadAll
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Every field is an Integer, including _Status and _Condition, because each holds the
            ''' column's position in the reader; the properties below read the current row's value
            ''' at that position.
            ''' </summary>
            Private _FileStatusId As Integer
            Private _Status As Integer
            Private _Sort As Integer
            Private _NotSetByUser As Integer
            Private _HideInFilter As Integer
            Private _IconId As Integer
            Private _NativeStatus As Integer
            Private _Condition As Integer

            ''' <summary>
            ''' Looks up each column position by name, so the procedure may return columns in any
            ''' order, but a missing column makes GetOrdinal throw.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FileStatusId = SQLDataReader.GetOrdinal("FileStatusId")
                _Status = SQLDataReader.GetOrdinal("Status")
                _Sort = SQLDataReader.GetOrdinal("Sort")
                _NotSetByUser = SQLDataReader.GetOrdinal("NotSetByUser")
                _HideInFilter = SQLDataReader.GetOrdinal("HideInFilter")
                _IconId = SQLDataReader.GetOrdinal("IconId")
                _NativeStatus = SQLDataReader.GetOrdinal("NativeStatus")
                _Condition = SQLDataReader.GetOrdinal("Condition")
            End Sub

            Public ReadOnly Property FileStatusId() As Integer
                Get
                    Return GetInteger(_FileStatusId)
                End Get
            End Property

            Public ReadOnly Property Status() As String
                Get
                    Return GetString(_Status)
                End Get
            End Property

            Public ReadOnly Property Sort() As Integer
                Get
                    Return GetInteger(_Sort)
                End Get
            End Property

            Public ReadOnly Property NotSetByUser() As Integer
                Get
                    Return GetInteger(_NotSetByUser)
                End Get
            End Property

            Public ReadOnly Property HideInFilter() As Integer
                Get
                    Return GetInteger(_HideInFilter)
                End Get
            End Property

            Public ReadOnly Property IconId() As Integer
                Get
                    Return GetInteger(_IconId)
                End Get
            End Property

            ''' <summary>
            ''' Any stored integer is cast to the enum without a range check, so an unknown value
            ''' passes through as an undefined enum member.
            ''' </summary>
            Public ReadOnly Property NativeStatus() As FileStatusNativeStatus
                Get
                    Return CType(GetInteger(_NativeStatus), FileStatusNativeStatus)
                End Get
            End Property

            Public ReadOnly Property Condition() As String
                Get
                    Return GetString(_Condition)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed view over the filter result set, which has only five columns and no Condition.
        ''' </summary>
        Private Class FileStatusLoadAllShownInFilters
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _FileStatusId As Integer
            Private _Status As Integer
            Private _Sort As Integer
            Private _IconId As Integer
            Private _NativeStatus As Integer

            Protected Overrides Sub GetOrdinal()
                _FileStatusId = SQLDataReader.GetOrdinal("FileStatusId")
                _Status = SQLDataReader.GetOrdinal("Status")
                _Sort = SQLDataReader.GetOrdinal("Sort")
                _IconId = SQLDataReader.GetOrdinal("IconId")
                _NativeStatus = SQLDataReader.GetOrdinal("NativeStatus")
            End Sub

            Public ReadOnly Property FileStatusId() As Integer
                Get
                    Return GetInteger(_FileStatusId)
                End Get
            End Property

            Public ReadOnly Property Status() As String
                Get
                    Return GetString(_Status)
                End Get
            End Property

            Public ReadOnly Property Sort() As Integer
                Get
                    Return GetInteger(_Sort)
                End Get
            End Property

            Public ReadOnly Property IconId() As Integer
                Get
                    Return GetInteger(_IconId)
                End Get
            End Property

            Public ReadOnly Property NativeStatus() As FileStatusNativeStatus
                Get
                    Return CType(GetInteger(_NativeStatus), FileStatusNativeStatus)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed view over the available-status result set; it carries Condition but none of the
        ''' user or filter flags.
        ''' </summary>
        Private Class FileStatusLoadAvailableStatusList
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _FileStatusId As Integer
            Private _Status As Integer
            Private _Sort As Integer
            Private _IconId As Integer
            Private _NativeStatus As Integer
            Private _Condition As Integer

            Protected Overrides Sub GetOrdinal()
                _FileStatusId = SQLDataReader.GetOrdinal("FileStatusId")
                _Status = SQLDataReader.GetOrdinal("Status")
                _Sort = SQLDataReader.GetOrdinal("Sort")
                _IconId = SQLDataReader.GetOrdinal("IconId")
                _NativeStatus = SQLDataReader.GetOrdinal("NativeStatus")
                _Condition = SQLDataReader.GetOrdinal("Condition")
            End Sub

            Public ReadOnly Property FileStatusId() As Integer
                Get
                    Return GetInteger(_FileStatusId)
                End Get
            End Property

            Public ReadOnly Property Status() As String
                Get
                    Return GetString(_Status)
                End Get
            End Property

            Public ReadOnly Property Sort() As Integer
                Get
                    Return GetInteger(_Sort)
                End Get
            End Property

            Public ReadOnly Property IconId() As Integer
                Get
                    Return GetInteger(_IconId)
                End Get
            End Property

            Public ReadOnly Property NativeStatus() As FileStatusNativeStatus
                Get
                    Return CType(GetInteger(_NativeStatus), FileStatusNativeStatus)
                End Get
            End Property

            Public ReadOnly Property Condition() As String
                Get
                    Return GetString(_Condition)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed view over the single-row LoadById result set, with the same columns as the
        ''' available-status wrapper.
        ''' </summary>
        Private Class FileStatusLoadById
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _FileStatusId As Integer
            Private _Status As Integer
            Private _Sort As Integer
            Private _IconId As Integer
            Private _NativeStatus As Integer
            Private _Condition As Integer

            Protected Overrides Sub GetOrdinal()
                _FileStatusId = SQLDataReader.GetOrdinal("FileStatusId")
                _Status = SQLDataReader.GetOrdinal("Status")
                _Sort = SQLDataReader.GetOrdinal("Sort")
                _IconId = SQLDataReader.GetOrdinal("IconId")
                _NativeStatus = SQLDataReader.GetOrdinal("NativeStatus")
                _Condition = SQLDataReader.GetOrdinal("Condition")
            End Sub

            Public ReadOnly Property FileStatusId() As Integer
                Get
                    Return GetInteger(_FileStatusId)
                End Get
            End Property

            Public ReadOnly Property Status() As String
                Get
                    Return GetString(_Status)
                End Get
            End Property

            Public ReadOnly Property Sort() As Integer
                Get
                    Return GetInteger(_Sort)
                End Get
            End Property

            Public ReadOnly Property IconId() As Integer
                Get
                    Return GetInteger(_IconId)
                End Get
            End Property

            Public ReadOnly Property NativeStatus() As FileStatusNativeStatus
                Get
                    Return CType(GetInteger(_NativeStatus), FileStatusNativeStatus)
                End Get
            End Property

            Public ReadOnly Property Condition() As String
                Get
                    Return GetString(_Condition)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed view over the file-type result set, with the same eight columns as the LoadAll
        ''' wrapper.
        ''' </summary>
        Private Class FileStatusLoadByFileTypeId
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _FileStatusId As Integer
            Private _Status As Integer
            Private _Sort As Integer
            Private _NotSetByUser As Integer
            Private _HideInFilter As Integer
            Private _IconId As Integer
            Private _NativeStatus As Integer
            Private _Condition As Integer

            Protected Overrides Sub GetOrdinal()
                _FileStatusId = SQLDataReader.GetOrdinal("FileStatusId")
                _Status = SQLDataReader.GetOrdinal("Status")
                _Sort = SQLDataReader.GetOrdinal("Sort")
                _NotSetByUser = SQLDataReader.GetOrdinal("NotSetByUser")
                _HideInFilter = SQLDataReader.GetOrdinal("HideInFilter")
                _IconId = SQLDataReader.GetOrdinal("IconId")
                _NativeStatus = SQLDataReader.GetOrdinal("NativeStatus")
                _Condition = SQLDataReader.GetOrdinal("Condition")
            End Sub

            Public ReadOnly Property FileStatusId() As Integer
                Get
                    Return GetInteger(_FileStatusId)
                End Get
            End Property

            Public ReadOnly Property Status() As String
                Get
                    Return GetString(_Status)
                End Get
            End Property

            Public ReadOnly Property Sort() As Integer
                Get
                    Return GetInteger(_Sort)
                End Get
            End Property

            Public ReadOnly Property NotSetByUser() As Integer
                Get
                    Return GetInteger(_NotSetByUser)
                End Get
            End Property

            Public ReadOnly Property HideInFilter() As Integer
                Get
                    Return GetInteger(_HideInFilter)
                End Get
            End Property

            Public ReadOnly Property IconId() As Integer
                Get
                    Return GetInteger(_IconId)
                End Get
            End Property

            Public ReadOnly Property NativeStatus() As FileStatusNativeStatus
                Get
                    Return CType(GetInteger(_NativeStatus), FileStatusNativeStatus)
                End Get
            End Property

            Public ReadOnly Property Condition() As String
                Get
                    Return GetString(_Condition)
                End Get
            End Property
        End Class

    End Class
End Namespace
