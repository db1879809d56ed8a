' Static helpers for the file system. They check whether files exist and poll for them, save,
' copy, move and delete files and folders, clean folders recursively, edit file ACLs, convert file
' contents to and from Base64, encrypt with TripleDES, hash with MD5, merge XML config settings
' and map cloud document URLs to local synced paths. Most public methods catch exceptions and
' report failure as False, an empty string, Nothing, zero or a ByRef error string, so callers must
' check results rather than catch. Higher-level operations are built on FileExists,
' FileIsAccessible, DeleteFile and FolderExists. The waits poll with Thread.Sleep and block the
' calling thread.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Reflection
Imports System.Configuration
Imports Gartania.StringHelperFunctions
Imports Gartania.CacheHelperFunctions
Imports System.Security.AccessControl
Imports System.IO.Compression
Imports GartaNia.Fundamentals
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Security.Principal
Imports System.Xml
Imports System.Runtime.InteropServices

Public Class File
	''' <summary>
	''' Age threshold for DeleteFilesInFolder. A file is removed only when its last write time plus
	''' this many days is earlier than now, so with 7 a file written 8 days ago goes and one written
	''' 6 days ago stays.
	''' </summary>
	Public Const OldFilesAgeInDays As Integer = 7
	Public Const DIVIDER_FOLDER_NAME_SIZE As String = "::"
	Private Const NEED_WRITE_LOG As Boolean = True

#Region "FileExists"


	''' <summary>
	''' Polls up to 100 times with 500 ms pauses, so it blocks for at most about 50 seconds, and
	''' returns True as soon as the file appears. Null or empty names give False without waiting,
	''' and so does any exception, such as the one an invalid path raises in the FileInfo
	''' constructor.
	''' </summary>
	Public Shared Function WaitFileExists(ByVal fileName As String) As Boolean
		If String.IsNullOrEmpty(fileName) = True Then
			Return False
		End If
		Try
			Dim timeIterations As Integer = 100
			Dim timeInterval As Integer = 500
			Dim timer As Integer = 0
			While timer < timeIterations
				If New FileInfo(fileName).Exists = True Then
					Return True
				Else
					timer += 1
					Thread.Sleep(timeInterval)
				End If
			End While
			Return False
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Goes through FileInfo so that malformed paths, which make the constructor throw, come back
	''' as False instead of an exception. A directory path also gives False, because FileInfo.Exists
	''' is true only for files.
	''' </summary>
	Public Shared Function FileExists(ByVal fileName As String) As Boolean
		If String.IsNullOrEmpty(fileName) = True Then
			Return False
		End If
		Try
			If New FileInfo(fileName).Exists = True Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Return False
		End Try
	End Function
#End Region


#Region "Log"
	''' <summary>
	''' Appends only when Log.txt already exists next to the executing assembly, so creating or
	''' removing that file switches logging on or off; this method never creates it. Every failure
	''' is swallowed so logging cannot break the caller.
	''' </summary>
	Private Shared Sub LogToTextFile(ByVal text As String)
		Try
			Dim filePath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "Log.txt")
			If System.IO.File.Exists(filePath) Then
				System.IO.File.AppendAllText(filePath, System.DateTime.Now.ToShortDateString & " " & System.DateTime.Now.ToLongTimeString & " : " & text & vbNewLine)
			End If
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Single entry point for the diagnostics written by SetPermissions; it forwards to the
	''' text-file logger.
	''' </summary>
	Private Shared Sub Log(ByVal text As String)

		LogToTextFile(text)

	End Sub
#End Region

#Region "AccessRights"
	''' <summary>
	''' Single-account form: it wraps the account in a one-element array and forwards to the list
	''' overload. errorMessage ends up empty on success and holds the collected exception texts
	''' otherwise.
	''' </summary>
	Public Shared Sub SetPermissions(ByVal filePath As String, ByVal userAccount As String, ByVal rights As FileSystemRights, ByVal accessControlType As AccessControlType, ByVal dropInheritance As Boolean, ByRef errorMessage As String)
		Dim tmpErrorMessageAccount As String = String.Empty

		SetPermissions(filePath, New String() {userAccount}, rights, accessControlType, dropInheritance, tmpErrorMessageAccount)

		If Not String.IsNullOrEmpty(tmpErrorMessageAccount) Then
			errorMessage = tmpErrorMessageAccount
		Else
			errorMessage = String.Empty
		End If
	End Sub

	''' <summary>
	''' Reads the file's ACL once, then for each account translates the name to a SID, adds an allow
	''' or deny rule and writes the whole ACL back. Accounts processed before a failing one
	''' therefore stay applied. A per-account failure, such as an unknown account name failing
	''' translation, is recorded and the loop moves on, while a failure reading the ACL skips every
	''' account.
	''' </summary>
	Public Shared Sub SetPermissions(ByVal filePath As String, ByVal userAccountList() As String, ByVal rights As FileSystemRights, ByVal accessControlType As AccessControlType, ByVal dropInheritance As Boolean, ByRef errorMessage As String)
		Dim errorMessageList As New StringBuilder()
		Dim logMessage As New StringBuilder()
		logMessage.AppendLine(String.Concat("SetPermissions: ", filePath))
		logMessage.AppendLine(String.Concat("Rights: ", rights.ToString()))
		logMessage.AppendLine(String.Concat("AccessControlType: ", accessControlType.ToString()))
		logMessage.AppendLine(String.Concat("DropInheritance: ", dropInheritance.ToString()))
		Try
			Dim fileInfo As New FileInfo(filePath)
			Dim fileSecurity As New FileSecurity()
			fileSecurity = fileInfo.GetAccessControl()
			' SetAccessRuleProtection(True, False) stops inheritance from the parent and discards
			' the inherited rules instead of copying them. After the save, only the explicit rules
			' plus those added below remain.
			If dropInheritance <> False Then
				fileSecurity.SetAccessRuleProtection(True, False)
			End If
			Try
				For Each userAccount As String In userAccountList
					Dim oIdentity As IdentityReference
					Try
						logMessage.AppendLine(String.Concat("Account: ", userAccount))
						oIdentity = New NTAccount(userAccount).Translate(GetType(SecurityIdentifier))
						fileSecurity.AddAccessRule(New FileSystemAccessRule(oIdentity, rights, accessControlType))
						' Saved inside the loop so each account's rule is persisted on its own.
						' The same fileSecurity object keeps accumulating rules, so each later
						' save also carries the earlier ones.
						fileInfo.SetAccessControl(fileSecurity)
					Catch ex As Exception
						logMessage.AppendLine(String.Concat("Error: ", ex.ToString()))
						errorMessageList.AppendLine(ex.ToString())
					End Try
				Next
			Catch ex As Exception
				logMessage.AppendLine(String.Concat("Error2: ", ex.ToString()))
				errorMessageList.AppendLine(ex.ToString())
			End Try
		Catch ex As Exception
			logMessage.AppendLine(String.Concat("Error3: ", ex.ToString()))
			errorMessageList.AppendLine(ex.ToString())
		Finally
			' Runs even when an exception escapes the inner handlers, so errorMessage is always
			' assigned: every exception text joined by new lines, or empty when nothing failed.
			' The log is written once per call.
			errorMessage = errorMessageList.ToString()
			Log(String.Concat("SetPermissions log: ", logMessage.ToString()))
			Log(String.Concat("SetPermissions error: ", errorMessage))
		End Try

	End Sub

	''' <summary>
	''' Removes the rule matching account, rights and control type, then saves the ACL. Unlike
	''' SetPermissions nothing is caught here, so an unknown account, a missing file or missing
	''' rights reach the caller as exceptions.
	''' </summary>
	Public Shared Sub RevokePermissions(ByVal filePath As String, ByVal revokeFromAccount As String, ByVal rights As FileSystemRights, ByVal accessControlType As AccessControlType)
		Dim fileInfo As New FileInfo(filePath)
		Dim fileSecurity As New FileSecurity()
		Dim oIdentity As IdentityReference
		oIdentity = New NTAccount(revokeFromAccount).Translate(GetType(SecurityIdentifier))
		fileSecurity = fileInfo.GetAccessControl()
		fileSecurity.RemoveAccessRule(New FileSystemAccessRule(oIdentity, rights, accessControlType))
		fileInfo.SetAccessControl(fileSecurity)
	End Sub

