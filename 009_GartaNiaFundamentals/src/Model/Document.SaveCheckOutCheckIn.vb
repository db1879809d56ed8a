' Forwards save, check-out, check-in, delete and version-display requests for this document to
' Provider.Document, then copies results such as the new Id or CheckOutPath back onto this
' instance. When the provider is the web service provider and a logged user is in use, content
' files also move between client and server. GetContent downloads a version to a local path before
' CheckOutPath is set, and PrepareCheckIn loads the local check-out file before the provider's
' check-in runs. The Show methods share one pattern: the provider returns a temporary Document,
' the content is downloaded to the destination path, and that document's CheckOutPath is copied
' here. Several copy and show methods retry once when the exception text contains the dictionary
' key message. Letter-merge documents also download their merge source, and its local path is
' carried in Tag.
Imports System.Data.SqlClient
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports System.Linq
Imports GartaNia.Fundamentals.Model.AIEngine
Imports GartaNia.Fundamentals.Model.Activity
Imports GartaNia.Fundamentals.Model.Basic.Attribute
Imports GartaNia.Fundamentals.Model.DocumentProcess

Namespace Model
Partial Public Class Document
    Inherits GartaNiaObject
    Implements ICustomData, IEditableObject, Interfaces.IObjectWithParts, Interfaces.IObjectWithPermissions, Interfaces.IObjectWithOffline, Interfaces.IAddigionalLogArgumentsSupport, Interfaces.IObjectWithConversations
