' Loads, saves, checks and deletes saved search criteria in SQL Server through stored procedures,
' as the database-backed override of the search criteria provider. Each load method gets an open
' reader from a private helper whose name ends in _DR. It wraps that reader in a nested class that
' maps columns to typed properties, then passes each row to the matching FillProperties overload,
' which builds the model object. The overloads differ in which columns they receive and in how
' they turn the stored XML preference text into search preferences or address book search
' preferences. Single-row loads keep the last row read and return Nothing when no row arrives;
' list loads return an empty list.
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Log

Namespace Model.Providers.Database


    ''' <summary>
    ''' Each public method opens and closes its own SqlConnection from the provider's connection
    ''' string, so no connection is kept between calls and methods can be called in any order.
    ''' </summary>
    Public Class SearchCriteria
        Inherits GartaNia.Fundamentals.Model.Providers.Search.SearchCriteria

        Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Narrows the inherited Provider to the database provider so that its ConnectionString,
        ''' UserId and MostRecentlyUsed members can be reached. CType throws InvalidCastException if
        ''' the stored provider is of any other type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As GartaNia.Fundamentals.Model.Providers.Database.Provider
            Get
                Return CType(Provider, Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Asks SearchCriteria_CheckName about a name for a given criterion id and type and turns
        ''' the procedure's integer return status into the Boolean result. What True means is
        ''' decided inside the procedure, not here.
        ''' </summary>
        Public Overrides Function CheckName(ByVal searchCriteriaId As Integer, ByVal name As String, ByVal searchCriteriaType As Integer) As Boolean
            Dim con As New SqlConnection( _
                    DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand("SearchCriteria_CheckName", con)

            com.Parameters.Add("@SearchCriteriaId", SqlDbType.Int).Value = searchCriteriaId
            com.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = name
            com.Parameters.Add("@SearchCriteriaType", SqlDbType.Int).Value = searchCriteriaType
            ' A ReturnValue parameter receives the procedure's RETURN status once execution
            ' completes. The CType below maps 0 to False and any other integer to True; for
            ' example, a return of 1 gives True and a return of 0 gives False.
            com.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            com.CommandType = CommandType.StoredProcedure

            con.Open()
            com.ExecuteNonQuery()
            con.Close()

            Dim returnData As Boolean

            ' Reading the parameter after Close works because ADO.NET fills return-value
            ' parameters when ExecuteNonQuery finishes, not while the connection stays open.
            returnData = CType(com.Parameters("@ReturnId").Value, Boolean)

            con.Dispose()

            Return returnData

        End Function

        ''' <summary>
        ''' Removes one criterion through SearchCriteria_Delete. No result is read back, and an
        ''' error raised by the procedure reaches the caller after the Finally has closed the
        ''' connection.
        ''' </summary>
        Public Overrides Sub Delete(ByVal searchCriteriaId As Integer)

            Dim con As New SqlConnection( _
                         DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand("SearchCriteria_Delete", con)

            Try

                com.Parameters.Add("@SearchCriteriaId", SqlDbType.Int).Value = searchCriteriaId
                com.CommandType = CommandType.StoredProcedure

                con.Open()
                com.ExecuteNonQuery()

            Finally

                con.Close()

            End Try

        End Sub

        ''' <summary>
        ''' Builds one new model object per row of SearchCriteria_LoadAll, with no filter on user or
        ''' type. An empty result gives an empty list, and a failure while reading leaves the loop
        ''' after the reader has been closed.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)

            Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)

            Dim dr As SearchCriteria_LoadAll = Nothing
            Try
                ' The helper returns an already open reader; wrapping it gives FillProperties
                ' column access by name rather than by raw index.
                dr = New SearchCriteria_LoadAll(SearchCriteria_LoadAll_DR())
                While dr.Read()
                    Dim ObjectData As GartaNia.Fundamentals.Model.SearchCriteria = New GartaNia.Fundamentals.Model.SearchCriteria(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return ObjectList

        End Function

        ''' <summary>
        ''' Fills an object from a LoadAll row, including the icon id and default-template flag that
        ''' some of the other overloads do not read.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.SearchCriteria, ByVal dr As SearchCriteria_LoadAll)
            With ObjectData
                .SearchCriteriaId = dr.SearchCriteriaId
                .Name = dr.Name
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .SearchCriteriaType = dr.SearchCriteriaType

                'Check if the preferences are a SearchUserPreferences or AddressBookSearchUserPreferences
                Dim preferences As GartaNia.Fundamentals.Model.Preferences.UserPreferences
                ' The XML text is parsed by the provider's UserPreferences.FromXmlString, and the
                ' result is sorted by its runtime type. A SearchUserPreferences instance lands in
                ' SearchPreference and an AddressBookSearchUserPreferences instance lands in
                ' AddressBookSearchPreference. Nothing, or any other subtype, leaves both
                ' properties as the new object had them.
                preferences = Provider.UserPreferences.FromXmlString(dr.SearchPreference)
                If preferences IsNot Nothing Then
                    If TypeOf (preferences) Is SearchUserPreferences Then
                        .SearchPreference = preferences
                    ElseIf TypeOf (preferences) Is AddressBookSearchUserPreferences Then
                        ' Address Book Search
                        .AddressBookSearchPreference = preferences
                    End If
                End If

                .DefaultSearchTemplate = dr.DefaultSearchTemplate
                .SearchTemplateIconId = dr.SearchTemplateIconId
            End With
        End Sub

        ''' <summary>
        ''' Reads the company default criterion for one type. CompanyDefault starts as Nothing, so
        ''' an empty result returns Nothing. Each row read creates a fresh object through Create, so
        ''' if the procedure returned several rows, the last one would be returned.
        ''' </summary>
        Public Overrides Function LoadCompanyDefaultSearchCriteria(ByVal searchCriteriaType As SearchCriteriaType) As GartaNia.Fundamentals.Model.SearchCriteria
            Dim CompanyDefault As GartaNia.Fundamentals.Model.SearchCriteria
            Dim dr As SearchCriteriaLoadCompanyDefault = Nothing
            Try
                dr = New SearchCriteriaLoadCompanyDefault(SearchCriteriaLoadCompanyDefault_DR(searchCriteriaType))
                While dr.Read
                    CompanyDefault = GartaNia.Fundamentals.Model.SearchCriteria.Create(DatabaseProvider)
                    FillProperties(CompanyDefault, dr)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return CompanyDefault
        End Function

        ''' <summary>
        ''' Opens the connection and hands it over to the reader. CommandBehavior.CloseConnection
        ''' ties the connection's life to the reader, so the caller's Close in its Finally block is
        ''' what releases it.
        ''' </summary>
        Private Function SearchCriteria_LoadAll_DR() As SqlDataReader

            Dim con As New SqlConnection( _
                         DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand( _
                        "SearchCriteria_LoadAll", con)

            com.CommandType = CommandType.StoredProcedure

            con.Open()

            Return com.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Lists the criteria of one type that belong to the provider's current user; the user
        ''' filter is applied by the _DR helper, not passed in by the caller.
        ''' </summary>
        Public Overrides Function LoadMySearchCriteria(ByVal searchCriteriaType As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)

            Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)

            Dim dr As SearchCriteria_LoadMySearchCriteria = Nothing
            Try
                dr = New SearchCriteria_LoadMySearchCriteria(SearchCriteria_LoadMySearchCriteria_DR(searchCriteriaType))
                While dr.Read()
                    Dim ObjectData As GartaNia.Fundamentals.Model.SearchCriteria = New GartaNia.Fundamentals.Model.SearchCriteria(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return ObjectList

        End Function

        ''' <summary>
        ''' Fills an object from a row that carries sharing counts instead of a Shared flag and has
        ''' no icon column, so SearchTemplateIconId stays at the new object's value.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.SearchCriteria, ByVal dr As SearchCriteria_LoadMySearchCriteria)
            With ObjectData
                .SearchCriteriaId = dr.SearchCriteriaId
                ' The name is kept in a local so that the same text goes onto the object and into
                ' the converter, which puts it in its error log entry.
                Dim Name = dr.Name
                .Name = Name
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                ' A criterion counts as shared when it has been shared with at least one user or
                ' group. For example, SharedToUsers = 0 and SharedToGroups = 2 gives True, while
                ' both at 0 gives False.
                .Shared = If(dr.SharedToGroups <> 0 OrElse dr.SharedToUsers <> 0, True, False)
                ' This row is always read as search preferences. XML whose element is
                ' AddressBookSearchUserPreferences does not match the tag name the converter looks
                ' for, so such a row ends up with SearchPreference = Nothing.
                .SearchPreference = ConvertStringToSearchUserPreferences(dr.SearchPreference, Name)
                ' Each row costs two extra user lookups, one for the creator and one for the last
                ' editor, so load time grows with the number of rows.
                Dim userInfo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy)
                .CreatedBy_DisplayName = userInfo.DisplayName
                .LastEditedBy = dr.LastEditedBy
                .LastEdited = dr.LastEdited
                Dim LastEditedInfo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy)
                ' The editor's display name is set only when the lookup finds a user; otherwise
                ' the property keeps the value the new object started with.
                If LastEditedInfo IsNot Nothing Then .LastEditedBy_DisplayName = LastEditedInfo.DisplayName
                .SearchCriteriaType = dr.SearchCriteriaType
                .DefaultSearchTemplate = dr.DefaultSearchTemplate
            End With
        End Sub

        ''' <summary>
        ''' Passes the provider's current UserId along with the requested type, so the same call
        ''' returns different rows for different signed-in users.
        ''' </summary>
        Private Function SearchCriteria_LoadMySearchCriteria_DR(ByVal searchCriteriaType As Integer) As SqlDataReader

            Dim con As New SqlConnection( _
                         DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand( _
                        "SearchCriteria_LoadMySearchCriteria", con)

            com.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            com.Parameters.Add("@SearchCriteriaType", SqlDbType.Int).Value = searchCriteriaType

            com.CommandType = CommandType.StoredProcedure

            con.Open()

            Return com.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Turns stored preference XML into a SearchUserPreferences object, or returns Nothing. It
        ''' never throws to its callers, because every exception is caught, logged with the
        ''' criterion's name, and turned into Nothing.
        ''' </summary>
        Private Function ConvertStringToSearchUserPreferences(ByVal searchPreferenceString As String, ByVal criteriaName As String) As SearchUserPreferences
            ' A null or empty column value means that no preferences were saved, so the method
            ' skips parsing entirely.
            If String.IsNullOrEmpty(searchPreferenceString) Then
                Return Nothing
            End If

            Dim doc As New XmlDocument

            Try
                ' Assigning InnerXml parses the text, and malformed XML raises an XmlException,
                ' which the Catch below handles.
                doc.InnerXml = searchPreferenceString
                ' The tag searched for is the class's own simple name, "SearchUserPreferences".
                ' Renaming the class would therefore stop previously stored XML from matching.
                ' GetElementsByTagName finds matching elements at any depth, not only at the root.
                Dim searchUserPreferencesNodeName As String = GetType(SearchUserPreferences).Name()
                Dim searchNodes As XmlNodeList = doc.GetElementsByTagName(searchUserPreferencesNodeName)
                Dim searchNode As XmlElement = Nothing

                ' Exactly one matching element is required. With zero matches, or with two (for
                ' example, one nested inside another), searchNode stays Nothing and the method
                ' returns Nothing.
                If searchNodes IsNot Nothing AndAlso searchNodes.Count = 1 Then
                    searchNode = TryCast(searchNodes(0), XmlElement)
                End If
                ' The variable is left as Nothing when no node was found, so the check after the
                ' If returns Nothing without calling FromXml.
                Dim result As GartaNia.Fundamentals.Model.Preferences.UserPreferences
                If searchNode IsNot Nothing Then
                    result = Global.GartaNia.Fundamentals.Model.Preferences.UserPreferences.FromXml(DatabaseProvider, searchNode)
                End If
                If result Is Nothing Then Return Nothing

                ' FromXml may build a different preferences subtype from the element; TryCast then
                ' yields Nothing instead of throwing.
                Return TryCast(result, SearchUserPreferences)

            Catch ex As Exception
                ' The log text starts with a fallback value and is then rebuilt with the criterion
                ' name and the full exception text. The inner Try swallows any failure of the
                ' logging call itself, so a broken log cannot turn a conversion failure into an
                ' exception.
                Dim log As String = "96933_02 - Debug: ConvertStringToSearchUserPreferences"
                Try
                    log = String.Format("96933_02 - ConvertStringToSearchUserPreferences: criteriaName: {0} ", criteriaName) + vbCrLf + ex.ToString
                    Global.GartaNia.Fundamentals.Model.Log.LogException.MultipleLog(Provider, log, ExceptionType.Server, True, 5)
                Catch ex2 As Exception
                End Try
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The address book counterpart of the converter above. It follows the same parse-and-match
        ''' steps, but it writes no log entry on failure and it calls FromXml even when no single
        ''' matching element was found.
        ''' </summary>
        Private Function ConvertStringToABSearchUserPreferences(ByVal searchPreferenceString As String) As AddressBookSearchUserPreferences

            If String.IsNullOrEmpty(searchPreferenceString) Then
                Return Nothing
            End If

            Dim doc As New XmlDocument

            Try
                doc.InnerXml = searchPreferenceString
                Dim searchUserPreferencesNodeName As String = GetType(AddressBookSearchUserPreferences).Name()
                Dim searchNodes As XmlNodeList = doc.GetElementsByTagName(searchUserPreferencesNodeName)
                Dim searchNode As XmlElement = Nothing

                ' Zero matches or several matches leave searchNode as Nothing; unlike the search
                ' converter, Nothing is still passed on to FromXml below.
                If searchNodes IsNot Nothing AndAlso searchNodes.Count = 1 Then
                    ' The node list holds only elements, so this implicit narrowing from XmlNode
                    ' to XmlElement succeeds for the matched node.
                    searchNode = searchNodes(0)
                End If

                ' What FromXml returns for a Nothing node decides the result here; any exception
                ' it raises is swallowed by the Catch below, and Nothing is returned.
                Dim result As GartaNia.Fundamentals.Model.Preferences.UserPreferences = Global.GartaNia.Fundamentals.Model.Preferences.UserPreferences.FromXml(DatabaseProvider, searchNode)
                If result Is Nothing Then Return Nothing

                Return TryCast(result, AddressBookSearchUserPreferences)

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Saves one criterion through SearchCriteria_Save and writes the procedure's return value
        ''' back onto the object as its id. On any exception the method returns 0 and skips usage
        ''' logging; on success it returns the new id.
        ''' </summary>
        Public Overrides Function Save(ByVal searchCriteria As GartaNia.Fundamentals.Model.SearchCriteria) As Integer

            Dim con As New SqlConnection( _
                    DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand("SearchCriteria_Save", con)
            Dim returnId As Integer
            Try

                With com.Parameters
                    .Add("@SearchCriteriaId", SqlDbType.Int).Value = searchCriteria.SearchCriteriaId
                    .Add("@Name", SqlDbType.NVarChar, 50).Value = searchCriteria.Name
                    ' The owner is taken from the provider's current user, not from the object
                    ' being saved.
                    .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                    .Add("@SearchCriteriaType", SqlDbType.Int).Value = searchCriteria.SearchCriteriaType
                    .Add("@DefaultSearchTemplate", SqlDbType.Bit).Value = searchCriteria.DefaultSearchTemplate
                    .Add("@SearchTemplateIconId", SqlDbType.Int).Value = searchCriteria.SearchTemplateIconId

                    ' The XML is chosen by the same rule that the by-id and company-default loads
                    ' use when reading, so a saved record loads back into the same preferences
                    ' property. If the chosen preferences object is Nothing, ToXmlString raises an
                    ' exception inside the Try, and the method returns 0.
                    If searchCriteria.SearchCriteriaType = Fundamentals.Enums.SearchCriteriaType.Email OrElse searchCriteria.IsSearchTemplate Then
                        .Add("@SearchPreference", SqlDbType.Xml).Value = searchCriteria.SearchPreference.ToXmlString
                    Else
                        .Add("@SearchPreference", SqlDbType.Xml).Value = searchCriteria.AddressBookSearchPreference.ToXmlString
                    End If

                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                com.CommandType = CommandType.StoredProcedure

                con.Open()
                com.ExecuteNonQuery()

                ' For example, if the procedure returns 42, the object's SearchCriteriaId becomes
                ' 42 and the same value is returned below.
                returnId = CType(com.Parameters("@ReturnId").Value, Integer)
                searchCriteria.SearchCriteriaId = returnId

            Catch ex As Exception
                ' Returning from the Catch still runs the Finally block, which closes the
                ' connection, but it exits before the usage logging after End Try.
                Return 0
            Finally

                con.Close()

            End Try

            ' Usage is recorded only after a save that raised no exception. An exception thrown by
            ' LogUsage itself is not caught here and reaches the caller.
            DatabaseProvider.MostRecentlyUsed.LogUsage(MostRecentlyUsedId.SearchCriteria, returnId)

            Return returnId

        End Function
        ''' <summary>
        ''' Lists the criteria that other users have shared with the provider's current user; the
        ''' user filter is applied by the _DR helper.
        ''' </summary>
        Public Overrides Function LoadAllSharedForUser() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)

            Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)

            Dim dr As SearchCriteria_LoadSharedForUser = Nothing
            Try
                dr = New SearchCriteria_LoadSharedForUser(SearchCriteria_LoadSharedForUser_DR())
                While dr.Read()
                    Dim ObjectData As GartaNia.Fundamentals.Model.SearchCriteria = New GartaNia.Fundamentals.Model.SearchCriteria(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return ObjectList

        End Function

        ''' <summary>
        ''' Every row from the shared query is marked Shared. The type is forced to Search because
        ''' this result has no type column. The default-template flag and the icon id are not read,
        ''' so they keep the new object's values.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.SearchCriteria, ByVal dr As SearchCriteria_LoadSharedForUser)
            With ObjectData
                .SearchCriteriaId = dr.SearchCriteriaId
                Dim Name = dr.Name
                .Name = Name
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .Shared = True
                .SearchPreference = ConvertStringToSearchUserPreferences(dr.SearchPreference, Name)
                ' The creator lookup passes an extra empty-string argument, and its DisplayName is
                ' read without a check for a missing user.
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, "").DisplayName
                .LastEditedBy = dr.LastEditedBy
                .LastEdited = dr.LastEdited
                Dim LastEditedInfo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, "")
                If LastEditedInfo IsNot Nothing Then .LastEditedBy_DisplayName = LastEditedInfo.DisplayName
                .SearchCriteriaType = Fundamentals.Enums.SearchCriteriaType.Search
            End With
        End Sub

        Private Function SearchCriteria_LoadSharedForUser_DR() As SqlDataReader

            Dim con As New SqlConnection( _
                         DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand( _
                        "SearchCriteria_LoadSharedForUser", con)

            com.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            com.CommandType = CommandType.StoredProcedure

            con.Open()

            Return com.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Returns the criterion with the given id. ObjectData starts as Nothing, so when no row is
        ''' read the method returns Nothing; if several rows arrived, the last one would win.
        ''' </summary>
        Public Overrides Function LoadById(ByVal searchCriteriaId As Integer) As GartaNia.Fundamentals.Model.SearchCriteria
            Dim ObjectData As GartaNia.Fundamentals.Model.SearchCriteria
            Dim dr As SearchCriteriaLoadById = Nothing
            Try
                dr = New SearchCriteriaLoadById(SearchCriteriaLoadById_DR(searchCriteriaId))
                While dr.Read
                    ObjectData = GartaNia.Fundamentals.Model.SearchCriteria.Create(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return ObjectData
        End Function

        ''' <summary>
        ''' Fills an object from a by-id row. This is the only overload that reads a stored Shared
        ''' flag, and the type decides which preferences property gets filled.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.SearchCriteria, ByVal dr As SearchCriteriaLoadById)
            With ObjectData
                .SearchCriteriaId = dr.SearchCriteriaId
                Dim Name = dr.Name
                .Name = Name
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .Shared = dr.Shared
                ' The type is assigned before the branch below, because the branch tests both the
                ' type and IsSearchTemplate on this same object.
                .SearchCriteriaType = dr.SearchCriteriaType

                ' Email criteria and search templates go through the search converter; every other
                ' combination goes through the address book converter. For example, a type of
                ' Email sets SearchPreference and leaves AddressBookSearchPreference untouched.
                If .SearchCriteriaType = Fundamentals.Enums.SearchCriteriaType.Email OrElse ObjectData.IsSearchTemplate Then
                    .SearchPreference = ConvertStringToSearchUserPreferences(dr.SearchPreference, Name)

                Else
                    .AddressBookSearchPreference = ConvertStringToABSearchUserPreferences(dr.SearchPreference)
                End If
                Dim userData = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy)
                ' An unknown creator produces an empty display name rather than leaving the
                ' property unset.
                If userData IsNot Nothing Then .CreatedBy_DisplayName = userData.DisplayName Else .CreatedBy_DisplayName = ""
                .LastEditedBy = dr.LastEditedBy
                .LastEdited = dr.LastEdited
                Dim LastEditedInfo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy)
                If LastEditedInfo IsNot Nothing Then .LastEditedBy_DisplayName = LastEditedInfo.DisplayName
                ' This assigns the same value that was set before the preferences branch, so the
                ' object's type is the same either way.
                .SearchCriteriaType = dr.SearchCriteriaType
                .DefaultSearchTemplate = dr.DefaultSearchTemplate
                .SearchTemplateIconId = dr.SearchTemplateIconId
            End With
        End Sub

        ''' <summary>
        ''' Mirrors the by-id overload for the company default row, which has no Shared column, so
        ''' Shared is left as the object was created.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.SearchCriteria, ByVal dr As SearchCriteriaLoadCompanyDefault)
            With ObjectData
                .SearchCriteriaId = dr.SearchCriteriaId
                Dim Name = dr.Name
                .Name = Name
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .SearchCriteriaType = dr.SearchCriteriaType

                If .SearchCriteriaType = Fundamentals.Enums.SearchCriteriaType.Email OrElse ObjectData.IsSearchTemplate Then
                    .SearchPreference = ConvertStringToSearchUserPreferences(dr.SearchPreference, Name)
                    ' Copies the row's type onto the converted preferences, so the preferences
                    ' object agrees with the criterion it was loaded for. A row whose text does not
                    ' convert loads without preferences, as in the by-id load.
                    If .SearchPreference IsNot Nothing Then .SearchPreference.SearchCriteriaType = .SearchCriteriaType
                Else
                    .AddressBookSearchPreference = ConvertStringToABSearchUserPreferences(dr.SearchPreference)
                End If

                Dim userData = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy)
                ' Falls back to an empty string when no user matches the creator id, the same rule
                ' the by-id overload applies.
                .CreatedBy_DisplayName = If(userData IsNot Nothing, userData.DisplayName, "")
                .LastEditedBy = dr.LastEditedBy
                .LastEdited = dr.LastEdited
                Dim LastEditedInfo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy)
                If LastEditedInfo IsNot Nothing Then .LastEditedBy_DisplayName = LastEditedInfo.DisplayName
                .DefaultSearchTemplate = dr.DefaultSearchTemplate
                .SearchTemplateIconId = dr.SearchTemplateIconId
            End With
        End Sub

        ''' <summary>
        ''' Opens a reader over the rows for one id; the connection closes when the caller closes
        ''' the reader.
        ''' </summary>
        Private Function SearchCriteriaLoadById_DR(ByVal searchCriteriaId As Integer) As SqlDataReader

            Dim con As New SqlConnection( _
                         DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand( _
                        "SearchCriteria_LoadById", con)

            com.Parameters.Add("@SearchCriteriaId", SqlDbType.Int).Value = searchCriteriaId

            com.CommandType = CommandType.StoredProcedure

            con.Open()

            Return com.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' The enum argument goes into an Int parameter, so the procedure receives the enum's
        ''' underlying integer value.
        ''' </summary>
        Private Function SearchCriteriaLoadCompanyDefault_DR(ByVal searchCriteriaType As SearchCriteriaType) As SqlDataReader

            Dim con As New SqlConnection( _
                         DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand( _
                        "SearchCriteria_LoadCompanyDefault", con)

            com.Parameters.Add("@SearchCriteriaType", SqlDbType.Int).Value = searchCriteriaType

            com.CommandType = CommandType.StoredProcedure

            con.Open()

            Return com.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Lists every criterion of one type without a user filter. An empty result gives an empty
        ''' list.
        ''' </summary>
        Public Overrides Function LoadByType(ByVal searchCriteriaType As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)

            Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)

            Dim dr As SearchCriteria_LoadByType = Nothing
            Try
                dr = New SearchCriteria_LoadByType(SearchCriteria_LoadByType_DR(searchCriteriaType))
                While dr.Read()
                    Dim ObjectData As GartaNia.Fundamentals.Model.SearchCriteria = New GartaNia.Fundamentals.Model.SearchCriteria(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return ObjectList

        End Function

        ''' <summary>
        ''' Opens a reader filtered only by type; the connection closes together with the reader.
        ''' </summary>
        Private Function SearchCriteria_LoadByType_DR(ByVal searchCriteriaType As Integer) As SqlDataReader

            Dim con As New SqlConnection( _
                         DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand( _
                        "SearchCriteria_LoadByType", con)

            com.Parameters.Add("@SearchCriteriaType", SqlDbType.Int).Value = searchCriteriaType

            com.CommandType = CommandType.StoredProcedure

            con.Open()

            Return com.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Fills an object from a by-type row. Both display names are looked up with the extra
        ''' empty-string argument and are read without a check for a missing user.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.SearchCriteria, ByVal dr As SearchCriteria_LoadByType)
            With ObjectData
                .SearchCriteriaId = dr.SearchCriteriaId
                .Name = dr.Name
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, "").DisplayName
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, "").DisplayName
                ' The integer column is converted to the enum; an integer with no named member
                ' still converts, with no error.
                .SearchCriteriaType = CType(dr.SearchCriteriaType, SearchCriteriaType)
                .DefaultSearchTemplate = dr.DefaultSearchTemplate
                Dim preferences As GartaNia.Fundamentals.Model.Preferences.UserPreferences
                ' Whatever subtype FromXmlString returns is put into SearchPreference. There is no
                ' split between search and address book preferences here, unlike in the LoadAll
                ' overload.
                preferences = Provider.UserPreferences.FromXmlString(dr.SearchPreference)
                If preferences IsNot Nothing Then .SearchPreference = preferences
                .SearchTemplateIconId = dr.SearchTemplateIconId
            End With
        End Sub
        ''' <summary>
        ''' Asks SearchCriteria_InUse whether the criterion is referenced elsewhere and maps the
        ''' integer return status to a Boolean: 0 gives False, and any other value gives True.
        ''' </summary>
        Public Overrides Function InUse(ByVal searchCriteriaId As Integer) As Boolean

            Dim con As New SqlConnection( _
                        DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand("SearchCriteria_InUse", con)

            com.Parameters.Add("@searchCriteriaId", SqlDbType.Int).Value = searchCriteriaId
            com.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            com.CommandType = CommandType.StoredProcedure

            con.Open()
            com.ExecuteNonQuery()
            con.Close()

            Dim returnData As Boolean

            ' The return-value parameter is filled when execution ends, so reading it after Close
            ' still gets the procedure's status.
            returnData = CType(com.Parameters("@ReturnId").Value, Boolean)

            con.Dispose()

            Return returnData

        End Function
        ''' <summary>
        ''' Typed view over SearchCriteria_LoadAll rows. It carries ten columns, including the type,
        ''' default-template flag and icon id.
        ''' </summary>
        Private Class SearchCriteria_LoadAll
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves each column name the procedure returns into an ordinal, which is stored in
            ''' the fields below so the properties can read by index.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _SearchCriteriaId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchCriteriaId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _SearchPreference = GartaNiaDB.SQLDataReader.GetOrdinal("SearchPreference")
                _SearchCriteriaType = GartaNiaDB.SQLDataReader.GetOrdinal("SearchCriteriaType")
                _DefaultSearchTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultSearchTemplate")
                _SearchTemplateIconId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchTemplateIconId")
            End Sub

            ''' <summary>
            ''' These fields hold column positions, not row values; each property reads the current
            ''' row's value at its stored position.
            ''' </summary>
            Private _SearchCriteriaId As Integer
            Private _Name As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _SearchPreference As Integer
            Private _SearchCriteriaType As Integer
            Private _DefaultSearchTemplate As Integer
            Private _SearchTemplateIconId As Integer

            ''' <summary>
            ''' Every property reads from whichever row the last Read call moved to, so it must be
            ''' used only between a successful Read and Close.
            ''' </summary>
            Public ReadOnly Property SearchCriteriaId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchCriteriaId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property SearchPreference() As String
                Get
                    Return GartaNiaDB.GetString(_SearchPreference)
                End Get
            End Property

            Public ReadOnly Property SearchCriteriaType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchCriteriaType)
                End Get
            End Property

            ''' <summary>
            ''' The bit column comes back through GetBoolean, matching the Bit parameter that Save
            ''' writes.
            ''' </summary>
            Public ReadOnly Property DefaultSearchTemplate() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DefaultSearchTemplate)
                End Get
            End Property
            Public ReadOnly Property SearchTemplateIconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchTemplateIconId)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Typed view over SearchCriteria_LoadMySearchCriteria rows. Instead of a Shared flag it
        ''' exposes two sharing counts, and it has no icon column.
        ''' </summary>
        Private Class SearchCriteria_LoadMySearchCriteria
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _SearchCriteriaId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchCriteriaId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _SearchPreference = GartaNiaDB.SQLDataReader.GetOrdinal("SearchPreference")
                _SharedToUsers = GartaNiaDB.SQLDataReader.GetOrdinal("SharedToUsers")
                _SharedToGroups = GartaNiaDB.SQLDataReader.GetOrdinal("SharedToGroups")
                _SearchCriteriaType = GartaNiaDB.SQLDataReader.GetOrdinal("SearchCriteriaType")
                _DefaultSearchTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultSearchTemplate")
            End Sub

            Private _SearchCriteriaId As Integer
            Private _Name As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _SearchPreference As Integer
            Private _SharedToUsers As Integer
            Private _SharedToGroups As Integer
            Private _SearchCriteriaType As Integer
            Private _DefaultSearchTemplate As Integer

            Public ReadOnly Property SearchCriteriaId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchCriteriaId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property SearchPreference() As String
                Get
                    Return GartaNiaDB.GetString(_SearchPreference)
                End Get
            End Property

            ''' <summary>
            ''' The sharing count is used only as a nonzero test when the Shared flag is derived.
            ''' </summary>
            Public ReadOnly Property SharedToUsers() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SharedToUsers)
                End Get
            End Property

            Public ReadOnly Property SharedToGroups() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SharedToGroups)
                End Get
            End Property

            Public ReadOnly Property SearchCriteriaType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchCriteriaType)
                End Get
            End Property

            Public ReadOnly Property DefaultSearchTemplate() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DefaultSearchTemplate)
                End Get
            End Property

        End Class
        ''' <summary>
        ''' Typed view over SearchCriteria_LoadSharedForUser rows. It has just seven columns, with
        ''' no type, default-template or icon column, which is why its FillProperties sets the type
        ''' itself.
        ''' </summary>
        Private Class SearchCriteria_LoadSharedForUser
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Only the seven columns that this query returns are resolved here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _SearchCriteriaId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchCriteriaId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _SearchPreference = GartaNiaDB.SQLDataReader.GetOrdinal("SearchPreference")
            End Sub

            Private _SearchCriteriaId As Integer
            Private _Name As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _SearchPreference As Integer

            Public ReadOnly Property SearchCriteriaId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchCriteriaId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property SearchPreference() As String
                Get
                    Return GartaNiaDB.GetString(_SearchPreference)
                End Get
            End Property

        End Class
        ''' <summary>
        ''' Typed view over SearchCriteria_LoadById rows. It is the only wrapper with a Shared bit
        ''' column.
        ''' </summary>
        Private Class SearchCriteriaLoadById
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _SearchCriteriaId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchCriteriaId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _SearchPreference = GartaNiaDB.SQLDataReader.GetOrdinal("SearchPreference")
                _Shared = GartaNiaDB.SQLDataReader.GetOrdinal("Shared")
                _SearchCriteriaType = GartaNiaDB.SQLDataReader.GetOrdinal("SearchCriteriaType")
                _DefaultSearchTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultSearchTemplate")
                _SearchTemplateIconId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchTemplateIconId")
            End Sub

            Private _SearchCriteriaId As Integer
            Private _Name As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _SearchPreference As Integer
            Private _Shared As Integer
            Private _SearchCriteriaType As Integer
            Private _DefaultSearchTemplate As Integer
            Private _SearchTemplateIconId As Integer

            Public ReadOnly Property SearchCriteriaId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchCriteriaId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property SearchPreference() As String
                Get
                    Return GartaNiaDB.GetString(_SearchPreference)
                End Get
            End Property

            ''' <summary>
            ''' The name is bracketed because Shared is a Visual Basic keyword.
            ''' </summary>
            Public ReadOnly Property [Shared]() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Shared)
                End Get
            End Property

            Public ReadOnly Property SearchCriteriaType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchCriteriaType)
                End Get
            End Property

            Public ReadOnly Property DefaultSearchTemplate() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DefaultSearchTemplate)
                End Get
            End Property
            Public ReadOnly Property SearchTemplateIconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchTemplateIconId)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Typed view over SearchCriteria_LoadCompanyDefault rows. It uses the same ten columns as
        ''' the LoadAll wrapper.
        ''' </summary>
        Private Class SearchCriteriaLoadCompanyDefault
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _SearchCriteriaId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchCriteriaId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _SearchPreference = GartaNiaDB.SQLDataReader.GetOrdinal("SearchPreference")
                _SearchCriteriaType = GartaNiaDB.SQLDataReader.GetOrdinal("SearchCriteriaType")
                _DefaultSearchTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultSearchTemplate")
                _SearchTemplateIconId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchTemplateIconId")
            End Sub

            Private _SearchCriteriaId As Integer
            Private _Name As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _SearchPreference As Integer
            Private _SearchCriteriaType As Integer
            Private _DefaultSearchTemplate As Integer
            Private _SearchTemplateIconId As Integer

            Public ReadOnly Property SearchCriteriaId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchCriteriaId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property SearchPreference() As String
                Get
                    Return GartaNiaDB.GetString(_SearchPreference)
                End Get
            End Property

            Public ReadOnly Property SearchCriteriaType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchCriteriaType)
                End Get
            End Property

            Public ReadOnly Property DefaultSearchTemplate() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DefaultSearchTemplate)
                End Get
            End Property
            ''' <summary>
            ''' The icon id is copied onto the company default object by its FillProperties
            ''' overload.
            ''' </summary>
            Public ReadOnly Property SearchTemplateIconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchTemplateIconId)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Typed view over SearchCriteria_LoadByType rows. It uses the same ten columns as the
        ''' LoadAll wrapper, and its integer type is converted to the enum by its FillProperties
        ''' overload.
        ''' </summary>
        Private Class SearchCriteria_LoadByType
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _SearchCriteriaId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchCriteriaId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _SearchPreference = GartaNiaDB.SQLDataReader.GetOrdinal("SearchPreference")
                _SearchCriteriaType = GartaNiaDB.SQLDataReader.GetOrdinal("SearchCriteriaType")
                _DefaultSearchTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultSearchTemplate")
                _SearchTemplateIconId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchTemplateIconId")
            End Sub

            Private _SearchCriteriaId As Integer
            Private _Name As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _SearchPreference As Integer
            Private _SearchCriteriaType As Integer
            Private _DefaultSearchTemplate As Integer
            Private _SearchTemplateIconId As Integer
            Public ReadOnly Property SearchCriteriaId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchCriteriaId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property SearchPreference() As String
                Get
                    Return GartaNiaDB.GetString(_SearchPreference)
                End Get
            End Property

            Public ReadOnly Property SearchCriteriaType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchCriteriaType)
                End Get
            End Property

            Public ReadOnly Property DefaultSearchTemplate() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DefaultSearchTemplate)
                End Get
            End Property
            ''' <summary>
            ''' The icon id is the last column this wrapper exposes, and its FillProperties overload
            ''' copies it onto the object.
            ''' </summary>
            Public ReadOnly Property SearchTemplateIconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchTemplateIconId)
                End Get
            End Property
        End Class
    End Class

End Namespace