#End Region

	''' <summary>
	''' Waits in 500 ms steps until the file exists or the elapsed time reaches
	''' waitTimeForLockedFiles milliseconds, then checks once more. With 1200 it sleeps at 0, 500
	''' and 1000 and stops at 1500, so it can overshoot the limit by up to one step; zero or a
	''' negative value skips waiting.
	''' </summary>
	Public Shared Function CheckWaitFileExists(ByVal filePath As String, ByVal waitTimeForLockedFiles As Integer) As Boolean
		Dim timer As Integer = 0
		Dim timeInterval As Integer = 500
		Do While Not FileExists(filePath) AndAlso timer < waitTimeForLockedFiles
			Thread.Sleep(timeInterval)
			timer += timeInterval
		Loop

		Return FileExists(filePath)
	End Function

#Region "Create file"
	''' <summary>Save file on disk. Create all necessary folders.</summary>
	''' <param name="byteData">Data to save</param>
	''' <param name="pathTosave">Full path (with file name)</param>
	''' <returns>Full path (with file name) if you save file, Empty string if not</returns>
	''' <remarks></remarks>
	Public Shared Function SaveFile(ByVal byteData As [Byte](), ByVal pathTosave As String, Optional ByVal [readOnly] As Boolean = False) As String
		If byteData Is Nothing Then
			Return String.Empty
		End If
		If String.IsNullOrEmpty(pathTosave) Then
			Return String.Empty
		End If

		' Creates any missing parent folders first. If that fails, the FileStream below throws and
		' the method returns an empty string.
		Dim folder As String = Path.GetDirectoryName(pathTosave)
		Dim isOk As Boolean = File.CheckExistsOrCreateFolder(folder)

		' An existing target is deleted first. DeleteFile also clears the read-only attribute, so
		' a file saved earlier with readOnly=True can be replaced; FileMode.Create alone fails on
		' a read-only file.
		If File.FileExists(pathTosave) Then
			Dim errMess As String = ""
			File.DeleteFile(pathTosave, errMess)
		End If

		Try
			Using fs As New FileStream(pathTosave, FileMode.Create)
				fs.Write(byteData, 0, byteData.Length)
				fs.Close()
			End Using

			' The read-only flag is set only after the data is fully written and the stream
			' closed.
			If [readOnly] Then
				Dim fInfo As New FileInfo(pathTosave)
				fInfo.IsReadOnly = True
			End If

		Catch ex As Exception
			Return String.Empty
		End Try

		Return pathTosave

	End Function

	''' <summary>
	''' Loads the whole file into one byte array and builds the full Base64 string from it. Any
	''' failure gives an empty string, including a missing file: StreamFile returns Nothing and
	''' Convert.ToBase64String throws on it.
	''' </summary>
	<Obsolete("This function is obsolete. It causes OutOfMemoryException on large files. Use function with GetFileContentAsBase64StringV2", False)>
	Public Shared Function GetFileContentAsBase64String(ByVal filename As String) As String
		Dim fileContent As String = String.Empty
		Try
			fileContent = Convert.ToBase64String(StreamFile(filename))
		Catch
		End Try
		Return fileContent
	End Function

	''' <summary>
	''' Reads the whole file into inBuffer, encodes it with ToBase64Transform into a memory stream
	''' and reads that back as text. ToBase64Transform turns 3 input bytes into 4 characters. Unlike
	''' the obsolete version, exceptions such as a missing file are not caught here.
	''' </summary>
	Public Shared Function GetFileContentAsBase64StringV2(fileName As String) As String

		Using inStream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
			Dim outStream As New MemoryStream()
			Dim tbase64 As ToBase64Transform = New ToBase64Transform()
			Dim outBuffer = New [Byte](tbase64.OutputBlockSize - 1) {}
			' Sized from the file length. CInt throws OverflowException for files of 2 GB or more,
			' and a zero-length file gives an empty array because a VB upper bound of -1 means no
			' elements.
			Dim inBuffer = New [Byte](CInt(inStream.Length - 1)) {}
			Dim ilen As Integer

			inStream.Read(inBuffer, 0, inBuffer.Length)

			If Not tbase64.CanTransformMultipleBlocks Then
				Dim inOffset As Integer = 0
				Dim inCount = tbase64.InputBlockSize

				' The offset advances by InputBlockSize per pass and OutputBlockSize characters
				' are written each time; TransformFinalBlock then encodes the last 1 to 3 bytes
				' with padding. For a 7-byte file the passes cover offsets 0 and 3, and the final
				' 1-byte block ends in '==', giving 12 characters. An empty file gives an empty
				' string.
				Do While inBuffer.Length - inOffset > inCount
					tbase64.TransformBlock(inBuffer, inOffset, inBuffer.Length - inOffset, outBuffer, 0)
					inOffset += tbase64.InputBlockSize
					outStream.Write(outBuffer, 0, tbase64.OutputBlockSize)
				Loop

				outBuffer = tbase64.TransformFinalBlock(inBuffer, inOffset, inBuffer.Length - inOffset)
				outStream.Write(outBuffer, 0, outBuffer.Length)
			End If

			tbase64.Clear()
			inStream.Close()

			' Rewinds the memory stream so the reader starts at the first encoded character.
			' Base64 output is ASCII, so the reader's default UTF-8 decoding returns it unchanged.
			outStream.Position = 0
			Dim reader = New StreamReader(outStream)
			Dim resultString As String = reader.ReadToEnd()

			reader.Close()
			outStream.Close()

			Return resultString
		End Using

	End Function

	''' <summary>
	''' Writes the string into a memory stream, decodes it through a CryptoStream that wraps
	''' FromBase64Transform, and copies the decoded bytes into a second memory stream.
	''' FromBase64Transform's default mode ignores whitespace, so line-broken Base64 also decodes.
	''' Invalid characters make the copy throw, and this method does not catch that.
	''' </summary>
	Public Shared Function ConvertFromBase64String(ByVal inputString As String) As Byte()

		Dim result As Byte()

		Dim stream = File.GenerateStreamFromString(inputString) ' convert base64 string to stream 
		Using stream
			' convert stream from base64 to binary 
			' create crypto stream using (converts from base 64) 
			Dim cs As CryptoStream = New CryptoStream(stream, New FromBase64Transform(), CryptoStreamMode.Read)
			' create a stream for the result (binary) data 
			Using ms2 = New MemoryStream()
				' copy from crypto stream  (binary) to result binary stream 
				File.CopyStream(cs, ms2)
				' ToArray still works on a closed MemoryStream, so the result can be read after
				' Close.
				ms2.Close()

				result = ms2.ToArray()
			End Using

			GC.Collect()
		End Using

		Return result

	End Function

	''' <summary>
	''' Reads the whole file in one call into an array sized from its length. It returns Nothing for
	''' a missing or unreadable file instead of throwing, so its caller must handle Nothing.
	''' </summary>
	Private Shared Function StreamFile(ByVal filename As String) As Byte()
		Try
			Using fs As FileStream = New FileStream(filename, FileMode.Open, FileAccess.Read)
				Dim b(CInt(fs.Length - 1)) As Byte
				fs.Read(b, 0, CInt(fs.Length))
				fs.Close()
				Return b
			End Using
		Catch
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Copies until Read returns 0, the end-of-stream signal. Only the count actually read is
	''' written each time, so a short final read adds no stale bytes. The buffer holds 81921 bytes
	''' because a VB array bound is the last index, not the length.
	''' </summary>
	Private Shared Sub CopyStream(ByVal input As Stream, ByVal output As Stream)

		Dim buffer As Byte() = New Byte(81920) {}

		Dim len As Integer

		Do

			len = input.Read(buffer, 0, buffer.Length)

			If len > 0 Then

				output.Write(buffer, 0, len)

			End If

		Loop While len > 0

	End Sub

	Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
		target = value
		Return value
	End Function

	''' <summary>
	''' The writer is flushed but not disposed, since disposing it would also close the returned
	''' stream. Position is reset to 0 so the reader starts at the first byte. StreamWriter's
	''' default UTF-8 encoding writes no byte-order mark.
	''' </summary>
	Private Shared Function GenerateStreamFromString(ByVal s As String) As MemoryStream
		Dim stream = New MemoryStream()
		Dim writer = New StreamWriter(stream)
		writer.Write(s)
		writer.Flush()
		stream.Position = 0
		Return stream
	End Function


#End Region

#Region "Move, Copy, Delete file"
	''' <summary>
	''' Move file. If there is already file with destination name - overwrite it.
	''' </summary>
	''' <param name="sourceFileName"></param>
	''' <param name="destFileName"></param>
	''' <param name="errorString"></param>
	''' <returns>true - file moved successfully.</returns>
	''' <remarks></remarks>
	Public Shared Function MoveFile(ByVal sourceFileName As String, ByVal destFileName As String, ByRef errorString As String) As Boolean

		errorString = String.Empty

		' Polls for the source up to 20 more times with 300 ms pauses, about 6 seconds at most, in
		' case the file is still appearing. The pause is skipped on the pass that finds it.
		Dim IsExists As Boolean = FileExists(sourceFileName)
		Dim timeIterations As Integer = 20
		Dim timer As Integer = 0

		While IsExists = False AndAlso timer < timeIterations
			IsExists = FileExists(sourceFileName)
			timer += 1
			If IsExists = False Then
				Thread.Sleep(300)
			End If
		End While

		If IsExists = False Then
			errorString = String.Format("Unable to move file '{0}' - it does not exist", sourceFileName)
			Return False
		End If

		Try
			' Clears an existing target first because File.Move fails when the destination exists.
			' DeleteFile resets errorString and returns False quietly when there is nothing to
			' delete. If the delete itself fails, Move then throws and its message replaces the
			' delete message.
			DeleteFile(destFileName, errorString)
			System.IO.File.Move(sourceFileName, destFileName)
		Catch ex As Exception
			errorString = ex.Message
			Return False
		End Try

		Return True
	End Function

	''' <summary>
	''' Waits up to 5 seconds for the source to appear. With overwrite False, an existing
	''' destination is left untouched and the method still returns True, so True means the
	''' destination is in place, not that a copy happened.
	''' </summary>
	Public Shared Function CopyFile(ByVal sourceFileName As String, ByVal destFileName As String, ByVal overwrite As Boolean) As Boolean
		If CheckWaitFileExists(sourceFileName, 5000) = False Then
			Return False
		End If
		Try
			If overwrite = True Then
				System.IO.File.Copy(sourceFileName, destFileName, True)
			Else
				If FileExists(destFileName) = False Then
					System.IO.File.Copy(sourceFileName, destFileName, False)
				End If
			End If
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function

	''' <summary>
	''' Tests the Hidden bit of the attribute flags. Missing files and bad paths make GetAttributes
	''' throw, which is reported as not hidden.
	''' </summary>
	Public Shared Function FileIsHidden(ByVal fileName As String) As Boolean
		If String.IsNullOrEmpty(fileName) = True Then
			Return False
		End If
		Try
			Return (((System.IO.File.GetAttributes(fileName)) And (FileAttributes.Hidden)) > 0)
		Catch
		End Try
		Return False
	End Function

	''' <summary>Delete one separate file from the server.</summary>
	''' <param name="fileName">Full path (with file name)</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function DeleteFile(ByVal fileName As String, ByRef errorString As String) As Boolean
		' A missing file returns False with an empty errorString. Callers that look only at
		' errorString, such as DeleteFilesInFolder, therefore treat it as no error.
		errorString = String.Empty
		If FileExists(fileName) = False Then
			Return False
		End If

		Try
			' Resets attributes to Normal first so read-only, hidden or system files can be
			' removed. A failure here is ignored and left for Delete to report.
			System.IO.File.SetAttributes(fileName, FileAttributes.Normal)
		Catch
		End Try

		Try
			System.IO.File.Delete(fileName)
		Catch ex As Exception
			errorString = ex.Message
			Return False
		End Try
		Return True
	End Function

