' Converts a Word, PowerPoint or Excel file to PDF or to an Office Open XML format by driving the
' Office application through late-bound COM calls, and sends any other extension to
' PdfConvertor.GetPdfDocument. Convert is the single entry point: it creates a per-call caption
' GUID, runs ConvertUsingCom, which repeats TryConvert while the failure text carries one of two
' COM busy or call-failed codes, and then forces garbage collection before cleaning up leftover
' Office processes. TryConvert lifts a read-only attribute for the duration of one attempt and
' turns any exception into text, so failures come back as a string rather than being thrown. The
' constructors decide which file is converted: either a given path, or a version of a Document
' first written to disk. Word cleanup relies on comparing process ids taken before and after
' start, while the PowerPoint and Excel windows are given the GUID caption so EnsureProcessKilled
' can find them by title.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports GartaNia.Fundamentals.Model

Public Class PdfOffice2007ClientConvertor
    ''' <summary>
    ''' Set only by the constructor that takes a Document; the path-based constructor leaves it
    ''' Nothing.
    ''' </summary>
    Private Document As GartaNia.Fundamentals.Model.Document
    Private DocumentPath As String
    Private DestinationFileName As String
    ''' <summary>
    ''' Uppercase GUID created anew by each Convert call; PowerPoint and Excel windows get it as
    ''' their caption, and EnsureProcessKilled searches for a window with exactly this title.
    ''' </summary>
    Private KillGuid As String

    ''' <summary>
    ''' Any exception from the tracking helper is swallowed, so logging can never interrupt a
    ''' conversion or its cleanup.
    ''' </summary>
    Private Shared Sub Debug_Track138728(message As String)
        Try
            General.Debug_CheckExistsDebugFileAndTrackToIt(138728, message, "?"c)
        Catch
        End Try
    End Sub

