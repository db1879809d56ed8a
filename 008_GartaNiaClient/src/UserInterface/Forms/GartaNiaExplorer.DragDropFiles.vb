' Turns files dropped on the explorer form into local files, mainly items dragged from Outlook.
' GetOutlookAsFile reads the virtual file names and their content blocks from the drag data. It
' gives duplicate names a numeric suffix, writes each block into the temporary folder and,
' depending on a setting, converts .msg mail to .eml and deletes the .msg. FileIsAccessible and
' WaitAccessibilityBeforeCheckIn poll a file before it is written, converted or deleted. The
' remaining helpers find the target node for the sender control, count or list dropped items in
' Outlook descriptor or standard file-drop format, drop empty folders and compare old and new
' Office extensions.
#Region "Imports"

Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports System.IO
Imports System.Data.SqlClient
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Utility
Imports GartaNia.Client.UserInterface.Document
Imports GartaNia.Fundamentals.Enumerations.GeneralEnums
Imports GartaNia.Client.UserInterface.Invokers
Imports GartaNia.Fundamentals.Model.SmartAttributes
Imports Gartania.StringHelperFunctions
Imports Gartania.AsposeFunctions
Imports GartaNia.Fundamentals.Enumerations.CustomAttributeEnums
Imports System.Linq
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.Domains
Imports GartaNia.Client.Domains.OU
Imports GartaNia.Client.Domains.CustomAttributes
Imports GartaNia.Fundamentals.Enumerations
Imports System.Threading
Imports System.Drawing
Imports Gartania.SigningHelperFunctions
Imports GartaNia.Client.Domains.Signing
Imports System.Drawing.Printing
Imports Gartania.ImageHelperFunctions
Imports Gartania.ShellIntegration
Imports GartaNia.Client.ViewModels
Imports GartaniaClientControls
Imports GartaNia.Client.Views
Imports GartaNia.Client.ViewModels.Nodes
Imports GartaNia.Client.GartaNiaExplorerDragDrop.Outlook
Imports GartaNia.Client.GartaNiaExplorerDragDrop.DnDTrasfer
Imports GartaNia.Client.GartaNiaExplorerDragDrop
Imports System.IO.Path
Imports DevComponents.DotNetBar.SuperGrid
Imports System.Collections.Generic
Imports GartaNia.Client.Domains.Directory
Imports GartaNia.Fundamentals.Services
Imports Microsoft.WindowsAPICodePack.Shell

#End Region

Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