#End Region

#Region "Create, manage and delete folder"

	''' <summary>
	''' Check if dir exists
	''' </summary>
	''' <param name="folderName">Folder Name</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function FolderExists(ByVal folderName As String) As Boolean
		' Any path that DirectoryInfo rejects, null included, gives False instead of an exception.
		Try
			If New DirectoryInfo(folderName).Exists = True Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Directory.Delete without the recursive flag removes only an empty folder. A folder with
	''' content raises an IOException whose message is returned in errorString, and a missing folder
	''' returns False with an empty errorString.
	''' </summary>
	Public Shared Function DeleteFolder(ByVal folderName As String, ByRef errorString As String) As Boolean
		errorString = String.Empty
		If FolderExists(folderName) = False Then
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
	''' Returns the extension with its leading dot, e.g. '.pdf' for 'a.b.pdf'. Null input or
	''' characters that Path rejects give an empty string instead of Nothing or an exception.
	''' </summary>
	Public Shared Function GetExtension(ByVal fileName As String) As String
		Dim result As String = Nothing
		Try
			result = Path.GetExtension(fileName)
		Catch
		End Try
		If result Is Nothing Then
			result = String.Empty
		End If
		Return result
	End Function

	''' <summary>
	''' True only when the folder holds at least one file and every non-hidden file passes
	''' ExtensionHelper.IsDocumentImage. An empty folder gives False, while a folder holding only
	''' hidden files gives True because all of them are skipped. Subfolders are not examined.
	''' </summary>
	Public Shared Function IsImageFolder(ByVal directoryPath As String) As Boolean
		If String.IsNullOrEmpty(directoryPath) = True Then
			Return False
		End If
		If FolderExists(directoryPath) = False Then
			Return False
		End If

		Try
			Dim fileArr As String() = Directory.GetFiles(directoryPath)
			If fileArr IsNot Nothing AndAlso fileArr.Count > 0 Then
				For Each oneFile As String In fileArr
					If FileIsHidden(oneFile) Then
						Continue For
					End If
					If ExtensionHelper.IsDocumentImage(oneFile) = False Then
						Return False
					End If
				Next
				Return True
			End If
		Catch
		End Try

		Return False
	End Function

	''' <summary>
	''' Same rules as IsImageFolder, with ExtensionHelper.IsDocumentEmail as the test.
	''' </summary>
	Public Shared Function IsEmailFolder(ByVal directoryPath As String) As Boolean
		If String.IsNullOrEmpty(directoryPath) = True Then
			Return False
		End If
		If FolderExists(directoryPath) = False Then
			Return False
		End If

		Try
			Dim fileArr As String() = Directory.GetFiles(directoryPath)
			If fileArr IsNot Nothing AndAlso fileArr.Count > 0 Then
				For Each oneFile As String In fileArr
					If FileIsHidden(oneFile) Then
						Continue For
					End If
					If ExtensionHelper.IsDocumentEmail(oneFile) = False Then
						Return False
					End If
				Next
				Return True
			End If
		Catch
		End Try

		Return False
	End Function

	''' <summary>
	''' Returns Nothing, not an empty array, for an empty path, a missing folder or an access error,
	''' while an existing empty folder gives an empty array. Only files directly inside the folder
	''' are listed.
	''' </summary>
	Public Shared Function GetFilesOfDirectory(ByVal directoryPath As String) As String()
		If String.IsNullOrEmpty(directoryPath) = True Then
			Return Nothing
		End If
		Try
			If Directory.Exists(directoryPath) = False Then
				Return Nothing
			End If
			Return Directory.GetFiles(directoryPath)
		Catch ex As Exception
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Same contract as GetFilesOfDirectory, listing only the immediate subfolders.
	''' </summary>
	Public Shared Function GetSubDirectoriesOfDirectory(ByVal directoryPath As String) As String()
		If String.IsNullOrEmpty(directoryPath) = True Then
			Return Nothing
		End If
		Try
			If Directory.Exists(directoryPath) = False Then
				Return Nothing
			End If

			Return Directory.GetDirectories(directoryPath)
		Catch ex As Exception
		End Try
		Return Nothing
	End Function

	''' <summary>Get size of directory in bytes</summary>
	''' <param name="directoryPath">Full path to folder</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetDirectorySize(ByVal directoryPath As String) As Long
		' Sums the lengths of all files in the folder and every subfolder. If any subfolder cannot
		' be read, GetFiles throws and the whole result becomes 0, the same value as for an empty
		' or missing folder.
		If String.IsNullOrEmpty(directoryPath) = True OrElse Directory.Exists(directoryPath) = False Then
			Return 0
		End If
		Dim directorySize As Long = 0
		Try
			Dim di As DirectoryInfo = New DirectoryInfo(directoryPath)
			Dim aryFi As FileInfo() = di.GetFiles("*.*", SearchOption.AllDirectories)
			Dim fi As FileInfo
			For Each fi In aryFi
				directorySize += fi.Length
			Next
		Catch ex As Exception
			Return 0
		End Try
		Return directorySize
	End Function

	''' <summary>Get size of file in bytes</summary>
	''' <param name="filePath">Full path and file name.</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetFileSize(ByVal filePath As String) As Long
		' A result of 0 covers a missing or unreadable file as well as a file that is really
		' empty.
		If String.IsNullOrEmpty(filePath) = True OrElse System.IO.File.Exists(filePath) = False Then
			Return 0
		End If
		Dim fileSize As Long = 0
		Try
			Dim fi As New FileInfo(filePath)

			If fi IsNot Nothing Then
				fileSize = fi.Length
			End If

		Catch ex As Exception
			Return 0
		End Try
		Return fileSize
	End Function


	''' <summary>
	''' True only when there are no files and no subfolders at all, hidden ones included. A missing
	''' folder makes GetFiles throw, so it reports False rather than empty.
	''' </summary>
	Public Shared Function FolderIsEmpty(ByVal folderName As String) As Boolean
		Try
			Dim dir As New System.IO.DirectoryInfo(folderName)

			Dim aryFi As System.IO.FileInfo() = dir.GetFiles()
			Dim aryDi As System.IO.DirectoryInfo() = dir.GetDirectories()

			If (aryFi Is Nothing OrElse aryFi.Length = 0) AndAlso (aryDi Is Nothing OrElse aryDi.Length = 0) Then
				Return True
			End If
			Return False
		Catch e As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Works bottom-up. Children are cleaned first, so a parent whose only content was empty
	''' subfolders becomes empty and is removed in the same call. True means only that this folder
	''' was found empty and a delete was attempted; the children's results are ignored.
	''' </summary>
	Public Shared Function DeleteEmptyFolders(ByVal folderName As String) As Boolean
		Dim result As Boolean = False
		Try
			Dim dir As New DirectoryInfo(folderName)
			Dim subDirs = dir.GetDirectories()
			If subDirs IsNot Nothing AndAlso subDirs.Length > 0 Then
				For Each subDir In subDirs
					DeleteEmptyFolders(subDir.FullName)
				Next
			End If

			If FolderIsEmpty(folderName) Then
				DeleteFolder(folderName, "")
				result = True
			End If
		Catch e As Exception
			result = False
		End Try

		Return result
	End Function

	''' <summary>Method clear folder and than delete it if deleteFolder=true.</summary>
	''' <param name="folderName">Folder full path</param>
	''' <param name="deleteFolder">If true - method will also delete folder</param>
	''' <remarks></remarks>
	Public Shared Sub ClearDeleteFolder(ByVal folderName As String, ByVal deleteFolder As Boolean)
		' CleanFolder with interval 0 removes every file created before now, then each subfolder
		' is cleared and deleted recursively, and finally this folder is deleted if asked. Folder
		' deletion is non-recursive, so it works only if everything inside was removed; failures
		' stay silent.
		If FolderExists(folderName) Then
			File.CleanFolder(folderName, 0)
			Dim deleteFolderList() As String = Directory.GetDirectories(folderName)
			For Each oneFolderName In deleteFolderList
				ClearDeleteFolder(oneFolderName, True)
			Next
			If deleteFolder Then
				Dim errMess As String = ""
				File.DeleteFolder(folderName, errMess)
			End If
		End If
	End Sub

	''' <param name="folderName"></param>
	''' <param name="exclusionFilesPathes">If some file in this array - don't delete.</param>
	''' <param name="errorMessage">Error messages.</param>
	Public Shared Sub DeleteFilesInFolder(ByVal folderName As String, Optional ByVal exclusionFilesPathes() As String = Nothing, Optional ByRef errorMessage As String = "")
		' Recursively removes files older than OldFilesAgeInDays from this folder and all
		' subfolders but keeps every folder. Exclusions match full paths case-insensitively
		' through ToLower, so 'C:\A\x.txt' in the list protects 'c:\a\X.TXT'. Delete failures are
		' gathered one per line, and subfolder messages follow the folder's own.
		errorMessage = String.Empty

		If String.IsNullOrEmpty(folderName) = True Then
			Return
		End If

		Dim dir As New DirectoryInfo(folderName)
		If dir.Exists = False Then
			Return
		End If

		'if there are files in folder - delete ones older then week old.
		Dim dirFiles As FileInfo() = dir.GetFiles()

		For Each dirFile As FileInfo In dirFiles
			If exclusionFilesPathes IsNot Nothing AndAlso exclusionFilesPathes.Any(Function(x) x.ToLower = dirFile.FullName.ToLower) Then
				Continue For
			End If
			' Age is judged by last write time here, whereas CleanFolder uses creation time.
			If dirFile.LastWriteTime.AddDays(OldFilesAgeInDays) < DateTime.Now Then
				Dim errMessage As String = String.Empty
				File.DeleteFile(dirFile.FullName, errMessage)
				If String.IsNullOrEmpty(errMessage) = False Then
					errorMessage &= errMessage & vbNewLine
				End If
			End If
		Next

		For Each dirs As DirectoryInfo In dir.GetDirectories()
			Dim subFolderErrorMessage As String = String.Empty
			DeleteFilesInFolder(dirs.FullName, exclusionFilesPathes, subFolderErrorMessage)
			errorMessage &= subFolderErrorMessage
		Next

	End Sub

	''' <summary>
	''' CreateDirectory builds every missing parent, so 'C:\a\b\c' works even when only 'C:\'
	''' exists. The final FolderExists confirms the folder is really there before True is returned.
	''' </summary>
	Public Shared Function CheckExistsOrCreateFolder(ByVal folderPath As String) As Boolean

		If String.IsNullOrEmpty(folderPath) = True Then
			Return False
		End If

		' Determine whether the directory exists.
		If (FolderExists(folderPath) = True) Then
			Return True
		Else
			Try
				Directory.CreateDirectory(folderPath)
			Catch ex As Exception
				Return False
			End Try
			Return FolderExists(folderPath)
		End If
	End Function

	''' <summary>Clear old files in folder. </summary>
	''' <param name="timeInterval">In seconds: file older then set time will be deleted.</param>
	''' <remarks></remarks>
	Public Shared Sub CleanFolder(ByVal folderName As String, ByVal timeInterval As Integer)
		' Deletes files directly in the folder whose creation time lies more than timeInterval
		' seconds in the past; subfolders are untouched. With 3600, a file created 2 hours ago is
		' removed and one created 10 minutes ago stays, and with 0 practically every existing file
		' qualifies. Errors, including a missing folder, are swallowed.
		Try
			Dim dir As New DirectoryInfo(folderName)
			Dim dirFiles As FileInfo() = dir.GetFiles()
			If dirFiles IsNot Nothing AndAlso dirFiles.Length > 0 Then
				For Each dirFile As FileInfo In dirFiles
					If dirFile.CreationTime < DateTime.Now.AddSeconds(-timeInterval) Then
						DeleteFile(dirFile.FullName, "")
					End If
				Next
			End If
		Catch e As Exception
		End Try
	End Sub

	''' <summary>Clear and delete old files and folders</summary>
	''' <param name="folderName"></param>
	''' <remarks></remarks>
	Public Shared Sub CleanFolder(ByVal folderName As String)
		' Empties the folder completely but keeps the folder itself. Every file is deleted
		' regardless of age, and each subfolder is cleared and removed through ClearDeleteFolder.
		Try
			Dim dir As New DirectoryInfo(folderName)
			Dim dirFiles As FileInfo() = dir.GetFiles()
			If dirFiles IsNot Nothing AndAlso dirFiles.Length > 0 Then
				For Each dirFile As FileInfo In dirFiles
					DeleteFile(dirFile.FullName, "")
				Next
			End If

			Dim deleteFolderList() As String = Directory.GetDirectories(folderName)
			If deleteFolderList IsNot Nothing AndAlso deleteFolderList.Length > 0 Then
				For Each oneFolderName As String In deleteFolderList
					ClearDeleteFolder(oneFolderName, True)
				Next
			End If
		Catch e As Exception
		End Try
	End Sub

	''' <summary>
	''' Recursively copies files and subfolders. Each file goes through CopyFile, so each missing
	''' source can cost up to 5 seconds of waiting, and with overwrite False existing targets are
	''' kept without counting as a failure. One failed file or subfolder sets the result to False,
	''' but the rest is still copied. An error creating the destination folder is not caught.
	''' </summary>
	Public Shared Function CopyDirectory(ByVal sourcePath As String, ByVal destinationPath As String, ByVal overwrite As Boolean) As Boolean
		If Not FolderExists(sourcePath) Then
			Return False
		End If

		If Not FolderExists(destinationPath) Then
			Directory.CreateDirectory(destinationPath)
		End If

		Dim result As Boolean = True
		Dim dir As DirectoryInfo = New DirectoryInfo(sourcePath)
		Dim newDir As DirectoryInfo = New DirectoryInfo(destinationPath)

		For Each fileInfo In dir.GetFiles()
			Dim newPath = Path.Combine(newDir.FullName, fileInfo.Name)
			If Not CopyFile(fileInfo.FullName, newPath, overwrite) Then
				result = False
			End If
		Next

		For Each directoryInfo In dir.GetDirectories()
			If Not CopyDirectory(directoryInfo.FullName, Path.Combine(newDir.FullName, directoryInfo.Name), overwrite) Then
				result = False
			End If
		Next

		Return result
	End Function

	''' <summary>
	''' Directory.Move fails when the destination already exists or lies on another volume; both
	''' cases come back as False.
	''' </summary>
	Public Shared Function MoveDirectory(ByVal sourcePath As String, ByVal destinationPath As String) As Boolean
		If Not FolderExists(sourcePath) Then
			Return False
		End If
		Try
			Directory.Move(sourcePath, destinationPath)
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