#Region "MS API for killing bugged MS Office processes"

    ''' <summary>
    ''' Forcibly closes a window; used only when the window's owning process id cannot be resolved.
    ''' </summary>
    Public Declare Function EndTask Lib "user32.dll" (ByVal hWnd As IntPtr) As Int32

    ''' <summary>
    ''' The ANSI FindWindowA entry point; with a null class name it matches any top-level window
    ''' whose title equals lpWindowName exactly.
    ''' </summary>
    Public Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

    ''' <summary>
    ''' Writes the id of the process owning the window into the ByRef argument.
    ''' </summary>
    Public Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer

    ''' <summary>
    ''' Clears the calling thread's last Win32 error before the window lookups.
    ''' </summary>
    Public Declare Function SetLastError Lib "kernel32.dll" (ByVal dwErrCode As Int32) As IntPtr

#End Region

    'related to server busy error - LEN-604
    Private _RetryCount As Integer
    ''' <summary>
    ''' Counts busy retries within one ConvertUsingCom run; reset to zero at its start.
    ''' </summary>
    Private Property RetryCount() As Integer
        Get
            Return Me._RetryCount
        End Get
        Set(
            ByVal value As Integer)
            Me._RetryCount = value
        End Set
    End Property

    ''' <summary>
    ''' Window handle passed to EnsureProcessKilled; while it is zero the window is looked up by the
    ''' KillGuid caption instead.
    ''' </summary>
    Private KillHandle As IntPtr
    ''' <summary>
    ''' Id of the WINWORD process that appeared while DoConversionDoc started Word, or 0 when none
    ''' or more than one appeared; EnsureOwnedWordProcessExited consumes it and resets it to 0.
    ''' </summary>
    Private OwnedWordProcessId As Integer
    ''' <summary>
    ''' Process name without extension, as Process.GetProcessesByName expects.
    ''' </summary>
    Private Const WORD_PROCESS_NAME As String = "WINWORD"
    ''' <summary>
    ''' How long EnsureOwnedWordProcessExited waits after Quit before killing the owned Word
    ''' process.
    ''' </summary>
    Private Const WORD_QUIT_TIMEOUT_MS As Integer = 5000

    Private _ExeptionString As String = String.Empty
    ''' <summary>
    ''' Result of the last Convert call: empty on success, otherwise the exception text, possibly
    ''' prefixed with the busy message.
    ''' </summary>
    Private Property ExeptionString() As String
        Get
            Return Me._ExeptionString
        End Get
        Set(
            ByVal value As String)
            Me._ExeptionString = value
        End Set
    End Property

    ''' <summary>
    ''' With the 1000 ms delay below, a file that stays busy gets 41 attempts and about 40 seconds
    ''' of sleeping in addition to the attempts themselves.
    ''' </summary>
    Private _MaxRetriesNumber As Integer = 40
    Private Property MaxRetriesNumber As Integer
        Get
            Return Me._MaxRetriesNumber
        End Get
        Set(
            ByVal value As Integer)
            Me._MaxRetriesNumber = value
        End Set
    End Property
    Private _RetryDelay As Integer = 1000
    Private Property RetryDelay As Integer
        Get
            Return Me._RetryDelay
        End Get
        Set(
            ByVal value As Integer)
            Me._RetryDelay = value
        End Set
    End Property

    ''' <summary>
    ''' Converts the file at sourcePath as it is, always to PDF. ExportItem and CreateBookmarks are
    ''' written to shared SharedWordProperties, so each converter constructed later overwrites them
    ''' for every instance.
    ''' </summary>
    Public Sub New(
              ByVal sourcePath As String,
              ByVal destinationFileName As String)
        Me.DocumentPath = sourcePath
        Me.DestinationFileName = destinationFileName
        Me.UsePdfA = GartaNia.Fundamentals.Model.Document.UsePdfARatherThanPfd(Path.GetExtension(sourcePath))
        SharedWordProperties.ExportItem = GartaNia.Fundamentals.Model.Document.GetExportItem()
        SharedWordProperties.CreateBookmarks = GartaNia.Fundamentals.Model.Document.ConvertToPdfIncludingBookmarks()
        Me.OutputType = OutputTypes.Pdf

    End Sub

    ''' <summary>
    ''' Writes a version of the document to disk before conversion. Without a logged user, the last
    ''' published or the draft version goes to the document's checkout path. With a logged user, it
    ''' goes under a new GUID-named subfolder of the user's read-only home directory, using the
    ''' published file name. Reassigning the destinationFileName parameter there does not change
    ''' Me.DestinationFileName, which is stored first.
    ''' </summary>
    Public Sub New(
                document As GartaNia.Fundamentals.Model.Document,
              ByVal destinationFileName As String,
              ByVal showDocumentTypeVersion As DocumentVersion.ShowDocumentTypeVersion,
              loggedUserUsed As Boolean,
              currentUserHomeDirectoryReadOnlyPath As String,
              License As License.License,
              outputType As OutputTypes,
                showProgress As Action(Of String))
        Me.Document = document
        Me.DestinationFileName = destinationFileName
        Me.UsePdfA = GartaNia.Fundamentals.Model.Document.UsePdfARatherThanPfd(document.Extension)
        SharedWordProperties.ExportItem = GartaNia.Fundamentals.Model.Document.GetExportItem()
        SharedWordProperties.CreateBookmarks = GartaNia.Fundamentals.Model.Document.ConvertToPdfIncludingBookmarks()
        Me.OutputType = outputType
        If Not loggedUserUsed Then
            If showDocumentTypeVersion = DocumentVersion.ShowDocumentTypeVersion.ShowLastPublish Then

                document.ShowActiveVersion(True, GartaNia.Fundamentals.Model.Document.PathType.CheckOut, Nothing, Nothing, "", False)
            Else
                document.ShowDraftVersion(showProgress, "", True)
            End If
            Me.DocumentPath = document.CheckOutPath
        Else
            ' A fresh GUID folder per call keeps two conversions of the same document from writing
            ' to the same file.
            Dim SubFolder As String = System.IO.Path.Combine(currentUserHomeDirectoryReadOnlyPath, System.Guid.NewGuid.ToString)
            GartaNia.Fundamentals.Functions.Folder.CheckExistsOrCreateFolder(SubFolder)
            destinationFileName = document.GetFileName(GartaNia.Fundamentals.Model.Document.PathType.ReadOnlyPublished, document.ActiveVersion.Version, License, "", "", False)
            Dim FilePath As String = System.IO.Path.Combine(SubFolder, destinationFileName)
            If showDocumentTypeVersion = DocumentVersion.ShowDocumentTypeVersion.ShowLastPublish Then
                document.ShowActiveVersion(True, GartaNia.Fundamentals.Model.Document.PathType.CheckOut, showProgress, Nothing, FilePath, False)
            Else
                document.ShowDraftVersion(showProgress, FilePath, True)
            End If
            ' When the document reports no checkout path, DocumentPath keeps its previous value,
            ' which is Nothing for a new instance.
            If Not String.IsNullOrEmpty(document.CheckOutPath) Then
                Me.DocumentPath = document.CheckOutPath
            End If
        End If

    End Sub
    ''' <summary>
    ''' Pdf exports a fixed-format file; Office2007 re-saves the source in an Open XML format
    ''' through SaveAs or SaveCopyAs.
    ''' </summary>
    Public Enum OutputTypes
        Pdf
        Office2007
    End Enum
    Public Property OutputType() As OutputTypes

    Private _ExcelConvertorDescriptor As ExcelConvertorDescriptor
    ''' <summary>
    ''' Created lazily with defaults on first read; DoConversionXls reads ConvertActiveSheet,
    ''' Quality, IncludeDocProperties and IgnorePrintAreas from it.
    ''' </summary>
    Public Property ExcelConvertorDescriptor As ExcelConvertorDescriptor
        Get
            If _ExcelConvertorDescriptor Is Nothing Then
                _ExcelConvertorDescriptor = New ExcelConvertorDescriptor()
            End If
            Return _ExcelConvertorDescriptor
        End Get
        Set(value As ExcelConvertorDescriptor)
            _ExcelConvertorDescriptor = value
        End Set
    End Property

    ''' <summary>
    ''' Matched as substrings of ex.ToString, which includes the exception type and the HRESULT in
    ''' parentheses.
    ''' </summary>
    Private Const APPLICATION_IS_BUSY_ERROR_CODE As String = "COMException (0x8001010A)"
    Private Const CALL_FAILED_ERROR_CODE As String = "COMException (0x800706BE)"

    ''' <summary>
    ''' An empty string means the last attempt succeeded, so it returns False and the retry loop
    ''' stops.
    ''' </summary>
    Private Function IsServerBusyException(exceptionMessage As String) As Boolean
        Dim ReturnValue As Boolean = False
        If Not String.IsNullOrEmpty(exceptionMessage) Then
            If exceptionMessage.Contains(APPLICATION_IS_BUSY_ERROR_CODE) OrElse exceptionMessage.Contains(CALL_FAILED_ERROR_CODE) Then
                ReturnValue = True
            End If
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Return exeption string for debugging
    ''' </summary>
    ''' <returns></returns>
    Public Function Convert() As String
        ' A new caption per call keeps the window search in EnsureProcessKilled from matching
        ' windows that belong to other calls.
        KillGuid = System.Guid.NewGuid.ToString.ToUpper

        ConvertUsingCom()

        ' The COM references were set to Nothing inside the conversion routines; collecting and
        ' running finalizers releases their wrappers so the Office process can exit before the
        ' kill checks run.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        ' Runs after every attempt, whether it succeeded or not.
        EnsureProcessKilled(KillHandle, KillGuid)
        EnsureOwnedWordProcessExited()
        Return ExeptionString
    End Function

    Private Sub ConvertUsingCom()

        'retry while server busy exception
        Me.RetryCount = 0
        ' Each attempt starts a fresh Office instance; only the text of the last attempt is kept.
        Dim ExceptionString As String = TryConvert()
        ' Example: if every attempt reports busy, RetryCount climbs from 0 to 40 and the loop ends
        ' with 41 attempts made, after which the busy prefix is added.
        While IsServerBusyException(ExceptionString) AndAlso RetryCount < MaxRetriesNumber
            Threading.Thread.Sleep(RetryDelay)
            Me.RetryCount += 1
            ExceptionString = TryConvert()
        End While
        If IsServerBusyException(ExceptionString) Then
            'The conversion failed because the application is busy.
            'repeat failed
            ExceptionString = "Server failed to convert the document, probably it is busy. Please try again later." & vbCrLf & ExceptionString
        End If
        ' Stored for Convert to return; any other failure text passes through unchanged.
        Me.ExeptionString = ExceptionString
        Exit Sub

    End Sub

    Public Property UsePdfA As Boolean

    'gets exception string
    Private Function TryConvert() As String
        ' Stays empty when DoConversion completes without an exception.
        Dim ReturnValue As String = String.Empty
        ' Read outside the Try, so a missing file throws out of Convert instead of becoming
        ' returned text.
        Dim Attributes As FileAttributes = System.IO.File.GetAttributes(Me.DocumentPath)
        Try

            ' The And result is nonzero only when the read-only flag is set, which VB treats as
            ' True.
            If Attributes And FileAttributes.ReadOnly Then
                System.IO.File.SetAttributes(Me.DocumentPath, Attributes And Not FileAttributes.ReadOnly)
            End If
            DoConversion()
        Catch ex As Exception
            ReturnValue = ex.ToString
        Finally
            ' Restores the original attributes, including read-only, on success and on failure
            ' alike.
            System.IO.File.SetAttributes(Me.DocumentPath, Attributes)
        End Try

        Return ReturnValue
    End Function

    Private Sub DoConversion()

        ' The comparison uses the lower-cased extension, so ".DOCX" and ".docx" take the same
        ' branch.
        Select Case Path.GetExtension(Me.DocumentPath).ToLower
            Case ".doc", ".docx", ".docm"
                DoConversionDoc()
            Case ".ppt", ".pptx", ".pptm"
                DoConversionPpt()
            Case ".xls", ".xlsx", ".xlsm"
                DoConversionXls()
            Case Else
                ' Any other extension goes to the PDF converter regardless of OutputType.
                PdfConvertor.GetPdfDocument(Me.DocumentPath, Me.DestinationFileName, True)
        End Select

    End Sub

    ''' <summary>
    ''' Word enumeration values are given as plain integers because the late-bound calls below have
    ''' no interop types.
    ''' </summary>
    Public Const Word_WdExportFormat_wdExportFormatPDF As Integer = 17
    Public Const Word_WdExportFormat_wdExportFormatXPS As Integer = 18

    Public Const Word_WdExportOptimizeFor_wdExportOptimizeForPrint As Integer = 0
    Public Const Word_WdExportOptimizeFor_wdExportOptimizeForOnScreen As Integer = 1

    Public Const Word_WdExportRange_wdExportAllDocument As Integer = 0
    Public Const Word_WdExportRange_wdExportSelection As Integer = 1
    Public Const Word_WdExportRange_wdExportCurrentPage As Integer = 2
    Public Const Word_WdExportRange_wdExportFromTo As Integer = 3

    Public Const Word_WdExportItem_wdExportDocumentContent As Integer = 0
    Public Const Word_WdExportItem_wdExportDocumentWithMarkup As Integer = 7

    Public Const Word_WdExportCreateBookmarks_wdExportCreateNoBookmarks As Integer = 0
    Public Const Word_WdExportCreateBookmarks_wdExportCreateHeadingBookmarks As Integer = 1
    Public Const Word_WdExportCreateBookmarks_wdExportCreateWordBookmarks As Integer = 2

    Private Sub DoConversionDoc()
        Dim WordApplicationType As Type = Nothing
        Dim WordApplication As Object = Nothing
        Dim WordDocument As Object
        Dim missing As Object = System.Reflection.Missing.Value
        ' Snapshot of the running Word process ids taken before Word is created, so that the
        ' process this call starts can be picked out.
        Dim wordProcessIdsBeforeStart As List(Of Integer) = GetWordProcessIds()
        Dim ownsNewWordProcess As Boolean = False
        Dim displayAlertsBeforeChange As Object = Nothing

        Try

            WordApplicationType = Type.GetTypeFromProgID("Word.Application")

            WordApplication = Activator.CreateInstance(WordApplicationType)

            Dim wordDocs As Object = WordApplicationType.InvokeMember("Documents", Reflection.BindingFlags.GetProperty, Nothing, WordApplication, Nothing)

            OwnedWordProcessId = GetStartedWordProcessId(wordProcessIdsBeforeStart)
            ' Returns -1 when the count cannot be read, and -1 alone never marks the instance as
            ' owned.
            Dim documentsHolder As Integer = GetDocumentsCount(wordDocs)

            ' Only quit Word at the end if our conversion actually started Word.
            ' Otherwise we would kill the user's own, pre-existing Word instance.
            ownsNewWordProcess = OwnedWordProcessId <> 0 OrElse documentsHolder = 0

            ' Remember and disable alerts before opening the document, so Word never
            ' shows any dialog (e.g. repair prompt, sensitive data) that would block CI/CD.
            displayAlertsBeforeChange = WordApplicationType.InvokeMember("DisplayAlerts", Reflection.BindingFlags.GetProperty, Nothing, WordApplication, Nothing)
            WordApplicationType.InvokeMember("DisplayAlerts", Reflection.BindingFlags.SetProperty, Nothing, WordApplication, New Object() {CInt(0)})

            ' Only an instance this call started is hidden, so a Word window the user already had
            ' stays visible.
            If ownsNewWordProcess Then
                WordApplicationType.InvokeMember("Visible", Reflection.BindingFlags.SetProperty, Nothing, WordApplication, New Object() {False})
            End If

            ' Positional Documents.Open arguments: file name, ConfirmConversions, ReadOnly (True
            ' only for PDF export), AddToRecentFiles False, and Visible False in the last slot;
            ' Missing lets Word apply its defaults to the rest.
            Dim OpenArguments(11) As Object
            OpenArguments(0) = Me.DocumentPath
            OpenArguments(1) = missing
            OpenArguments(2) = If(Me.OutputType = OutputTypes.Pdf, True, False)
            OpenArguments(3) = False
            OpenArguments(4) = missing
            OpenArguments(5) = missing
            OpenArguments(6) = missing
            OpenArguments(7) = missing
            OpenArguments(8) = missing
            OpenArguments(9) = missing
            OpenArguments(10) = missing
            OpenArguments(11) = False

            WordDocument = wordDocs.GetType.InvokeMember("Open", Reflection.BindingFlags.InvokeMethod, Nothing, wordDocs, OpenArguments)


            Try
                Select Case Me.OutputType
                    Case OutputTypes.Pdf
                        ' Positional ExportAsFixedFormat arguments: file, PDF format, no open
                        ' after export, the shared optimization, whole document (From and To of 1
                        ' are then not used), the shared item, properties, tags and font settings,
                        ' KeepIRM True, and the shared bookmark mode.
                        WordDocument.GetType.InvokeMember("ExportAsFixedFormat", Reflection.BindingFlags.InvokeMethod, Nothing, WordDocument, New Object() {Me.DestinationFileName, Word_WdExportFormat_wdExportFormatPDF, False, SharedWordProperties.OptimizeFor, Word_WdExportRange_wdExportAllDocument, CInt(1), CInt(1), SharedWordProperties.ExportItem, SharedWordProperties.IncludeDocProps, True, SharedWordProperties.CreateBookmarks, SharedWordProperties.DocStructureTags, SharedWordProperties.BitmapMissingFonts, False})

                    Case OutputTypes.Office2007
                        Dim FileFormat As Object = 12
                        ' Writes a new file in the given format; the source file itself is not
                        ' overwritten.
                        WordDocument.GetType.InvokeMember("SaveAs", Reflection.BindingFlags.InvokeMethod, Nothing, WordDocument, New Object() {Me.DestinationFileName, FileFormat})

                End Select
            Finally

                'close document Part2: released project 7.1.2019
                'Does not seem like RCW, but just to be sure
                'Following article suggest to close word document twice - preferably in VSTO plugin with word object model
                'https://www.add-in-express.com/support/forums/topic/memory-leaks-in-word-document-transform-using-the-dynamic-word-object/ 

                Try
                    ' A failed Close is only logged, so the outer Finally still runs and can quit
                    ' Word.
                    WordDocument.GetType.InvokeMember("Close", Reflection.BindingFlags.InvokeMethod, Nothing, WordDocument, New Object() {CInt(0)})
                Catch closeEx As Exception
                    Debug_Track138728("Document.Close failed for '" & DocumentPath & "': " & closeEx.ToString)
                End Try
            End Try

        Finally

            ' Also runs when creating Word or opening the file failed; WordApplication is Nothing
            ' if creation itself failed.
            If Not WordApplication Is Nothing Then
                ' Quit the application only if we started it; never touch a pre-existing instance.
                ' The waiting/killing of the owned process happens in EnsureOwnedWordProcessExited()
                ' after the COM cleanup, so the process is guaranteed to be gone when Convert() returns.
                If ownsNewWordProcess Then
                    Try
                        WordApplication.GetType.InvokeMember("Quit", Reflection.BindingFlags.InvokeMethod, Nothing, WordApplication, New Object() {CInt(0)})
                    Catch quitEx As Exception
                        Debug_Track138728("Application.Quit failed: " & quitEx.ToString)
                    End Try
                ElseIf displayAlertsBeforeChange IsNot Nothing Then
                    ' Restore the alerts only on an instance that stays open.
                    Try
                        WordApplicationType.InvokeMember("DisplayAlerts", Reflection.BindingFlags.SetProperty, Nothing, WordApplication, New Object() {displayAlertsBeforeChange})
                    Catch alertsEx As Exception
                        Debug_Track138728("Restoring DisplayAlerts failed: " & alertsEx.ToString)
                    End Try
                End If
            End If

        End Try
        ' Dropping the references lets the garbage collection in Convert release the Word
        ' wrappers.
        WordDocument = Nothing
        WordApplicationType = Nothing
        WordApplication = Nothing

    End Sub

    ''' <summary>
    ''' Returns an empty list if enumerating processes fails, which makes every later process look
    ''' new.
    ''' </summary>
    Private Shared Function GetWordProcessIds() As List(Of Integer)
        Dim ReturnValue As New List(Of Integer)
        Try
            Dim Processes() As Process = Process.GetProcessesByName(WORD_PROCESS_NAME)
            For Each WordProcess As Process In Processes
                ReturnValue.Add(WordProcess.Id)
            Next
        Catch
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Returns -1 both when the property read fails and when it yields Nothing.
    ''' </summary>
    Private Shared Function GetDocumentsCount(documents As Object) As Integer
        Try
            Dim documentsCount As Object = documents.GetType.InvokeMember("Count", Reflection.BindingFlags.GetProperty, Nothing, documents, Nothing)
            If documentsCount Is Nothing Then
                Return -1
            End If
            Return CInt(documentsCount)
        Catch
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Example: before {100}, after {100, 200} gives 200; after {100, 200, 300} gives 0, since two
    ''' new processes cannot be told apart.
    ''' </summary>
    Private Shared Function GetStartedWordProcessId(processIdsBeforeStart As List(Of Integer)) As Integer
        Dim newProcessIds As New List(Of Integer)
        For Each wordProcessId As Integer In GetWordProcessIds()
            If Not processIdsBeforeStart.Contains(wordProcessId) Then
                newProcessIds.Add(wordProcessId)
            End If
        Next

        If newProcessIds.Count = 1 Then
            Return newProcessIds(0)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Waits for the Word process started by this call to end after Quit, kills it after the
    ''' timeout, and always resets the id so a later call cannot act on a stale one.
    ''' </summary>
    Private Sub EnsureOwnedWordProcessExited()
        If OwnedWordProcessId = 0 Then
            Return
        End If
        Try
            ' GetProcessById throws ArgumentException when no process with that id is running,
            ' which the first Catch treats as already exited.
            Dim ownedWordProcess As Process = Process.GetProcessById(OwnedWordProcessId)
            If ownedWordProcess IsNot Nothing AndAlso Not ownedWordProcess.HasExited Then
                If Not ownedWordProcess.WaitForExit(WORD_QUIT_TIMEOUT_MS) Then
                    Debug_Track138728("Word process " & OwnedWordProcessId.ToString & " did not exit on Quit and was killed")
                    ownedWordProcess.Kill()
                End If
            End If
        Catch ex As ArgumentException
            ' The process has already exited, nothing left to do.
        Catch ex As Exception
            Debug_Track138728("Checking whether Word process " & OwnedWordProcessId.ToString & " exited failed: " & ex.ToString)
        End Try
        OwnedWordProcessId = 0
    End Sub

    ''' <summary>
    ''' No Quit is issued for PowerPoint; the instance is found afterwards by its KillGuid caption
    ''' and closed in EnsureProcessKilled.
    ''' </summary>
    Private Sub DoConversionPpt()
        Dim PowerpointType As Type
        Dim Powerpoint, Presentation As Object

        Dim missing As Object = System.Reflection.Missing.Value

        PowerpointType = Type.GetTypeFromProgID("PowerPoint.Application")
        Powerpoint = Activator.CreateInstance(PowerpointType)
        PowerpointType.InvokeMember("DisplayAlerts", Reflection.BindingFlags.SetProperty, Nothing, Powerpoint, New Object() {CInt(1)})
        ' The caption is what EnsureProcessKilled later searches for with FindWindow.
        PowerpointType.InvokeMember("Caption", Reflection.BindingFlags.SetProperty, Nothing, Powerpoint, New Object() {Me.KillGuid})

        Dim wpptprs As Object = PowerpointType.InvokeMember("Presentations", Reflection.BindingFlags.GetProperty, Nothing, Powerpoint, Nothing)

        'Now open the presentation

        Presentation = wpptprs.GetType.InvokeMember("Open", Reflection.BindingFlags.InvokeMethod, Nothing, wpptprs, New Object() {Me.DocumentPath, CInt(1), missing, CInt(0)})

        ' The range added to PrintOptions.Ranges is passed as the PrintRange argument of the
        ' export below.
        Dim lngPrntOpt As Object = Presentation.GetType.InvokeMember("PrintOptions", Reflection.BindingFlags.GetProperty, Nothing, Presentation, Nothing)
        Dim lngPrntRng As Object = lngPrntOpt.GetType.InvokeMember("Ranges", Reflection.BindingFlags.GetProperty, Nothing, lngPrntOpt, Nothing)
        Dim lngPrntRngAdd As Object = lngPrntRng.GetType.InvokeMember("Add", Reflection.BindingFlags.InvokeMethod, Nothing, lngPrntRng, New Object() {CInt(1), CInt(1)})

        Try

            Select Case Me.OutputType
                Case OutputTypes.Pdf
                    ' Expression.ExportAsFixedFormat(Path, FixedFormatType, Intent, FrameSlides, _
                    ' HandoutOrder, OutputType, PrintHiddenSlides, PrintRange, RangeType, _
                    ' SlideShowName, IncludeDocProperties, KeepIRMSettings, DocStructureTags, _
                    ' BitmapMissingFonts, UseISO19005_1, FixedFormatExtClassPtr)

                    Presentation.GetType.InvokeMember("ExportAsFixedFormat", Reflection.BindingFlags.InvokeMethod, Nothing, Presentation, New Object() {Me.DestinationFileName, CInt(2), CInt(2), CInt(0), CInt(1), CInt(1), CInt(0), lngPrntRngAdd, CInt(1), "", False, True, True, True, Me.UsePdfA, missing})

                Case OutputTypes.Office2007
                    ' SaveCopyAs writes a copy in the numeric format given and leaves the open
                    ' presentation unchanged.
                    Presentation.GetType.InvokeMember("SaveCopyAs", Reflection.BindingFlags.InvokeMethod, Nothing, Presentation, New Object() {Me.DestinationFileName, 24})

            End Select


        Finally

            Try
                ' Close errors are swallowed so the references are still cleared.
                If Not Presentation Is Nothing Then
                    Presentation.GetType.InvokeMember("Close", Reflection.BindingFlags.InvokeMethod, Nothing, Presentation, Nothing)
                End If
            Catch

            End Try

            Presentation = Nothing

            PowerpointType = Nothing
            Powerpoint = Nothing
            wpptprs = Nothing

        End Try

        ' Clearing the references lets the collection in Convert release the PowerPoint wrappers.
        Presentation = Nothing

        PowerpointType = Nothing
        Powerpoint = Nothing


    End Sub

    Private Sub DoConversionXls()
        Dim ExcelApplicationType As Type
        Dim ExcelApplication, ExcelWorkBooks, ExcelWorkbook, ExcelWorkSheet As Object

        ' Holds the thread's current culture, whatever it is, so the outer Finally can restore it.
        Dim InvariantCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' Every Excel call runs under en-US and the original culture returns even when the
        ' conversion throws.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Dim missing As Object = System.Reflection.Missing.Value
        Try

            ExcelApplicationType = Type.GetTypeFromProgID("Excel.Application")
            ExcelApplication = Activator.CreateInstance(ExcelApplicationType)
            ExcelApplicationType.InvokeMember("DisplayAlerts", Reflection.BindingFlags.SetProperty, Nothing, ExcelApplication, New Object() {0})
            ExcelApplicationType.InvokeMember("Visible", Reflection.BindingFlags.SetProperty, Nothing, ExcelApplication, New Object() {False})
            ExcelApplicationType.InvokeMember("Caption", Reflection.BindingFlags.SetProperty, Nothing, ExcelApplication, New Object() {Me.KillGuid})
            ExcelWorkBooks = ExcelApplicationType.InvokeMember("Workbooks", Reflection.BindingFlags.GetProperty, Nothing, ExcelApplication, Nothing)
            ' Positional Workbooks.Open arguments: the file, UpdateLinks left to Excel, ReadOnly
            ' True, and the rest left to Excel's defaults.
            ExcelWorkbook = ExcelWorkBooks.GetType.InvokeMember("Open", Reflection.BindingFlags.InvokeMethod, Nothing, ExcelWorkBooks, New Object() {Me.DocumentPath, missing, True, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing})

            ' When the flag is off the worksheet stays Nothing and only the workbook is exported.
            If Me.ExcelConvertorDescriptor.ConvertActiveSheet Then
                ExcelWorkSheet = ExcelWorkbook.GetType.InvokeMember("ActiveSheet", Reflection.BindingFlags.GetProperty, Nothing, ExcelWorkbook, Nothing)
            End If


            Try

                Select Case Me.OutputType
                    Case OutputTypes.Pdf
                        ' Below the defination of parameter for Exportasfixedformat
                        ' Expression.Exportasfixedformat(Type, Filename, Quality, Includedocproperties, Ignoreprintareas, From, To, Openafterpublish)

                        If Me.ExcelConvertorDescriptor.ConvertActiveSheet Then
                            ' Exports just the active sheet, using quality, properties and
                            ' print-area settings from the descriptor.
                            ExcelWorkSheet.GetType.InvokeMember("ExportAsFixedFormat", Reflection.BindingFlags.InvokeMethod, Nothing, ExcelWorkSheet, New Object() {0, Me.DestinationFileName, Me.ExcelConvertorDescriptor.Quality, Me.ExcelConvertorDescriptor.IncludeDocProperties, Me.ExcelConvertorDescriptor.IgnorePrintAreas})
                        Else
                            ExcelWorkbook.GetType.InvokeMember("ExportAsFixedFormat", Reflection.BindingFlags.InvokeMethod, Nothing, ExcelWorkbook, New Object() {0, Me.DestinationFileName, Me.ExcelConvertorDescriptor.Quality, Me.ExcelConvertorDescriptor.IncludeDocProperties, Me.ExcelConvertorDescriptor.IgnorePrintAreas})
                        End If

                    Case OutputTypes.Office2007
                        ' LEN-1458: release 6.2.2015
                        ExcelWorkbook.GetType.InvokeMember("DoNotPromptForConvert", Reflection.BindingFlags.SetProperty, Nothing, ExcelWorkbook, New Object() {True})

                        'xlOpenXMLWorkbookMacroEnabled = 52, 'XMLWorkbookMacroEnabled 
                        'xlOpenXMLWorkbook = 51, 'XMLWorkbook 
                        'xlOpenXMLTemplate = 54, 'XMLTemplate
                        'CompatibilityMode:=False(not necessary according to reported Gap 8)
                        'LEN-3420
                        ExcelWorkbook.GetType.InvokeMember("SaveAs", Reflection.BindingFlags.InvokeMethod, Nothing, ExcelWorkbook, New Object() {Me.DestinationFileName, 51})
                End Select

            Finally
                Try
                    ' Closed without arguments after export or SaveAs; errors are swallowed so the
                    ' outer Finally still quits Excel.
                    ExcelWorkbook.GetType.InvokeMember("Close", Reflection.BindingFlags.InvokeMethod, Nothing, ExcelWorkbook, Nothing)
                Catch

                End Try
            End Try

        Finally

            ' Quit is attempted only when the application was created, and its errors are
            ' swallowed so the culture is still restored.
            If ExcelApplication IsNot Nothing Then
                Try
                    ExcelApplicationType.InvokeMember("Quit", Reflection.BindingFlags.InvokeMethod, Nothing, ExcelApplication, Nothing)
                Catch

                End Try
            End If
            Thread.CurrentThread.CurrentCulture = InvariantCulture


        End Try


        ' Clearing the references lets the garbage collection in Convert release the Excel
        ' wrappers.
        ExcelWorkSheet = Nothing
        ExcelWorkbook = Nothing
        ExcelApplication = Nothing
        ExcelApplicationType = Nothing

    End Sub


    ''' <summary>
    ''' With a zero handle the window is found by its exact caption; if none is found, nothing
    ''' happens. When the owning process id cannot be read, EndTask closes the window and a failure
    ''' throws ApplicationException out of Convert. Otherwise CloseMainWindow only posts a close
    ''' request and HasExited is checked right away without waiting, so a process still running at
    ''' that moment is killed. Word windows never get the caption, so Word is handled by
    ''' EnsureOwnedWordProcessExited instead.
    ''' </summary>
    Private Sub EnsureProcessKilled(ByVal mainWindowHandle As IntPtr, ByVal caption As String)
        'This method ensures that saver application is killed
        SetLastError(0)
        Dim processId As Integer

        If mainWindowHandle.Equals(IntPtr.Zero) Then
            mainWindowHandle = FindWindow(vbNullString, caption)


        End If

        If Not mainWindowHandle.Equals(IntPtr.Zero) Then

            GetWindowThreadProcessId(mainWindowHandle, processId)

            If (processId = 0) Then

                If EndTask(mainWindowHandle) = 0 Then
                    Throw New ApplicationException("Failed to close.")

                End If
            Else
                Dim newWordProc As Process
                newWordProc = Process.GetProcessById(processId)

                newWordProc.CloseMainWindow()
                newWordProc.Refresh()
                If (Not newWordProc.HasExited) Then
                    newWordProc.Kill()
                End If
            End If

        End If
    End Sub
End Class