#Region "'Dragged file accessibility test'"

        ''' <summary>
        ''' Returns True only when fileName is non-empty, passes FileExists and can be opened with
        ''' read/write access while others keep read/write sharing. Any exception from the open,
        ''' such as the file being locked by another process, gives False.
        ''' </summary>
        Public Shared Function FileIsAccessible(ByVal fileName As String) As Boolean


            Dim testStream As FileStream

            Dim filecanbeopened As Boolean = False


            If (String.IsNullOrEmpty(fileName)) Or Not FileExists(fileName) Then
                Return False
            End If

            Try
                testStream = New FileStream(fileName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
                filecanbeopened = True
            Catch ex As Exception
                filecanbeopened = False

            Finally
                ' testStream stays Nothing when the constructor throws, so Close runs only for a
                ' stream that was actually opened.
                If testStream IsNot Nothing Then testStream.Close()
            End Try

            ' Every call that reaches the open attempt blocks the calling thread for another 100
            ' ms, whether it succeeds or not. A missing file returns earlier and skips this delay.
            Thread.Sleep(100)

            Return filecanbeopened
        End Function

        ''' <summary>
        ''' Waits until the file can be opened, but gives up after the counter reaches 2500 and
        ''' never reports which happened, so callers check FileIsAccessible again themselves.
        ''' </summary>
        Public Shared Sub WaitAccessibilityBeforeCheckIn(ByVal fileName As String)

            Dim i As Integer = 0
            Dim FileAccessWaitingTimeOutInMS As Integer = 2500
            Dim WaitInMS As Integer = 500

            ' The counter adds only the sleep time. For a file that never becomes accessible,
            ' checks run at i = 0, 500, 1000, 1500, 2000 and 2500, giving six checks and five 500
            ' ms sleeps. That is about 2.5 s for a missing file and about 3.1 s for an existing
            ' locked one, because each check then adds 100 ms.
            While (Not FileIsAccessible(fileName)) AndAlso (i < FileAccessWaitingTimeOutInMS)
                Thread.Sleep(WaitInMS)
                i += WaitInMS
            End While
        End Sub

#End Region

        ''' <summary>
        ''' Edits the caller's array in place so that equal entries become distinct. When an earlier
        ''' entry equals a later one, the earlier entry is renamed and the later one keeps the name.
        ''' For {"a.msg","a.msg","a.msg"}, the first pass renames entry 0 to "a1.msg" and then to
        ''' "a2.msg". This happens because FirstFileName keeps the old value and still matches entry
        ''' 2. The second pass renames entry 1 to "a1.msg", giving {"a2.msg","a1.msg","a.msg"}.
        ''' </summary>
        Public Sub EnumerateFilesWithSameName(ByRef files As String())
            AddDnDTempoLog("EnumerateFilesWithSameName - Start")

            ' An empty array exits here, and a single entry falls through loops that never run.
            If files.Length = 0 Then
                Exit Sub
            End If

            AddDnDTempoLog("EnumerateFilesWithSameName - Loop")

            ' Both loops are 1-based and index with minus one. The outer loop stops before the
            ' last entry because that entry has nothing after it to compare with.
            For indexFirst = 1 To files.Length - 1
                Dim FirstFileName As String = files(indexFirst - 1)
                Dim nameIndex As Integer = 1
                For IndexSecond = indexFirst + 1 To files.Length
                    Dim SecondFileName As String = files(IndexSecond - 1)
                    ' The equality test here is case-sensitive, while the clash check on candidate
                    ' names below ignores case.
                    If FirstFileName = SecondFileName Then
                        WaitAccessibilityBeforeCheckIn(FirstFileName)
                        ' Only the bare file name and extension are kept, so a renamed entry loses
                        ' any directory part it had.
                        Dim FirstFileNoSuffix As String = Path.GetFileNameWithoutExtension(FirstFileName)
                        Dim FirstFileExtension As String = New FileInfo(FirstFileName).Extension
                        Dim candidateName As String
                        ' nameIndex restarts at 1 for each outer entry and keeps increasing until
                        ' the candidate is absent from the array. For example, "a.msg" becomes
                        ' "a2.msg" when "a1.msg" is already present in any casing.
                        Do
                            candidateName = FirstFileNoSuffix & nameIndex.ToString & FirstFileExtension
                            nameIndex += 1
                        Loop While files.Contains(candidateName, StringComparer.OrdinalIgnoreCase)
                        files(indexFirst - 1) = candidateName
                    End If
                Next
            Next

            AddDnDTempoLog("EnumerateFilesWithSameName - Files.Count=" & files.Length.ToString)

            AddDnDTempoLog("EnumerateFilesWithSameName - End")
        End Sub

        ''' <summary>
        ''' Returns Nothing when the drag is not from Outlook, when names or contents are missing,
        ''' or on any exception, including a name that escapes the temporary folder. Otherwise it
        ''' returns one temporary-folder path per dragged item. With checkOnly True nothing is
        ''' written and each entry becomes an empty string, so only the array length carries
        ''' information.
        ''' </summary>
        Public Function GetOutlookAsFile(e As DragEventArgs,
                                 Optional ByVal checkOnly As Boolean = False) As String()

            Try
                AddDnDTempoLog("GetOutlookAsFile - Start ----------------------")

                If IsDnDFromOutlook(e) = False Then Return Nothing
                AddDnDTempoLog("GetOutlookAsFile - Continue")

                Dim DragObjectData As GartaNiaExplorerDragDrop.Outlook.GartaNiaExplorerDragDropOutlook = New GartaNiaExplorerDragDrop.Outlook.GartaNiaExplorerDragDropOutlook(e.Data)
                If Not DragObjectData Is Nothing Then
                    AddDnDTempoLog("GetOutlookAsFile - DragObjectData.ToString()" & DragObjectData.ToString)
                Else
                    AddDnDTempoLog("GetOutlookAsFile - DragObjectData is NULL")
                End If


                ' "FileGroupDescriptorW" supplies the item names, and "FileContents" below
                ' supplies one MemoryStream per item. The code relies on the two arrays having the
                ' same order and length.
                Dim RetrivedData As Object = DragObjectData.GetData("FileGroupDescriptorW")
                If Not RetrivedData Is Nothing Then
                    AddDnDTempoLog("GetOutlookAsFile - RetrivedData.ToString()" & RetrivedData.ToString)
                Else
                    AddDnDTempoLog("GetOutlookAsFile - RetrivedData is NULL")
                End If

                If RetrivedData Is Nothing Then Return Nothing
                AddDnDTempoLog("GetOutlookAsFile - RetrivedData has value")

                Dim FileNames As String() = CType(RetrivedData, String())
                If Not FileNames Is Nothing Then
                    AddDnDTempoLog("GetOutlookAsFile - FileNames.count() = " & FileNames.Length.ToString)
                Else
                    AddDnDTempoLog("GetOutlookAsFile - FileNames is NULL")
                End If


                RetrivedData = DragObjectData.GetData("FileContents")
                If Not RetrivedData Is Nothing Then
                    AddDnDTempoLog("GetOutlookAsFile - RetrivedData(FileContent).ToString()" & RetrivedData.ToString)
                Else
                    AddDnDTempoLog("GetOutlookAsFile - RetrivedData(FileContent) is NULL")
                End If

                If RetrivedData Is Nothing Then Return Nothing
                AddDnDTempoLog("GetOutlookAsFile - RetrivedData has value")

                ' A blocks array shorter than FileNames makes Blocks(index) throw, and the outer
                ' Catch then turns the whole result into Nothing.
                Dim Blocks() As MemoryStream = CType(RetrivedData, MemoryStream())

                Dim FirstFileName As String = ""

                AddDnDTempoLog("GetOutlookAsFile - Call EnumerateFilesWithSameName")
                ' Renaming duplicates before anything is written keeps two attachments with the
                ' same name from overwriting each other in the temporary folder.
                EnumerateFilesWithSameName(FileNames)

                If Not FileNames Is Nothing Then
                    AddDnDTempoLog("GetOutlookAsFile - EnumerateFilesWithSameName FileNames.count() = " & FileNames.Length.ToString)
                Else
                    AddDnDTempoLog("GetOutlookAsFile - EnumerateFilesWithSameName FileNames is NULL")
                End If

                For index As Integer = 0 To FileNames.Length - 1
                    Dim CurrentFileName As String = FileNames(index)

                    'Could be problem if same filename appears multiple times on different folders -> rename extension
                    '... but same filename on same folder impossible -> because of Outlook, but propably they rename file then

                    AddDnDTempoLog("GetOutlookAsFile - Creating stream from current fileIndex=" & index.ToString)
                    Dim currentBlockInfo As MemoryStream = Blocks(index)

                    If checkOnly = False Then
                        ' Cleared for each item so that the previous item's result can never be
                        ' stored under the current index.
                        FirstFileName = "" 'Reset

                        Dim NewPath As String = System.IO.Path.GetTempPath()
                        Dim destinationFilePath As String = Combine(NewPath, CurrentFileName)
                        ' A rooted name makes Combine return that name unchanged, and ".."
                        ' segments can climb out of the folder. Either case throws here, and the
                        ' outer Catch makes the method return Nothing for the whole drop.
                        If Not IsPathInsideFolder(NewPath, destinationFilePath) Then
                            Throw New IOException("File name '" & CurrentFileName & "' does not resolve to a location inside the temporary folder.")
                        End If
                        AddDnDTempoLog("GetOutlookAsFile - Check file: [ " & "Index='" & index.ToString & "'; " & "NewPath='" & NewPath & "'; " & "FileName='" & CurrentFileName & "'; " & "ResultFileName='" & FirstFileName & "'] ")

                        AddDnDTempoLog("GetOutlookAsFile - Waiting access...")
                        ' This waits for a leftover temporary file of the same name to be
                        ' released. When no such file exists, FileIsAccessible stays False and the
                        ' full wait of about 2.5 s is spent for each item.
                        WaitAccessibilityBeforeCheckIn(destinationFilePath)
                        AddDnDTempoLog("GetOutlookAsFile - Access checked")

                        ' This check and the existence check below only write log lines and do not
                        ' change what happens next.
                        If FileIsAccessible(destinationFilePath) Then
                            AddDnDTempoLog("GetOutlookAsFile - File is accessible.")
                        Else
                            AddDnDTempoLog("GetOutlookAsFile - File is not accessible.")
                            If System.IO.File.Exists(destinationFilePath) Then
                                AddDnDTempoLog("GetOutlookAsFile - File exist")
                            Else
                                AddDnDTempoLog("GetOutlookAsFile - File not exist.")
                            End If
                        End If

                        AddDnDTempoLog("GetOutlookAsFile - Creating file.")
                        ' File.Create replaces an existing temporary file of the same name. If
                        ' that file is still locked, the exception aborts the whole drop.
                        Dim outputFile As System.IO.FileStream = System.IO.File.Create(destinationFilePath)
                        Try
                            AddDnDTempoLog("GetOutlookAsFile - Write to file.")
                            currentBlockInfo.WriteTo(outputFile)
                        Finally
                            AddDnDTempoLog("GetOutlookAsFile - Close file.")
                            outputFile.Close()
                        End Try

                        ' This setting decides whether .msg items stay as they are or are
                        ' converted to .eml.
                        Dim OutlookExtensionMainMessageString As String = GartaNia.Fundamentals.Model.Setting.Values.GetOutlookExtensionMainMessageString
                        Dim messageExtensionNeedConvertion As Boolean = True 'OutlookExtensionMainMessageString "*.eml" # "*.msg"
                        Dim resultOfSaveMsgFileAsEml As Boolean = False

                        Dim currentExtension As String = IO.Path.GetExtension(destinationFilePath)
                        ' Items that are not .msg, such as attachments dragged from a mail, are
                        ' returned exactly as they were written.
                        If Not ExtensionHelper.IsExactExtension(currentExtension, ".msg") Then
                            messageExtensionNeedConvertion = False
                            FirstFileName = destinationFilePath
                            AddDnDTempoLog($"GetOutlookAsFile - Skipping EML conversion for non-MSG file: {currentExtension}")
                        Else
                            If ExtensionHelper.IsExactExtension(".eml", OutlookExtensionMainMessageString) Then
                                ' SaveMsgFileAsEmlViaAspose fills FirstFileName through ByRef only
                                ' when it actually writes an .eml file. On failure FirstFileName
                                ' stays empty.
                                resultOfSaveMsgFileAsEml = SaveMsgFileAsEmlViaAspose(destinationFilePath, FirstFileName)
                                AddDnDTempoLog($"GetOutlookAsFile - ResultOfSaveMsgFileAsEml: {resultOfSaveMsgFileAsEml}")
                            Else
                                messageExtensionNeedConvertion = False
                                FirstFileName = destinationFilePath
                            End If
                        End If

                        If messageExtensionNeedConvertion Then

                            ' The .msg is deleted only after a successful conversion that produced
                            ' a path. If the file stays locked or the delete throws, the .msg is
                            ' left in the temporary folder and the failure is only logged.
                            If resultOfSaveMsgFileAsEml AndAlso Not String.IsNullOrWhiteSpace(FirstFileName) Then
                                Try
                                    WaitAccessibilityBeforeCheckIn(destinationFilePath)
                                    If FileIsAccessible(destinationFilePath) Then
                                        System.IO.File.Delete(destinationFilePath)
                                        AddDnDTempoLog("GetOutlookAsFile - Original .msg file deleted: " & destinationFilePath)
                                    Else
                                        AddDnDTempoLog("GetOutlookAsFile - Unable to delete original .msg file, it is not accessible: " & destinationFilePath)
                                    End If

                                Catch ex As Exception
                                    AddDnDTempoLog("GetOutlookAsFile - Exception during deleting original .msg file: " & ex.Message)
                                End Try
                            End If
                        End If

                        ' If conversion failed, the written .msg path is returned instead, so the
                        ' caller still receives a usable file.
                        If String.IsNullOrWhiteSpace(FirstFileName) AndAlso Not String.IsNullOrWhiteSpace(destinationFilePath) Then
                            AddDnDTempoLog("GetOutlookAsFile - Conversion to EML failed, using original MSG file.")
                            FirstFileName = destinationFilePath
                        End If
                    End If

                    ' Each dragged name is replaced by its full temporary path, or by an empty
                    ' string when checkOnly is True.
                    FileNames(index) = FirstFileName

                Next

                If Not FileNames Is Nothing Then
                    AddDnDTempoLog("GetOutlookAsFile - LOOP FileNames.Count() = " & FileNames.Length.ToString)
                Else
                    AddDnDTempoLog("GetOutlookAsFile - LOOP FileNames is NULL")
                End If

                AddDnDTempoLog("GetOutlookAsFile - End; Blocks=")

                Return FileNames
            Catch ex As Exception
                AddDnDTempoLog("GetOutlookAsFile - Exception Msg=" & ex.Message)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Both paths are normalised with GetFullPath, so ".." and relative segments are resolved
        ''' before comparing, and the comparison ignores case. The trailing separator stops
        ''' "C:\Temp2\x" from matching base "C:\Temp". The length test rejects the folder itself.
        ''' For example, "C:\Temp\..\x.msg" resolves to "C:\x.msg" and gives False.
        ''' </summary>
        Private Shared Function IsPathInsideFolder(ByVal baseFolder As String, ByVal candidatePath As String) As Boolean
            Dim baseFullPath As String = Path.GetFullPath(baseFolder)
            If Not baseFullPath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                baseFullPath &= Path.DirectorySeparatorChar
            End If
            Dim candidateFullPath As String = Path.GetFullPath(candidatePath)
            Return candidateFullPath.StartsWith(baseFullPath, StringComparison.OrdinalIgnoreCase) AndAlso
                   candidateFullPath.Length > baseFullPath.Length
        End Function

        ''' <summary>
        ''' Returns False for a blank path, a missing file, a path with no extension, or any
        ''' exception. It returns True, with emlPath left untouched, when the file already has the
        ''' configured extension. Otherwise it returns True after saving, so True does not by itself
        ''' mean that emlPath was set.
        ''' </summary>
        Private Function SaveMsgFileAsEmlViaAspose(msgPath As String, ByRef emlPath As String) As Boolean
            Try
                If String.IsNullOrWhiteSpace(msgPath) Then
                    AddDnDTempoLog("SaveMsgFileAsEmlViaAspose - invalid msgPath")
                    Return False
                End If

                If Not FileExists(msgPath) Then
                    AddDnDTempoLog($"SaveMsgFileAsEmlViaAspose - msgPath {msgPath} file not exist")
                    Return False
                End If

                Dim currentExtension As String = IO.Path.GetExtension(msgPath)
                If String.IsNullOrWhiteSpace(currentExtension) Then
                    AddDnDTempoLog("SaveMsgFileAsEmlViaAspose - empty CurrentExtension")
                    Return False
                End If


                Dim OutlookExtensionMainMessageString As String = GartaNia.Fundamentals.Model.Setting.Values.GetOutlookExtensionMainMessageString

                If Gartania.StringHelperFunctions.ExtensionHelper.IsExactExtension(currentExtension, OutlookExtensionMainMessageString) Then
                    AddDnDTempoLog($"SaveMsgFileAsEmlViaAspose - extension is right: {currentExtension}")
                    Return True
                End If

                ' The converted file goes next to the source with only the extension changed. For
                ' example, "C:\Temp\mail.msg" becomes "C:\Temp\mail.eml".
                emlPath = System.IO.Path.ChangeExtension(msgPath, OutlookExtensionMainMessageString)

                'Before convertion we don't check if eml with same name not exist, or cares about other files pertain only to eml similarly
                'Actually there is no possibility to regenerate such conflict, but eml file can arrive into DN folder with duplicated name and attachment similarly,
                'then after download and edit to default client, with explorer we will fire conflict and user have to correct original file name after return with check in.
                WaitAccessibilityBeforeCheckIn(msgPath)
                'Same name again after converting needed because eml can exist with attachment
                EnumerateFilesWithSameName(New String() {emlPath})

                ' The license is loaded again on every conversion, from a file name relative to
                ' the process working directory.
                Dim license = New Aspose.Email.License()
                license.SetLicense("Aspose.Total.lic")
                Dim mailMessage = Aspose.Email.MailMessage.Load(msgPath)
                mailMessage.Save(emlPath, Aspose.Email.SaveOptions.DefaultEml)

                ' This waits until the saved .eml can be opened, before the caller tries to delete
                ' the source .msg.
                WaitAccessibilityBeforeCheckIn(emlPath)

                Try
                    ' The existence check is only logged, and True is returned even if the .eml
                    ' cannot be found.
                    If FileExists(emlPath) Then
                        AddDnDTempoLog("SaveMsgFileAsEmlViaAspose - Converted EML file exists: " & emlPath)
                    End If

                Catch ex As Exception
                    AddDnDTempoLog("SaveMsgFileAsEmlViaAspose - Exception (check exists EML) Msg=" & ex.Message)
                End Try

                Return True

            Catch ex As Exception
                AddDnDTempoLog("SaveMsgFileAsEmlViaAspose - Exception Msg=" & ex.Message)

            End Try

            Return False
        End Function

        ''' <summary>
        ''' Returns True only if every path has an extension from the msg/eml list. A path with no
        ''' extension gives False, and an empty array gives True because the loop never runs.
        ''' </summary>
        Public Function AllFilesAreOutlookFiles(files() As String) As Boolean

            For Each File As String In files
                Dim CurrentExtension = New FileInfo(File).Extension
                If String.IsNullOrWhiteSpace(CurrentExtension) Then Return False

                'ONLY MSG files can converted, not catch exception it in higher level
                'eml to msg is not possible, same esure to msg to eml
                If Not Gartania.StringHelperFunctions.ExtensionHelper.ContainsExtension("*.msg;*.eml", CurrentExtension) Then
                    Return False
                End If

            Next

            Return True
        End Function

        ''' <summary>
        ''' Chooses the drop target based on the sender control. The OU tree and the recent-files
        ''' control hit-test at the drag coordinates, which DragEventArgs gives in screen units. The
        ''' media explorer is used only when exactly one item is dropped.
        ''' </summary>
        Private Function GetDestinationNodeForDnDImport(ByVal sender As Object,
                                                        ByVal e As System.Windows.Forms.DragEventArgs) As Nodes.NodeBase


            Dim destinationNode As Nodes.NodeBase = Nothing


            ' --- change destination node to organizationmedia folder in case of single media folder dragged
            If TypeOf sender Is OUTreeExplorer Then
                Dim OUTreeExplorer As OUTreeExplorer = CType(sender, OUTreeExplorer)
                If Not OUTreeExplorer Is Nothing Then
                    destinationNode = OUTreeExplorer.GetNodeByCoords(e.X, e.Y)
                End If
            ElseIf TypeOf sender Is GartaNia.Client.UserInterface.MediaExplorer AndAlso GetDropItemsCount(e) = 1 Then
                destinationNode = ReturnDestinationNodeForMediaFolder(sender, e)
            ElseIf TypeOf sender Is MostRecentlyUsedFile Then
                Dim recentFileControl As MostRecentlyUsedFile = CType(sender, MostRecentlyUsedFile)
                If Not recentFileControl Is Nothing Then
                    destinationNode = recentFileControl.GetNodeByCoords(e.X, e.Y)
                End If
            End If

            ' This fallback also covers the case where a hit-test or the media-folder lookup found
            ' no node.
            If destinationNode Is Nothing Then
                Dim node As Node = GetDestinationTreeNode(sender, e)
                destinationNode = GetOUTreeNodeForDropFiles(node)
            End If


            Return destinationNode
        End Function

        ''' <summary>
        ''' Maps old binary Office extensions to their OOXML form. The match is case-sensitive, so
        ''' ".DOC" comes back unchanged.
        ''' </summary>
        Private Function GetMatchingSupportedExtension(ByVal extension As String) As String
            Select Case extension
                Case ".doc"
                    Return ".docx"
                Case ".xls"
                    Return ".xlsx"
                Case ".ppt"
                    Return ".pptx"
                Case Else
                    Return extension
            End Select
        End Function

        ''' <summary>
        ''' For example, ".doc" and ".docx" match, ".doc" and ".xlsx" do not, and ".DOC" and ".docx"
        ''' do not because the mapping is case-sensitive.
        ''' </summary>
        Private Function AreMatchingExtensions(ByVal extension1 As String, ByVal extension2 As String) As Boolean
            If extension1 = extension2 Then
                Return True
            End If

            Return GetMatchingSupportedExtension(extension1) = GetMatchingSupportedExtension(extension2)
        End Function

        ''' <summary>
        ''' Keeps entries that are existing files or that FolderContainsFilesRecursively accepts.
        ''' The input array is not changed despite ByRef, and a new array is returned.
        ''' </summary>
        Public Function RemoveEmptyFolders(ByRef files As String()) As String()
            Dim result As New List(Of String)

            For Each item As String In files
                If System.IO.File.Exists(item) OrElse FilesManager.FolderContainsFilesRecursively(item) Then
                    result.Add(item)
                End If
            Next

            Return result.ToArray()
        End Function

        ''' <summary>
        ''' When a drag leaves the OU tree or the start page's recent-files list, the floating drag
        ''' indicator is removed.
        ''' </summary>
        Private Sub MostRecentlyUsedFile_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles OUTree.DragLeave, StartUpPage.MostRecentlyUsedFile_DragLeave_Event
            RemoveFlyingControl()
        End Sub

        ''' <summary>
        ''' Presence is tested with the "FileGroupDescriptor" format, but the names are read from
        ''' "FileGroupDescriptorW" through the Outlook wrapper. Otherwise the standard FileDrop list
        ''' is used, and 0 is returned when neither format yields data.
        ''' </summary>
        Public Function GetDropItemsCount(ByVal e As DragEventArgs) As Integer
            If e.Data.GetDataPresent("FileGroupDescriptor") Then
                Dim DragObjectData As GartaNiaExplorerDragDrop.Outlook.GartaNiaExplorerDragDropOutlook = New GartaNiaExplorerDragDrop.Outlook.GartaNiaExplorerDragDropOutlook(e.Data)
                Dim RetrivedData As Object = DragObjectData.GetData("FileGroupDescriptorW")
                If RetrivedData Is Nothing Then
                    Return 0
                End If
                Return CType(RetrivedData, String()).Length
            End If

            Dim droppedFiles As String() = TryCast(e.Data.GetData(DataFormats.FileDrop, True), String())
            If droppedFiles Is Nothing Then
                Return 0
            End If
            Return droppedFiles.Length
        End Function

        ''' <summary>
        ''' Uses the same two branches as GetDropItemsCount but returns the names. An empty list is
        ''' returned instead of Nothing, so callers can iterate without a null check.
        ''' </summary>
        Public Function GetDropItems(ByVal e As DragEventArgs) As List(Of String)
            If e.Data.GetDataPresent("FileGroupDescriptor") Then
                Dim DragObjectData As GartaNiaExplorerDragDrop.Outlook.GartaNiaExplorerDragDropOutlook = New GartaNiaExplorerDragDrop.Outlook.GartaNiaExplorerDragDropOutlook(e.Data)
                Dim RetrivedData As Object = DragObjectData.GetData("FileGroupDescriptorW")
                If RetrivedData Is Nothing Then
                    Return New List(Of String)
                End If
                Return CType(RetrivedData, String()).ToList()
            End If

            Dim droppedFiles As String() = TryCast(e.Data.GetData(DataFormats.FileDrop, True), String())
            If droppedFiles Is Nothing Then
                Return New List(Of String)
            End If
            Return droppedFiles.ToList()
        End Function

    End Class
End Namespace