#End Region

#Region "Third party methods"

	''' <summary>
	''' Paths that are equal as strings count as the same file and return True without touching the
	''' disk. If either file is missing the result is False. Different lengths end the comparison
	''' early; otherwise bytes are compared one at a time until a mismatch or the end.
	''' </summary>
	Public Shared Function CompareFiles(ByVal file1 As String, ByVal file2 As String) As Boolean
		If file1 <> file2 Then
			' Determine if the same file was referenced two times.
			If FileExists(file1) AndAlso FileExists(file2) Then
				' Check the file sizes.
				Using fs1 As FileStream = New FileStream(file1, FileMode.Open, FileAccess.Read, FileShare.Read)
					Using fs2 As FileStream = New FileStream(file2, FileMode.Open, FileAccess.Read, FileShare.Read)
						If fs1.Length <> fs2.Length Then
							' Return false to indicate files are different
							Return False
						Else
							' Read and compare a byte from each file until 
							' either a
							' non-matching set of bytes is found or until 
							' the end of
							' file1 is reached.
							Dim file1byte As Integer
							Dim file2byte As Integer
							' The lengths are equal here, so both streams return -1 on the same
							' read, and that value ends the loop with True.
							Do
								' Read one byte from each file.
								file1byte = fs1.ReadByte()
								file2byte = fs2.ReadByte()
								If (file1byte <> file2byte) Then
									' Return false to indicate files are different
									Return False
								End If
								' Compare the byte read from file1 to the byte 
								' read from file2
							Loop While (file1byte <> -1)
							' Return true to indicate files are the same

							Return True
						End If
					End Using
				End Using
			Else
				Return False
			End If
		End If

		Return True
	End Function


#End Region


	''' <summary>
	''' Fixed budget: polls FileIsAccessible every 500 ms for up to 2500 ms and returns without
	''' saying whether access was gained. Each FileIsAccessible call adds 100 ms of its own, so the
	''' worst case is about 3.1 seconds: six checks plus five pauses.
	''' </summary>
	Public Shared Sub WaitAccessibilityBeforeCheckIn(ByVal fileName As String)
		Dim timer As Integer = 0
		Dim timeInterval As Integer = 2500
		Dim timeStep As Integer = 500

		While Not FileIsAccessible(fileName) AndAlso timer < timeInterval
			Thread.Sleep(timeStep)
			timer += timeStep
		End While
	End Sub

	''' <summary>
	''' Same polling with a caller-chosen limit in milliseconds. Nothing is returned, so the caller
	''' must test accessibility again afterwards.
	''' </summary>
	Public Shared Sub WaitFileAccessibility(ByVal fileName As String, ByVal maxWaitTime As Integer)
		Dim timer As Integer = 0
		Dim timeInterval As Integer = 500

		While Not FileIsAccessible(fileName) AndAlso timer < maxWaitTime
			Thread.Sleep(timeInterval)
			timer += timeInterval
		End While
	End Sub


	''' <summary>
	''' Polls FileIsAccessibleReadOnly, which only checks existence, so in effect this waits for the
	''' file to appear.
	''' </summary>
	Public Shared Sub WaitReadOnlyAccessibility(ByVal fileName As String, ByVal maxWaitTime As Integer)
		Dim timer As Integer = 0
		Dim timeInterval As Integer = 500

		While Not FileIsAccessibleReadOnly(fileName) AndAlso timer < maxWaitTime
			Thread.Sleep(timeInterval)
			timer += timeInterval
		End While
	End Sub

	''' <summary>
	''' Does not open the file: the result is True exactly when the name is non-empty and FileExists
	''' finds the file.
	''' </summary>
	Public Shared Function FileIsAccessibleReadOnly(ByVal fileName As String) As Boolean
		Dim result As Boolean = False
		If String.IsNullOrEmpty(fileName) Or Not FileExists(fileName) Then
			result = False
		Else
			result = True
		End If

		Return result
	End Function

	''' <summary>
	''' Tries to open the file for reading and writing while letting others read and write. This
	''' fails when another process holds the file with a stricter share mode, when the caller lacks
	''' write permission, or when the file is read-only. The handle is closed at once, and every
	''' call that reaches the open attempt then sleeps 100 ms.
	''' </summary>
	Public Shared Function FileIsAccessible(ByVal fileName As String) As Boolean
		Dim result As Boolean = False
		Dim stream As FileStream = Nothing

		If String.IsNullOrEmpty(fileName) Or Not FileExists(fileName) Then
			result = False
		Else
			Try
				stream = New FileStream(fileName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
				result = True
			Catch ex As Exception
				result = False
			Finally
				If stream IsNot Nothing Then
					stream.Close()
				End If
			End Try
			Thread.Sleep(100)
		End If

		Return result
	End Function

	''' <summary>
	''' Deletes only when the file exists, is strictly larger than maxSize bytes and can be opened
	''' for read and write. With maxSize 1048576, a file of exactly 1 MiB stays. A failed delete is
	''' left for a later call.
	''' </summary>
	Public Shared Sub CheckSizeAndDeleteIfTooBig(ByVal fileName As String, ByVal maxSize As Long)
		Dim checkedFile As New FileInfo(fileName)
		If checkedFile.Exists AndAlso checkedFile.Length > maxSize AndAlso FileIsAccessible(fileName) Then
			Try
				System.IO.File.Delete(fileName)
			Catch
				' Can't delete. Wait for the next loop
			End Try

		End If
	End Sub

	''' <summary>
	''' Appends the text exactly as given, with no timestamp or line break, creating the file if
	''' needed; exceptions reach the caller.
	''' </summary>
	Public Shared Sub LogInfo(ByVal filePath As String, ByVal info As String)
		System.IO.File.AppendAllText(filePath, info)
	End Sub

	''' <summary>
	''' Reads the user-level value of the given drop-down setting. One value picks the file's
	''' creation time, another its last write time, and any other value keeps the current time.
	''' Times below SqlDateTime.MinValue are replaced by now so the result fits the SQL datetime
	''' range. A missing file yields FileInfo's placeholder time, which lies below that minimum.
	''' </summary>
	Public Shared Function GetImportedFileDate(ByVal fullPath As String, ByVal setting As Model.Setting.SettingEnum) As DateTime
		Dim result As DateTime = DateTime.Now

		Dim dropDown As Model.Setting.DropDownValueNew = Model.Settings.AllSettings(setting).Value
		If CInt(dropDown.Value(Model.Setting.TypeSetting.UserSetting)) = 10039 Then
			result = (New FileInfo(fullPath)).CreationTime
		ElseIf CInt(dropDown.Value(Model.Setting.TypeSetting.UserSetting)) = 10047 Then
			result = (New FileInfo(fullPath)).LastWriteTime
		End If

		If result < Data.SqlTypes.SqlDateTime.MinValue.Value Then
			result = DateTime.Now
		End If

		Return result
	End Function

	''' <summary>Copy normal.dot(x,m) into user's home directory.</summary>
	''' <param name="provider">Current provider.</param>
	''' <returns>If dot file copied successfully - return it's name. Else - return empty string.</returns>
	''' <remarks></remarks>
	Public Shared Function CopyNormalDotToHomeDirectory(ByVal provider As Model.Provider) As String
		' Only for a user that is found and whose id is not -1. The profile folder comes from the
		' ProfileList entry for the current Windows identity's SID. The templates subfolder comes
		' from the Office Common\General key, where UserTemplates is preferred and Templates is
		' read only when it is absent. In that folder .dotx wins over .dotm. Any missing key,
		' value or file, or any exception, gives an empty string.
		Dim user As Model.Users.User = UserCache.UserCache_LoadById(provider, provider.UserId)
		Dim dotxFileName As String = "Normal.dotx"
		Dim dotmFileName As String = "Normal.dotm"

		If user IsNot Nothing AndAlso user.UserId <> -1 Then
			Try
				Dim strSID As String = WindowsIdentity.GetCurrent().User.Value
				Dim userProfileFolder As String

				Dim objProfileImagePath As Object
				Using regkey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList\" & strSID)
					If regkey Is Nothing Then
						Return ""
					End If
					objProfileImagePath = regkey.GetValue("ProfileImagePath")
				End Using

				If objProfileImagePath IsNot Nothing Then
					userProfileFolder = Path.Combine(DirectCast(objProfileImagePath, String), "Application Data\Microsoft")
					Using kRegistry As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office")
						If kRegistry IsNot Nothing Then
							Using kRegOffice As RegistryKey = kRegistry.OpenSubKey("12.0")
								If kRegOffice IsNot Nothing Then
									Using kRegOfficeCommonGeneral As RegistryKey = kRegOffice.OpenSubKey("Common\General")
										If kRegOfficeCommonGeneral IsNot Nothing Then
											Dim folderPathNorm As Object = kRegOfficeCommonGeneral.GetValue("UserTemplates")
											If folderPathNorm IsNot Nothing Then
												Dim userTemplatesFolder As String = DirectCast(folderPathNorm, String)
												' If the registry value is already an absolute path,
												' Path.Combine returns it unchanged, ignoring the
												' profile folder.
												userTemplatesFolder = Path.Combine(userProfileFolder, userTemplatesFolder)

												Dim pathTosave As String = Path.Combine(userTemplatesFolder, dotxFileName)
												If GartaNia.Fundamentals.Functions.File.FileExists(pathTosave) Then
													' The copy gets a new GUID name in the user's
													' RealHomeDirectory, so IO.File.Copy without
													' overwrite never meets an existing target; the new
													' path is returned.
													Dim newPathTosave As String = Path.Combine(user.RealHomeDirectory, Guid.NewGuid.ToString + ".dotx")
													IO.File.Copy(pathTosave, newPathTosave)
													Return newPathTosave
												Else
													pathTosave = Path.Combine(userTemplatesFolder, dotmFileName)
													If GartaNia.Fundamentals.Functions.File.FileExists(pathTosave) Then
														Dim newPathTosave As String = Path.Combine(user.RealHomeDirectory, Guid.NewGuid.ToString + ".dotm")
														IO.File.Copy(pathTosave, newPathTosave)
														Return newPathTosave
													End If
												End If
											Else
												folderPathNorm = kRegOfficeCommonGeneral.GetValue("Templates")
												If folderPathNorm IsNot Nothing Then
													Dim userTemplatesFolder As String = DirectCast(folderPathNorm, String)
													userTemplatesFolder = Path.Combine(userProfileFolder, userTemplatesFolder)

													Dim pathTosave As String = Path.Combine(userTemplatesFolder, dotxFileName)
													If GartaNia.Fundamentals.Functions.File.FileExists(pathTosave) Then
														Dim newPathTosave As String = Path.Combine(user.RealHomeDirectory, Guid.NewGuid.ToString + ".dotx")
														IO.File.Copy(pathTosave, newPathTosave)
														Return newPathTosave
													Else
														pathTosave = Path.Combine(userTemplatesFolder, dotmFileName)
														If GartaNia.Fundamentals.Functions.File.FileExists(pathTosave) Then
															Dim newPathTosave As String = Path.Combine(user.RealHomeDirectory, Guid.NewGuid.ToString + ".dotm")
															IO.File.Copy(pathTosave, newPathTosave)
															Return newPathTosave
														End If
													End If
												End If
											End If
										End If
									End Using
								End If
							End Using
						End If
					End Using
				End If
			Catch ex As Exception
				Return ""
			End Try
		End If


		Return ""
	End Function

	''' <summary>
	''' Reads the whole input into memory and encrypts it in one TransformFinalBlock call: TripleDES
	''' in ECB mode, with the 16-byte MD5 hash of the key's ASCII bytes as the key. The default
	''' PKCS7 padding adds 1 to 8 bytes, so a 20-byte file becomes 24 bytes and a 16-byte file also
	''' becomes 24. If the output already exists, its attributes are saved and cleared so
	''' WriteAllBytes can overwrite a hidden or read-only file.
	''' </summary>
	Public Shared Sub Encrypt(ByVal inputFileName As String, ByVal outputFileName As String, ByVal key As String)
		Dim fileBytes As Byte() = System.IO.File.ReadAllBytes(inputFileName)
		Dim objTripleCrypto As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider
		Dim objMPC As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
		objTripleCrypto.Key = objMPC.ComputeHash(System.Text.Encoding.ASCII.GetBytes(key.ToCharArray()))
		objTripleCrypto.Mode = System.Security.Cryptography.CipherMode.ECB
		Dim objTransformer As ICryptoTransform = objTripleCrypto.CreateEncryptor()

		Dim encryptedFile As FileInfo = New FileInfo(outputFileName)
		Dim defs As FileAttributes
		If encryptedFile.Exists Then
			' Save the file attributes.
			defs = encryptedFile.Attributes
			' Make the file visible.
			encryptedFile.Attributes = FileAttributes.Normal

			Dim fs As FileSystemSecurity = encryptedFile.GetAccessControl()

		End If
		' Encryption and writing happen between clearing and restoring the attributes. If either
		' throws, the cleared attributes are not put back.
		Dim encryptedBytes As Byte() = objTransformer.TransformFinalBlock(fileBytes, 0, fileBytes.Length)
		System.IO.File.WriteAllBytes(outputFileName, encryptedBytes)

		If encryptedFile.Exists Then
			' Restore the file attributes.
			encryptedFile.Attributes = defs
			encryptedFile = Nothing
		End If
	End Sub

	''' <summary>
	''' Mirror of Encrypt with the same key derivation and mode, so it reverses only output made by
	''' Encrypt with the same key string. TransformFinalBlock throws a CryptographicException for
	''' input whose length is not a multiple of the 8-byte block, or whose padding does not check
	''' out, and the output is then not written.
	''' </summary>
	Public Shared Sub Decrypt(ByVal inputFileName As String, ByVal outputFileName As String, ByVal key As String)
		Dim objTripleCrypto As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider
		Dim objMPC As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
		' GetBytes(key) gives the same bytes as GetBytes(key.ToCharArray()) in Encrypt, so both
		' sides derive the same key.
		objTripleCrypto.Key = objMPC.ComputeHash(System.Text.Encoding.ASCII.GetBytes(key))
		objTripleCrypto.Mode = System.Security.Cryptography.CipherMode.ECB
		Dim objTransformer As ICryptoTransform = objTripleCrypto.CreateDecryptor()
		Dim encryptedBytes As Byte() = System.IO.File.ReadAllBytes(inputFileName)

		Dim decryptedFile As FileInfo = New FileInfo(outputFileName)
		Dim defs As FileAttributes
		If decryptedFile.Exists Then
			' Save the file attributes.
			defs = decryptedFile.Attributes
			' Make the file visible.
			decryptedFile.Attributes = FileAttributes.Normal

			Dim fs As FileSystemSecurity = decryptedFile.GetAccessControl()

		End If
		Dim decryptedBytes As Byte() = objTransformer.TransformFinalBlock(encryptedBytes, 0, encryptedBytes.Length)
		System.IO.File.WriteAllBytes(outputFileName, decryptedBytes)

		If decryptedFile.Exists Then
			' Restore the file attributes.
			decryptedFile.Attributes = defs
			decryptedFile = Nothing
		End If

	End Sub

	Private Enum TypeEncryptDecrypt
		Encrypt
		Decrypt
	End Enum

	Private Shared Sub DebugShowEncryptDecryptInfo(ByVal typeEncryptDecrypt As TypeEncryptDecrypt, ByVal inputFileName As String, ByVal outputFileName As String, ByVal key As String)
		Dim stringBuilder As New StringBuilder
		stringBuilder.AppendLine(String.Format("------- {0} -------", typeEncryptDecrypt.ToString))
		stringBuilder.AppendLine(String.Format("inputFileName: {0}", inputFileName))
		stringBuilder.AppendLine(String.Format("outputFileName: {0}", outputFileName))
		stringBuilder.AppendLine(String.Format("key: {0}", key))
	End Sub

	Private Shared _EncryptStatusFile As Dictionary(Of String, String)
	Private Shared ReadOnly Property EncryptStatusFile As Dictionary(Of String, String)
		Get
			If _EncryptStatusFile Is Nothing Then
				_EncryptStatusFile = New Dictionary(Of String, String)()
			End If
			Return _EncryptStatusFile
		End Get
	End Property

	Private Shared Sub DebugLogFileStatus(ByVal outputFileName As String, ByVal key As String)
		If (EncryptStatusFile.ContainsKey(outputFileName)) Then
			EncryptStatusFile(outputFileName) = key
		Else
			EncryptStatusFile.Add(outputFileName, key)
		End If
	End Sub

	''' <summary>
	''' Debug features are switched on by a marker file on the current user's desktop. Its contents
	''' are never read, and any error counts as off.
	''' </summary>
	Public Shared Function DebugCheckNeedExecDebugMethods() As Boolean

		Dim result As Boolean = False

		Try
			Dim debugFileName As String = "Ank_debug.config"

			Dim desktopPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
			If String.IsNullOrEmpty(desktopPath) Then
				Return False
			End If
			If Not Directory.Exists(desktopPath) Then
				Return False
			End If

			Dim pathToFile As String = Path.Combine(desktopPath, debugFileName)
			If Not System.IO.File.Exists(pathToFile) Then
				Return False
			End If
			result = True

			Return result
		Catch ex As Exception
			Return False
		End Try

	End Function

	''' <summary>
	''' Two XML files match when they have the same number of 'setting' elements and their name
	''' attributes agree position by position. Values and other attributes are ignored, and
	''' reordered settings count as different: A [x, y] against B [y, x] gives False. Load errors,
	''' or a setting without a name attribute (its .Value access throws), also give False.
	''' </summary>
	Public Shared Function CompareConfigFiles(ByVal file1 As String, ByVal file2 As String) As Boolean

		Try
			Dim xmlFileA As New XmlDocument()
			xmlFileA.Load(file1)

			Dim xmlFileB As New XmlDocument()
			xmlFileB.Load(file2)

			Dim trgElementName As String = "setting"

			Dim xmlDocA = xmlFileA.GetElementsByTagName(trgElementName)
			Dim xmlDocB = xmlFileB.GetElementsByTagName(trgElementName)

			'If there is no element, probably, smth wrong with an existing file
			If xmlDocA Is Nothing OrElse xmlDocB Is Nothing Then
				Return False
			End If

			'Check if names of elements(attr name of nodes) are equal 
			'element means node at the same index in collection1 and collection2
			'i means counter in collection
			If xmlDocA.Count <> xmlDocB.Count Then
				Return False
			End If

			For i As Integer = 0 To xmlDocA.Count - 1

				'setting name="ankey" serializeAs="String"
				Dim attrA = xmlDocA(i).Attributes("name").Value
				Dim attrB = xmlDocB(i).Attributes("name").Value
				'Compare only names of attributes
				If attrA <> attrB Then
					Return False
				End If
			Next i

			Return True
		Catch ex As Exception
		End Try

		Return False
	End Function

	''' <summary>Merge config files of two different versions</summary>
	''' <param name="mainFile">Main config file</param>
	''' <param name="sourceFile">Source config file</param>
	''' <param name="destinationFile">New config file</param>
	''' <remarks>If new version of config file was modified, the recent changes must be reproduced in a newly created file.</remarks>
	Public Shared Sub MergeConfigFiles(ByVal mainFile As String, ByVal sourceFile As String, ByVal destinationFile As String)

		'U can't open file that is already opened 
		'so first you have to delete file in case of error
		If FileExists(destinationFile) Then
			' An existing destination is removed first so the copy below writes a fresh file;
			' DeleteFile's error text is not kept.
			DeleteFile(destinationFile, "")
		End If

		'already checked in upper function but better make a check for deleting
		If Not FileExists(sourceFile) Then
			' With no source file, nothing is produced and the destination deleted above stays
			' gone. With no main file, the source is copied as it is.
			Return
		ElseIf Not FileExists(mainFile) Then
			' There are no settings to merge. Copy source file to destination and exit
			CopyFile(sourceFile, destinationFile, True)
			Return
		End If

		'create new config file from main config
		CopyFile(mainFile, destinationFile, True)

		' The destination starts as a copy of mainFile, and sourceFile only adds settings whose
		' name is missing there, so for a shared name the main value wins. Example: main {a, b}
		' and source {b, c} give {a, b, c}, with b taken from main. Each added setting copies the
		' source's first child text and its serializeAs attribute, defaulting to 'String'.
		Dim xmlDestinationFile As New XmlDocument()
		xmlDestinationFile.Load(destinationFile)

		Dim xmlFileSource As New XmlDocument()
		xmlFileSource.Load(sourceFile)

		Dim trgElementName As String = "setting"
		Dim trgNodes As XmlNodeList = xmlDestinationFile.GetElementsByTagName(trgElementName)
		' Precondition: the destination must already contain at least one setting element, because
		' new settings are appended under that element's parent.
		Dim trgRootNode As XmlNode = DirectCast(trgNodes(0).ParentNode, XmlNode)

		Dim sourceNodes As XmlNodeList = xmlFileSource.GetElementsByTagName(trgElementName)

		If trgNodes Is Nothing OrElse trgRootNode Is Nothing OrElse sourceNodes Is Nothing Then
			Return
		End If

		For i As Integer = 0 To sourceNodes.Count - 1
			Dim trgName As String = sourceNodes(i).Attributes("name").Value
			Dim hasSame As Boolean = False

			'Check if trg file contains elements with same name 
			For j As Integer = 0 To trgNodes.Count - 1
				' GetElementsByTagName returns a live list, so settings appended in earlier passes
				' are also found here. A name repeated in the source is therefore added only once.
				If trgNodes(j).Attributes("name").Value = trgName Then
					hasSame = True
					Exit For
				End If
			Next j

			If Not hasSame Then
				'Get content of such node if has else be empty
				Dim trgValue As String = String.Empty
				Dim trgSerialize As String = "String"
				If sourceNodes(i).HasChildNodes Then
					trgValue = sourceNodes(i).ChildNodes(0).InnerText

					Dim trgAttr As XmlAttribute = sourceNodes(i).Attributes("serializeAs")
					If trgAttr IsNot Nothing Then
						trgSerialize = trgAttr.Value
					End If
				End If

				Dim newElement As XmlElement = xmlDestinationFile.CreateElement(trgElementName)
				newElement.SetAttribute("name", trgName)
				newElement.SetAttribute("serializeAs", trgSerialize)

				' A freshly created element has no children, so one 'value' child is always added
				' here, and it receives the copied text.
				If Not newElement.HasChildNodes Then
					Dim childElement As XmlElement = xmlDestinationFile.CreateElement("value")
					newElement.AppendChild(childElement)
				End If
				newElement.ChildNodes(0).InnerText = trgValue

				trgRootNode.AppendChild(newElement)
			End If
		Next i

		xmlDestinationFile.Save(destinationFile)
	End Sub

	''' <summary>
	''' Streams the file through MD5 without loading it whole. The result is 32 lowercase hex
	''' characters: BitConverter's 'AB-0C-...' becomes 'ab0c...'.
	''' </summary>
	Public Shared Function GetMD5(fileName As String) As String
		Using md5Hasher = MD5.Create()
			Using stream As FileStream = System.IO.File.OpenRead(fileName)
				Return BitConverter.ToString(md5Hasher.ComputeHash(stream)).Replace("-", "").ToLower()
			End Using
		End Using
	End Function

	''' <summary>
	''' Same hash as GetMD5, returned as the raw 16 bytes.
	''' </summary>
	Public Shared Function GetMD5ByteArray(fileName As String) As Byte()
		Using md5Hasher = MD5.Create()
			Using stream = System.IO.File.OpenRead(fileName)
				Return md5Hasher.ComputeHash(stream)
			End Using
		End Using
	End Function

#Region "One Drive"
	''' <summary>
	''' Checks three per-user registry locations in a fixed order and returns the first UserFolder
	''' value that names an existing folder, or Nothing when none does. A value that is not a string
	''' is treated as absent through TryCast.
	''' </summary>
	Public Shared Function GetOneDriveLocalPath() As String
		Dim localPath As String

		Dim regKeyLocalPath As String = TryCast(Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\SkyDrive", "UserFolder", Nothing), String)
		If (regKeyLocalPath IsNot Nothing) AndAlso Directory.Exists(regKeyLocalPath) Then
			localPath = regKeyLocalPath
		Else
			regKeyLocalPath = TryCast(Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\SkyDrive", "UserFolder", Nothing), String)
			If (regKeyLocalPath IsNot Nothing) AndAlso Directory.Exists(regKeyLocalPath) Then
				localPath = regKeyLocalPath
			Else
				regKeyLocalPath = TryCast(Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\OneDrive", "UserFolder", Nothing), String)
				If (regKeyLocalPath IsNot Nothing) AndAlso Directory.Exists(regKeyLocalPath) Then
					localPath = regKeyLocalPath
				Else
					localPath = Nothing
				End If
			End If
		End If

		Return localPath
	End Function

	''' <summary>
	''' Marked obsolete as an error, so calls to it do not compile. It strips the live.net prefix,
	''' keeps everything from the first remaining slash, unescapes it, turns '/' into '\' and
	''' appends the result to the synced root. Example: '.../abc/Docs/My%20File' gives '\Docs\My
	''' File'. Paths without that host come back unchanged.
	''' </summary>
	<Obsolete("Please use GetDocumentFullLocalPathIfOneDrive", True)>
	Public Shared Function GetOneDriveLocalPath(ByVal pathToCheckIfLocal As String) As String

		Dim result As String

		Dim oneDriveClientPath As String = pathToCheckIfLocal
		oneDriveClientPath = oneDriveClientPath.Replace("https://d.docs.live.net/", "")
		'we've replaced replicated Url,
		'hence at this stage we've recieved the doc's folder pathway

		If oneDriveClientPath.Contains("/") = True Then
			oneDriveClientPath = oneDriveClientPath.Substring(oneDriveClientPath.IndexOf("/"))
			oneDriveClientPath = Uri.UnescapeDataString(oneDriveClientPath)
			oneDriveClientPath = oneDriveClientPath.Replace("/", "\")
		Else
			oneDriveClientPath = String.Empty
		End If

		If pathToCheckIfLocal.Contains("https://d.docs.live.net") = True Then
			If String.IsNullOrEmpty(oneDriveClientPath) = True Then
				result = GetOneDriveLocalPath()
			Else
				result = GetOneDriveLocalPath() & oneDriveClientPath
			End If
		Else
			result = pathToCheckIfLocal
		End If

		Return result

	End Function

	''' <summary>
	''' Local paths are joined with the name; a bare drive like 'D:' gets a backslash first, because
	''' Path.Combine("D:", "x") yields the drive-relative 'D:x'. For cloud URLs it tries the
	''' OneDriveCommercial, OneDriveConsumer and OneDrive user environment values in turn and
	''' returns the first candidate file that exists, otherwise Nothing. oneDrivePathUsed reports
	''' which branch ran.
	''' </summary>
	Public Shared Function GetDocumentFullLocalPathIfOneDrive(ByVal path As String, ByVal name As String, Optional ByRef oneDrivePathUsed As Boolean = True) As String

		Dim environmentVariableName As String = ""
		Dim result As String
		Dim isOk As Boolean

		If path.Contains("d.docs.live.net") = False AndAlso path.Contains("my.sharepoint.com") = False Then
			oneDrivePathUsed = False
			If path.EndsWith(":") = True Then
				path = path & "\"
			End If
			Return System.IO.Path.Combine(path, name)
		Else
			oneDrivePathUsed = True
		End If

		Dim rootFolderOneDrive As String = ""
		Dim pathToTry As String = "" 'root + part of path from document

		For j As Integer = 1 To 3

			Select Case j
				Case 1
					environmentVariableName = "OneDriveCommercial"
				Case 2
					environmentVariableName = "OneDriveConsumer"
				Case 3
					environmentVariableName = "OneDrive"
			End Select

			' Read fresh on every pass, so the suffix appended below never builds up across roots;
			' a missing value skips this root.
			rootFolderOneDrive = TryCast(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Environment", environmentVariableName, Nothing), String)

			Dim suffixPath As String = ""

			If String.IsNullOrEmpty(rootFolderOneDrive) = False Then

				'1. FOR SHAREPOINT DOCUMENTS:
				If path.IndexOf("my.sharepoint.com") <> -1 Then
					' SharePoint URLs never use the consumer root. The suffix is everything after
					' the first '/Documents', so '.../personal/u/Documents/A/B' gives '/A/B'.
					If environmentVariableName = "OneDriveConsumer" Then Continue For
					Dim p1 As String = "/Documents"
					Dim startNumber As Integer = path.IndexOf(p1, 0) + p1.Length
					suffixPath = path.Substring(startNumber)
				End If

				'2. FOR ONE-DRIVE DOCUMENTS: 
				If path.IndexOf("d.docs.live.net") <> -1 Then
					If environmentVariableName = "OneDriveCommercial" Then Continue For
					Dim startNumber As Integer = 1
					Dim index As Integer = -1
					Do While startNumber <= 4
						index = path.IndexOf("/", index + 1)
						startNumber += 1
					Loop
					If index <> -1 Then
						suffixPath = path.Substring(index)
					End If
				End If

				If suffixPath.Length > 0 Then
					' A literal '+' is swapped for Chr(1) around UnescapeDataString and swapped
					' back afterwards, so unescaping cannot change it. Then '/' becomes '\' for
					' the local file system.
					suffixPath = suffixPath.Replace("+", Chr(1))
					suffixPath = Uri.UnescapeDataString(suffixPath).Replace("/", "\")
					suffixPath = suffixPath.Replace(Chr(1), "+")

					' Plain concatenation works because the suffix starts with the separator
					' converted from the URL's leading '/'.
					rootFolderOneDrive = rootFolderOneDrive + suffixPath
				End If

				pathToTry = System.IO.Path.Combine(rootFolderOneDrive, name)

				' Caret sequences in the combined path become characters again, in this order:
				' '^L' to '^', '^M' to '+', '^N' to '#', '^0' to '&' and '^1' to '%'.
				pathToTry = pathToTry.Replace("^L", "^").Replace("^M", "+").Replace("^N", "#").Replace("^0", "&").Replace("^1", "%")

				If System.IO.File.Exists(pathToTry) Then
					isOk = True
					Exit For
				Else
					isOk = False
				End If

			End If

		Next

		' isOk reflects only the last root tried. It stays False when no environment value exists
		' at all, giving Nothing.
		If isOk = True Then
			result = pathToTry
		Else
			result = Nothing
		End If

		Return result

	End Function
#End Region
End Class
