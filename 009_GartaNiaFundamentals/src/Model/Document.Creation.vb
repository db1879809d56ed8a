' Creates, versions, copies and queries documents, delegating nearly all persistence to
' provider.Document. Most public entry points first throw when the provider is missing. When the
' provider is the web-service provider with a logged user, they also prepare local content before
' the provider call: they fill the document from an uploaded file, compute a check-out path, or
' upload template content. Template-based creations then pass the returned ContentPath and
' CheckOutPath to DocumentContent.GetContent. Native documents, whose content is a web comment, go
' through CreateNativeDocument: custom data and parts first, then parent-file resolution, save, a
' first check-in and a log entry, and finally the comment is attached to the latest version.
' CreateNativeDocumentNewVersion repeats that check-in and comment attachment for an existing
' document.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.Basic
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Part.Part

Namespace Model

    Partial Public Class Document
        Inherits GartaNiaObject
        Implements ICustomData
        Implements IEditableObject
        Implements IObjectWithParts
        Implements IObjectWithPermissions
        Implements IObjectWithOffline
        Implements IAddigionalLogArgumentsSupport
        Implements IObjectWithConversations

        ''' <summary>
        ''' Creates a document from an uploaded office file. For a logged-in web-service session,
        ''' the content is loaded from uploadFileName into the document first, so the provider call
        ''' receives it together with the metadata. Every other argument is passed through
        ''' unchanged.
        ''' </summary>
        Public Shared Function CreateDocumentFromUploadedOfficeFile(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal document As Document, ByVal uploadFileName As String, ByVal key As String, ByVal cultureName As String, ByVal starttWF As Boolean, ByVal copyPartsToParentFile As CopyPartsFromDocumentToParentFile, ByVal keepCheckedOut As Boolean, ByVal createDocumentType As CreateDocumentType, ByVal description As String) As Document
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' The content fill runs only for the web-service provider with a logged user. Other
            ' providers get the file name alone and handle the content themselves.
            If TypeOf provider Is Providers.WebService.Provider AndAlso provider.LoggedUserUsed Then document.FillDocumentContent(uploadFileName)

            Return provider.Document.CreateDocumentFromUploadedOfficeFile(document, uploadFileName, key, cultureName, starttWF, copyPartsToParentFile, keepCheckedOut, createDocumentType, description)
        End Function

        ''' <summary>
        ''' Entry point for native documents, whose body is a web comment. The order matters: the
        ''' comment can only be linked once CreateNativeDocumentInternal has produced a saved
        ''' document with a checked-in version.
        ''' </summary>
        Public Shared Function CreateNativeDocument(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal document As Document, ByVal webComment As Web.WebComment, ByVal key As String, ByVal createType As CreateDocumentType, ByVal comment As String, ByVal versionLogAction As Enums.DocumentVersionLogAction, ByVal formDesign As Model.MetaForms.Form) As Document
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' Custom data and parts are built from formDesign before anything is saved, so the
            ' save inside CreateNativeDocumentInternal sees them.
            Document.CreateCustomDataAndParts(provider, document, formDesign)

            ' The document variable is replaced by the returned instance, and the comment below is
            ' attached to that instance's latest version. CreateNativeDocumentInternal always
            ' passes the current UI culture name here.
            document = Document.CreateNativeDocumentInternal(provider, document, webComment, key, System.Globalization.CultureInfo.CurrentCulture.Name, createType, comment, versionLogAction)
            ' Reparents the comment to the document version, not to the document itself. This
            ' requires LatestVersion to be available after the check-in; otherwise reading Id
            ' throws.
            webComment.ParentId = document.LatestVersion.Id
            webComment.ParentType = Global.GartaNia.Fundamentals.Enums.TableId.DocumentVersion
            webComment.Save(True)

            Return document
        End Function

        ''' <summary>
        ''' Saves a new native document and checks in its first version. If anything from building
        ''' the version through writing the log fails, it deletes the document (normally, then
        ''' permanently) and throws a wrapping exception. Failures earlier than that point, such as
        ''' parent resolution, the number series check or the save itself, propagate without
        ''' cleanup.
        ''' </summary>
        Private Shared Function CreateNativeDocumentInternal(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal document As Document, ByVal webComment As Web.WebComment, ByVal key As String, ByVal cultureName As String, ByVal createType As CreateDocumentType, ByVal comment As String, ByVal versionLogAction As Enums.DocumentVersionLogAction) As Document
            ' Resets the fields a caller might have carried over. The document becomes undeleted,
            ' native, tied to no template, checked out to nobody and unnumbered, and is placed in
            ' the provider's default document store.
            document.Deleted = False
            document.Name = document.Name
            document.Extension = document.Extension
            document.Type = Enums.DocumentType.Native
            document.TemplateId = 0
            document.CheckOutToId = 0
            document.Number = ""
            document.DocumentStoreId = Model.DocumentStore.GetDefault(provider).Id

            'assign parent file to the document
            Dim file = Document.GetParentFileAndFillDocumentForCreation(provider, document)

            'Numbering
            If NumberSeries.LoadById(provider, file.FileType.DocumentNumberSeriesId) Is Nothing Then
                Throw New NullReferenceException("NumberSeries")
            End If
            document.Number = ""

            'save Document
            provider.Document.Save(document, True, True, True, True, False, False, True, Integer.MinValue, True, False, False, CopyPartsFromDocumentToParentFile.NoCopy, CallerSource.General)

            'save documetn version
            Try
                ' Everything from here is inside the Try, so a failure in the check-in, MRU update
                ' or logging rolls back the saved document in the Catch.
                Dim documentVersion As DocumentVersion = DocumentVersion.Create(provider)
                documentVersion.CreatedById = provider.UserId
                ' Maps the creation type to a check-in action and a log action. For example,
                ' CreateDocumentType.NewVersion gives ActionType.NewVersion, logged as
                ' CheckInMinorVersion. Custom gives ActionType.Custom, and the log action stays
                ' None. Any other type gives NewMajorVersion, logged as CheckInMajorVersion.
                Dim versionAction As Enums.ActionType = Document.GetVersionActionFromDocumentType(createType)
                Dim logAction As GartaNia.Fundamentals.Model.Log.LogEntry.ActionType = GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.None
                Select Case versionAction
                    Case Enums.ActionType.NewVersion : logAction = GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.CheckInMinorVersion
                    Case Enums.ActionType.NewMajorVersion : logAction = GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.CheckInMajorVersion
                End Select


                documentVersion.DocumentId = document.Id
                documentVersion.Active = True
                documentVersion.Description = comment

                ' The size is derived from the comment text as two bytes per UTF-16 character. For
                ' example, a 500-character comment records a FileSize of 1000.
                documentVersion.FileSize = webComment.Text.Length * 2
                documentVersion.ActionId = versionLogAction
                documentVersion.DocumentStoreId = document.DocumentStoreId
                ' Falls back to an empty home directory when there is no current user, so the
                ' check-in never dereferences a missing user.
                Dim newUserPath = If(provider.CurrentUser IsNot Nothing, provider.CurrentUser.RealHomeDirectory, "")

                Dim path As String = String.Empty
                Dim xml As String = ""
                ' The path and xml locals are passed into CheckIn as arguments and are not read
                ' again in this method.
                provider.Document.CheckIn(documentVersion, document.Id, documentVersion.Description, versionAction, False, cultureName, versionLogAction, False, -1, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.None, False, document.PathToThumbnail, False, #12:00:00 PM#, Date.Now, False, 0, newUserPath, path, "", False, xml)

                ' Clears the cached latest version after check-in. The log call at the end reads
                ' LatestVersion again, so that read depends on the property yielding the version
                ' just created.
                document.LatestVersion = Nothing

                'update MRU
                Dim updateMRU As Boolean = True
                If document.ParentType = NodeType.DocumentFolder Then
                    Dim parentFolder = FileFolder.LoadById(provider, document.ParentId, False)
                    If parentFolder Is Nothing OrElse parentFolder.Type = FileFolderType.Trash Then updateMRU = False
                End If
                If updateMRU Then
                    UsageLists.MostRecentlyUsedBaseItem.LogUsage(provider, Enums.MostRecentlyUsedId.Document, document.Id)
                    UsageLists.MostRecentlyUsedBaseItem.LogUsage(provider, Enums.MostRecentlyUsedId.File, document.FileId)
                End If

                ' The log data records the version object built here next to the version now
                ' reported as latest. The log action is the one chosen from the creation type
                ' above.
                Log.LogEntry.Log(provider, document.Id, document.TableIdForLogging, provider.UserId, logAction, "", Log.LogEntry.GetLogEntryDataString("Documents Versions", documentVersion.ToString(), document.LatestVersion.ToString()), 0)
            Catch ex As Exception
                ' The cleanup deletes and then permanently deletes the half-created document.
                ' Errors during cleanup are swallowed so that the original failure, wrapped as the
                ' inner exception, is what reaches the caller.
                Try
                    document.Delete()
                    document.Delete_Permanently()
                Catch
                End Try
                Throw New Exception("Cannot create native document", ex)
            End Try

            Return document
        End Function

        ''' <summary>
        ''' Sets FileId, File and FileStatus on the document from its parent and returns the owning
        ''' file. A parent can be a file, a document folder or another document. An already-loaded
        ''' parentFile or parentFolder is reused when its Id matches, to avoid reloading. Returns
        ''' Nothing when no positive FileId can be resolved.
        ''' </summary>
        Public Shared Function GetParentFileAndFillDocumentForCreation(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal document As Document, Optional ByVal parentFile As File = Nothing, Optional ByVal parentFolder As FileFolder = Nothing) As File
            ' Short-circuits when the caller-supplied file is already the document's file, either
            ' through FileId or because the document's direct parent is that file.
            If parentFile IsNot Nothing AndAlso (document.FileId = parentFile.Id OrElse (document.ParentType = NodeType.File AndAlso document.ParentId = parentFile.Id)) Then
                document.FileId = parentFile.Id
                document.File = parentFile
                document.FileStatus = parentFile.Status
                Return parentFile
            End If

            ' When the parent is a file, the supplied parentFile is reused only if its Id equals
            ' ParentId; otherwise the file is loaded. A missing file throws
            ' ParentIsMissingException with a localized message.
            If document.ParentType = NodeType.File Then
                Dim temporaryFile As File
                If parentFile Is Nothing Then
                    temporaryFile = File.LoadById(provider, document.ParentId, False, False, True, True)
                ElseIf document.ParentId <> parentFile.Id Then
                    temporaryFile = File.LoadById(provider, document.ParentId, False, False, True, True)
                Else
                    temporaryFile = parentFile
                End If

                If temporaryFile Is Nothing Then
                    Throw New Exceptions.Document.ParentIsMissingException(Label.GetLabel("@General_ParentFileMissing"))
                End If
                document.FileId = temporaryFile.Id
                document.File = temporaryFile
                document.FileStatus = temporaryFile.Status
            ElseIf document.ParentType = NodeType.DocumentFolder Then
                Dim fileFolder As FileFolder
                ' When the parent is a folder, parentFolder is reused only when its Id equals
                ' ParentId. Otherwise the folder is loaded through a cloned provider. A folder
                ' that cannot be found throws ParentIsMissingException.
                If parentFolder IsNot Nothing AndAlso document.ParentId = parentFolder.Id Then
                    fileFolder = parentFolder
                End If
                If fileFolder Is Nothing Then fileFolder = FileFolder.LoadById(provider.Clone, document.ParentId)

                If fileFolder Is Nothing Then
                    Throw New Exceptions.Document.ParentIsMissingException(Label.GetLabel("@General_ParentDocumentFolderMissing"))
                End If

                With fileFolder
                    ' The folder supplies only the file id and status. document.File is set here
                    ' only when parentFile matches that id; otherwise the final block below loads
                    ' it.
                    document.FileId = .FileId
                    If parentFile IsNot Nothing AndAlso document.FileId = parentFile.Id Then
                        document.File = parentFile
                    End If

                    document.FileStatus = .FileStatusId
                End With
            ElseIf document.ParentType = NodeType.Document Then
                ' When the parent is another document, the file id and status are inherited from
                ' that document. A missing parent document throws ParentIsMissingException.
                Dim parentDocument = Document.LoadById(provider, document.ParentId)

                If parentDocument Is Nothing Then
                    Throw New Exceptions.Document.ParentIsMissingException(Label.GetLabel("@General_ParentDocumentMissing"))
                End If

                With parentDocument
                    document.FileId = .FileId
                    ' parentFile?.Id is Nothing when no file was supplied. The comparison then
                    ' yields Nothing, which If treats as False, so File is left for the final
                    ' block to load.
                    If document.FileId = parentFile?.Id Then
                        document.File = parentFile
                    End If
                    document.FileStatus = .FileStatus
                End With
            End If

            ' The final block fills File when no branch set it. A FileId of zero or below returns
            ' Nothing, for example for a parent type outside the three handled ones. A positive id
            ' reuses parentFile if it matches and loads the file otherwise.
            If document.File Is Nothing Then
                If document.FileId <= 0 Then
                    Return Nothing
                Else
                    If parentFile Is Nothing Then
                        document.File = File.LoadById(provider, document.FileId, False, False, True, True)
                    ElseIf document.FileId <> parentFile.Id Then
                        document.File = File.LoadById(provider, document.FileId, False, False, True, True)
                    Else
                        document.File = parentFile
                    End If
                End If
            End If

            Return document.File
        End Function

        ''' <summary>
        ''' Checks in a new version of an existing native document from a web comment, then
        ''' reparents the comment to the resulting latest version and saves it with the current user
        ''' as author. There are two paths. A major version of an already published document keeps
        ''' its publish time and is logged here. Every other case goes through a single CheckIn,
        ''' whose version numbers may be preset for template changes.
        ''' </summary>
        Public Shared Function CreateNativeDocumentNewVersion(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal document As Document, ByVal webComment As Web.WebComment, ByVal comment As String, ByVal versionLogAction As Enums.DocumentVersionLogAction, ByVal actionType As Enums.ActionType) As Document
            Dim documentVersion As DocumentVersion = DocumentVersion.Create(provider)
            documentVersion.CreatedById = provider.UserId
            documentVersion.DocumentId = document.Id
            documentVersion.Active = True
            documentVersion.Description = comment
            ' Same size rule as first creation: two bytes per character of the comment text.
            documentVersion.FileSize = webComment.Text.Length * 2
            documentVersion.ActionId = versionLogAction
            documentVersion.DocumentStoreId = document.DocumentStoreId

            ' The first path applies only to NewMajorVersion when Published is later than the
            ' smallest SQL datetime value, meaning a publish time has been set.
            ' Published_LocalTime is handed to CheckIn, and the undefined version log action is
            ' used.
            If actionType = Enums.ActionType.NewMajorVersion AndAlso document.Published > SqlTypes.SqlDateTime.MinValue.Value Then
                Dim path As String = String.Empty
                Dim xml As String = ""
                provider.Document.CheckIn(documentVersion, document.Id, documentVersion.Description, actionType, False, Globalization.CultureInfo.CurrentCulture.Name, Enums.DocumentVersionLogAction.Undefined, False, -1, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.None, False, document.PathToThumbnail, False, #12:00:00 PM#, document.Published_LocalTime, False, 0, provider.CurrentUser.RealHomeDirectory, path, "", False, xml)

                ' At this point document.LatestVersion still holds the version from before the
                ' check-in, because it is cleared only later. The log therefore pairs the old
                ' latest version with the freshly loaded one. Nothing is logged if either is
                ' missing.
                Dim nextVersion = DocumentVersion.LoadLatest(provider, document.Id)
                If document.LatestVersion IsNot Nothing AndAlso nextVersion IsNot Nothing Then
                    ' A downward rollback is logged as RollBackVersion; any other log action on
                    ' this path is logged as CheckInMajorVersion.
                    If versionLogAction = Enums.DocumentVersionLogAction.Document_RollBack_Version_Down Then
                        Log.LogEntry.Log(provider, document.Id, document.TableIdForLogging, provider.CurrentUser.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.RollBackVersion, "", Log.LogEntry.GetLogEntryDataString("Documents Versions", document.LatestVersion.ToString(), nextVersion.ToString()), 0)
                    Else
                        Log.LogEntry.Log(provider, document.Id, document.TableIdForLogging, provider.CurrentUser.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.CheckInMajorVersion, "", Log.LogEntry.GetLogEntryDataString("Documents Versions", document.LatestVersion.ToString(), nextVersion.ToString()), 0)
                    End If
                End If
            Else
                Dim actionTypeNew As GartaNia.Fundamentals.Model.Log.LogEntry.ActionType = GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.None
                ' Only a Template_Change keeps its version log action and may preset version
                ' numbers. Every other log action is reduced to Undefined before the check-in, and
                ' the log action passed to CheckIn stays None.
                If versionLogAction = Enums.DocumentVersionLogAction.Template_Change Then
                    Select Case actionType
                        Case Enums.ActionType.CheckInMajorVersion
                            ' For a CheckInMajorVersion template change, the log type follows the
                            ' current version: minor 0 logs a major check-in, anything else a
                            ' minor one. For example, 2.0 logs major and 2.3 logs minor. The new
                            ' version copies the current major and minor numbers.
                            If document.LatestVersion.MinorVersion = 0 Then
                                actionTypeNew = GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.CheckInMajorVersion
                            Else
                                actionTypeNew = GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.CheckInMinorVersion
                            End If
                            documentVersion.MajorVersion = document.LatestVersion.MajorVersion
                            documentVersion.MinorVersion = document.LatestVersion.MinorVersion
                        Case Enums.ActionType.NewMajorVersionOrNewVersion
                            ' For NewMajorVersionOrNewVersion, the action is resolved from the
                            ' current version. Minor 0, as in 4.0, becomes NewMajorVersion with
                            ' 1.0 preset on the new version. Otherwise, as in 4.2, it becomes
                            ' NewVersion with 0.1 preset.
                            If document.LatestVersion.MinorVersion = 0 Then
                                actionType = Enums.ActionType.NewMajorVersion
                                documentVersion.MajorVersion = 1
                                documentVersion.MinorVersion = 0
                            Else
                                actionType = Enums.ActionType.NewVersion
                                documentVersion.MajorVersion = 0
                                documentVersion.MinorVersion = 1
                            End If
                    End Select
                Else
                    versionLogAction = Enums.DocumentVersionLogAction.Undefined
                End If
                Dim path As String = String.Empty
                Dim xml As String = ""
                ' Unlike the published path, this CheckIn receives the fixed time literal rather
                ' than the document's publish time. It also receives the log action chosen above,
                ' which may be None.
                provider.Document.CheckIn(documentVersion, document.Id, documentVersion.Description, actionType, False, Globalization.CultureInfo.CurrentCulture.Name, versionLogAction, False, -1, actionTypeNew, False, document.PathToThumbnail, False, #12:00:00 PM#, #12:00:00 PM#, False, 0, provider.CurrentUser.RealHomeDirectory, path, "", False, xml)
            End If
            ' Clears the cached latest version. The following check and the comment reparenting
            ' read it again and require it to be the version just checked in; otherwise reading Id
            ' throws.
            document.LatestVersion = Nothing
            If document.LatestVersion IsNot Nothing Then
                documentVersion.MajorVersion = document.LatestVersion.MajorVersion
                documentVersion.MinorVersion = document.LatestVersion.MinorVersion
            End If
            ' The comment always points at the document version, with creation time in UTC and the
            ' author's display name looked up by the provider's user id.
            webComment.ParentId = document.LatestVersion.Id
            webComment.ParentType = Global.GartaNia.Fundamentals.Enums.TableId.DocumentVersion
            webComment.CreatedDate = Date.UtcNow
            webComment.CreatedBy = provider.UserId
            webComment.CreatedByName = Users.UserInformation.LoadById(provider, provider.UserId).DisplayName
            webComment.Save()

            Return document
        End Function

        ''' <summary>
        ''' Maps a creation type to a check-in action. NewVersion and Custom map to themselves, and
        ''' every other value, including any added later, defaults to NewMajorVersion.
        ''' </summary>
        Public Shared Function GetVersionActionFromDocumentType(ByVal createDocumentType As Enums.CreateDocumentType) As Enums.ActionType
            Select Case createDocumentType
                Case Enums.CreateDocumentType.NewVersion
                    Return Enums.ActionType.NewVersion
                Case Enums.CreateDocumentType.Custom
                    Return Enums.ActionType.Custom
                Case Else
                    Return Enums.ActionType.NewMajorVersion
            End Select
        End Function

        ''' <summary>
        ''' Creates a document from a template, optionally using address, email and phone data and a
        ''' record reference. For a logged-in web-service session, a check-out path is computed
        ''' beforehand and the content is retrieved afterwards. Out-of-memory failures are reported
        ''' as a request-length error; all other exceptions are rethrown unchanged.
        ''' </summary>
        Public Shared Function CreateDocumentFromTemplate(ByVal document As Document, ByVal address As Users.Address, ByVal emailAddress As Users.EmailAddress, ByVal phone As Users.Phone, ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal recordId As Integer, ByVal tableId As Enums.TableId, ByVal cultureName As String, ByVal userTermplate As String, ByVal copyPartsToParentFile As CopyPartsFromDocumentToParentFile) As Document
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' A check-out path is computed only for a non-null document with no CheckOutPath yet,
            ' under a web-service provider with a logged user and a current user. An existing path
            ' is kept as is.
            If document IsNot Nothing AndAlso TypeOf provider Is Providers.WebService.Provider AndAlso CType(provider, Providers.WebService.Provider).LoggedUserUsed AndAlso String.IsNullOrEmpty(document.CheckOutPath) AndAlso provider.CurrentUser IsNot Nothing Then
                document.CheckOutPath = document.CurrentUserRealHomeDirectory & "\Gartania\Checked out"
                ' Appends a check-out path element produced by the document's default indexer,
                ' limited by the Name_50 length type, to the user's checked-out folder under the
                ' home directory.
                document.CheckOutPath = IO.Path.Combine(document.CheckOutPath, document(Document.PathType.CheckOut, "0.1", Nothing, userTermplate,,,, Model.PathElement.StringLengthTypes.Name_50))
            End If

            Try
                CreateDocumentFromTemplate = provider.Document.CreateDocumentFromTemplate(document, address, emailAddress, phone, recordId, tableId, cultureName, userTermplate, copyPartsToParentFile)
                ' After a web-service creation, the returned document must carry a ContentPath. An
                ' empty one throws; otherwise ContentPath and CheckOutPath are handed to
                ' DocumentContent.GetContent.
                If provider.LoggedUserUsed AndAlso TypeOf provider Is Providers.WebService.Provider Then
                    If String.IsNullOrEmpty(CreateDocumentFromTemplate.ContentPath) Then
                        Throw New Exception("LSE: Document.ContentPath achtung!")
                    Else
                        DocumentContent.GetContent(provider, CreateDocumentFromTemplate.ContentPath, CreateDocumentFromTemplate.CheckOutPath)
                    End If
                End If
            Catch ex As Exception
                ' Matches the exception text as well as the type, because Exception.ToString
                ' includes inner exceptions. An OutOfMemoryException wrapped inside another
                ' exception is therefore also reported as RequestMaxLengthExceedException.
                If TypeOf ex Is OutOfMemoryException OrElse ex.ToString.Contains("OutOfMemoryException") Then
                    Throw New Exceptions.RequestMaxLengthExceedException("Request max length exceed", 0, 0)
                Else
                    ' A bare Throw rethrows the original exception with its stack trace intact.
                    Throw
                End If
            End Try
        End Function

        ''' <summary>
        ''' Creates a decision document for an agenda item from a template. It uses the same
        ''' check-out path preparation and ContentPath rule as CreateDocumentFromTemplate, but
        ''' without the out-of-memory mapping.
        ''' </summary>
        Public Shared Function CreateDecisionDocumentFromTemplate(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal document As Document, ByVal agendaItemId As Integer) As Document
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            If document IsNot Nothing AndAlso TypeOf provider Is Providers.WebService.Provider AndAlso CType(provider, Providers.WebService.Provider).LoggedUserUsed AndAlso String.IsNullOrEmpty(document.CheckOutPath) AndAlso provider.CurrentUser IsNot Nothing Then
                document.CheckOutPath = document.CurrentUserRealHomeDirectory & "\Gartania\Checked out"
                document.CheckOutPath = IO.Path.Combine(document.CheckOutPath, document(Document.PathType.CheckOut,,,,,,, Model.PathElement.StringLengthTypes.Name_50))
            End If

            CreateDecisionDocumentFromTemplate = provider.Document.CreateDecisionDocumentFromTemplate(document, agendaItemId)
            If TypeOf provider Is Providers.WebService.Provider AndAlso provider.LoggedUserUsed Then
                If String.IsNullOrEmpty(CreateDecisionDocumentFromTemplate.ContentPath) Then
                    Throw New Exception("LSE: Document.ContentPath achtung!")
                Else
                    DocumentContent.GetContent(provider, CreateDecisionDocumentFromTemplate.ContentPath, CreateDecisionDocumentFromTemplate.CheckOutPath)
                End If
            End If
        End Function

        ''' <summary>
        ''' Creates a decision document for an agenda item from a file. In a logged-in web-service
        ''' session, the file's content is first loaded into the document from
        ''' homeDirectoryPathToDocument.
        ''' </summary>
        Public Shared Function CreateDecisionDocumentFromFile(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal homeDirectoryPathToDocument As String, ByVal document As Document, ByVal agendaItemId As Integer) As Document
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            If TypeOf provider Is Providers.WebService.Provider AndAlso provider.LoggedUserUsed Then document.FillDocumentContent(homeDirectoryPathToDocument)

            Return provider.Document.CreateDecisionDocumentFromFile(homeDirectoryPathToDocument, document, agendaItemId)
        End Function

        ''' <summary>
        ''' Pass-through to the provider. notUpdateMRU defaults to False, so usage lists are left to
        ''' the provider unless the caller opts out.
        ''' </summary>
        Public Shared Function CreateDocumentRegistration(ByVal document As Document, ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal cultureName As String, Optional ByVal notUpdateMRU As Boolean = False) As Document
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            CreateDocumentRegistration = provider.Document.CreateDocumentRegistration(document, cultureName, notUpdateMRU)
        End Function

        ''' <summary>
        ''' Same check-out path preparation and ContentPath rule as the other template creations.
        ''' showProgress is forwarded to GetContent only, not to the provider call.
        ''' </summary>
        Public Shared Function CreateDocumentFromTemplateReference(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal document As Document, ByVal cultureName As String, ByVal showProgress As Action(Of String)) As Document
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            If document IsNot Nothing AndAlso TypeOf provider Is Providers.WebService.Provider AndAlso CType(provider, Providers.WebService.Provider).LoggedUserUsed AndAlso String.IsNullOrEmpty(document.CheckOutPath) AndAlso provider.CurrentUser IsNot Nothing Then
                document.CheckOutPath = document.CurrentUserRealHomeDirectory & "\Gartania\Checked out"
                document.CheckOutPath = IO.Path.Combine(document.CheckOutPath, document(Document.PathType.CheckOut,,,,,,, Model.PathElement.StringLengthTypes.Name_50))
            End If

            CreateDocumentFromTemplateReference = provider.Document.CreateDocumentFromTemplateReference(document, cultureName)
            If TypeOf provider Is Providers.WebService.Provider AndAlso provider.LoggedUserUsed Then
                If String.IsNullOrEmpty(CreateDocumentFromTemplateReference.ContentPath) Then
                    Throw New Exception("LSE: Document.ContentPath achtung!")
                Else
                    DocumentContent.GetContent(provider, CreateDocumentFromTemplateReference.ContentPath, CreateDocumentFromTemplateReference.CheckOutPath, showProgress)
                End If
            End If
        End Function

        ''' <summary>
        ''' Direct pass-through for letter-merge creation with a null-provider check only. No
        ''' content is prepared locally here.
        ''' </summary>
        Public Shared Function CreateLetterMergeDocumentFromTemplate(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal letterMailingListId As Integer, ByVal gartaNiaDocumentId As Integer, ByVal uploadDocumentPath As String, ByVal document As Document, ByVal actionType As Enums.ActionType, ByVal cultureName As String, ByVal comment As String, ByVal key As String) As Document
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Document.CreateLetterMergeDocumentFromTemplate(letterMailingListId, gartaNiaDocumentId, uploadDocumentPath, document, actionType, cultureName, comment, key)
        End Function

        ''' <summary>
        ''' In a logged-in web-service session, the content at destinationFileName is uploaded
        ''' first, with progress callbacks. The returned path is stored in document.ContentPath
        ''' before the provider creates the template. Because document is ByRef, the caller's
        ''' variable is the one whose ContentPath is updated.
        ''' </summary>
        Public Shared Function CreateTemplate(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByRef document As Document, ByVal destinationFileName As String, ByVal createType As CreateDocumentType, ByVal showProgress As Action(Of String), ByVal hideProgress As Action) As Document
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            If TypeOf provider Is Providers.WebService.Provider AndAlso provider.LoggedUserUsed Then
                document.ContentPath = DocumentContent.UploadContent(provider, destinationFileName, showProgress, hideProgress, "{0}")
            End If
            CreateTemplate = provider.Document.CreateTemplate(document, destinationFileName, createType)
        End Function

        Public Shared Sub GenerateThumbnail(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal document As Document)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' Only office documents get thumbnails, and a null document is ignored. The call
            ' returns at once; generation runs on a thread-pool thread, and its outcome is not
            ' returned to the caller.
            If document IsNot Nothing AndAlso document.Type = Enums.DocumentType.Office Then
                Dim d As New System.ComponentModel.BackgroundWorker()
                Dim worker As New System.ComponentModel.BackgroundWorker()
                AddHandler worker.DoWork, AddressOf GenerateThumbnail_DoWork
                ' Passes the provider and document id as a two-item list. GenerateThumbnail_DoWork
                ' reads them by position, so the order here and there must match.
                worker.RunWorkerAsync(New Generic.List(Of Object)(New Object() {provider, document.Id}))
            End If
        End Sub

        Private Shared Sub GenerateThumbnail_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
            ' Unpacks the argument list in the order GenerateThumbnail built it: index 0 is the
            ' provider, index 1 is the document id.
            Dim parameters As Generic.List(Of Object) = CType(e.Argument, Generic.List(Of Object))
            Dim provider As GartaNia.Fundamentals.Model.Provider = CType(parameters(0), GartaNia.Fundamentals.Model.Provider)
            Dim documentId As Integer = CInt(parameters(1))
            provider.Document.GenerateThumbnail(documentId)
        End Sub

        ''' <summary>
        ''' Creates a document that was prepared offline. It follows the same content-fill rule as
        ''' creation from an uploaded office file.
        ''' </summary>
        Public Shared Function CreateDocumentCreatedInOffline(ByVal document As Document, ByVal uploadFileName As String, ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal cultureName As String, ByVal createType As CreateDocumentType, ByVal comment As String) As Document
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            If TypeOf provider Is Providers.WebService.Provider AndAlso provider.LoggedUserUsed Then document.FillDocumentContent(uploadFileName)

            Return provider.Document.CreateDocumentCreatedInOffline(document, uploadFileName, cultureName, createType, comment)
        End Function

        ''' <summary>
        ''' Null-provider check, then a provider call with the id list string and the view-logging
        ''' flag passed through as given.
        ''' </summary>
        Public Shared Function LoadListFromIdList(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal idList As String, Optional ByVal logViewContent As Boolean = False) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Document.LoadListFromIdList(idList, logViewContent)
        End Function

        Public Shared Function LoadUserEntryIds(ByVal provider As GartaNia.Fundamentals.Model.Provider) As String()
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Document.LoadUserEntryIds()
        End Function

        ''' <returns>0 - if does not exist; documentID - document with entryID already exist</returns>
        Public Shared Function ExistDocumentByEntryId(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal entryId As String) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Document.ExistDocumentByEntryId(entryId)
        End Function

        Public Shared Function InUse(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer) As Boolean
            ' A zero id returns False before the provider is checked, so InUse(Nothing, 0) is
            ' False. A negative id with a valid provider throws ArgumentOutOfRangeException; for
            ' example, -3 is rejected.
            If documentId = 0 Then Return False
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If documentId <= 0 Then Throw New ArgumentOutOfRangeException("documentId", documentId, "The parameter has the value of 0 or below")
            Return provider.Document.InUse(documentId)
        End Function

        Public Shared Function IsTemplateUsedInFileTypes(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer) As Boolean
            ' Any id of zero or below returns False even before the provider is validated, so the
            ' lookup only runs for positive ids.
            If documentId <= 0 Then Return False
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Document.IsTemplateUsedInFileTypes(documentId)
        End Function

        Public Shared Function IsTemplateUsedInAgendaCommittee(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer) As Boolean
            ' Same guard order as IsTemplateUsedInFileTypes: non-positive ids return False before
            ' the null-provider check.
            If documentId <= 0 Then Return False
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Document.IsTemplateUsedInAgendaCommittee(documentId)
        End Function

        Public Shared Function IsExternalPublished(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Unlike InUse, a zero id is not accepted here and throws along with negative ids.
            If documentId <= 0 Then Throw New ArgumentOutOfRangeException("documentId", documentId, "The parameter has the value of 0 or below")

            ' A document counts as externally published when at least one external published
            ' element exists for its id in the Document table.
            Return ExternalPublish.ExternalPublishedElement.LoadByRecordId(provider, documentId, Global.GartaNia.Fundamentals.Enums.TableId.Document, True).Count > 0
        End Function

        ''' <summary>
        ''' Copies a document to a folder, file or other node and returns the provider's integer
        ''' result. Timeouts during a PDF conversion copy are turned into a conversion error
        ''' carrying a localized message; other failures propagate.
        ''' </summary>
        Public Shared Function Copy(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer, ByVal destinationId As Integer, ByVal destinationNodeType As NodeType, ByVal cultureName As String, ByVal withMerge As Boolean, Optional ByVal sourcePath As String = "", Optional ByVal newName As String = "", Optional ByVal setOffline As Boolean = True, Optional ByVal convertToPdf As Boolean = False, Optional ByVal emailGroupType As EmailGroupType = EmailGroupType.Undefined) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Try
                Return provider.Document.Copy(documentId, destinationId, destinationNodeType, cultureName, withMerge, sourcePath, newName, setOffline, convertToPdf, emailGroupType)
            Catch ex As WebService.ServerException
                ' The timeout is recognized either as a SOAP exception whose message mentions
                ' System.TimeoutException or as a web exception whose message contains "timed
                ' out". Either case is treated as a conversion failure only when convertToPdf is
                ' set.
                If convertToPdf AndAlso ((ex.cpn.ExceptionType = "SoapException" AndAlso ex.Message.Contains("System.TimeoutException")) OrElse (ex.cpn.ExceptionType = "WebException" AndAlso ex.Message.Contains("timed out"))) Then
                    Dim message = Label.GetLabel("@General_DocumentTooBig")
                    ' The same ServerException is rethrown after its type and message are
                    ' rewritten, so callers see ConversionServerException with the localized text.
                    ex.cpn.ExceptionType = "ConversionServerException"
                    ex.cpn.Message = message
                    Throw ex
                Else
                    Throw ex
                End If
            End Try
        End Function

        Public Shared Function CopyTemplate(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer, ByVal destinationId As Integer, ByVal destinationNodeType As NodeType, ByVal newName As String) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Document.CopyTemplate(documentId, destinationId, destinationNodeType, newName)
        End Function

        Public Shared Function ExistsInDocumentStore(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' A zero id returns False without asking the provider; negative ids are still passed
            ' through.
            If documentId = 0 Then
                Return False
            Else
                Return provider.Document.ExistsInDocumentStore(documentId)
            End If
        End Function

        Public Shared Function ExistsInDocumentStore(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentStoreId As Integer, ByVal url As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' An empty url or a zero store id returns False without a provider call; the url is
            ' compared to the empty string only.
            If url = "" Then
                Return False
            ElseIf documentStoreId = 0 Then
                Return False
            Else
                Return provider.Document.ExistsInDocumentStore(documentStoreId, url)
            End If
        End Function

        ''' <summary>
        ''' Restores a deleted document. When no parentId or parentType is given, the defaults 0 and
        ''' Unknown are what reach the provider.
        ''' </summary>
        Public Shared Function RestoreDocument(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer, Optional ByVal parentId As Integer = 0, Optional ByVal parentType As Enums.NodeType = NodeType.Unknown) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Document.RestoreDocument(documentId, parentId, parentType)
        End Function

    End Class

End Namespace