#Region "Public Functions"

    ''' <summary>
    ''' Passes this instance and every option to Provider.Document.Save. The argument order differs
    ''' from this signature: userId goes right after logAction, ahead of
    ''' runOnDocumentUpdatedWorkflow.
    ''' </summary>
    Public Function Save(ByVal isPartSave As Boolean, ByVal isTaxonomySave As Boolean, ByVal isKeywordSave As Boolean,
                         Optional ByVal discardAnotherUserChanges As Boolean = False, Optional ByVal docsOpen As Boolean = False,
                         Optional ByVal skipCheckOut As Boolean = False, Optional ByVal logAction As Boolean = True,
                         Optional ByVal runOnDocumentUpdatedWorkflow As Boolean = True, Optional ByVal logActionDocumentWasCreatedFromTemplate As Boolean = False,
                         Optional ByVal isDailyMailSave As Boolean = False, Optional ByVal copyPartsToParentFile As Part.Part.CopyPartsFromDocumentToParentFile = Part.Part.CopyPartsFromDocumentToParentFile.NoCopy,
                         Optional ByVal isAgendaSave As Boolean = False, Optional ByVal userId As Int32 = Int32.MinValue, Optional ByVal callerSource As Enums.CallerSource = Enums.CallerSource.General) As Int32

        Dim DocumentId As Int32 = Provider.Document.Save(Me, isPartSave, isTaxonomySave, isKeywordSave,
                                                         discardAnotherUserChanges, docsOpen, skipCheckOut, logAction, userId, runOnDocumentUpdatedWorkflow,
                                                         logActionDocumentWasCreatedFromTemplate, isDailyMailSave, copyPartsToParentFile, callerSource)

        ' A result of -1 leaves Id unchanged and is still returned, so callers must check the
        ' return value rather than Id. For example, a result of 57 sets Id to 57 and returns 57.
        If Not DocumentId = -1 Then
            Id = DocumentId
        End If

        Return DocumentId
    End Function

    Public Function SaveExtension(newExtension As String,
                                  logAction As Boolean) As Boolean
        ' A null or empty extension is rejected before any provider call. The exception names the
        ' Extension property, not the parameter.
        If String.IsNullOrEmpty(newExtension) Then
            Throw New ArgumentOutOfRangeException(NameOf(Extension), newExtension, "The parameter is empty")
        End If
        ' Uses the current Id, so the document must already have been saved.
        Return Provider.Document.SaveExtension(Id, newExtension, logAction)
    End Function

    Public Function SaveStatus(ByVal newStatus As Int32, ByVal changedOnDocumentFlow As Boolean, Optional ByVal callerSource As Enums.CallerSource = Enums.CallerSource.General) As Boolean
        ' Forwards the current Id. callerSource defaults to General when it is omitted.
        Return Provider.Document.SaveStatus(Id, newStatus, changedOnDocumentFlow, callerSource)
    End Function

    Public Shared Function VerifyPhraseMergeOptions(Provider As Provider, ByVal DocumentId As Integer, ByVal phraseMergeOptions As PhraseMergeOptions) As Document
        ' Because this method is Shared, Provider here is the parameter and not the instance
        ' member. The provider builds and returns the Document for the given id.
        Return Provider.Document.VerifyPhraseMergeOptions(DocumentId, phraseMergeOptions)
    End Function

    ''' <param name="showProgress">The showProgress(ByVal message As String) procedure is called every time when 1 part is downloaded from the server.
    ''' Param contains the current message which can be displayed as a tooltip or status bar message.</param>
    Public Sub CheckOut(ByVal cultureName As String, ByVal license As Model.License.License, ByVal showProgress As Action(Of String))
        ' Records the latest version as "major.minor" in the log data. For example, MajorVersion 2
        ' and MinorVersion 5 give "2.5".
        Dim logEntryData As String = Log.LogEntry.GetLogEntryDataString("Document Version",, $"{LatestVersion.MajorVersion}.{LatestVersion.MinorVersion}")
        ' The server check-out is called with user 0 and an empty path. Its returned Document
        ' supplies CheckOutPath and CheckOutToId below. When it returns Nothing, this instance is
        ' left untouched.
        Dim document As Document = Provider.Document.CheckOut(Id, 0, "", cultureName, logEntryData, Provider.CurrentUser.RealHomeDirectory)
        If document IsNot Nothing Then
            ' Content is downloaded into the local check-out directory only when a logged user is
            ' in use.
            If Provider.LoggedUserUsed Then
                Dim checkOutHomeDirectory As String = Me.HomeDirectoryPath(PathType.CheckOut)
                ' Me(...) calls the class's default property, which builds the file name from the
                ' path type, the latest version number and the license.
                Dim fileName As String = Me(PathType.CheckOut, LatestVersion.Version, license)
                Dim contentPath As String = IO.Path.Combine(checkOutHomeDirectory, fileName)
                ' Only a successful download records the local path and the current user on the
                ' returned document. A failed download leaves them as the server sent them.
                If GetContent(Provider, Id, LatestVersion.Id, contentPath, showProgress) Then
                    document.CheckOutPath = contentPath
                    document.CheckOutToId = Provider.UserId
                    'LetterMerge - create a copy of LetterMerge source
                    If document.IsLetterMergeDocument Then
                        ' The merge source goes to the same check-out path type. Its local path
                        ' arrives in document.Tag and is then copied to this instance's Tag.
                        CopyLetterMergeSource(document, license, showProgress, PathType.CheckOut)
                        Tag = document.Tag
                    End If
                End If
            End If

            ' This instance takes over the returned path. When that path is empty, it falls back
            ' to the path the download would have used.
            Me.CheckOutPath = document.CheckOutPath
            If String.IsNullOrEmpty(Me.CheckOutPath) Then
                Dim checkOutHomeDirectory As String = Me.HomeDirectoryPath(PathType.CheckOut)
                Dim fileName As String = Me(PathType.CheckOut, LatestVersion.Version, license)
                Me.CheckOutPath = IO.Path.Combine(checkOutHomeDirectory, fileName)
            End If
            ' The checked-out user is copied even when no content was downloaded, so it then
            ' reflects only what the server returned.
            Me.CheckOutToId = document.CheckOutToId
        End If
    End Sub

    Public Sub CopyLetterMergeSource(ByRef document As Document, license As Model.License.License, showProgress As Action(Of String), pathType As PathType)
        ' A missing document returns silently, before the try block, so nothing is logged.
        If document Is Nothing Then
            Exit Sub
        End If
        Try
            ' A missing merge source or a missing latest version raises RecordNotFoundException.
            ' The catch below logs it and wraps it like any other failure.
            Dim letterMergeSourceDocument As Document = document.LoadLetterMergeSource()
            If letterMergeSourceDocument Is Nothing Then
                Throw New GartaNia.Fundamentals.Exceptions.General.RecordNotFoundException(Label.GetLabel("@General_NoMergeSourceOfDocument"))
            End If
            If letterMergeSourceDocument.LatestVersion Is Nothing Then
                Throw New GartaNia.Fundamentals.Exceptions.General.RecordNotFoundException(Label.GetLabel("@General_NoActiveVersionOfMergeSourceDocument"))
            End If

            Dim checkOutHomeDirectory As String = letterMergeSourceDocument.HomeDirectoryPath(pathType)
            Dim fileName As String = letterMergeSourceDocument(pathType, letterMergeSourceDocument.LatestVersion.Version, license)
            Dim contentPath As String = IO.Path.Combine(checkOutHomeDirectory, fileName)
            ' Downloads the source's latest version into its own home directory for the requested
            ' path type. Only on success does document.Tag receive the local path; otherwise Tag
            ' keeps its old value.
            If GetContent(Provider, letterMergeSourceDocument.Id, letterMergeSourceDocument.LatestVersion.Id, contentPath, showProgress) Then
                letterMergeSourceDocument.CheckOutPath = contentPath
                letterMergeSourceDocument.CheckOutToId = Provider.UserId
                document.Tag = contentPath
            End If

        Catch ex As Exception
            Dim data As String = String.Empty
            ' The message is built in its own try block, so a failure while reading document.Id
            ' cannot replace the original exception.
            Try
                data = "CopyLetterMergeSource failed: DocumentId = '" & document.Id.ToString() & "'"
            Catch
            End Try
            ' Logs on the client side, then rethrows a generic Exception with a labelled message
            ' and the original failure as InnerException.
            Log.LogException.LogFromClient(Provider, data & "; " & ex.ToString())
            Throw New Exception(Label.GetLabel("@UnableCopyLetterMergeSource"), ex)
        End Try
    End Sub

    Public Sub SetCheckOutDate()
        ' Throws before any server call when no provider is attached.
        If Provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        ' Reuses the server CheckOut call with the current user, the existing CheckOutPath, the
        ' current UI culture and no log data. The Document it returns is ignored.
        Provider.Document.CheckOut(Id, Provider.UserId, CheckOutPath, Globalization.CultureInfo.CurrentUICulture.Name, String.Empty, Provider.CurrentUser.RealHomeDirectory)
    End Sub

    Public Sub SaveCheckOutInfo()
        If Provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' Stores the current user and CheckOutPath for this Id without running a check-out.
        Provider.Document.SaveCheckOutInfo(Id, Provider.UserId, CheckOutPath)
    End Sub

    Public Sub SaveCheckOutPath()
        If Provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' Stores only CheckOutPath; the checked-out user is not sent.
        Provider.Document.SaveCheckOutPath(Id, CheckOutPath)
    End Sub

    ''' <summary>
    ''' For single create and when process (workflow) is not successfully completed. In this case a document remains checked out by automatic user.
    ''' </summary>
    ''' <param name="isSilentUndoCheckOut">Marks that undo checkout operation is performed by the program internally</param>
    Public Sub UndoCheckOut(Optional ByVal isSilentUndoCheckOut As Boolean = False)
        If Provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' The server undo runs first and receives this instance itself. The local file is deleted
        ' only after that call returns without an exception.
        Provider.Document.UndoCheckOut(Id, Me, isSilentUndoCheckOut)

        ' Only in the web service setup with a logged user does the checked-out file sit on the
        ' client, so only then is it deleted.
        If TypeOf Provider Is Providers.WebService.Provider AndAlso Provider.LoggedUserUsed Then
            'delete a file in checkout folder on a client machine
            Functions.File.DeleteFile(Me.CheckOutPath)
        End If
    End Sub

    Public Shared Sub UndoCheckOutOfAnotherUser(ByVal provider As Provider, ByVal documentId As Integer)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        ' Works on a document id without a loaded instance and requires an explicit provider.
        provider.Document.UndoCheckOutOfAnotherUser(documentId)
    End Sub

    Public Overloads Function Clone() As Document
        ' Hides the base Clone with a typed result. CType throws InvalidCastException if the base
        ' returns an object that is not a Document.
        Return CType(MyBase.Clone(), Document)
    End Function

#Region "CheckIn"

    Public Function CheckIn(ByVal checkInParameters As CheckInParameters) As Int32
        ' PrepareCheckIn must run first so that, in the web service setup, the local file content
        ' is loaded before the provider checks the document in.
        PrepareCheckIn()
        Return Provider.Document.CheckIn(checkInParameters)
    End Function

    Public Function CheckIn(ByVal comment As String, ByVal actionType As Enums.ActionType, ByVal keepDocumentCheckedOut As Boolean,
                            ByVal logAction As Enums.DocumentVersionLogAction, ByVal cultureName As String, Optional newStatusId As Int32 = 0) As Int32
        PrepareCheckIn()
        ' Uses fixed values for the other options: userId -1, empty strings, False flags, and the
        ' time-only literal 12:00 PM for both date arguments. A time-only VB literal takes
        ' DateTime's minimum date as its date part.
        Return Provider.Document.CheckIn(Nothing, Id, comment, actionType, keepDocumentCheckedOut, cultureName, logAction, False, -1, Nothing, False, "", False,
                                         #12:00:00 PM#, #12:00:00 PM#, False, newStatusId, Provider.CurrentUser.RealHomeDirectory, "", "", False, "")
    End Function

    Public Function CheckIn(ByVal comment As String, ByVal actionType As Enums.ActionType, ByVal keepDocumentCheckedOut As Boolean,
                            ByVal logAction As Enums.DocumentVersionLogAction, ByVal cultureName As String, ByVal userId As Int32, newStatusId As Int32, ByRef feedBackMessages As String,
                            Optional ByVal isSilentCheckin As Boolean = False) As Int32
        PrepareCheckIn()
        ' Differs from the previous overload by forwarding userId, feedBackMessages, this
        ' instance's ContentPath and isSilentCheckin. The other options keep the same fixed
        ' values.
        Return Provider.Document.CheckIn(Nothing, Id, comment, actionType, keepDocumentCheckedOut, cultureName, logAction, False, userId, Nothing, False, "", False,
                                         #12:00:00 PM#, #12:00:00 PM#, False, newStatusId, Provider.CurrentUser.RealHomeDirectory, feedBackMessages, ContentPath, isSilentCheckin, "")
    End Function

    Public Function CheckIn(ByVal comment As String, ByVal actionType As Enums.ActionType, ByVal keepDocumentCheckedOut As Boolean, ByVal checkOutPath As String,
                            ByVal logAction As Enums.DocumentVersionLogAction, ByVal cultureName As String,
                            ByVal updateMRU As Boolean, ByVal skipMerge As Boolean, ByVal resizeImage As Boolean, ByVal implementMSOPproperties As Boolean) As Integer
        ' The argument fills CheckOutPath only when this instance has none, so PrepareCheckIn
        ' reads from a known path. The argument itself is always sent to the provider unchanged.
        If String.IsNullOrEmpty(Me.CheckOutPath) Then
            Me.CheckOutPath = checkOutPath
        End If

        PrepareCheckIn()

        ' Calls a different provider overload, which takes the path, MRU, merge, image and
        ' property flags directly.
        Return Provider.Document.CheckIn(Nothing, Id, comment, actionType, keepDocumentCheckedOut, checkOutPath, cultureName, logAction, updateMRU, skipMerge, resizeImage, ContentPath, implementMSOPproperties)

    End Function

    Private Sub PrepareCheckIn()
        ' Throws ArgumentNullException before any content is read or sent.
        If Provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        If TypeOf Provider Is Providers.WebService.Provider AndAlso Provider.LoggedUserUsed Then
            ' Loads the file at CheckOutPath into this document, and only for the web service
            ' provider with a logged user.
            FillDocumentContent(CheckOutPath)
        End If
    End Sub

    Private Sub AfterCheckIn()
        ' After check-in, the document is reloaded and the local copy is deleted when the server
        ' no longer records the same check-out path. Any error is logged on the client and not
        ' rethrown.
        If TypeOf Provider Is Providers.WebService.Provider AndAlso Provider.LoggedUserUsed Then
            Try
                Dim doc As Document = LoadById(Provider, Id)
                ' An empty or changed server path means this local path is no longer the active
                ' check-out.
                If String.IsNullOrEmpty(doc.CheckOutPath) OrElse doc.CheckOutPath <> CheckOutPath Then
                    'delete a file in checkout folder on a client machine
                    Functions.File.DeleteFile(Me.CheckOutPath)
                End If
            Catch ex As Exception
                Log.LogException.LogFromClient(Provider, ex.ToString())
            End Try
        End If
    End Sub

#End Region 'CheckIn

    ''' <summary>
    ''' Publish Document as another User (Put checkout timestamp to 01.10.1970 on the SQl Server for the current document)
    ''' </summary>
    ''' <param name="userId">Current UserID</param>
    ''' <param name="logActionId">LogActionId</param>
    ''' <remarks>Method for Web-Service-Version</remarks>
    Public Function PublishByUser(ByVal userId As Int32, ByVal logActionId As Enums.DocumentVersionLogAction) As Int32
        ' Sends Id, the user and the log action unchanged; the result is the provider's Int32.
        Return Provider.Document.PublishByUser(Id, userId, logActionId)
    End Function

#Region "Delete"

    ''' <summary>
    ''' Deletes a documents with all its information.
    ''' </summary>
    Public Shared Function Delete(ByVal provider As Provider, ByVal documentId As Integer, Optional logAction As Boolean = True) As Boolean
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        ' Returns the provider's result without turning False into an exception, unlike the
        ' methods below.
        Return provider.Document.Delete(documentId, logAction)
    End Function

    ''' <summary>
    ''' Deletes a documents permanently.
    ''' </summary>
    Public Shared Function Delete_Permanently(ByVal provider As Provider, ByVal documentId As Integer, Optional logAction As Boolean = True) As Boolean
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Dim filesToDelete As New GartaNiaObjectList(Of String)()
        ' Passes an empty list for files to delete. A False result becomes an exception with the
        ' no-rights label, so the method either returns True or throws.
        Dim success As Boolean = provider.Document.Delete_Permanently(documentId, filesToDelete, logAction)
        If success = False Then
            Throw New Exception(Label.GetLabel("@Document_NoRightsToDelete"))
        End If
        Return success
    End Function

    ''' <summary>
    ''' Deletes a documents with all its information.
    ''' </summary>
    Public Function Delete() As Boolean
        ' Deletes by the instance Id. A False result throws with the conflict label, so True is
        ' the only value returned.
        Dim success As Boolean = Provider.Document.Delete(Id)
        If success = False Then
            Throw New Exception(Label.GetLabel("@General_ConflictDeleting"))
        End If
        Return success
    End Function

    ''' <summary>
    ''' Deletes a documents with all its information.
    ''' </summary>
    Public Function Delete_Permanently() As Boolean
        Dim filesToDelete As New GartaNiaObjectList(Of String)()
        ' Same as the shared permanent delete, but with the default logAction and the conflict
        ' label instead of the no-rights label.
        Dim success As Boolean = Provider.Document.Delete_Permanently(Id, filesToDelete)
        If success = False Then
            Throw New Exception(Label.GetLabel("@General_ConflictDeleting"))
        End If
        Return success
    End Function

#End Region 'Delete

#End Region 'Public Functions

    Public Sub CopyActiveVersion(ByVal destinationPath As String)
        Try
            ' With a logged user, the active version is downloaded through GetContent, and nothing
            ' happens when ActiveVersion is Nothing. Without a logged user, the provider copies
            ' the content to destinationPath itself.
            If Provider.LoggedUserUsed Then
                If ActiveVersion IsNot Nothing Then
                    GetContent(Provider, Id, ActiveVersion.Id, destinationPath)
                End If
            Else
                Provider.Document.CopyActiveVersion(Id, destinationPath)
            End If
        Catch ex As Exception
            ' On the dictionary key message, the same branch runs once more. A second failure
            ' propagates out of the catch. Any other exception ends the method without being
            ' rethrown.
            If ex.ToString.Contains("The given key was not present in the dictionary") Then
                If Provider.LoggedUserUsed Then
                    If ActiveVersion IsNot Nothing Then
                        GetContent(Provider, Id, ActiveVersion.Id, destinationPath)
                    End If
                Else
                    Provider.Document.CopyActiveVersion(Id, destinationPath)
                End If
            End If
        End Try
    End Sub

    Public Sub CopyLatestVersion(ByVal destinationPath As String)
        Try
            ' Follows the same pattern and one-retry rule as CopyActiveVersion, but downloads or
            ' copies the latest version.
            If Provider.LoggedUserUsed Then
                If ActiveVersion IsNot Nothing Then
                    GetContent(Provider, Id, LatestVersion.Id, destinationPath)
                End If
            Else
                Provider.Document.CopyLatestVersion(Id, destinationPath)
            End If
        Catch ex As Exception
            If ex.ToString.Contains("The given key was not present in the dictionary") Then
                If Provider.LoggedUserUsed Then
                    If ActiveVersion IsNot Nothing Then
                        GetContent(Provider, Id, LatestVersion.Id, destinationPath)
                    End If
                Else
                    Provider.Document.CopyLatestVersion(Id, destinationPath)
                End If
            End If
        End Try
    End Sub

    ''' <param name="showProgress">The showProgress(ByVal message As String) procedure is called every time when 1 part is downloaded from the server.
    ''' Param contains the current message which can be displayed as a tooltip or status bar message.</param>
    Public Sub ShowActiveVersion(ByVal updateRecentlyUsed As Boolean, ByVal pathType As PathType,
                                 ByVal showProgress As Action(Of String), ByVal hideProgress As Action, destinationContentPath As String, Optional suppressExceptions As Boolean = False)
        Dim activeVersionDocument As Document = Nothing
        Dim clientSideProvider As Provider = Nothing

        ' A web service provider is cloned so the server call runs on a separate provider
        ' instance, which is disposed afterwards. Any other provider is used directly and is never
        ' disposed here.
        If TypeOf Provider Is Providers.WebService.Provider Then
            clientSideProvider = DirectCast(Provider, Providers.WebService.Provider).Clone
        Else
            clientSideProvider = Provider
        End If

        If clientSideProvider IsNot Nothing Then
            Try
                ' The server call goes through the clone, but GetContent below uses the original
                ' Provider and this instance's ActiveVersion.Id.
                activeVersionDocument = clientSideProvider.Document.ShowActiveVersion(Id, updateRecentlyUsed, pathType)
                If Provider.LoggedUserUsed AndAlso activeVersionDocument IsNot Nothing Then
                    If GetContent(Provider, Id, ActiveVersion.Id, destinationContentPath, showProgress, hideProgress) Then
                        activeVersionDocument.CheckOutPath = destinationContentPath
                    End If
                End If
            Catch ex As Exception
                ' The retry reuses the same clone. A failure during the retry leaves this catch
                ' block without disposing the clone.
                If ex.ToString.Contains("The given key was not present in the dictionary") Then
                    activeVersionDocument = clientSideProvider.Document.ShowActiveVersion(Id, updateRecentlyUsed, pathType)
                    If Provider.LoggedUserUsed AndAlso activeVersionDocument IsNot Nothing Then
                        If GetContent(Provider, Id, ActiveVersion.Id, destinationContentPath, showProgress, hideProgress) Then
                            activeVersionDocument.CheckOutPath = destinationContentPath
                        End If
                    End If
                ElseIf suppressExceptions = False Then
                    If clientSideProvider IsNot Provider Then clientSideProvider.Dispose()
                    Throw ex
                End If
            End Try
        End If

        ' The IsNot Provider check makes sure only a clone is disposed, never the document's own
        ' provider.
        If clientSideProvider IsNot Nothing AndAlso clientSideProvider IsNot Provider Then
            clientSideProvider.Dispose()
        End If
        clientSideProvider = Nothing
        ' Only the CheckOutPath is kept from the temporary document. The reference is then dropped
        ' and a full collection is forced.
        If activeVersionDocument IsNot Nothing Then
            Me.CheckOutPath = activeVersionDocument.CheckOutPath
            activeVersionDocument = Nothing
            GC.Collect()
        End If
    End Sub

    ''' <summary>
    ''' Shows PDF file for the document on client side
    ''' </summary>
    ''' <param name="updateRecentlyUsed">Update RecentlyUsed list for logged in user</param>
    ''' <param name="showPublishVersion">To show already published version</param>
    ''' <remarks>After using this method in web-pages use GC.Collect method to free memory</remarks>
    Public Sub ShowPdfPreview(ByVal updateRecentlyUsed As Boolean, ByVal destinationContentPath As String, Optional showPublishVersion As Boolean = False)
        Dim pdfPreviewDocument As Document = Nothing
        ' Timing is recorded only when preview tracking is enabled. The same flag guards every use
        ' of sw, which is Nothing otherwise.
        Dim isPreviewTrackEnabled As Boolean = General.PreviewTrackEnabled()
        Dim sw As Stopwatch = Nothing
        If isPreviewTrackEnabled Then
            sw = Stopwatch.StartNew()
            General.PreviewTrackEnterScope()
        End If
        Try
            Try
                If TypeOf Provider Is Providers.WebService.Provider Then
                    If isPreviewTrackEnabled Then sw.Restart()
                    ' Cloning the web service provider gives the preview request its own session.
                    ' The clone is disposed on both the success path and the failure path.
                    Dim clientSideProvider As Providers.WebService.Provider = DirectCast(Provider, Providers.WebService.Provider).Clone
                    If isPreviewTrackEnabled Then General.PreviewTrack("  ShowPdfPreview: cloning the provider (new web service session) took " & sw.ElapsedMilliseconds.ToString() & "ms")
                    If isPreviewTrackEnabled Then sw.Restart()
                    Try
                        pdfPreviewDocument = clientSideProvider.Document.ShowPdfPreview(Id, updateRecentlyUsed, showPublishVersion)
                    Catch
                        ' The clone is disposed before the rethrow, and the outer catch then
                        ' handles the failure.
                        clientSideProvider.Dispose()
                        Throw
                    End Try
                    If isPreviewTrackEnabled Then General.PreviewTrack("  ShowPdfPreview: checking the document out on the server took " & sw.ElapsedMilliseconds.ToString() & "ms")
                    If isPreviewTrackEnabled Then sw.Restart()
                    If clientSideProvider IsNot Nothing Then
                        clientSideProvider.Dispose()
                    End If
                    clientSideProvider = Nothing
                    If isPreviewTrackEnabled Then General.PreviewTrack("  ShowPdfPreview: disposing the cloned provider took " & sw.ElapsedMilliseconds.ToString() & "ms")
                Else
                    If isPreviewTrackEnabled Then sw.Restart()
                    pdfPreviewDocument = Provider.Document.ShowPdfPreview(Id, updateRecentlyUsed, showPublishVersion)
                    If isPreviewTrackEnabled Then General.PreviewTrack("  ShowPdfPreview: checking the document out took " & sw.ElapsedMilliseconds.ToString() & "ms")
                End If
                If Provider.LoggedUserUsed AndAlso pdfPreviewDocument IsNot Nothing Then
                    'download content from server to client
                    If isPreviewTrackEnabled Then sw.Restart()
                    ' CloneProvider runs on the returned preview document before the content
                    ' download.
                    pdfPreviewDocument.CloneProvider()
                    ' The PDF content is downloaded for LatestVersion.Id, even when
                    ' showPublishVersion is set.
                    If GetContent(Provider, Id, LatestVersion.Id, destinationContentPath) Then
                        pdfPreviewDocument.CheckOutPath = destinationContentPath
                    End If
                    If isPreviewTrackEnabled Then General.PreviewTrack("  ShowPdfPreview: downloading the content to '" & destinationContentPath & "' took " & sw.ElapsedMilliseconds.ToString() & "ms")
                End If
            Catch ex As Exception
                If isPreviewTrackEnabled Then General.PreviewTrack("  ShowPdfPreview FAILED: " & ex.Message)
                ' On the KeyNotFoundException message the preview is requested once more with the
                ' same arguments and the content is downloaded again. Other exceptions are only
                ' logged, server-side for a web service provider and client-side otherwise, and are
                ' not rethrown.
                If ex.ToString.Contains("The given key was not present in the dictionary") Then
                    ' The retry calls the original Provider directly, not a new clone.
                    pdfPreviewDocument = Provider.Document.ShowPdfPreview(Id, updateRecentlyUsed, showPublishVersion)
                    If Provider.LoggedUserUsed AndAlso pdfPreviewDocument IsNot Nothing Then
                        pdfPreviewDocument.CloneProvider()
                        If GetContent(Provider, Id, LatestVersion.Id, destinationContentPath) Then
                            pdfPreviewDocument.CheckOutPath = destinationContentPath
                        End If
                    End If
                Else
                    If TypeOf Provider Is Providers.WebService.Provider Then
                        Log.LogException.LogFromServer(Provider, ex.ToString())
                    Else
                        Log.LogException.LogFromClient(Provider, ex.ToString())
                    End If
                End If
            End Try
            ' This instance keeps only CheckOutPath from the preview document. The collection that
            ' follows is timed when tracking is on.
            If pdfPreviewDocument IsNot Nothing Then
                Me.CheckOutPath = pdfPreviewDocument.CheckOutPath
                pdfPreviewDocument = Nothing
                If isPreviewTrackEnabled Then sw.Restart()
                GC.Collect()
                If isPreviewTrackEnabled Then General.PreviewTrack("  ShowPdfPreview: GC.Collect took " & sw.ElapsedMilliseconds.ToString() & "ms")
            End If
        Finally
            ' Exits the tracking scope entered at the start, even when an exception escapes the
            ' outer try.
            If isPreviewTrackEnabled Then General.PreviewTrackExitScope()
        End Try
    End Sub

    Public Sub SavePdfPreview(ByVal previewPath As String, ByVal contentPath As String)
        ' Stores the preview and content paths for this instance's Id.
        Provider.Document.SavePdfPreview(Id, previewPath, contentPath)
    End Sub

    Public Shared Sub SavePdfPreview(ByVal provider As Provider, ByVal documentId As Int32, ByVal previewPath As String, ByVal contentPath As String)
        ' Shared form for callers that have only a document id. No check for a missing provider is
        ' made here.
        provider.Document.SavePdfPreview(documentId, previewPath, contentPath)
    End Sub

    Public Shared Function SaveDocumentPdfPreview(ByVal documentId As Int32, Provider As Provider) As String
        If Provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        ' Returns the provider's string result for the given id after checking the provider.
        Return Provider.Document.SaveDocumentPdfPreview(documentId)
    End Function

    Public Shared Function ShowActiveVersionForPictures(Provider As Provider, ByVal documentIds As String) As GartaNiaDictionary(Of Int32, GartaNiaObjectList(Of String))
        If Provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        ' The ids travel as a single string. The result maps each Int32 key to a list of strings.
        Return Provider.Document.ShowActiveVersionForPictures(documentIds)
    End Function

    ''' <summary>
    ''' Shows Active Version of the Document in PDF or RTF format
    ''' </summary>
    ''' <param name="showProgress">The showProgress(ByVal message As String) procedure is called every time when 1 part is downloaded from the server.
    ''' Param contains the current message which can be displayed as a tooltip or status bar message.</param>
    Public Sub ShowActiveVersionAsPdf(ByVal showProgress As Action(Of String), ByVal hideProgress As Action, destinationContentPath As String,
                                      Optional ByVal updateRecentlyUsed As Boolean = True)
        Dim activeVersionDocument As Document
        Try
            ' Only WebService.ServerException is caught here. Any other exception propagates
            ' unchanged.
            activeVersionDocument = Provider.Document.ShowActiveVersionAsPdf(Id, updateRecentlyUsed)
            If Provider.LoggedUserUsed AndAlso activeVersionDocument IsNot Nothing Then
                If GetContent(Provider, Id, ActiveVersion.Id, destinationContentPath, showProgress, hideProgress) Then
                    activeVersionDocument.CheckOutPath = destinationContentPath
                End If
            End If
        Catch ex As WebService.ServerException
            ' Two kinds of timeout are recognised: a SOAP fault whose message contains
            ' System.TimeoutException, or a WebException whose message contains "timed out".
            If (ex.cpn.ExceptionType = "SoapException" AndAlso ex.Message.Contains("System.TimeoutException")) OrElse
                (ex.cpn.ExceptionType = "WebException" AndAlso ex.Message.Contains("timed out")) Then

                Dim newMessage As String = Label.GetLabel("@General_DocumentTooBig")
                ' The same exception object is rewritten in place, so callers see a
                ' ConversionServerException carrying the document-too-big label instead of a
                ' timeout.
                ex.cpn.ExceptionType = "ConversionServerException"
                ex.cpn.Message = newMessage
                Throw ex
            Else
                ' Any server exception that is not a timeout is rethrown unchanged.
                Throw ex
            End If
        End Try
        ' Copies CheckOutPath from the temporary document, drops the reference and forces a
        ' collection.
        If activeVersionDocument IsNot Nothing Then
            Me.CheckOutPath = activeVersionDocument.CheckOutPath
            activeVersionDocument = Nothing
            GC.Collect()
        End If
    End Sub

    ''' <summary>
    ''' Shows Active Version of the Document in TIF format
    ''' </summary>
    ''' <param name="showProgress">The showProgress(ByVal message As String) procedure is called every time when 1 part is downloaded from the server.
    ''' Param contains the current message which can be displayed as a tooltip or status bar message.</param>
    Public Sub ShowActiveVersionAsTif(ByVal showProgress As Action(Of String), ByVal hideProgress As Action, destinationContentPath As String,
                                      Optional ByVal updateRecentlyUsed As Boolean = True)
        ' Unlike the PDF variant, this method has no retry, no exception handling and no forced
        ' collection.
        Dim activeVersionDocument As Document = Provider.Document.ShowActiveVersionAsTif(Id, updateRecentlyUsed)
        If Provider.LoggedUserUsed AndAlso activeVersionDocument IsNot Nothing Then
            If GetContent(Provider, Id, ActiveVersion.Id, destinationContentPath, showProgress, hideProgress) Then
                activeVersionDocument.CheckOutPath = destinationContentPath
            End If
        End If
        If activeVersionDocument IsNot Nothing Then
            Me.CheckOutPath = activeVersionDocument.CheckOutPath
        End If
    End Sub

    Public Sub ShowDraftVersion(ByVal showProgress As Action(Of String), destinationContentPath As String,
                                Optional ByVal updateRecentlyUsed As Boolean = True)
        Dim draftVersionDocument As Document
        Try
            draftVersionDocument = Provider.Document.ShowDraftVersion(Id, updateRecentlyUsed)

            If Provider.LoggedUserUsed AndAlso draftVersionDocument IsNot Nothing Then
                ' Downloads the draft version using this instance's DraftVersion.Id, not an id
                ' taken from the returned document.
                If GetContent(Provider, Id, DraftVersion.Id, destinationContentPath, showProgress) Then
                    draftVersionDocument.CheckOutPath = destinationContentPath
                End If
            End If
        Catch ex As Exception
            ' Retries once on the dictionary key message. Every other exception is rethrown.
            If ex.ToString().Contains("The given key was not present in the dictionary") Then
                draftVersionDocument = Provider.Document.ShowDraftVersion(Id, updateRecentlyUsed)

                If Provider.LoggedUserUsed AndAlso draftVersionDocument IsNot Nothing Then
                    If GetContent(Provider, Id, DraftVersion.Id, destinationContentPath, showProgress) Then
                        draftVersionDocument.CheckOutPath = destinationContentPath
                    End If
                End If
            Else
                Throw ex
            End If
        End Try

        ' On success, only the draft's CheckOutPath is copied here before the collection.
        If draftVersionDocument IsNot Nothing Then
            Me.CheckOutPath = draftVersionDocument.CheckOutPath
            draftVersionDocument = Nothing
            GC.Collect()
        End If
    End Sub

    ''' <param name="showProgress">The showProgress(ByVal message As String) procedure is called every time when 1 part is downloaded from the server.
    ''' Param contains the current message which can be displayed as a tooltip or status bar message.</param>
    Public Sub ShowSpecificVersion(ByVal versionId As Int32, ByVal showProgress As Action(Of String), ByVal hideProgress As Action, ByRef destinationContentPath As String,
                                   Optional logAction As Boolean = False,
                                   Optional ByVal ignoreNamingTags As Boolean = False, Optional ByVal license As Model.License.License = Nothing)
        Dim specificVersionDocument As Document
        Try
            ' The caller's versionId is sent to the server and also used directly as the version
            ' id for GetContent.
            specificVersionDocument = Provider.Document.ShowSpecificVersion(Id, versionId, logAction, ignoreNamingTags)
            If Provider.LoggedUserUsed AndAlso specificVersionDocument IsNot Nothing Then
                ' destinationContentPath is passed by reference, so any change GetContent makes to
                ' it reaches the caller. The path is also stored as CheckOutPath.
                If GetContent(Provider, Id, versionId, destinationContentPath, showProgress, hideProgress, False, True) Then
                    specificVersionDocument.CheckOutPath = destinationContentPath
                    'LetterMerge - create a copy of LetterMerge source
                    If specificVersionDocument.IsLetterMergeDocument Then
                        ' Merge sources of a shown version go to the read-only published path type
                        ' rather than the check-out type. license may still be Nothing here.
                        CopyLetterMergeSource(specificVersionDocument, license, showProgress, Document.PathType.ReadOnlyPublished)
                        Tag = specificVersionDocument.Tag
                    End If
                End If
            End If
        Catch ex As Exception
            If ex.ToString().Contains("The given key was not present in the dictionary") Then
                ' The retry repeats the whole sequence, including the merge-source copy. Any
                ' failure during the retry propagates.
                specificVersionDocument = Provider.Document.ShowSpecificVersion(Id, versionId, logAction, ignoreNamingTags)
                If Provider.LoggedUserUsed AndAlso specificVersionDocument IsNot Nothing Then
                    If GetContent(Provider, Id, versionId, destinationContentPath, showProgress, hideProgress, False, True) Then
                        specificVersionDocument.CheckOutPath = destinationContentPath
                        'LetterMerge - create a copy of LetterMerge source
                        If specificVersionDocument.IsLetterMergeDocument Then
                            CopyLetterMergeSource(specificVersionDocument, license, showProgress, Document.PathType.ReadOnlyPublished)
                            Tag = specificVersionDocument.Tag
                        End If
                    End If
                End If
            Else
                ' Every exception other than the dictionary key message is rethrown.
                Throw ex
            End If
        End Try
        ' The version's CheckOutPath is copied here, then the temporary document is released and a
        ' collection is forced.
        If specificVersionDocument IsNot Nothing Then
            Me.CheckOutPath = specificVersionDocument.CheckOutPath
            specificVersionDocument = Nothing
            GC.Collect()
        End If
    End Sub

    Public Shared Function CreateExternalDocumentLink(ByRef document As Document, provider As Provider,
                                                      ByVal cultureName As String) As Document
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        ' Sends the document and culture to the provider and returns the Document it creates.
        Return provider.Document.CreateExternalDocumentLink(document, cultureName)
    End Function

    ''' <param name="showProgress">The showProgress(ByVal message As String) procedure is called every time when 1 part is downloaded from the server.
    ''' Param contains the current message which can be displayed as a tooltip or status bar message.</param>
    Public Shared Function CreateDocumentFromUploadedFile(ByRef document As Document, uploadFileName As String, provider As Provider,
                                                          createDocumentPrerequisites As Enums.CreateDocumentPrerequisites,
                                                          ByVal cultureName As String, ByVal createType As Enums.CreateDocumentType,
                                                          ByVal importToMailList As Boolean, ByVal ownCreatedDate As Boolean, ByVal customVersionMinor As Integer, ByVal customVersionMajor As Integer,
                                                          ByVal resizeImage As Boolean, ByRef feedBackMessages As String,
                                                          ByVal copyPartsToParentFile As Part.Part.CopyPartsFromDocumentToParentFile, ByVal formDesign As MetaForms.Form,
                                                          showProgress As Action(Of String), Optional ByVal notUpdateMRU As Boolean = False, Optional notDeleteSourceFile As Boolean = False,
                                                          Optional progressStringFormat As String = "{0}") As Document
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' In the web service setup with a logged user, the file is uploaded first. The value
        ' UploadContent returns becomes document.ContentPath before anything else is created.
        If TypeOf provider Is Providers.WebService.Provider AndAlso provider.LoggedUserUsed Then
            document.ContentPath = Global.GartaNia.Fundamentals.Model.DocumentContent.UploadContent(provider, uploadFileName, showProgress:=showProgress, progressStringFormat:=progressStringFormat)
        End If

        ' Custom data and parts are built from formDesign on the document before the server
        ' creates the record.
        CreateCustomDataAndParts(provider, document, formDesign)

        ' Every creation option is forwarded unchanged. The provider's Document is the result, and
        ' document itself is passed by reference.
        Return provider.Document.CreateDocumentFromUploadedFile(document, uploadFileName, createDocumentPrerequisites, cultureName, createType, importToMailList, ownCreatedDate, customVersionMinor, customVersionMajor, resizeImage, feedBackMessages, copyPartsToParentFile, notUpdateMRU, notDeleteSourceFile)
    End Function

    ''' <summary>
    ''' Creates document with result from Microsoft Outlook
    ''' </summary>
    Public Shared Function CreateDocumentFromUploadedInOutlookFile(ByVal provider As Provider, ByVal document As Document,
                                                                   ByVal uploadFileName As String, ByVal key As String,
                                                                   ByVal cultureName As String, ByVal starttWF As Boolean,
                                                                   ByVal resizeImage As Boolean,
                                                                   ByVal copyPartsToParentFile As Part.Part.CopyPartsFromDocumentToParentFile) As Document
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        If TypeOf provider Is Providers.WebService.Provider AndAlso provider.LoggedUserUsed Then
            ' Loads the uploaded file into the document before creation, and only for the web
            ' service provider with a logged user.
            document.FillDocumentContent(uploadFileName)
        End If

        ' The linked picture is read from the input document before creation, because it must be
        ' rebound to the new document's Id.
        Dim linkedPicture As LinkedPicture = document.LinkedPicture

        Dim newDocument As Document = provider.Document.CreateDocumentFromUploadedInOutlookFile(document, uploadFileName, key, cultureName, starttWF, resizeImage, copyPartsToParentFile)
        If linkedPicture IsNot Nothing Then
            ' The picture is pointed at the new record and saved in a separate call after the
            ' document is created.
            linkedPicture.RecordId = newDocument.Id
            linkedPicture.Save()
        End If
        Return newDocument
    End Function

End Class 'Document
End Namespace
