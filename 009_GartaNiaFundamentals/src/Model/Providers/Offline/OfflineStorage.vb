' Keeps a folder of numbered offline_N.txt text files in memory and works out, through shared
' properties, the paths of the other offline files the client writes. The constructor creates the
' folder if needed and reads every file whose name starts with offline_ into Files. It also
' records the highest N so that CreateFile can hand out the next number.
' OfflineRootPathSettingString and GartaNiaInstanceFromSettings should be set before the first
' path is read, because OfflineRootPath is worked out once and then cached. The Update methods
' pull data from a provider and write it as XML through the shared SaveFile, and the
' modification-log helpers record whether the last changes were made offline or online.
Imports System.IO
Imports System.Text

Namespace Model.Providers.Offline
    Public Class OfflineStorage

        ''' <summary>
        ''' One offline text file: its name relative to the storage folder, and its UTF-8 text.
        ''' </summary>
        Public Class OfflineFile
            Public Property Filename As String
            Public Property Content As String
        End Class

        ''' <summary>
        ''' Folder that holds the offline_N.txt files; every instance method joins file names to its
        ''' FullName.
        ''' </summary>
        Private _Directory As DirectoryInfo
        ''' <summary>
        ''' Highest N seen among offline_N.txt names, starting at 0; GetNextFileName raises it
        ''' before building each new name, so an empty folder yields offline_1.txt first.
        ''' </summary>
        Private _MaxNumber As Integer
        ''' <summary>
        ''' Snapshot taken in the constructor; CreateFile and DeleteFile change only the disk, not
        ''' this list.
        ''' </summary>
        Private _AllFiles As List(Of OfflineFile)

        ''' <summary>
        ''' All matching files are read here, so one unreadable file makes the constructor throw.
        ''' </summary>
        Public Sub New(ByVal directory As DirectoryInfo)
            If directory.Exists = False Then
                directory.Create()
            End If

            Me._Directory = directory
            ' Must run after _Directory is set, since DoLoadAllFiles reads it.
            Me._AllFiles = DoLoadAllFiles()
        End Sub


        ''' <summary>
        ''' Raw folder setting that OfflineRootPath parses; it may be wrapped in single quotes and
        ''' may begin with a %VARIABLE% token.
        ''' </summary>
        Private Shared _OfflineRootPathSettingString As String
        Public Shared Property OfflineRootPathSettingString As String
            Get
                Return _OfflineRootPathSettingString
            End Get
            Set(value As String)
                _OfflineRootPathSettingString = value
            End Set
        End Property
        Private Shared _ClientConfigurationOfflineFolder As String
        Public Shared Property ClientConfigurationOfflineFolder As String
            Get
                ' Falls back lazily to a GartaNia subfolder of the provider cache folder while
                ' unset or set to an empty string.
                If String.IsNullOrEmpty(_ClientConfigurationOfflineFolder) Then
                    _ClientConfigurationOfflineFolder = Path.Combine(Model.Provider.CacheFolderPath, "GartaNia")
                End If
                Return _ClientConfigurationOfflineFolder
            End Get
            Set(value As String)
                _ClientConfigurationOfflineFolder = value
            End Set
        End Property

        ''' <summary>
        ''' Cached result of OfflineRootPath; Nothing means it has not been worked out yet.
        ''' </summary>
        Private Shared _OfflineRootPath As String = Nothing
        Public Shared ReadOnly Property OfflineRootPath() As String
            Get
                ' Worked out only once; later changes to OfflineRootPathSettingString have no
                ' effect after the first read.
                If _OfflineRootPath Is Nothing Then
                    Try
                        If Not String.IsNullOrEmpty(OfflineRootPathSettingString) Then
                            ' Remove illegal string quotes
                            If OfflineRootPathSettingString.StartsWith("'") AndAlso OfflineRootPathSettingString.EndsWith("'") Then
                                ' Strips the quotes and writes the result back into the shared
                                ' setting; a lone ' makes the second Remove throw, which ends in
                                ' the fallback below.
                                OfflineRootPathSettingString = OfflineRootPathSettingString.Remove(0, 1)
                                OfflineRootPathSettingString = OfflineRootPathSettingString.Remove(OfflineRootPathSettingString.Length - 1, 1)
                            End If

                            ' Only settings beginning with % are used; any other non-empty
                            ' setting, such as a plain absolute path, leaves the result empty, and
                            ' the fallback applies.
                            If OfflineRootPathSettingString.StartsWith("%") Then
                                ' The greedy pattern runs from the first % to the last one, so
                                ' Count is 1 whenever the setting holds a complete %NAME% token.
                                Dim tmpSystemRegex As New System.Text.RegularExpressions.Regex("%.+%")
                                Dim tmpMatches As System.Text.RegularExpressions.MatchCollection = tmpSystemRegex.Matches(OfflineRootPathSettingString)

                                If Not tmpMatches Is Nothing AndAlso tmpMatches.Count = 1 Then
                                    Dim tmpPathVariable As String = tmpMatches(0).Value

                                    ' Trim removes the surrounding % to get the variable name; an
                                    ' undefined variable returns Nothing and leads to the
                                    ' fallback.
                                    _OfflineRootPath = Environment.GetEnvironmentVariable(tmpPathVariable.Trim("%"c))

                                    If Not String.IsNullOrEmpty(_OfflineRootPath) Then
                                        ' Example: %HOMEDRIVE%\Data with HOMEDRIVE = C: gives C:\
                                        ' here, so Path.Combine below builds C:\Data rather than
                                        ' the drive-relative C:Data.
                                        If tmpPathVariable.ToLower.Contains("drive") AndAlso _OfflineRootPath.EndsWith(":") Then
                                            _OfflineRootPath += "\" 'Network drives have a : at the end...
                                        End If

                                        ' The rest of the setting, e.g. \Data\Cache, is split on
                                        ' backslashes; empty pieces from leading or doubled
                                        ' backslashes are skipped.
                                        Dim tmpStringWithoutEnvironmentVariable As String = OfflineRootPathSettingString.Replace(tmpPathVariable, "")
                                        If Not String.IsNullOrEmpty(tmpStringWithoutEnvironmentVariable) Then
                                            Dim tmpDirectoriesArray() As String = tmpStringWithoutEnvironmentVariable.Split("\"c)

                                            If Not tmpDirectoriesArray Is Nothing AndAlso tmpDirectoriesArray.Count > 0 Then
                                                For Each tmpString As String In tmpDirectoriesArray
                                                    If Not String.IsNullOrEmpty(tmpString) Then
                                                        _OfflineRootPath = Path.Combine(_OfflineRootPath, tmpString)
                                                        ' Each level is created as it is appended, so the
                                                        ' whole folder chain exists when the property
                                                        ' returns.
                                                        Functions.Folder.CheckExistsOrCreateFolder(_OfflineRootPath)
                                                    End If
                                                Next
                                            End If

                                        End If

                                    End If
                                End If
                            End If

                        End If
                    Catch ex As Exception
                        ' Any failure while parsing or creating folders drops to the fallback
                        ' instead of throwing.
                        _OfflineRootPath = String.Empty
                    End Try

                    If String.IsNullOrEmpty(_OfflineRootPath) Then
                        ' Fallback for an empty, unparsable or unresolved setting: the user's
                        ' local application data folder.
                        _OfflineRootPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                    End If
                End If

                Return _OfflineRootPath
            End Get
        End Property

        Public Shared ReadOnly Property EmailInformationPath As String
            Get
                ' Builds <OfflineRootPath>\GartaNia\<instance>\emailinformation.txt; reading it
                ' triggers the one-time root resolution and folder creation.
                Return Path.Combine(Path.Combine(Path.Combine(GartaNia.Fundamentals.Model.Providers.Offline.OfflineStorage.OfflineRootPath, "GartaNia"), GartaNiaInstanceFromSettings), "emailinformation.txt")
            End Get
        End Property

        Public Shared ReadOnly Property GartaniaSharedInformationPath As String
            Get
                ' Same folder as EmailInformationPath, with the file name sharedinformation.txt.
                Return Path.Combine(Path.Combine(Path.Combine(GartaNia.Fundamentals.Model.Providers.Offline.OfflineStorage.OfflineRootPath, "GartaNia"), GartaNiaInstanceFromSettings), "sharedinformation.txt")
            End Get
        End Property

        Public Shared ReadOnly Property ClientConfigurationOfflinePath As String
            Get
                ' Unlike the two paths above, this one sits under
                ' ClientConfigurationOfflineFolder, not under OfflineRootPath.
                Return Path.Combine(ClientConfigurationOfflineFolder, "ClientConfiguration.xml")
            End Get
        End Property


        ''' <summary>
        ''' An empty instanceFolderName puts the file directly under the "Gartania" folder.
        ''' </summary>
        Public Shared ReadOnly Property HiddenClientPreferencesPath(Optional instanceFolderName As String = "") As String
            Get
                ' Example: with instanceFolderName "A" the result is
                ' <OfflineRootPath>\Gartania\A\hiddenclientsettings.xml.
                Dim tmpString As String = Path.Combine(GartaNia.Fundamentals.Model.Providers.Offline.OfflineStorage.OfflineRootPath, "Gartania")
                If Not String.IsNullOrEmpty(instanceFolderName) Then
                    tmpString = Path.Combine(tmpString, instanceFolderName)
                End If
                tmpString = Path.Combine(tmpString, "hiddenclientsettings.xml")
                Return tmpString
            End Get
        End Property

        ''' <summary>
        ''' While this is empty, Path.Combine ignores it, and the instance files sit directly under
        ''' the GartaNia folder.
        ''' </summary>
        Private Shared _GartaNiaInstanceFromSettings As String = ""
        Public Shared Property GartaNiaInstanceFromSettings As String
            Get
                Return _GartaNiaInstanceFromSettings
            End Get
            Set(value As String)
                _GartaNiaInstanceFromSettings = value
            End Set
        End Property

        ''' <summary>
        ''' Scans only the top level of the folder, and the prefix test ignores case, so
        ''' OFFLINE_3.TXT counts. A file such as offline_abc.txt is still loaded but leaves
        ''' _MaxNumber unchanged. Example: offline_3.txt and offline_12.txt give _MaxNumber 12.
        ''' </summary>
        Private Function DoLoadAllFiles() As List(Of OfflineFile)
            Dim result As New List(Of OfflineFile)

            For Each tmpFile In Me._Directory.GetFiles
                If tmpFile.Name.ToLower.StartsWith("offline_") Then
                    Dim tmpNummerString As String = tmpFile.Name.Substring("offline_".Length)
                    Dim tmpIndex As Integer = tmpNummerString.IndexOf("."c)
                    ' tmpIndex > 0 needs at least one character before the first dot; offline_.txt
                    ' is loaded but not numbered.
                    If tmpIndex > 0 Then
                        Dim tmpNumber As Integer
                        ' Only the text before the first dot is parsed, so offline_7.bak.txt
                        ' counts as 7.
                        If Integer.TryParse(tmpNummerString.Substring(0, tmpIndex), tmpNumber) Then
                            If tmpNumber > Me._MaxNumber Then
                                Me._MaxNumber = tmpNumber
                            End If
                        End If
                    End If
                    Dim fileObject As New OfflineFile
                    fileObject.Filename = tmpFile.Name
                    Me.LoadFile(fileObject)

                    result.Add(fileObject)
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Reads the file as UTF-8 into Content, replacing what was there; throws if the file is
        ''' missing.
        ''' </summary>
        Public Sub LoadFile(ByVal offlineObject As OfflineFile)
            offlineObject.Content = System.IO.File.ReadAllText(System.IO.Path.Combine(Me._Directory.FullName, offlineObject.Filename), Encoding.UTF8)
        End Sub

        Public ReadOnly Property Files() As List(Of OfflineFile)
            Get
                Return _AllFiles
            End Get
        End Property

        ''' <summary>
        ''' Removes the file from disk only when it exists; the object stays in Files.
        ''' </summary>
        Public Sub DeleteFile(ByVal offlineObject As OfflineFile)
            If Functions.File.FileExists(System.IO.Path.Combine(Me._Directory.FullName, offlineObject.Filename)) Then
                System.IO.File.Delete(System.IO.Path.Combine(Me._Directory.FullName, offlineObject.Filename))
            End If
        End Sub

        ''' <summary>
        ''' Numbers the new file from _MaxNumber and writes it at once; it is not added to Files.
        ''' </summary>
        Public Function CreateFile(ByVal content As String) As OfflineFile
            Dim result As New OfflineFile
            result.Content = content
            result.Filename = Me.GetNextFileName()
            Me.SaveFile(result)

            Return result
        End Function

        Public Sub SaveFile(ByVal offlineObject As OfflineFile)
            ' Overwrites any existing file of that name, as UTF-8.
            System.IO.File.WriteAllText(System.IO.Path.Combine(Me._Directory.FullName, offlineObject.Filename), offlineObject.Content, Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' fileName is a full path, and missing parent folders are created first. A bare name has
        ''' no directory part, so no folder is created and the file is written relative to the
        ''' current directory.
        ''' </summary>
        Public Shared Sub SaveFile(content As String, fileName As String)
            Dim folder As String = System.IO.Path.GetDirectoryName(fileName)

            If (Not String.IsNullOrEmpty(folder) AndAlso (Not Directory.Exists(folder))) Then
                Directory.CreateDirectory(folder)
            End If

            System.IO.File.WriteAllText(fileName, content, Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' Incrementing before formatting means a number is not handed out twice by one instance,
        ''' even after deletes.
        ''' </summary>
        Private Function GetNextFileName() As String
            Me._MaxNumber += 1
            Return String.Format("offline_{0}.txt", Me._MaxNumber)
        End Function

        ''' <summary>
        ''' Writes all users loaded through the provider as users.xml into path, overwriting any
        ''' earlier copy.
        ''' </summary>
        Public Shared Sub UpdateOfflineUserList(ByVal provider As Model.Provider, ByVal path As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            SaveFile(GartaNia.Fundamentals.Model.Users.User.LoadAll(provider).ToXmlString, _
                     System.IO.Path.Combine(path, "users.xml"))
        End Sub

        Public Shared Sub CreateDocumentsFile(ByVal path As String, ByVal content As String)
            SaveFile(content, System.IO.Path.Combine(path, "documents.xml"))
        End Sub

        Public Shared Sub CreateFileFile(ByVal path As String, ByVal content As String)
            SaveFile(content, System.IO.Path.Combine(path, "files.xml"))
        End Sub

        ''' <summary>
        ''' Only triggers LoadAll on the provider's document type, file type and document extension
        ''' lists; this method discards the results.
        ''' </summary>
        Public Shared Sub RecreateMissingxmlFiles(ByVal provider As Model.Provider)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.DocumentType.LoadAll()
            provider.FileType.LoadAll()
            provider.DocumentExtension.LoadAll()
        End Sub

        ''' <summary>
        ''' A missing or unreadable log is replaced by a new one, which is then marked as not
        ''' changed offline, stamped with the local time and saved.
        ''' </summary>
        Public Shared Sub UpdateOfflineModificationLogAfterOnlineChanges(ByVal path As String)
            Dim tmpOfflineModificationLog As OfflineModificationLog = Nothing

            Try
                tmpOfflineModificationLog = OfflineModificationLog.Load(path)
            Catch ex As Exception
            End Try

            If tmpOfflineModificationLog Is Nothing Then
                tmpOfflineModificationLog = New OfflineModificationLog
            End If

            tmpOfflineModificationLog.IsOfflineChanged = False
            tmpOfflineModificationLog.LastEditedOnline = DateTime.Now
            tmpOfflineModificationLog.SaveFile(path)
        End Sub

        ''' <summary>
        ''' Mirror of the method above: flags offline changes and stamps LastEditedOffline, creating
        ''' the log if it cannot be loaded.
        ''' </summary>
        Public Shared Sub UpdateOfflineModificationLogAfterOfflineChanges(ByVal path As String)
            Dim tmpOfflineModificationLog As OfflineModificationLog = Nothing

            Try
                tmpOfflineModificationLog = OfflineModificationLog.Load(path)
            Catch ex As Exception
            End Try

            If tmpOfflineModificationLog Is Nothing Then
                tmpOfflineModificationLog = New OfflineModificationLog
            End If

            tmpOfflineModificationLog.IsOfflineChanged = True
            tmpOfflineModificationLog.LastEditedOffline = DateTime.Now
            tmpOfflineModificationLog.SaveFile(path)
        End Sub

        Public Shared Function CheckOfflineModificationLogExistance(ByVal path As String) As Boolean
            Return OfflineModificationLog.CheckExistance(path)
        End Function

        ''' <summary>
        ''' Returns False when the log is absent, fails to load, or says no offline changes were
        ''' made.
        ''' </summary>
        Public Shared Function OfflineModificationLog_IsOfflineChanged(ByVal path As String) As Boolean
            If OfflineModificationLog.CheckExistance(path) Then
                Dim tmpOfflineModificationLog As OfflineModificationLog = Nothing

                Try
                    tmpOfflineModificationLog = OfflineModificationLog.Load(path)
                Catch ex As Exception
                End Try

                If Not tmpOfflineModificationLog Is Nothing Then
                    Return tmpOfflineModificationLog.IsOfflineChanged
                End If
            End If

            Return False
        End Function


        Public Shared Sub UpdateOfflineContarctList(ByVal provider As Model.Provider, ByVal path As String)
        End Sub

        Public Shared Sub UpdateOfflineUserSettingList(ByVal provider As Model.Provider, ByVal path As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' Settings are fetched for the provider's current user; when none come back, no file
            ' is written and any old usersettings.xml stays.
            Dim tmpUserSettings = Model.Preferences.ApplicationUserPreferences.LoadByUserIdNew(provider, provider.UserId)
            If tmpUserSettings IsNot Nothing Then
                SaveFile(tmpUserSettings.ToXmlString, System.IO.Path.Combine(path, "usersettings.xml"))
            End If
        End Sub

        Public Shared Sub UpdateOfflineSettingList(ByVal provider As Model.Provider, ByVal path As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' When the provider returns no values, settings.xml is left as it was.
            Dim tmpSettingsValueList = provider.Setting.GetValueStringsNew
            If tmpSettingsValueList IsNot Nothing Then
                SaveFile(tmpSettingsValueList.ToXmlString, System.IO.Path.Combine(path, "settings.xml"))
            End If
        End Sub

        Public Shared Sub UpdateOfflineClientConfiguration(ByVal provider As Model.Provider)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' TryCast yields Nothing when the loaded configuration is not a ClientConfiguration,
            ' and then nothing is written.
            Dim tmpClientSetting = TryCast(Model.Configuration.Configuration.LoadByType(provider, Model.Configuration.ConfigurationEnum.Client), Model.Configuration.ClientConfiguration)
            If tmpClientSetting IsNot Nothing Then
                tmpClientSetting.PackXml()
                SaveFile(tmpClientSetting.Xml, ClientConfigurationOfflinePath)
            End If
        End Sub

        ''' <summary>
        ''' The provider is only checked for Nothing; the content comes from hiddenClientPreferences
        ''' and goes to HiddenClientPreferencesPath for the given instance folder.
        ''' </summary>
        Public Shared Sub UpdateOfflineHiddenClientSettingList(ByVal provider As Model.Provider, ByVal hiddenClientPreferences As Model.Preferences.HiddenClientPreferences, Optional instanceFolderName As String = "")
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            If hiddenClientPreferences IsNot Nothing Then
                SaveFile(hiddenClientPreferences.ToXmlString, HiddenClientPreferencesPath(instanceFolderName))
            End If
        End Sub

        Public Shared Sub ClearCashe()
        End Sub

    End Class

End Namespace
