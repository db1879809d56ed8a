' Static helpers for working with files and folders on local disk. They poll until a file exists
' or can be opened, delete and move with retries, sort and clean folder trees recursively, edit
' file access rules, encrypt and decrypt whole files with TripleDES, merge XML settings files, and
' build file icons and portal links. FileExists and FolderExists are the basic checks; they turn
' every exception into False, and most other methods build on them. DeleteFile is the common
' delete step behind SaveFile, MoveFile and the folder cleaners, and CleanFolder and
' ClearDeleteFolder call each other to empty a whole tree. Many methods report failure through a
' return value or a ByRef error string and swallow exceptions, but RevokePermissions, LogInfo and
' the two XML merge methods let exceptions reach the caller. The only shared state is a lazily
' created dictionary keyed by output file name and two Static counters inside GetImageByExtension.
Imports System.Xml
Imports System.Text
Imports System.Threading
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Cryptography
Imports System.Security.Principal
Imports System.Drawing
Imports Gartania.StringHelperFunctions
Imports Gartania.CacheHelperFunctions
Imports Microsoft.Win32
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

Public Class File
    Public Const DIVIDER_FOLDER_NAME_SIZE As String = "::"

    ''' <summary>
    ''' Switch checked by Log; while it is True, every SetPermissions call sends its trace to both
    ''' log targets, and those targets still write only when the fixed log file already exists.
    ''' </summary>
    Private Const NEED_WRITE_LOG As Boolean = True
    Private Enum TypeEncryptDecrypt
        Encrypt
        Decrypt
    End Enum
    ''' <summary>
    ''' Backing store for EncryptStatusFile; it stays Nothing until the property is first read.
    ''' </summary>
    Private Shared _EncryptStatusFile As Dictionary(Of String, String)
    ''' <summary>
    ''' Placeholder extension; GetImageByExtension trims its dot and uses the rest as the icon file
    ''' name when the requested extension is blank.
    ''' </summary>
    Public Const NOEXTENSION As String = ".noextension"

    ''' <summary>
    ''' Polls up to 100 times with a 500 ms sleep after each miss, so the wait lasts at most about
    ''' 50 seconds. A null or empty name, or any exception from FileInfo (such as an illegal path),
    ''' gives False at once.
    ''' </summary>
    Public Shared Function WaitFileExists(ByVal fileName As String) As Boolean
        If String.IsNullOrEmpty(fileName) Then
            Return False
        End If

        Try

            Dim maxAttempts As Integer = 100, sleepTime As Integer = 500
            For i As Integer = 0 To maxAttempts - 1
                If New FileInfo(fileName).Exists Then
                    Return True
                End If
                Thread.Sleep(sleepTime)
            Next
            Return False

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Loads the file record by ID, reads the admin value of the Document_Number_FolderName setting
    ''' as the base, and joins them as base/case/&lt;number&gt;/locate. With a base of "portal/" and
    ''' number " 42 ", the slash and the spaces are trimmed and the result is
    ''' "portal/case/42/locate".
    ''' </summary>
    Public Shared Function GenerateFilePortalLocatorURL(provider As Fundamentals.Model.Providers.WebService.Provider, fileID As Integer, Optional intoHTMLTag As Boolean = False) As String
        Dim documentPortalLocatorURL As String
        Dim loadedFile As Fundamentals.Model.File = Fundamentals.Model.File.LoadById(provider, fileID, False, False, True, True, False, False)
        ' An unknown ID yields an empty string rather than a partial link, and so does a blank
        ' base setting below, so callers only need to test for "".
        If loadedFile Is Nothing Then Return ""
        Dim filenumber As String = loadedFile.Number
        Dim documentportalSettingsURL As String = Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.Document_Number_FolderName).Value.ValueString(Fundamentals.Model.Setting.TypeSetting.AdminSetting)
        If documentportalSettingsURL = "" OrElse documentportalSettingsURL Is Nothing Then
            Return ""
        End If
        documentPortalLocatorURL = String.Concat(documentportalSettingsURL.Trim("/"c), "/case/", filenumber.Trim, "/locate")
        ' With intoHTMLTag set, the same URL serves as both the href and the visible text, and the
        ' link opens in a new window.
        If intoHTMLTag Then
            documentPortalLocatorURL = String.Concat("<a target='_blank' href='", documentPortalLocatorURL, "'>", documentPortalLocatorURL, "</a>")
        End If
        Return documentPortalLocatorURL

    End Function

    ''' <summary>
    ''' Makes tryCount checks with a 500 ms sleep after each miss; tryCount 4 means a wait of at
    ''' most about 2 seconds. A tryCount of zero or less returns False without checking even once.
    ''' </summary>
    Public Shared Function WaitFileExists(ByVal fileName As String, ByVal tryCount As Integer) As Boolean
        If String.IsNullOrEmpty(fileName) Then
            Return False
        End If

        Try
            Dim sleepTime As Integer = 500
            Dim attemptCount As Integer = 0
            While attemptCount < tryCount
                If New FileInfo(fileName).Exists Then
                    Return True
                End If
                attemptCount += 1
                Thread.Sleep(sleepTime)
            End While
            Return False

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reports only plain files through FileInfo.Exists, so a directory path gives False. Any
    ''' exception from an illegal path also gives False, which lets the many callers skip their own
    ''' validation.
    ''' </summary>
    Public Shared Function FileExists(ByVal fileName As String) As Boolean
        If String.IsNullOrEmpty(fileName) Then
            Return False
        End If

        Try
            If New FileInfo(fileName).Exists Then
                Return True
            End If
            Return False

        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Appends a timestamped line only when the log file already exists, so logging is switched on
    ''' by creating that file by hand. Write errors are swallowed so that logging can never break
    ''' the calling operation.
    ''' </summary>
    Private Shared Sub LogToTextFile(ByVal text As String)
        Try
            Dim filePath As String = "C:\Temp\Log.txt"
            If IO.File.Exists(filePath) Then
                IO.File.AppendAllText(filePath, DateTime.Now.ToShortDateString & " " & DateTime.Now.ToLongTimeString & " : " & text & vbNewLine)
            End If
        Catch ex As Exception
            'Void catch
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same log file's existence as its switch but sends the text to the Windows event log
    ''' as an Error entry.
    ''' </summary>
    Private Shared Sub LogToEventLog(ByVal text As String)
        Try
            ' Write only if "C:\Temp\Log.txt" exists
            If IO.File.Exists("C:\Temp\Log.txt") Then
                EventViewerLog.WriteEventViewerLog(text, EventLogEntryType.Error)
            End If

        Catch ex As Exception
            'Void catch
        End Try
    End Sub


    ''' <summary>
    ''' Sends the same text to both the text file and the event log; each target applies its own
    ''' existence check and swallows its own errors.
    ''' </summary>
    Private Shared Sub Log(ByVal text As String)
        If Not NEED_WRITE_LOG Then
            Return
        End If

        LogToTextFile(text)
        LogToEventLog(text)
    End Sub
    ''' <summary>
    ''' Set file Permissions
    ''' </summary>
    ''' <param name="filePath">full path</param>
    ''' <param name="userAccount">account name '\'</param>
    ''' <param name="rights">permission for test</param>
    ''' <param name="accessControlType">accessControlType as string</param>
    ''' <returns>empty string if succeeded or error info for fail</returns>
    Public Shared Sub SetPermissions(ByVal filePath As String, ByVal userAccount As String, ByVal rights As FileSystemRights, ByVal accessControlType As AccessControlType, ByVal dropInheritance As Boolean, ByRef errorMessage As String)
        ' Wraps the single account in a one-element array so both overloads share one code path
        ' and one error-reporting contract.
        Dim userAccountList As String() = {userAccount}
        SetPermissions(filePath, userAccountList, rights, accessControlType, dropInheritance, errorMessage)
    End Sub

    ''' <summary>
    ''' Adds one allow or deny rule per account to the file's existing access list. Errors never
    ''' throw to the caller; each failure is appended to errorMessage, which is assigned in the
    ''' Finally block, so an empty string means every account succeeded.
    ''' </summary>
    Public Shared Sub SetPermissions(ByVal filePath As String, ByVal userAccountList As String(), ByVal rights As FileSystemRights, ByVal accessControlType As AccessControlType, ByVal dropInheritance As Boolean, ByRef errorMessage As String)
        Dim errorList As New StringBuilder
        Dim logString As New StringBuilder

        logString.AppendLine(String.Concat("SetPermissions: ", filePath))
        logString.AppendLine(String.Concat("Rights: ", rights.ToString))
        logString.AppendLine(String.Concat("AccessControlType: ", accessControlType.ToString))
        logString.AppendLine(String.Concat("DropInheritance: ", dropInheritance.ToString))

        Try
            Dim fi As New FileInfo(filePath)
            Dim security As FileSecurity = fi.GetAccessControl()

            ' Drop inheritance
            If dropInheritance Then
                ' Protects the access list from inheritance and discards the inherited rules
                ' rather than copying them in, so after the save only explicit rules apply.
                security.SetAccessRuleProtection(True, False)
            End If


            Try
                For Each userAccount As String In userAccountList
                    Try
                        logString.AppendLine(String.Concat("Account: ", userAccount))
                        ' Each account name is translated to a SID first; an unknown account
                        ' throws here and is recorded, and the loop moves on to the next account.
                        Dim SID As IdentityReference = New NTAccount(userAccount).Translate(GetType(SecurityIdentifier))
                        security.AddAccessRule(New FileSystemAccessRule(SID, rights, accessControlType))
                        ' The access list is saved after every account, so accounts handled before
                        ' a failing one keep their new rules.
                        fi.SetAccessControl(security)

                    Catch ex As Exception
                        logString.AppendLine(String.Concat("Error: ", ex.ToString))
                        errorList.AppendLine(ex.ToString)
                    End Try
                Next

            Catch ex As Exception
                logString.AppendLine(String.Concat("Error2: ", ex.ToString))
                errorList.AppendLine(ex.ToString)
            End Try

        Catch ex As Exception
            logString.AppendLine(String.Concat("Error3: ", ex.ToString))
            errorList.AppendLine(ex.ToString)
        Finally
            ' Assigned in Finally so the ByRef message and the log are produced even when
            ' GetAccessControl fails before the loop starts.
            errorMessage = errorList.ToString
            Log(logString.ToString)
            Log(errorMessage)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the rule that matches the account, rights and allow/deny type from the file's access
    ''' list. Nothing is caught here, so an unknown account, a missing file or missing permission
    ''' throws to the caller.
    ''' </summary>
    Public Shared Sub RevokePermissions(ByVal filePath As String, ByVal revokeFromAccount As String, ByVal rights As FileSystemRights, ByVal accessControlType As AccessControlType)
        Dim doc As New FileInfo(filePath)
        Dim acl As New FileSecurity()
        Dim SID As IdentityReference = New NTAccount(revokeFromAccount).Translate(GetType(SecurityIdentifier))
        acl = doc.GetAccessControl()
        acl.RemoveAccessRule(New FileSystemAccessRule(SID, rights, accessControlType))
        doc.SetAccessControl(acl)
    End Sub


    ''' <summary>
    ''' Waits in 500 ms steps until the file appears or the waited total reaches
    ''' waitTimeForLockedFiles; 5000 means at most 10 sleeps. A final check after the loop decides
    ''' the result, so a file that appears during the last sleep still counts.
    ''' </summary>
    Public Shared Function CheckWaitFileExists(ByVal filePath As String, ByVal waitTimeForLockedFiles As Integer) As Boolean
        Dim waitingTime As Integer = 0
        Dim waitStep As Integer = 500
        While Not FileExists(filePath) AndAlso waitingTime < waitTimeForLockedFiles
            System.Threading.Thread.Sleep(waitStep)
            waitingTime += waitStep
        End While
        Return File.FileExists(filePath)

    End Function


    ''' <summary>
    ''' Returns the written path on success and an empty string on null data, an empty path or any
    ''' write error, so callers test the result for "".
    ''' </summary>
    Public Shared Function SaveFile(ByVal byteData As Byte(), ByVal pathTosave As String, Optional [readOnly] As Boolean = False) As String
        If byteData Is Nothing Then
            Return String.Empty
        End If



        If String.IsNullOrEmpty(pathTosave) Then
            Return String.Empty
        End If

        ' Creates the missing parent folders; if this fails, its result is not checked and the
        ' FileStream below throws, which gives the empty-string result.
        CheckExistsOrCreateFolder(System.IO.Path.GetDirectoryName(pathTosave))
        If FileExists(pathTosave) Then
            ' DeleteFile clears the attributes before deleting, so an earlier read-only copy does
            ' not block the rewrite.
            DeleteFile(pathTosave, "")
        End If
        Try
            Using outputStream As New FileStream(pathTosave, FileMode.Create)
                outputStream.Write(byteData, 0, byteData.Length)
            End Using
            ' The read-only flag is set after the stream is closed, because the Using block needs
            ' write access until then.
            If [readOnly] Then
                Dim info As New FileInfo(pathTosave)
                info.IsReadOnly = True
            End If
        Catch ex As Exception
            Return String.Empty
        End Try

        Return pathTosave
    End Function

    ''' <summary>
    ''' Reads the whole file into one array sized from the stream length; a zero-length file gives
    ''' an empty array. Any open or read error returns Nothing, which callers must handle.
    ''' </summary>
    Public Shared Function StreamFile(ByVal filename As String) As Byte()
        Dim byteData As Byte() = Nothing
        Try
            Using fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
                ReDim byteData(fs.Length - 1)
                fs.Read(byteData, 0, CInt(fs.Length))
            End Using
        Catch ex As Exception
        End Try
        Return byteData
    End Function


    ''' <summary>
    ''' When StreamFile returns Nothing, ToBase64String throws, the exception is caught and Nothing
    ''' is returned, so a missing file gives Nothing rather than an empty string.
    ''' </summary>
    Public Shared Function GetFileContentAsBase64String(ByVal filename As String) As String
        Try
            Return System.Convert.ToBase64String(StreamFile(filename))
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Waits for the source to appear, checking up to 20 times with 300 ms sleeps between misses
    ''' (about 6 seconds), then replaces any existing destination. Returns False with a message in
    ''' errorString when the source never appears or the move fails.
    ''' </summary>
    Public Shared Function MoveFile(ByVal sourceFileName As String, ByVal destFileName As String, ByRef errorString As String) As Boolean
        errorString = String.Empty

        Dim sourceExists As Boolean = FileExists(sourceFileName)

        Dim maxwaiting As Integer = 20
        Dim cnt As Integer = 0
        While Not sourceExists AndAlso cnt < maxwaiting
            sourceExists = FileExists(sourceFileName)
            cnt += 1
            If Not sourceExists Then
                ' wait 0.3 sec
                Thread.Sleep(300)
            End If
        End While

        If Not sourceExists Then
            errorString = String.Format("Unable to move file '{0}' - it does not exist", sourceFileName)
            Return False
        End If

        Try
            ' overwrite destination file in case already exists 
            DeleteFile(destFileName, errorString)
            IO.File.Move(sourceFileName, destFileName)
        Catch ex As Exception
            errorString = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Waits up to 5 seconds for the source first. With overwrite off and an existing destination
    ''' nothing is copied, yet the result is still True, so True means the destination exists rather
    ''' than that a copy happened.
    ''' </summary>
    Public Shared Function CopyFile(ByVal sourceFileName As String, ByVal destFileName As String, ByVal overwrite As Boolean) As Boolean
        If Not CheckWaitFileExists(sourceFileName, 5000) Then
            Return False
        End If
        Try
            If overwrite Then
                IO.File.Copy(sourceFileName, destFileName, True)
            ElseIf Not FileExists(destFileName) Then
                IO.File.Copy(sourceFileName, destFileName)
            End If
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Masks the Hidden bit out of the attribute value; for example, Hidden plus ReadOnly still
    ''' gives a non-zero result and True. A missing file throws inside GetAttributes and gives
    ''' False.
    ''' </summary>
    Public Shared Function FileIsHidden(ByVal fileName As String) As Boolean
        If String.IsNullOrEmpty(fileName) Then
            Return False
        End If

        Try
            Return (CInt(IO.File.GetAttributes(fileName)) And FileAttributes.Hidden) > 0
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Makes up to five delete attempts with 300 ms pauses, so a briefly locked file can be
    ''' released. errorString ends empty after success and holds the last exception text after five
    ''' failures; a file that does not exist is left alone and errorString stays empty.
    ''' </summary>
    Public Shared Sub DeleteDocument(ByVal path As String, ByRef errorString As String)
        Dim documentExists = False
        For i As Integer = 0 To 4
            Try
                documentExists = FileExists(path)
                errorString = String.Empty
                Exit For
            Catch ex As Exception
                Thread.Sleep(300)
                errorString = ex.ToString
            End Try
        Next

        If documentExists Then
            For i As Integer = 0 To 4
                Try
                    ' Attributes are reset to Normal first, because Delete refuses read-only
                    ' files.
                    IO.File.SetAttributes(path, FileAttributes.Normal)
                    IO.File.Delete(path)
                    errorString = String.Empty
                    Exit For
                Catch ex As Exception
                    Thread.Sleep(300)
                    errorString = ex.ToString
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns False both when the file is missing and when the delete fails; only in the second
    ''' case is errorString filled, which is how callers tell the two cases apart.
    ''' </summary>
    Public Overloads Shared Function DeleteFile(ByVal fileName As String, ByRef errorString As String) As Boolean
        errorString = String.Empty

        If Not FileExists(fileName) Then
            Return False
        End If

        Try
            ' Clearing the attributes is best effort; if it fails, the Delete below still runs and
            ' reports its own error.
            IO.File.SetAttributes(fileName, FileAttributes.Normal)
        Catch
        End Try

        Try
            IO.File.Delete(fileName)
        Catch ex As Exception
            errorString = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Makes retries + 1 attempts, because the loop runs from 0 to retries; retries 3 with sleepMs
    ''' 200 means four tries and at most about 800 ms of sleep. A path that is already absent counts
    ''' as success.
    ''' </summary>
    Public Shared Function TryDeleteWithRetry(path As String, retries As Integer, sleepMs As Integer) As Boolean
        For attempt = 0 To retries
            Try
                If Not IO.File.Exists(path) Then Return True

                ' Remove ReadOnly on the file if set
                Dim attr = IO.File.GetAttributes(path)
                If (attr And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    ' Only the ReadOnly bit is cleared, and the other attributes are written back
                    ' unchanged.
                    IO.File.SetAttributes(path, attr And Not FileAttributes.ReadOnly)
                End If

                IO.File.Delete(path)

                ' Checks again after Delete, because a file held open by another process with
                ' delete sharing can remain visible until it is closed.
                If Not IO.File.Exists(path) Then Return True
            Catch ioEx As IOException
                ' transient – retry
            Catch unauthorizedEx As UnauthorizedAccessException
                ' transient – retry
            End Try
            Threading.Thread.Sleep(sleepMs)
        Next
        ' The final check also covers a file removed by another process during the last sleep.
        Return Not IO.File.Exists(path)
    End Function

    ''' <summary>
    ''' Same loop as the overload above, but it also reports the last caught exception text and
    ''' counts the Delete calls that returned without throwing. countOfAttempts is ByRef and only
    ''' incremented, so the caller sets the starting value.
    ''' </summary>
    Public Shared Function TryDeleteWithRetry(path As String, retries As Integer, sleepMs As Integer, ByRef theLatestError As String, ByRef countOfAttempts As Integer) As Boolean
        For attempt = 0 To retries
            Try
                If Not IO.File.Exists(path) Then Return True

                ' Remove ReadOnly on the file if set
                Dim attr = IO.File.GetAttributes(path)
                If (attr And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    IO.File.SetAttributes(path, attr And Not FileAttributes.ReadOnly)
                End If

                IO.File.Delete(path)
                countOfAttempts += 1
                If Not IO.File.Exists(path) Then Return True
            Catch ioEx As IOException
                ' transient – retry
                theLatestError = ioEx.ToString()
            Catch unauthorizedEx As UnauthorizedAccessException
                ' transient – retry
                theLatestError = unauthorizedEx.ToString()
            End Try
            Threading.Thread.Sleep(sleepMs)
        Next
        If Not IO.File.Exists(path) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Tries a plain move first; on IOException (for example when the destination already exists)
    ''' it copies with overwrite and then removes the source as best effort, so after a fallback the
    ''' source may still exist. Other exception types are not caught here.
    ''' </summary>
    Public Shared Function TryMoveWithFallback(sourceFile As String, destFile As String) As Boolean
        Try
            IO.File.Move(sourceFile, destFile)
            Return IO.File.Exists(destFile)
        Catch ex As IOException
            Try
                IO.File.Copy(sourceFile, destFile, True)
                Try
                    IO.File.Delete(sourceFile)
                Catch
                End Try
                Return IO.File.Exists(destFile)
            Catch
                Return False
            End Try
        End Try
    End Function


    ''' <summary>
    ''' Reports True only for an existing directory; a null path or an illegal path is caught and
    ''' gives False.
    ''' </summary>
    Public Overloads Shared Function FolderExists(ByVal folderName As String) As Boolean
        Try
            If New DirectoryInfo(folderName).Exists Then
                Return True
            End If
            Return False

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Directory.Delete is called without the recursive flag, so only an empty folder is removed;
    ''' for a non-empty folder the result is False and errorString holds the reason. A missing
    ''' folder gives False with an empty errorString.
    ''' </summary>
    Public Overloads Shared Function DeleteFolder(ByVal folderName As String, ByRef errorString As String) As Boolean
        errorString = String.Empty

        If Not FolderExists(folderName) Then
            Return False
        End If

        Try
            Directory.Delete(folderName)
        Catch ex As Exception
            errorString = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns the extension with its dot, so "a.b.txt" gives ".txt", and always returns a string:
    ''' no extension, a null name or a name with illegal characters all give "".
    ''' </summary>
    Public Shared Function GetExtension(ByVal fileName As String) As String
        Dim extension As String = Nothing
        Try
            extension = System.IO.Path.GetExtension(fileName)
        Catch

        End Try

        If extension Is Nothing Then
            extension = String.Empty
        End If

        Return extension
    End Function

    ''' <summary>
    ''' A folder counts as an image folder when it has at least one file, every file that is not
    ''' hidden passes IsDocumentImage, and every subfolder passes the same test recursively. A
    ''' folder with only subfolders gives False; so does one with only hidden files, and so does any
    ''' error.
    ''' </summary>
    Public Shared Function IsImageFolder(ByVal directoryPath As String) As Boolean
        If String.IsNullOrEmpty(directoryPath) Then
            Return False
        End If

        If Not FolderExists(directoryPath) Then
            Return False
        End If

        Try
            Dim IsImageDirectory As Boolean = True

            Dim allFilesInCurrentFolder As String() = Directory.GetFiles(directoryPath)
            If allFilesInCurrentFolder IsNot Nothing AndAlso allFilesInCurrentFolder.Count > 0 Then
                For Each currentFile As String In allFilesInCurrentFolder
                    If Not FileIsHidden(currentFile) AndAlso Not StringHelperFunctions.ExtensionHelper.IsDocumentImage(currentFile) Then
                        Return False
                    End If
                Next
            Else
                ' An empty file list does not return here; subfolders are still checked, but the
                ' False set here becomes the final result.
                IsImageDirectory = False
            End If

            Dim allFolders As String() = Directory.GetDirectories(directoryPath)
            If allFolders IsNot Nothing AndAlso allFolders.Count > 0 Then
                For Each folder As String In allFolders
                    ' The recursion means every subfolder must hold at least one file of its own,
                    ' so one empty subfolder makes the whole tree fail.
                    If Not File.IsImageFolder(folder) Then
                        Return False
                    End If
                Next
            End If

            Return IsImageDirectory
        Catch

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Same rules as IsImageFolder, but each visible file may be either an image or a video, so a
    ''' folder mixing .jpg and .mp4 files passes.
    ''' </summary>
    Public Shared Function IsMediaFolder(ByVal directoryPath As String) As Boolean
        If String.IsNullOrEmpty(directoryPath) Then
            Return False
        End If

        If Not FolderExists(directoryPath) Then
            Return False
        End If

        Try
            Dim IsMediaDirectory As Boolean = True

            Dim allFilesInCurrentFolder As String() = Directory.GetFiles(directoryPath)
            If allFilesInCurrentFolder IsNot Nothing AndAlso allFilesInCurrentFolder.Count > 0 Then
                For Each currentFile As String In allFilesInCurrentFolder
                    If Not FileIsHidden(currentFile) AndAlso Not StringHelperFunctions.ExtensionHelper.IsDocumentImage(currentFile) AndAlso Not StringHelperFunctions.ExtensionHelper.IsDocumentVideo(currentFile) Then
                        Return False
                    End If
                Next
            Else
                IsMediaDirectory = False
            End If

            Dim allFolders As String() = Directory.GetDirectories(directoryPath)
            If allFolders IsNot Nothing AndAlso allFolders.Count > 0 Then
                For Each folder As String In allFolders
                    If Not File.IsMediaFolder(folder) Then
                        Return False
                    End If
                Next
            End If

            Return IsMediaDirectory
        Catch

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Same recursive rules as IsImageFolder, with each visible file tested by IsDocumentEmail.
    ''' </summary>
    Public Shared Function IsEmailFolder(ByVal directoryPath As String) As Boolean
        If String.IsNullOrEmpty(directoryPath) Then
            Return False
        End If

        If Not FolderExists(directoryPath) Then
            Return False
        End If

        Try
            Dim IsEmailDirectory As Boolean = True

            Dim allFilesInCurrentFolder As String() = Directory.GetFiles(directoryPath)
            If allFilesInCurrentFolder IsNot Nothing AndAlso allFilesInCurrentFolder.Count > 0 Then
                For Each currentFile As String In allFilesInCurrentFolder
                    If Not FileIsHidden(currentFile) AndAlso Not StringHelperFunctions.ExtensionHelper.IsDocumentEmail(currentFile) Then
                        Return False
                    End If
                Next
            Else
                IsEmailDirectory = False
            End If

            Dim allFolders As String() = Directory.GetDirectories(directoryPath)
            If allFolders IsNot Nothing AndAlso allFolders.Count > 0 Then
                For Each folder As String In allFolders
                    If Not File.IsEmailFolder(folder) Then
                        Return False
                    End If
                Next
            End If

            Return IsEmailDirectory
        Catch

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Same recursive rules as IsImageFolder, with each visible file tested by IsDocumentVideo
    ''' only, so a single image makes the folder fail.
    ''' </summary>
    Public Shared Function IsVideoFolder(ByVal directoryPath As String) As Boolean
        If String.IsNullOrEmpty(directoryPath) Then
            Return False
        End If

        If Not FolderExists(directoryPath) Then
            Return False
        End If

        Try
            Dim IsVideoDirectory As Boolean = True

            Dim allFilesInCurrentFolder As String() = Directory.GetFiles(directoryPath)
            If allFilesInCurrentFolder IsNot Nothing AndAlso allFilesInCurrentFolder.Count > 0 Then
                For Each currentFile As String In allFilesInCurrentFolder
                    If Not FileIsHidden(currentFile) AndAlso Not StringHelperFunctions.ExtensionHelper.IsDocumentVideo(currentFile) Then
                        Return False
                    End If
                Next
            Else
                IsVideoDirectory = False
            End If

            Dim allFolders As String() = Directory.GetDirectories(directoryPath)
            If allFolders IsNot Nothing AndAlso allFolders.Count > 0 Then
                For Each folder As String In allFolders
                    If Not File.IsVideoFolder(folder) Then
                        Return False
                    End If
                Next
            End If

            Return IsVideoDirectory
        Catch

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Returns Nothing for a blank path, a missing folder or an error, and an empty array for an
    ''' existing folder with no files, so callers can tell the two apart. Only top-level files are
    ''' listed.
    ''' </summary>
    Public Shared Function GetFilesOfDirectory(directoryPath As String) As String()
        If String.IsNullOrEmpty(directoryPath) Then
            Return Nothing
        End If

        Try
            If Not Directory.Exists(directoryPath) Then
                Return Nothing
            End If

            Return Directory.GetFiles(directoryPath)
        Catch ex As Exception
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Same Nothing/empty contract as GetFilesOfDirectory, for direct subfolders only.
    ''' </summary>
    Public Shared Function GetSubDirectoriesOfDirectory(directoryPath As String) As String()
        If String.IsNullOrEmpty(directoryPath) Then
            Return Nothing
        End If

        Try
            If Not Directory.Exists(directoryPath) Then
                Return Nothing
            End If

            Return Directory.GetDirectories(directoryPath)
        Catch ex As Exception
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Return size of folder in bytes. The folder should exists
    ''' </summary>
    ''' <param name="directoryPath">Path to directory</param>
    ''' <returns>Size of directory in bytes. 0 for error or 0 size folder. </returns>
    ''' <remarks></remarks>
    Public Shared Function GetDirectorySize(directoryPath As String) As Long
        ' A blank path or a missing folder gives 0 before any enumeration happens.
        If String.IsNullOrEmpty(directoryPath) OrElse Not IO.Directory.Exists(directoryPath) Then
            Return 0
        End If

        Dim resultLong = 0L
        Try
            Dim di As New IO.DirectoryInfo(directoryPath)
            ' Counts every file in the whole tree through the recursive search option; one
            ' inaccessible subfolder throws and makes the whole result 0, not a partial sum.
            For Each fi As IO.FileInfo In di.GetFiles("*.*", IO.SearchOption.AllDirectories)
                resultLong = resultLong + fi.Length
            Next
        Catch ex As Exception
            Return 0
        End Try

        Return resultLong

    End Function

    ''' <summary>
    ''' Return size of file.
    ''' </summary>
    ''' <param name="filePath">path to file</param>
    ''' <returns>Size of file in bytes. 0 for error or file not exists</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFileSize(filePath As String) As Long
        ' A missing file gives 0, the same as an empty file, so callers cannot tell the two apart
        ' from the result alone.
        If String.IsNullOrEmpty(filePath) OrElse Not IO.File.Exists(filePath) Then
            Return 0
        End If

        Dim resultLong As Long = 0L
        Try
            Dim fi As New IO.FileInfo(filePath)
            If fi IsNot Nothing Then
                resultLong = fi.Length
            End If
        Catch ex As Exception
            Return 0
        End Try

        Return resultLong

    End Function

    ''' <summary>
    ''' Returns True only when the folder has no files and no subfolders, hidden ones included. A
    ''' missing folder throws inside GetFiles and so gives False.
    ''' </summary>
    Public Shared Function FolderIsEmpty(ByVal folderName As String) As Boolean
        Try
            Dim dir As New DirectoryInfo(folderName)
            Dim files As FileInfo() = dir.GetFiles()
            Dim dirs As DirectoryInfo() = dir.GetDirectories()
            If (files Is Nothing OrElse files.Length = 0) AndAlso (dirs Is Nothing OrElse dirs.Length = 0) Then
                Return True
            End If
            Return False

        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Works bottom-up: children are processed first, so a parent emptied by removing its children
    ''' is removed in the same pass. For A\B\C with no files, C is removed, then B, then A, and True
    ''' is returned; the children's results are ignored.
    ''' </summary>
    Public Shared Function DeleteEmptyFolders(ByVal folderName As String) As Boolean
        Dim markFolderForDelete As Boolean = False
        Try
            Dim dir As New DirectoryInfo(folderName)
            Dim dirs As DirectoryInfo() = dir.GetDirectories()
            If dirs IsNot Nothing AndAlso dirs.Length > 0 Then
                For Each dr As DirectoryInfo In dirs
                    DeleteEmptyFolders(dr.FullName)
                Next
            End If

            If FolderIsEmpty(folderName) Then
                DeleteFolder(folderName, "")
                markFolderForDelete = True
            End If

        Catch ex As Exception
            Return False
        End Try

        Return markFolderForDelete
    End Function

    ''' <summary>
    ''' Deletes every file in the folder, recurses into each subfolder with deletion on, and removes
    ''' this folder last only when deleteFolder is True. Because the contents are gone first, the
    ''' non-recursive DeleteFolder can succeed.
    ''' </summary>
    Public Shared Sub ClearDeleteFolder(ByVal folderName As String, ByVal deleteFolder As Boolean)
        If Not FolderExists(folderName) Then
            Return
        End If

        ' An interval of 0 selects every file whose creation time is before now, which in practice
        ' is every existing file.
        CleanFolder(folderName, 0)

        Dim availableSubFolders As String() = System.IO.Directory.GetDirectories(folderName)
        For Each subFolderItem As String In availableSubFolders
            ClearDeleteFolder(subFolderItem, True)
        Next

        If deleteFolder Then
            File.DeleteFolder(folderName, "")
        End If
    End Sub

    ''' <summary>
    ''' Removes each direct subfolder whose creation time is older than timeInterval seconds, with
    ''' all of its contents; timeInterval 3600 keeps subfolders created within the last hour. Files
    ''' directly in folderName are kept, and errors end the sweep silently.
    ''' </summary>
    Public Shared Sub CleanFolderSubFolders(ByVal folderName As String, ByVal timeInterval As Integer)
        Try
            If String.IsNullOrEmpty(folderName) OrElse Not Directory.Exists(folderName) Then
                Return
            End If
            Dim dir As New DirectoryInfo(folderName)
            Dim dirs As DirectoryInfo() = dir.GetDirectories()
            If dirs IsNot Nothing AndAlso dirs.Length > 0 Then
                For Each dir_ As DirectoryInfo In dirs
                    ' Only the subfolder's own creation time is tested, not the ages of the files
                    ' inside it.
                    If dir_.CreationTime < DateTime.Now.AddSeconds(-timeInterval) Then
                        File.CleanFolder(dir_.FullName)
                        DeleteFolder(dir_.FullName, "")
                    End If
                Next
            End If

        Catch ex As Exception
            'Void catch 
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the folder already exists or was created, and False for a blank path or a
    ''' failed create. CreateDirectory also builds missing parent folders, and the final existence
    ''' check confirms the result.
    ''' </summary>
    Public Shared Function CheckExistsOrCreateFolder(ByVal folderPath As String) As Boolean
        If String.IsNullOrEmpty(folderPath) Then
            Return False
        End If

        If FolderExists(folderPath) Then
            Return True
        End If

        Try
            Directory.CreateDirectory(folderPath)
        Catch ex As Exception
            Return False
        End Try

        Return FolderExists(folderPath)
    End Function

    ''' <summary>
    ''' Deletes only top-level files created more than timeInterval seconds ago; at 12:00 with 600,
    ''' files created before 11:50 go. Subfolders are not touched, and per-file failures are
    ''' swallowed by DeleteFile.
    ''' </summary>
    Public Shared Sub CleanFolder(ByVal folderName As String, ByVal timeInterval As Integer)
        Try
            Dim dir As New DirectoryInfo(folderName)
            Dim files As FileInfo() = dir.GetFiles()
            If files IsNot Nothing AndAlso files.Length > 0 Then
                For Each currentFile As FileInfo In files
                    If currentFile.CreationTime < DateTime.Now.AddSeconds(-timeInterval) Then
                        DeleteFile(currentFile.FullName, "")
                    End If
                Next
            End If

        Catch ex As Exception
            'Void catch
        End Try

    End Sub

    ''' <summary>
    ''' Empties the folder completely, deleting all files and then each subfolder through
    ''' ClearDeleteFolder, while keeping the folder itself. It and ClearDeleteFolder call each other
    ''' to walk the tree.
    ''' </summary>
    Public Shared Sub CleanFolder(ByVal folderName As String)
        Try
            Dim dir As New DirectoryInfo(folderName)
            Dim files As FileInfo() = dir.GetFiles()
            If files IsNot Nothing AndAlso files.Length > 0 Then
                For Each currentFile As FileInfo In files
                    DeleteFile(currentFile.FullName, "")
                Next
            End If

            Dim allFolders As String() = Directory.GetDirectories(folderName)
            If allFolders IsNot Nothing AndAlso allFolders.Length > 0 Then
                For Each currentFolder As String In allFolders
                    ClearDeleteFolder(currentFolder, True)
                Next
            End If
        Catch ex As Exception
            'Void catch
        End Try

    End Sub

    ''' <summary>
    ''' Copies the tree recursively and creates the destination folders as needed. A missing source
    ''' gives False; errors from creating a directory are not caught.
    ''' </summary>
    Public Shared Function CopyDirectory(ByVal sourcePath As String, ByVal destinationPath As String, ByVal overwrite As Boolean) As Boolean
        If Not FolderExists(sourcePath) Then
            Return False
        End If

        If Not FolderExists(destinationPath) Then
            Directory.CreateDirectory(destinationPath)
        End If

        Dim success As Boolean = True
        Dim sourceDirectory As DirectoryInfo = New DirectoryInfo(sourcePath)
        Dim destinationDirectory As DirectoryInfo = New DirectoryInfo(destinationPath)

        For Each sourceFile In sourceDirectory.GetFiles()
            Dim destinationFile As String = Path.Combine(destinationDirectory.FullName, sourceFile.Name)
            ' CopyFile waits up to 5 seconds for each source file, so a slow or missing file
            ' delays the copy instead of failing at once.
            If Not File.CopyFile(sourceFile.FullName, destinationFile, overwrite) Then
                success = False
            End If
        Next

        For Each sourceSubDirectory In sourceDirectory.GetDirectories()
            CopyDirectory(sourceSubDirectory.FullName, Path.Combine(destinationDirectory.FullName, sourceSubDirectory.Name), overwrite)
        Next

        Return success

    End Function

    ''' <summary>
    ''' Renames or moves the folder in one step; Directory.Move fails when the destination already
    ''' exists or lies on another volume, and those cases give False.
    ''' </summary>
    Public Shared Function MoveDirectory(ByVal sourcePath As String, ByVal destinationPath As String) As Boolean
        If Not FolderExists(sourcePath) Then
            Return False
        End If

        Try
            Directory.Move(sourcePath, destinationPath)
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Identical path strings count as equal without touching the disk; otherwise both files must
    ''' exist, have the same length and match byte by byte. Lengths of 10 and 12 return False before
    ''' any byte is read.
    ''' </summary>
    Public Shared Function CompareFiles(ByVal file1 As String, ByVal file2 As String) As Boolean
        If file1 = file2 Then
            Return True
        End If

        If FileExists(file1) AndAlso FileExists(file2) Then
            ' Opening with read sharing lets another reader hold the files, but open errors are
            ' not caught and reach the caller.
            Using f1 As New FileStream(file1, FileMode.Open, FileAccess.Read, FileShare.Read)
                Using f2 As New FileStream(file2, FileMode.Open, FileAccess.Read, FileShare.Read)
                    If f1.Length <> f2.Length Then
                        Return False
                    End If


                    Dim byte1 As Integer
                    Dim byte2 As Integer
                    Do
                        byte1 = f1.ReadByte
                        byte2 = f2.ReadByte
                        If byte1 <> byte2 Then
                            Return False
                        End If
                    Loop While byte1 <> -1
                    Return True
                End Using
            End Using
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Waits up to 2.5 seconds (five 500 ms steps) for the file to become openable for read and
    ''' write. Each check also sleeps 100 ms inside FileIsAccessible, and nothing tells the caller
    ''' whether the wait succeeded.
    ''' </summary>
    Public Shared Sub WaitAccessibilityBeforeCheckIn(ByVal fileName As String)
        Dim waitingTime As Integer = 0
        Dim maxTimeWaiting As Integer = 2500
        Dim waitStep As Integer = 500
        While Not File.FileIsAccessible(fileName) AndAlso waitingTime < maxTimeWaiting
            Thread.Sleep(waitStep)
            waitingTime += waitStep
        End While

    End Sub

    ''' <summary>
    ''' Same polling as WaitAccessibilityBeforeCheckIn with a caller-given limit; maxWaitTime 1000
    ''' allows at most two sleeps. The caller must check accessibility again afterwards.
    ''' </summary>
    Public Shared Sub WaitFileAccessibility(fileName As String, maxWaitTime As Integer)
        Dim waitingTime As Integer = 0
        Dim waitStep As Integer = 500
        While Not File.FileIsAccessible(fileName) AndAlso waitingTime < maxWaitTime
            Thread.Sleep(waitStep)
            waitingTime += waitStep
        End While
    End Sub

    ''' <summary>
    ''' Polls FileIsAccessibleReadOnly, which only tests that the file exists, so this is in effect
    ''' a wait for existence bounded by maxWaitTime.
    ''' </summary>
    Public Shared Sub WaitReadOnlyAccessibility(fileName As String, maxWaitTime As Integer)
        Dim waitingTime As Integer = 0
        Dim waitStep As Integer = 500
        While Not File.FileIsAccessibleReadOnly(fileName) AndAlso waitingTime < maxWaitTime
            Thread.Sleep(waitStep)
            waitingTime += waitStep
        End While
    End Sub

    ''' <summary>
    ''' No stream is opened here; the result is True whenever the name is non-empty and the file
    ''' exists.
    ''' </summary>
    Public Shared Function FileIsAccessibleReadOnly(ByVal fileName As String) As Boolean
        Dim resulFileIsAccessible As Boolean = False
        If String.IsNullOrEmpty(fileName) Or Not FileExists(fileName) Then
            Return False
        Else
            resulFileIsAccessible = True
        End If

        Return resulFileIsAccessible
    End Function

    ''' <summary>
    ''' The file counts as accessible when it can be opened for read and write while sharing read
    ''' and write, so an exclusive lock held by another process or a read-only attribute gives
    ''' False.
    ''' </summary>
    Public Shared Function FileIsAccessible(ByVal fileName As String) As Boolean
        Dim stream As FileStream = Nothing
        Dim resultFileIsAccessible As Boolean = False

        If String.IsNullOrEmpty(fileName) Or Not FileExists(fileName) Then
            Return False
        End If

        Try

            stream = New FileStream(
                        fileName,
                        FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
            resultFileIsAccessible = True
        Catch ex As Exception
            resultFileIsAccessible = False
        Finally
            If stream IsNot Nothing Then
                ' The stream is closed at once because only the open itself is tested.
                stream.Close()
            End If
        End Try
        ' A short pause after every check, whatever the result, gives the OS time to release the
        ' handle just closed before the caller reopens the file.
        Thread.Sleep(100)

        Return resultFileIsAccessible
    End Function

    ''' <summary>
    ''' Deletes the file only when it exists, is larger than maxSize bytes and can be opened for
    ''' writing; a file exactly maxSize bytes long is kept. Delete errors are ignored, so the file
    ''' may still be there afterwards.
    ''' </summary>
    Public Shared Sub CheckSizeAndDeleteIfTooBig(ByVal fileName As String, ByVal maxSize As Long)
        Dim fileToCheck As New FileInfo(fileName)
        If fileToCheck.Exists AndAlso fileToCheck.Length > maxSize AndAlso FileIsAccessible(fileName) Then
            Try
                IO.File.Delete(fileName)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Appends the text exactly as given, with no newline or timestamp, and creates the file if it
    ''' is missing; errors reach the caller.
    ''' </summary>
    Public Shared Sub LogInfo(ByVal filePath As String, ByVal info As String)
        IO.File.AppendAllText(filePath, info)
    End Sub

    ''' <summary>
    ''' Picks the file's creation time or last-write time according to the user value of the given
    ''' setting, and keeps the current time for any other value.
    ''' </summary>
    Public Shared Function GetImportedFileDate(fullPath As String, setting As Fundamentals.Model.Setting.SettingEnum) As DateTime
        Dim importedFileDate As DateTime = DateTime.Now
        Dim settingImportedFileDate As Fundamentals.Model.Setting.DropDownValueNew = Settings.AllSettings(setting).Value


        If settingImportedFileDate.Value(Fundamentals.Model.Setting.TypeSetting.UserSetting) = 10039 Then
            importedFileDate = New FileInfo(fullPath).CreationTime
        ElseIf settingImportedFileDate.Value(Fundamentals.Model.Setting.TypeSetting.UserSetting) = 10047 Then
            importedFileDate = New FileInfo(fullPath).LastWriteTime
        End If

        ' Dates below the lowest SqlDateTime value are replaced with now so they can be stored. A
        ' missing file reports a creation or write time far below that limit, so it also falls
        ' back to now.
        If importedFileDate < CDate(SqlTypes.SqlDateTime.MinValue.Value) Then
            importedFileDate = DateTime.Now
        End If

        Return importedFileDate
    End Function

    ''' <summary>
    ''' Finds the current Windows user's profile through the SID in the ProfileList registry key,
    ''' locates the user's normal template, and copies it into the application user's home directory
    ''' under a new GUID name so that earlier copies are never overwritten. Returns the copied path,
    ''' or an empty string when any step finds nothing or throws.
    ''' </summary>
    Public Shared Function CopyNormalDotToHomeDirectory(provider As Fundamentals.Model.Provider) As String
        Dim copiedFileName As String
        Dim currentUser As User = CacheHelperFunctions.UserCache.UserCache_LoadById(provider, provider.UserId)
        Dim fileNameDOTX As String = "Normal.dotx"
        Dim fileNameDOTM As String = "Normal.dotm"
        If (currentUser IsNot Nothing) AndAlso (currentUser.UserId <> -1) Then
            Try
                Dim SID As String = WindowsIdentity.GetCurrent.User.Value
                Dim profilePath As Object = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList\" & SID)?.GetValue("ProfileImagePath")
                If profilePath IsNot Nothing Then
                    Dim appSettingsPath As String = Path.Combine(CType(profilePath, String), "Application Data\Microsoft")
                    Dim k1 As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office")
                    If k1 IsNot Nothing Then
                        Dim k2 As RegistryKey = k1.OpenSubKey("12.0")
                        If k2 IsNot Nothing Then
                            ' A missing Common subkey gives Nothing and the chained OpenSubKey
                            ' throws; the Catch below turns that into an empty result.
                            Dim k3 As RegistryKey = k2.OpenSubKey("Common").OpenSubKey("General")
                            If k3 IsNot Nothing Then
                                Dim registryValue As Object = k3.GetValue("UserTemplates")
                                If registryValue IsNot Nothing Then
                                    Dim pathUserTemplatesDir As String = CType(registryValue, String)
                                    If pathUserTemplatesDir IsNot Nothing Then
                                        ' A relative registry value is resolved under the
                                        ' profile's Application Data\Microsoft folder; an absolute
                                        ' value comes back unchanged from Path.Combine.
                                        pathUserTemplatesDir = Path.Combine(appSettingsPath, pathUserTemplatesDir)
                                    End If
                                    Dim pathNormalTemplate As String = Path.Combine(pathUserTemplatesDir, fileNameDOTX)
                                    ' The .dotx template is preferred, and the macro-enabled .dotm
                                    ' is used only when no .dotx exists in the same folder.
                                    If FileExists(pathNormalTemplate) Then
                                        copiedFileName = Path.Combine(currentUser.RealHomeDirectory, Guid.NewGuid.ToString + ".dotx")
                                        System.IO.File.Copy(pathNormalTemplate, copiedFileName)
                                        Return copiedFileName
                                    Else
                                        Dim pathNormalTemplateMacros As String = Path.Combine(pathUserTemplatesDir, fileNameDOTM)
                                        If FileExists(pathNormalTemplateMacros) Then
                                            copiedFileName = Path.Combine(currentUser.RealHomeDirectory, Guid.NewGuid.ToString + ".dotm")
                                            System.IO.File.Copy(pathNormalTemplateMacros, copiedFileName)
                                            Return copiedFileName
                                        End If
                                    End If
                                Else
                                    ' The Templates value is read only when UserTemplates is
                                    ' missing entirely; if UserTemplates exists but holds neither
                                    ' template file, this branch is not tried.
                                    registryValue = k3.GetValue("Templates")
                                    If registryValue IsNot Nothing Then
                                        Dim pathUserTemplatesDir As String = CType(registryValue, String)
                                        If pathUserTemplatesDir IsNot Nothing Then
                                            pathUserTemplatesDir = Path.Combine(appSettingsPath, pathUserTemplatesDir)
                                        End If
                                        Dim pathNormalTemplate As String = Path.Combine(pathUserTemplatesDir, fileNameDOTX)
                                        If FileExists(pathNormalTemplate) Then
                                            copiedFileName = Path.Combine(currentUser.RealHomeDirectory, Guid.NewGuid.ToString + ".dotx")
                                            System.IO.File.Copy(pathNormalTemplate, copiedFileName)
                                            Return copiedFileName
                                        Else
                                            Dim pathNormalTemplateMacros As String = Path.Combine(pathUserTemplatesDir, fileNameDOTM)
                                            If FileExists(pathNormalTemplateMacros) Then
                                                copiedFileName = Path.Combine(currentUser.RealHomeDirectory, Guid.NewGuid.ToString + ".dotm")
                                                System.IO.File.Copy(pathNormalTemplateMacros, copiedFileName)
                                                Return copiedFileName
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                Return ""
            End Try
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Reads the whole input into memory, encrypts it with TripleDES in ECB mode using the 16-byte
    ''' MD5 hash of the ASCII key, and writes the output in one step. Default PKCS7 padding rounds
    ''' up to the next 8-byte block: 13 bytes become 16, and exactly 16 become 24.
    ''' </summary>
    Public Shared Sub Encrypt(ByVal inputFileName As String, ByVal outputFileName As String, ByVal key As String)
        Dim inputBytes As Byte() = IO.File.ReadAllBytes(inputFileName)
        Dim tripleDes As New TripleDESCryptoServiceProvider()
        Dim hashProvider As New MD5CryptoServiceProvider()
        tripleDes.Key = hashProvider.ComputeHash(Encoding.ASCII.GetBytes(key.ToCharArray()))
        tripleDes.Mode = CipherMode.ECB
        Dim transform As ICryptoTransform = tripleDes.CreateEncryptor()
        Dim outputInfo As New FileInfo(outputFileName)
        Dim originalAttributes As FileAttributes
        ' An existing output file gets its attributes reset to Normal so that a read-only file can
        ' be overwritten; the old attributes are restored after the write.
        If outputInfo.Exists Then
            originalAttributes = outputInfo.Attributes
            outputInfo.Attributes = FileAttributes.Normal
            outputInfo.GetAccessControl()
        End If
        IO.File.WriteAllBytes(outputFileName, transform.TransformFinalBlock(inputBytes, 0, inputBytes.Length))
        ' FileInfo caches Exists from the first check, so this branch runs only for an output that
        ' existed before, which is the only case with attributes to restore.
        If outputInfo.Exists Then
            outputInfo.Attributes = originalAttributes
            outputInfo = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reverses Encrypt with the same key derivation and mode, so the same key string must be
    ''' passed. A wrong key or damaged input usually fails the padding check and throws a
    ''' CryptographicException before the output file is written.
    ''' </summary>
    Public Shared Sub Decrypt(ByVal inputFileName As String, ByVal outputFileName As String, ByVal key As String)
        Dim tripleDes As New TripleDESCryptoServiceProvider()
        Dim hashProvider As New MD5CryptoServiceProvider()
        ' Encrypt passes a char array and this passes the string; ASCII encoding gives the same
        ' bytes, so both derive the same key. Non-ASCII characters become "?" in both.
        tripleDes.Key = hashProvider.ComputeHash(Encoding.ASCII.GetBytes(key))
        tripleDes.Mode = CipherMode.ECB
        Dim transform As ICryptoTransform = tripleDes.CreateDecryptor()
        Dim inputBytes As Byte() = IO.File.ReadAllBytes(inputFileName)
        Dim outputInfo As New FileInfo(outputFileName)
        Dim originalAttributes As FileAttributes
        If outputInfo.Exists Then
            originalAttributes = outputInfo.Attributes
            outputInfo.Attributes = FileAttributes.Normal
            outputInfo.GetAccessControl()
        End If
        Dim outputBytes As Byte() = transform.TransformFinalBlock(inputBytes, 0, inputBytes.Length)
        IO.File.WriteAllBytes(outputFileName, outputBytes)
        If outputInfo.Exists Then
            outputInfo.Attributes = originalAttributes
            outputInfo = Nothing
        End If
    End Sub

    Private Shared Sub DebugShowEncryptDecryptInfo(encryptDecryptType As TypeEncryptDecrypt, inputFileName As String, outputFileName As String, key As String)
        Dim info As New StringBuilder
        info.AppendLine(String.Format("------- {0} -------", encryptDecryptType.ToString))
        info.AppendLine(String.Format("inputFileName: {0}", inputFileName))
        info.AppendLine(String.Format("outputFileName: {0}", outputFileName))
        info.AppendLine(String.Format("key: {0}", key))

    End Sub

    ''' <summary>
    ''' Creates the dictionary on first access, so callers never see Nothing.
    ''' </summary>
    Private Shared ReadOnly Property EncryptStatusFile As Dictionary(Of String, String)
        Get
            If _EncryptStatusFile Is Nothing Then
                _EncryptStatusFile = New Dictionary(Of String, String)
            End If
            Return _EncryptStatusFile
        End Get
    End Property

    ''' <summary>
    ''' Records the latest key per output file path; a repeated path replaces its older entry
    ''' instead of adding a duplicate.
    ''' </summary>
    Private Shared Sub DebugLogFileStatus(outputFileName As String, key As String)
        If EncryptStatusFile.ContainsKey(outputFileName) Then
            EncryptStatusFile(outputFileName) = key
        Else
            EncryptStatusFile.Add(outputFileName, key)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the marker file exists on the current user's desktop; a missing
    ''' desktop path or any error gives False, so debug-only code stays off by default.
    ''' </summary>
    Public Shared Function DebugCheckNeedExecDebugMethods() As Boolean
        Try
            Dim result As Boolean = False
            Dim pathDesktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            If String.IsNullOrEmpty(pathDesktop) OrElse Not Directory.Exists(pathDesktop) Then
                Return False

            End If
            If Not IO.File.Exists(Path.Combine(pathDesktop, "Ank_debug.config")) Then
                Return False
            End If
            result = True
            Return result

        Catch ex As Exception
            ' Void catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads both XML files and compares their setting elements by count and then by name
    ''' attribute, in document order. A setting with no name attribute, or an unreadable file,
    ''' throws inside the Try and is swallowed.
    ''' </summary>
    Public Shared Function CompareConfigFiles(file1 As String, file2 As String) As Boolean
        Try
            Dim xmlDoc1 As New XmlDocument
            xmlDoc1.Load(file1)

            Dim xmlDoc2 As New XmlDocument
            xmlDoc2.Load(file2)

            'Simply check for same number of values and same names
            Dim tagName As String = "setting"
            Dim sprList1 As XmlNodeList = xmlDoc1.GetElementsByTagName(tagName)
            Dim spList2 As XmlNodeList = xmlDoc2.GetElementsByTagName(tagName)
            If sprList1 IsNot Nothing AndAlso spList2 IsNot Nothing Then
                If sprList1.Count <> spList2.Count Then
                    Return False
                Else
                    For i = 0 To sprList1.Count - 1
                        If sprList1.Item(i).Attributes("name").Value <> spList2.Item(i).Attributes("name").Value Then
                            Return False
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            'Void catch
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Merges the setting elements of the source file into the destination: settings matched by
    ''' name get the source value and serializeAs attribute, and names missing from the destination
    ''' are appended. A missing destination is simply copied from the source; errors are rethrown.
    ''' </summary>
    Public Shared Sub MergeConfigFiles(ByVal sourceFile As String, ByVal destinationFile As String)
        Try
            If Not File.FileExists(sourceFile) Then
                Return
            End If

            If Not File.FileExists(destinationFile) Then
                File.CopyFile(sourceFile, destinationFile, True)
                Return
            End If

            Dim xmlDocDestination As New XmlDocument
            xmlDocDestination.Load(destinationFile)

            Dim xmlDocSource As New XmlDocument
            xmlDocSource.Load(sourceFile)

            'Bring the values more recent than destination one
            Dim tagName As String = "setting"
            Dim tupleNodeListDst As XmlNodeList = xmlDocDestination.GetElementsByTagName(tagName)
            ' New settings are appended under the parent of the first existing destination
            ' setting. A destination with no setting elements makes this lookup throw, and that
            ' exception is rethrown.
            Dim settingDstParent As XmlNode = tupleNodeListDst(0).ParentNode
            Dim tupleNodeListSrc As XmlNodeList = xmlDocSource.GetElementsByTagName(tagName)

            If tupleNodeListDst IsNot Nothing AndAlso settingDstParent IsNot Nothing AndAlso tupleNodeListSrc IsNot Nothing Then
                For i = 0 To tupleNodeListSrc.Count - 1

                    Dim currentSourceTupleName As String = tupleNodeListSrc(i).Attributes("name").Value
                    Dim bfindedElem As Boolean = False
                    ' The destination list is searched linearly by name for each source setting;
                    ' with duplicate names, only the first match is used.
                    For addedTuple = 0 To tupleNodeListDst.Count - 1
                        If tupleNodeListDst(addedTuple).Attributes("name").Value = currentSourceTupleName Then
                            bfindedElem = True
                            Exit For
                        End If
                    Next

                    If bfindedElem Then
                        Dim tupleElemDst As XmlElement = Nothing

                        ' find it in destination
                        For addedTuple = 0 To tupleNodeListDst.Count - 1
                            If tupleNodeListDst(addedTuple).Attributes("name").Value = currentSourceTupleName Then
                                tupleElemDst = CType(tupleNodeListDst(addedTuple), XmlElement)
                                Exit For
                            End If
                        Next

                        If tupleElemDst IsNot Nothing Then
                            ' copy serialize attribute
                            Dim tupleElemSrc As XmlElement = CType(tupleNodeListSrc(i), XmlElement)
                            Dim serializeAs As String = Nothing
                            Dim serializeAsAttr As XmlAttribute = tupleElemSrc.Attributes("serializeAs")
                            If serializeAsAttr IsNot Nothing Then
                                serializeAs = serializeAsAttr.Value
                            End If

                            ' compose value
                            Dim valueString As String = String.Empty
                            ' The source value comes from the child element named value, or from
                            ' the first child's text if there is none, or is empty.
                            Dim valueNode As XmlNode = tupleElemSrc.SelectSingleNode("value")
                            If valueNode IsNot Nothing Then
                                valueString = valueNode.InnerText
                            ElseIf tupleElemSrc.HasChildNodes Then
                                valueString = tupleElemSrc.FirstChild.InnerText
                            End If

                            Dim valueElem As XmlElement = CType(tupleElemDst.SelectSingleNode("value"), XmlElement)
                            If valueElem Is Nothing Then
                                ' A matched destination setting without a value child gets one, so
                                ' the copied text always has an element to live in.
                                valueElem = xmlDocDestination.CreateElement("value")
                                tupleElemDst.AppendChild(valueElem)
                            End If
                            valueElem.InnerText = valueString

                            ' copy attriribute after value operations to make sure about attribute copy
                            If Not String.IsNullOrEmpty(serializeAs) Then
                                tupleElemDst.SetAttribute("serializeAs", serializeAs)
                            End If
                        End If

                    Else
                        ' add element to destination
                        ' compose value string and serialize as
                        Dim valueString As String = String.Empty
                        ' A new setting defaults to serializeAs "String" when the source has no
                        ' such attribute; for an update, the destination attribute is changed only
                        ' when the source gives a non-empty one.
                        Dim serializeAs As String = "String"
                        If tupleNodeListSrc(i).HasChildNodes Then
                            valueString = tupleNodeListSrc(i).ChildNodes(0).InnerText
                            Dim serializeAsAttr As XmlAttribute = tupleNodeListSrc(i).Attributes("serializeAs")
                            If serializeAsAttr IsNot Nothing Then
                                serializeAs = serializeAsAttr.Value
                            End If
                        End If

                        ' create tuple and fill it by created values 
                        Dim tupleElemDst As XmlElement = xmlDocDestination.CreateElement(tagName)
                        tupleElemDst.SetAttribute("name", currentSourceTupleName)
                        tupleElemDst.SetAttribute("serializeAs", serializeAs)
                        If Not tupleElemDst.HasChildNodes Then
                            Dim tupleValue As XmlElement = xmlDocDestination.CreateElement("value")
                            tupleElemDst.AppendChild(tupleValue)
                        End If
                        ' The new element starts empty, so the value element just added is always
                        ' its first child.
                        tupleElemDst.ChildNodes(0).InnerText = valueString
                        settingDstParent.AppendChild(tupleElemDst)
                    End If
                Next
            End If

            ' The destination is written only after every source setting has been processed, so a
            ' failure part-way leaves the file on disk unchanged.
            xmlDocDestination.Save(destinationFile)

        Catch ex As Exception

            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Copies the baseAddress attribute of the first baseAddresses/add node in the source to the
    ''' matching node in the destination. It updates the attribute, adds it, or appends a new add
    ''' node; a missing destination file is copied whole from the source.
    ''' </summary>
    Public Shared Sub MergeBaseAddresses(ByVal sourceFile As String, ByVal destinationFile As String)
        Try
            If Not File.FileExists(sourceFile) Then
                Return
            End If

            If Not File.FileExists(destinationFile) Then
                File.CopyFile(sourceFile, destinationFile, True)
                Return
            End If

            ' Load the XML documents
            Dim xmlDocDestination As New XmlDocument
            xmlDocDestination.Load(destinationFile)

            Dim xmlDocSource As New XmlDocument
            xmlDocSource.Load(sourceFile)

            ' Find the <add> node with baseAddress in both source and destination
            Dim sourceAddNode As XmlNode = xmlDocSource.SelectSingleNode("//baseAddresses/add")
            Dim destinationAddNode As XmlNode = xmlDocDestination.SelectSingleNode("//baseAddresses/add")

            ' Nothing to merge if the source has no <add> node
            If sourceAddNode Is Nothing Then
                Return
            End If

            ' If the <add> node is present in both files, update the baseAddress attribute in the destination with the source value
            Dim sourceBaseAddress As String = sourceAddNode.Attributes("baseAddress").Value

            If destinationAddNode IsNot Nothing Then
                Dim destinationAttribute As XmlAttribute = destinationAddNode.Attributes("baseAddress")
                If destinationAttribute IsNot Nothing Then
                    destinationAttribute.Value = sourceBaseAddress
                Else
                    CType(destinationAddNode, XmlElement).SetAttribute("baseAddress", sourceBaseAddress)
                End If
            Else
                ' If the <add> node does not exist in the destination, add it with the baseAddress attribute from the source
                Dim baseAddressesNode As XmlNode = xmlDocDestination.SelectSingleNode("//baseAddresses")
                If baseAddressesNode Is Nothing Then
                    ' With no baseAddresses element in the destination, the method returns without
                    ' saving, so the destination stays unchanged.
                    Return
                End If

                Dim newAddNode As XmlElement = xmlDocDestination.CreateElement("add")
                newAddNode.SetAttribute("baseAddress", sourceBaseAddress)
                baseAddressesNode.AppendChild(newAddNode)
            End If

            ' Save the modified destination XML file
            xmlDocDestination.Save(destinationFile)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Makes a placeholder file named after the extension in tempFolder and extracts its icon as a
    ''' Bitmap. Every failure returns Nothing and sets a distinct prefix code plus a feedBack text,
    ''' so callers can tell which step failed.
    ''' </summary>
    Public Shared Function GetImageByExtension(ByVal extension As String, ByVal tempFolder As String, ByVal is16x16 As Boolean, ByRef feedBack As String, ByRef prefixException As String) As Bitmap
        ' get icon for file
        Try
            ' Static locals keep their values across all calls in the process; count counts calls
            ' and countSuccess counts placeholder files created.
            Static count As Integer = 0
            Static countSuccess As Integer = 0
            count += 1
            If String.IsNullOrEmpty(tempFolder) Then
                prefixException = "1209500 200"
                feedBack = "tempFolder is null"
                Return Nothing
            End If
            If (Not Functions.File.CheckExistsOrCreateFolder(tempFolder)) Then
                prefixException = "1209500 201"
                feedBack = $"Directory {tempFolder} is not exists"
                Return Nothing
            End If
            Dim tmpExtension As String = String.Empty
            If Not String.IsNullOrEmpty(extension) Then
                tmpExtension = extension.Trim
                tmpExtension = tmpExtension.Trim("."c)
            End If
            If String.IsNullOrEmpty(tmpExtension) Then
                tmpExtension = File.NOEXTENSION.Trim("."c)
            End If
            ' The trimmed name and the raw extension are joined: ".pdf" gives "pdf.pdf", and a
            ' blank or null extension gives the NOEXTENSION name without a dot.
            Dim fileNameIcon As String = tmpExtension + extension
            Dim fileIconName As String = Path.Combine(tempFolder, fileNameIcon)
            If Not IO.File.Exists(fileIconName) Then
                Try
                    ' The placeholder needs some content only so that it exists on disk; an
                    ' existing file of the same name is reused and never rewritten.
                    IO.File.AppendAllText(fileIconName, "test")
                    countSuccess += 1
                Catch ex As Exception
                    prefixException = "1209500 202"
                    feedBack = ex.ToString
                    Return Nothing
                End Try

            End If
            If Not IO.File.Exists(fileIconName) Then
                prefixException = "1209500 203"
                feedBack = $"File {fileIconName} is not exists"
                Return Nothing
            End If
            ' Is16x16 is passed through to the icon extractor to choose the small icon size.
            Dim imageToReturn As Bitmap = ImageHelperFunctions.IconFromFile.GetIcon(fileIconName, is16x16)
            If imageToReturn Is Nothing Then
                prefixException = "1209500 204"
                feedBack = $"Result of extract icon from {fileIconName} with is16x16 {is16x16.ToString} is nothing"
                Return Nothing
            End If
            Return imageToReturn
        Catch ex As Exception
            prefixException = "1209500 210"
            feedBack = ex.ToString
        End Try
        Return Nothing
    End Function

    ''' ----------------------------------------------------------------
    ''' <summary>
    ''' Count number of pages in pdf file.
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <returns>number of pages or -1 if error</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------
    <Obsolete("Looks like this method is obsolete", True)>
    Public Shared Function GetNumberOfPages(ByVal fileName As String) As Integer
        ' Marked obsolete as an error, so any call fails to compile; Nothing for an Integer
        ' returns 0.
        Return Nothing

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Counts number of pages in PDF file
    ''' </summary>
    ''' <param name="fileStream">Memory stream of file</param>
    ''' <returns>0 if error or file not pdf format, or number of pages</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    <Obsolete("Looks like this method is obsolete", True)>
    Public Shared Function GetNumberOfPagesFromPdfFile(ByVal fileStream As MemoryStream) As Integer
        ' Marked obsolete as an error like GetNumberOfPages, so it cannot be called; the body
        ' returns 0.
        Return Nothing

    End Function

End Class
