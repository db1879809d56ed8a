' Loads and saves user preference records and location history through SqlClient stored
' procedures, using the connection string and schema name of the database Provider. The reading
' methods each call a private _DR helper that opens a connection and returns a data reader created
' with CommandBehavior.CloseConnection, so the connection closes when the reader does. That reader
' is wrapped in a nested StoredProcedureWrapperBase subclass that exposes typed columns, and the
' wrapper is closed in a Finally block. Each row becomes a model object: a node for location
' history, or a preference class chosen by UserPreferencesEnum. Application preference XML first
' passes through ConvertApplicationPreferencesToNewFormat, which rewrites old drop-down values
' into the new item set.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Preferences
Imports Microsoft.Data
Imports System.Text
Imports System.Xml

Namespace Model.Providers.Database


    Public Class UserPreferences
        Inherits GartaNia.Fundamentals.Model.Providers.Preferences.UserPreferences

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        ''' <summary>
        ''' The cast only succeeds when the base Provider is the database Provider, which supplies
        ''' ConnectionString and SchemaName to every stored procedure call below; any other provider
        ''' type makes this property throw.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Me.Provider, Provider)
            End Get
        End Property
        ''' <summary>
        ''' Takes two semicolon-separated strings that pair up by position, an id and its node type.
        ''' It sorts the ids into four per-type lists, runs one stored procedure with all four, and
        ''' builds one node per returned row.
        ''' </summary>
        Public Overrides Function LoadLocationHistory(IdList As String, nodeTypeList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim dataReader As LocationHistory = Nothing

            Try
                ' IdListArray drives the loop, and nodeTypeListArray is read at the same index, so
                ' both strings must hold the same number of entries.
                Dim IdListArray = IdList.Split(";")
                Dim nodeTypeListArray = nodeTypeList.Split(";")

                Dim OUList As New StringBuilder
                Dim OUFolderList As New StringBuilder
                Dim FileList As New StringBuilder
                Dim FileFolderList As New StringBuilder
                Dim histories As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
                Dim history As GartaNia.Fundamentals.Model.Nodes.NodeBase
                Dim nodeTypeId As Integer


                For index As Integer = 0 To IdListArray.Length - 1
                    ' An entry whose type text is not an integer is skipped. A type outside the
                    ' four cases below is also dropped, because the Select has no Case Else.
                    If Integer.TryParse(nodeTypeListArray(index), nodeTypeId) Then

                        ' For example, ids "5;7" with types OU and File give OUList "5;" and
                        ' FileList "7;", each entry with a trailing semicolon. Lists with no
                        ' entries stay as empty strings.
                        Select Case CType(nodeTypeId, NodeType)
                            Case NodeType.OU
                                OUList.Append(IdListArray(index) & ";")
                            Case NodeType.OUFolder
                                OUFolderList.Append(IdListArray(index) & ";")
                            Case NodeType.File
                                FileList.Append(IdListArray(index) & ";")
                            Case NodeType.FileFolder
                                FileFolderList.Append(IdListArray(index) & ";")
                        End Select
                    End If

                Next

                ' All four lists go to the procedure in a single call, including empty ones. The
                ' wrapper reads the rows through typed properties.
                dataReader = New LocationHistory(LocationHistory_DR(OUList.ToString(), OUFolderList.ToString(), FileList.ToString(), FileFolderList.ToString()))
                Do While dataReader.Read
                    ' The row's own NodeType picks the concrete node class. Only File and
                    ' FileFolder rows copy extra columns into the new node.
                    Select Case dataReader.NodeType
                        Case NodeType.OU
                            history = OU.Create(DatabaseProvider)
                        Case NodeType.OUFolder
                            history = GartaNia.Fundamentals.Model.Nodes.OUFolder.Create(DatabaseProvider)
                        Case NodeType.File
                            history = GartaNia.Fundamentals.Model.Nodes.File.Create(DatabaseProvider)
                            CType(history, GartaNia.Fundamentals.Model.Nodes.File).Locked = dataReader.Locked
                            CType(history, GartaNia.Fundamentals.Model.Nodes.File).HasWebPage = dataReader.HasWebPage
                            CType(history, GartaNia.Fundamentals.Model.Nodes.File).FileTypeId = dataReader.FileTypeId
                            CType(history, GartaNia.Fundamentals.Model.Nodes.File).Status = dataReader.FileStatus
                        Case NodeType.FileFolder
                            history = GartaNia.Fundamentals.Model.Nodes.FileFolder.Create(DatabaseProvider)
                            CType(history, GartaNia.Fundamentals.Model.Nodes.FileFolder).FileId = dataReader.FileId
                            ' The integer IsImageFolder column is assigned straight to FolderType.
                            CType(history, GartaNia.Fundamentals.Model.Nodes.FileFolder).FolderType = dataReader.IsImageFolder
                            ' A folder counts as having child documents when it has either real
                            ' documents or document shortcuts.
                            CType(history, GartaNia.Fundamentals.Model.Nodes.FileFolder).HasChildDocuments = dataReader.HasChildDocuments OrElse dataReader.HasChildDocumentShortCuts
                    End Select

                    ' Every node gets these shared fields after the type-specific ones, whatever
                    ' class was created above.
                    history.Id = dataReader.Id
                    history.NodeType = CType(dataReader.NodeType, NodeType)
                    history.Parent = dataReader.ParentId
                    history.ParentNodeType = CType(dataReader.ParentNodeType, NodeType)
                    history.Name = dataReader.Name
                    histories.Add(history)

                Loop
                Return histories

            Catch ex As Exception
                ' A failure anywhere, while building the lists or reading rows, returns Nothing
                ' rather than a partial list. Callers have to check for Nothing.
                Return Nothing
            Finally
                ' Closing the wrapper in Finally also ends the connection, because
                ' LocationHistory_DR opened the reader with CloseConnection.
                If dataReader IsNot Nothing Then
                    dataReader.Close()
                End If
            End Try
        End Function
        ''' <summary>
        ''' Returns an open reader whose connection is owned by that reader. The caller must close
        ''' the reader to release the connection.
        ''' </summary>
        Private Function LocationHistory_DR(ByVal OUIdList As String, ByVal OUFolderList As String, ByVal fileIdList As String, ByVal fileFolderIdList As String) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("UserPreferences_LoadLocationHistory", conn)

            cmd.Parameters.Add("@OUIdList", SqlDbType.NVarChar).Value = OUIdList
            cmd.Parameters.Add("@OUFolderIdList", SqlDbType.NVarChar).Value = OUFolderList
            cmd.Parameters.Add("@FileIdList", SqlDbType.NVarChar).Value = fileIdList
            cmd.Parameters.Add("@FileFolderIdList", SqlDbType.NVarChar).Value = fileFolderIdList
            cmd.CommandType = CommandType.StoredProcedure
            ' The parameters and command type are set before the connection opens. If Open itself
            ' throws, no connection was opened, so there is nothing to clean up.
            conn.Open()
            Try
                ' CloseConnection hands the connection's lifetime to the returned reader.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' If ExecuteReader fails, no reader exists to close the connection, so it is
                ' closed here and the original exception is rethrown.
                conn.Close()
                Throw
            End Try

        End Function
        ''' <summary>
        ''' Reads the stored preference rows of one user for one preference type and turns each row
        ''' into a preference object of the class that fits that type.
        ''' </summary>
        Public Overrides Function LoadByUserIdNew(userId As Integer, type As UserPreferencesEnum) As GartaNiaObjectList(Of Model.Preferences.UserPreferences)
            Dim userSearchPreferences As New GartaNiaObjectList(Of Model.Preferences.UserPreferences)
            Dim preferences As Model.Preferences.UserPreferences
            Dim dataReader As UserPreferencesGetLastByUserId = Nothing

            Try
                dataReader = New UserPreferencesGetLastByUserId(UserPreferencesGetLastByUserId_DR(userId, type))

                Do While dataReader.Read
                    ' The class is chosen from the type argument, not from row data, so every row
                    ' in one call gets the same class.
                    Select Case type

                        Case UserPreferencesEnum.AddressBookPreferences
                            preferences = New AddressBookUserPreferences(DatabaseProvider)

                        Case UserPreferencesEnum.SearchPreferences
                            preferences = New SearchUserPreferences(DatabaseProvider)

                        Case UserPreferencesEnum.TaskPreferences
                            preferences = New TaskUserPreferences(DatabaseProvider)

                        Case UserPreferencesEnum.ApplicationPreferences
                            preferences = New ApplicationUserPreferences(DatabaseProvider)

                        Case UserPreferencesEnum.ImportPreferences
                            preferences = New ImportPreferences(DatabaseProvider)
                        Case UserPreferencesEnum.SearchMailListPreferences
                            preferences = New SearchMailListUserPreferences(DatabaseProvider)
                        Case UserPreferencesEnum.AddressBookSearchPreferences
                            preferences = New AddressBookSearchUserPreferences(DatabaseProvider)
                        Case UserPreferencesEnum.WorkflowStudio
                            preferences = New WorkflowStudioPreferences(DatabaseProvider)
                        Case UserPreferencesEnum.SigningEnvelopeSearchPreferences
                            preferences = New SigningEnvelopeSearchPreferences(DatabaseProvider)
                        Case UserPreferencesEnum.DigitalPostSearchPreferences
                            preferences = New DigitalPostSearchPreferences(DatabaseProvider)
                        Case Else
                            ' This throw is caught by the Catch below. For an unsupported type the
                            ' method therefore returns an empty list, because it throws on the
                            ' first row.
                            Throw New Exception("Not implemented preference")
                    End Select
                    preferences.Id = dataReader.Id
                    preferences.UserId = userId
                    ' Only application preferences go through the format conversion. Other types
                    ' keep the stored XML as it is.
                    Select Case type
                        Case UserPreferencesEnum.ApplicationPreferences
                            preferences.Xml = ConvertApplicationPreferencesToNewFormat(dataReader.Preferences)
                        Case Else
                            preferences.Xml = dataReader.Preferences
                    End Select
                    ' UnPackXml runs only after Id, UserId and Xml have been set on the new
                    ' object.
                    preferences.UnPackXml()

                    userSearchPreferences.Add(preferences)
                Loop
            Catch ex As Exception
                ' Any exception ends the read, and the rows gathered so far are still returned
                ' below.
                ex.ToString()
            Finally
                If dataReader IsNot Nothing Then
                    dataReader.Close()
                End If
            End Try

            Return userSearchPreferences
        End Function
        ''' <summary>
        ''' Renames old DropDownValue elements to DropDownValueNew and converts their value and
        ''' valueUser numbers into the new drop-down item set. Any failure falls back to returning
        ''' text.
        ''' </summary>
        Private Function ConvertApplicationPreferencesToNewFormat(ByVal oldUserPreferencesXML As String) As String
            Dim userPreferencesXml As New XmlDocument
            ' With no resolver, LoadXml does not fetch external DTDs or entities that the stored
            ' XML refers to.
            userPreferencesXml.XmlResolver = Nothing

            Try
                ' Null and empty input come back unchanged, without any parsing.
                If String.IsNullOrEmpty(oldUserPreferencesXML) Then
                    Return oldUserPreferencesXML
                End If
                ' XML with no DropDownValue text is left untouched, which also skips records that
                ' never held drop-down settings.
                If Not oldUserPreferencesXML.Contains("DropDownValue") Then
                    Return oldUserPreferencesXML
                End If
                ' The first Replace also hits names that are already new:
                ' "<DropDownValue/><DropDownValueNew/>" becomes
                ' "<DropDownValueNew/><DropDownValueNewNew/>". The second Replace folds that back,
                ' so both become DropDownValueNew.
                oldUserPreferencesXML = oldUserPreferencesXML.Replace("DropDownValue", "DropDownValueNew")
                oldUserPreferencesXML = oldUserPreferencesXML.Replace("DropDownValueNewNew", "DropDownValueNew")

                ' From here on, oldUserPreferencesXML already holds the renamed text. A parse
                ' error therefore returns renamed but unconverted XML through the Catch.
                userPreferencesXml.LoadXml(oldUserPreferencesXML)

                If userPreferencesXml.HasChildNodes Then
                    ' Only DropDownValueNew elements at this exact path under
                    ' ApplicationUserPreferences userSettings are converted. Matches anywhere else
                    ' keep their renamed tag but keep their values.
                    Dim userSettings As XmlNodeList = userPreferencesXml.SelectNodes("//object/ApplicationUserPreferences/userSettings/value/DropDownValueNew")
                    For Each userSetting As Xml.XmlNode In userSettings

                        If userSetting IsNot Nothing Then
                            Dim settingElement As System.Xml.XmlElement = Nothing
                            settingElement = TryCast(userSetting, XmlElement)
                            If settingElement IsNot Nothing Then
                                ' These two attributes are dropped from every matched element
                                ' before its values are examined.
                                settingElement.Attributes.RemoveNamedItem("allValueList")
                                settingElement.Attributes.RemoveNamedItem("orderOnShow")
                                ' settingType stays 0 until a "setting" attribute is read.
                                ' Attributes are visited in document order, so a value that comes
                                ' before its setting skips the setting-specific default and
                                ' membership checks.
                                Dim settingType As GartaNia.Fundamentals.Model.Setting.SettingEnum = 0
                                For Each attribute As Xml.XmlAttribute In settingElement.Attributes
                                    If attribute IsNot Nothing Then
                                        Select Case attribute.Name
                                            ' value and valueUser go through the same conversion.
                                            Case "value", "valueUser"


                                                Dim value As Long
                                                ' A value that is not a Long is left as written.
                                                If Long.TryParse(attribute.Value, value) = True Then
                                                    Dim valueNew As GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.NotDefined
                                                    ' An old-style number is mapped to its new item.
                                                    ' When the setting is known and the mapping gives
                                                    ' UseSystemSetting, that is swapped for the
                                                    ' setting's default item.
                                                    If GartaNia.Fundamentals.Model.Setting.Values.IsValueItemOfDropDownNew(value) = False Then
                                                        valueNew = GartaNia.Fundamentals.Model.Setting.Values.SettingDropDownItemConvertOldToNew(value)
                                                        If settingType <> 0 Then
                                                            If valueNew = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.UseSystemSetting Then
                                                                valueNew = GartaNia.Fundamentals.Model.Setting.DropDownValueNew.GetDefaultItemForDropDownListItem(DatabaseProvider, settingType)
                                                            End If
                                                        End If
                                                    Else
                                                        ' A number that is already a new item is cast as it
                                                        ' stands.
                                                        valueNew = CType(value, GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew)
                                                    End If
                                                    ' When the setting is known, a concrete item that
                                                    ' the setting's list does not offer is replaced by
                                                    ' the setting's default. UseSystemSetting and
                                                    ' NotDefined are kept, as is any value when no list
                                                    ' is returned.
                                                    If settingType <> 0 Then
                                                        If valueNew <> GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.UseSystemSetting Then
                                                            If valueNew <> GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.NotDefined Then
                                                                Dim listItemList As List(Of GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew) = GartaNia.Fundamentals.Model.Setting.DropDownValueNew.GetDropDownListItems(settingType)
                                                                If Not listItemList Is Nothing Then
                                                                    If listItemList.Contains(valueNew) = False Then
                                                                        valueNew = GartaNia.Fundamentals.Model.Setting.DropDownValueNew.GetDefaultItemForDropDownListItem(DatabaseProvider, settingType)
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                    ' The attribute is overwritten even when nothing
                                                    ' changed, so its text becomes the Long form of the
                                                    ' final item.
                                                    value = CLng(valueNew)
                                                    attribute.Value = value.ToString()
                                                End If

                                            Case "setting"
                                                ' The attribute text is converted to the enum
                                                ' through VB's string-to-number conversion.
                                                ' Non-numeric text throws and is handled by the
                                                ' outer Catch.
                                                settingType = CType(attribute.Value, GartaNia.Fundamentals.Model.Setting.SettingEnum)
                                        End Select
                                    End If


                                Next

                            End If
                        End If
                    Next
                Else
                    Return oldUserPreferencesXML
                End If
                ' The document is serialized again with all attribute edits in place.
                Return userPreferencesXml.OuterXml
            Catch ex As Exception
                ' Because the input variable was reassigned earlier, this may return renamed text
                ' rather than the caller's original string.
                Return oldUserPreferencesXML
            End Try


        End Function

        ''' <summary>
        ''' Runs UserPreferences_Save with the preference's id, user, type and XML, and returns the
        ''' id that the procedure passes back as its return value.
        ''' </summary>
        Public Overrides Function Save(ByVal preference As Model.Preferences.UserPreferences) As Integer

            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("UserPreferences_Save", conn)
            Dim returnId As Integer
            Try
                cmd.Parameters.Add("@Id", SqlDbType.Int).Value = preference.Id
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = preference.UserId
                cmd.Parameters.Add("@Type", SqlDbType.Int).Value = preference.Type
                ' The XML goes in as an Xml-typed parameter.
                cmd.Parameters.Add("@Preferences", SqlDbType.Xml).Value = preference.Xml
                ' A ReturnValue parameter captures the stored procedure's RETURN value, not a
                ' result set or output column.
                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()

                cmd.ExecuteNonQuery()
                ' The return value is available only after ExecuteNonQuery has finished.
                returnId = CInt(cmd.Parameters("@ReturnId").Value)
            Catch ex As Exception
            Finally
                ' The connection is closed whether or not the call succeeded.
                conn.Close()
            End Try
            ' Any exception is caught above, so a failure returns 0, the Integer default, with no
            ' other signal.
            Return returnId
        End Function
        Private Function UserPreferencesGetLastByUserId_DR(ByVal UserId As Integer, type As UserPreferencesEnum) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand(DatabaseProvider.SchemaName & "UserPreferences_GetLastByUserId", conn)
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = UserId
            cmd.Parameters.Add("@PrefsCount", SqlDbType.Int).Value = 10
            cmd.Parameters.Add("@Type", SqlDbType.Int).Value = type
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function


        Public Overrides Function LoadRecognitionPreferences() As Model.Preferences.RecognitionPreferences
            Throw New NotImplementedException("LoadRecognitionPreferences")
        End Function
        Public Overrides Function LoadGenericRecognitionPreferences() As Model.Preferences.GenericRecognitionPreferences
            Throw New NotImplementedException("LoadGenericRecognitionPreferences")
        End Function
        Public Overrides Function LoadLorsaDexRecognitionPreferences() As Model.Preferences.LorsaDexRecognitionPreferences
            Throw New NotImplementedException("LoadLorsaDexRecognitionPreferences")
        End Function

        Public Overrides Function LoadBJRecognitionPreferences() As Model.Preferences.BJRecognitionPreferences
            Throw New NotImplementedException("LoadBJRecognitionPreferences")
        End Function


        ''' <summary>
        ''' Builds one dictionary entry per preference type that CanBeLoadedByType accepts, with one
        ''' database call for each of those types.
        ''' </summary>
        Public Overrides Function LoadAllByUserId(userId As Integer) As Model.GartaNiaDictionary(Of UserPreferencesEnum, GartaNiaObjectList(Of Model.Preferences.UserPreferences))
            Dim prefDictionary As New GartaNiaDictionary(Of UserPreferencesEnum, GartaNiaObjectList(Of Model.Preferences.UserPreferences))
            ' Walks every integer from 0 to one below LastItem, so LastItem must stay the final
            ' enum member and the values must be contiguous to be covered.
            For pref As UserPreferencesEnum = 0 To UserPreferencesEnum.LastItem - 1
                If Model.Preferences.UserPreferences.CanBeLoadedByType(pref) Then
                    Dim prefList As GartaNiaObjectList(Of Model.Preferences.UserPreferences) = LoadByUserIdNew(userId, pref)
                    ' Dictionary values are never Nothing. A type with no rows maps to an empty
                    ' list.
                    If prefList Is Nothing Then
                        prefList = New GartaNiaObjectList(Of Model.Preferences.UserPreferences)
                    End If
                    prefDictionary.Add(pref, prefList)
                End If
            Next
            Return prefDictionary
        End Function

        ''' <summary>
        ''' Reads every application preference record through one parameterless procedure and
        ''' converts each record's XML to the new drop-down format.
        ''' </summary>
        Public Overrides Function GetAllApplicationPreferences() As GartaNiaObjectList(Of Model.Preferences.UserPreferences)
            Dim applicationList As New GartaNiaObjectList(Of Model.Preferences.UserPreferences)
            Dim appPref As Model.Preferences.UserPreferences
            Dim dataReader As UserPreferencesGetAllApplicationPreferences = Nothing

            Try
                dataReader = New UserPreferencesGetAllApplicationPreferences(GetAllApplicationPreferences_DR)

                Do While dataReader.Read
                    ' Every row becomes an ApplicationUserPreferences. Only Id and the converted
                    ' Xml are set before UnPackXml, and UserId is not set.
                    appPref = New ApplicationUserPreferences(DatabaseProvider)

                    appPref.Id = dataReader.Id
                    appPref.Xml = ConvertApplicationPreferencesToNewFormat(dataReader.Preferences)
                    appPref.UnPackXml()

                    applicationList.Add(appPref)
                Loop
            Catch ex As Exception
                ' An exception ends the read, and the preferences gathered so far are returned.
                ex.ToString()
            Finally
                If dataReader IsNot Nothing Then
                    dataReader.Close()
                End If
            End Try

            Return applicationList
        End Function
        ''' <summary>
        ''' Uses the schema-prefixed procedure name. The returned reader owns its connection through
        ''' CloseConnection.
        ''' </summary>
        Private Function GetAllApplicationPreferences_DR() As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand(DatabaseProvider.SchemaName & "UserPreferences_GetAllApplicationPreferences", conn)
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#Region "Stored Procedure Classes"
        ''' <summary>
        ''' Typed view over the location history result set: each field holds a column ordinal, and
        ''' each property reads the current row at that ordinal through GartaNiaDB.
        ''' </summary>
        Private Class LocationHistory
            Inherits Provider.StoredProcedureWrapperBase

            Private _Id As Integer
            Private _NodeType As Integer
            Private _Name As Integer
            Private _IsImageFolder As Integer
            Private _FileId As Integer
            Private _HasChildDocumentShortCuts As Integer
            Private _HasChildDocuments As Integer
            Private _ParentId As Integer
            Private _ParentNodeType As Integer
            Private _Locked As Integer
            Private _HasWebPage As Integer
            Private _FileTypeId As Integer
            Private _FileStatus As Integer

            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up each column by name and stores its position. A renamed or missing column in
            ''' the procedure's result makes GetOrdinal throw.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _HasChildDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocumentShortCuts")
                _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentNodeType")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
                _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
            End Sub

            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            ''' <summary>
            ''' The type is returned as a raw Integer. LoadLocationHistory compares it against
            ''' NodeType cases and casts it when assigning.
            ''' </summary>
            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property
            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property
            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            ''' <summary>
            ''' These flag columns are read as Boolean through GetBoolean, while IsImageFolder above
            ''' is read as an Integer.
            ''' </summary>
            Public ReadOnly Property HasChildDocumentShortCuts As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildDocumentShortCuts)
                End Get
            End Property
            Public ReadOnly Property HasChildDocuments As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildDocuments)
                End Get
            End Property

            Public ReadOnly Property ParentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property ParentNodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentNodeType)
                End Get
            End Property
            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property
            Public ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property
            Public ReadOnly Property FileTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileTypeId)
                End Get
            End Property
            Public ReadOnly Property FileStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatus)
                End Get
            End Property

        End Class
        ''' <summary>
        ''' Reader wrapper for the last-by-user procedure, exposing only the record id and its
        ''' preference XML text.
        ''' </summary>
        Private Class UserPreferencesGetLastByUserId
            Inherits Provider.StoredProcedureWrapperBase

            Private _Id As Integer
            Private _Preferences As Integer

            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Preferences = GartaNiaDB.SQLDataReader.GetOrdinal("Preferences")
            End Sub

            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            Public ReadOnly Property Preferences As String
                Get
                    Return GartaNiaDB.GetString(_Preferences)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Same two-column shape as UserPreferencesGetLastByUserId, bound to the
        ''' all-application-preferences result set.
        ''' </summary>
        Private Class UserPreferencesGetAllApplicationPreferences
            Inherits Provider.StoredProcedureWrapperBase

            Private _Id As Integer
            Private _Preferences As Integer

            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Preferences = GartaNiaDB.SQLDataReader.GetOrdinal("Preferences")
            End Sub

            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            Public ReadOnly Property Preferences As String
                Get
                    Return GartaNiaDB.GetString(_Preferences)
                End Get
            End Property

        End Class

#End Region

    End Class
End Namespace
