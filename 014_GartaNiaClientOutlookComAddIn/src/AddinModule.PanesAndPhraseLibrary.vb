' Registers and shows the add-in's Office task panes (signing, phrase library, distribution merge)
' and resolves which server-side checked-out document matches the file open in the host
' application. GetSourcePath reads the active file's path and read-only flag from whichever Office
' host is loaded. GetCurrentDocument compares that path against the cached checked-out list, and
' GetCurrentDocumentId, GetCurrentTemplateId and IsSigningAllowed derive their answers from that
' match. The checked-out and most-recently-used lists are cached and share the single
' NeedRefreshMruCashe flag. Ribbon clicks go through ShowPane, which either registers a new pane
' item or refreshes the one already registered.
Imports DevComponents.DotNetBar
Imports Microsoft.Office.Core
Imports GartaNia.Fundamentals.Extensions
Imports AddinExpress
Imports AddinExpress.MSO
Imports AddinExpress.XL
Imports AddinExpress.WD
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals
Imports ds = GartaNia.Server.Interface.V2

Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

    ''' <summary>
    ''' Registers the signing task pane for Word or Excel, once per session, by adding a collection
    ''' item to the host's task pane manager. The class name string is used both to detect an
    ''' existing registration and as the pane's class, so the two literals must stay identical.
    ''' </summary>
    Public Sub ShowSigningPane()
        ' Set before the host check, so the flag reads True even when the host is neither Word nor
        ' Excel or the pane is already registered.
        IsSigningShown = True
        If HostApplicationType = ADXOfficeHostApp.ohaWord Then
            ' An item with the signing class name means the pane was registered earlier; returning
            ' here keeps a second pane item from being added.
            For Each item As WD.ADXWordTaskPanesCollectionItem In GartaNiaAdxWordTaskPanesManager.Items
                If item.TaskPaneClassName = "GartaNia.Client.OutlookComAddIn.SigningADXWordTaskPane" Then
                    Return
                End If
            Next
            ' The item is added to the manager first and configured afterwards, inside the With
            ' block.
            SigningAdxWordTaskPanesCollectionItem = New WD.ADXWordTaskPanesCollectionItem(components)
            GartaNiaAdxWordTaskPanesManager.Items.Add(SigningAdxWordTaskPanesCollectionItem)
            With SigningAdxWordTaskPanesCollectionItem
                .AllowedDropPositions = AddinExpress.WD.ADXWordAllowedDropPositions.wdAllowedDropPositionNone
                .AlwaysShowHeader = True
                .CloseButton = True
                ' Floating, with no allowed drop positions, so the user can't dock the signing
                ' pane.
                .Position = AddinExpress.WD.ADXWordTaskPanePosition.wdTaskPanePositionFloating
                .TaskPaneClassName = "GartaNia.Client.OutlookComAddIn.SigningADXWordTaskPane"
                .UseOfficeThemeForBackground = True
            End With

        ElseIf HostApplicationType = ADXOfficeHostApp.ohaExcel Then
            ' Excel branch: same duplicate check and setup as Word, using the Excel task pane
            ' types and class name.
            For Each item As XL.ADXExcelTaskPanesCollectionItem In GartaNiaAdxExcelTaskPanesManager.Items
                If item.TaskPaneClassName = "GartaNia.Client.OutlookComAddIn.SigningADXExcelTaskPane" Then
                    Return
                End If
            Next

            SigningAdxExcelTaskPanesCollectionItem = New XL.ADXExcelTaskPanesCollectionItem(components)
            GartaNiaAdxExcelTaskPanesManager.Items.Add(SigningAdxExcelTaskPanesCollectionItem)
            With SigningAdxExcelTaskPanesCollectionItem
                'Signing specific
                .AllowedDropPositions = AddinExpress.XL.ADXExcelAllowedDropPositions.xlAllowedDropPositionNone


                'Common for ADXExcelTaskPanesCollectionItem 
                .AlwaysShowHeader = True
                .CloseButton = True
                .Position = AddinExpress.XL.ADXExcelTaskPanePosition.xlTaskPanePositionFloating
                .TaskPaneClassName = "GartaNia.Client.OutlookComAddIn.SigningADXExcelTaskPane"
                .UseOfficeThemeForBackground = True
            End With
        Else
            'for other office hosts
        End If
    End Sub
    ''' <summary>
    ''' Hides whichever signing pane instances exist. The registered items stay in their managers.
    ''' </summary>
    Public Sub HideSigningPane()
        ' Any exception from hiding is swallowed, so the call never fails toward the ribbon
        ' handlers.
        Try
            ' Word items expose CurrentTaskPaneInstance while Excel items expose TaskPaneInstance.
            ' Each field is checked for Nothing because only the branch for the current host ever
            ' assigned it.
            If SigningAdxWordTaskPanesCollectionItem IsNot Nothing AndAlso Not SigningAdxWordTaskPanesCollectionItem.CurrentTaskPaneInstance Is Nothing Then
                SigningAdxWordTaskPanesCollectionItem.CurrentTaskPaneInstance.Hide()
            End If
            If SigningAdxExcelTaskPanesCollectionItem IsNot Nothing AndAlso Not SigningAdxExcelTaskPanesCollectionItem.TaskPaneInstance Is Nothing Then
                SigningAdxExcelTaskPanesCollectionItem.TaskPaneInstance.Hide()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns the normalized full path of the active document in the current host, or an empty
    ''' string, and reports its read-only state through isReadOnly. Hosts without a Case here, such
    ''' as Outlook, return the empty string and leave isReadOnly untouched.
    ''' </summary>
    Public Function GetSourcePath(Optional ByRef isReadOnly As Boolean = False) As String
        Dim _sourcePath As String = String.Empty

        ' Each host branch runs the same retry loop. COM exceptions with the HResult filtered
        ' below are retried, and any other exception propagates to the caller.
        Select Case Me.HostType
            Case ADXOfficeHostApp.ohaExcel
                ' Excel COM retry loop for RPC_E_CALL_REJECTED
                Const maxRetries As Integer = 2
                ' With maxRetries = 2 the loop runs while trial is 0, 1 or 2, so there are at most
                ' three attempts.
                Dim trial As Integer = 0
                Dim success As Boolean = False
                ' The loop also repeats when no workbook is active yet. It gives up with an empty
                ' path after waits of 0, 500 and 1000 ms (1.5 s in total).
                While Not success AndAlso trial <= maxRetries
                    Try
                        If Me.ExcelApp.Workbooks.Count > 0 AndAlso Me.ExcelApp.ActiveWorkbook IsNot Nothing Then
                            ' The thread culture is switched to Excel's UI language ID, whatever
                            ' the variable name suggests, only while the path and read-only flag
                            ' are read.
                            Dim cultureBefore As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                            Dim englishUsCulture As New CultureInfo(Me.ExcelApp.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))
                            Threading.Thread.CurrentThread.CurrentCulture = englishUsCulture
                            Try
                                _sourcePath = UserInterface.OneDrive.CheckOutPathConverter.NormalizeOfficeDocumentPath(CType(Me.ExcelApp.ActiveWorkbook, Excel.Workbook).Path, CType(Me.ExcelApp.ActiveWorkbook, Excel.Workbook).Name)
                                isReadOnly = CType(Me.ExcelApp.ActiveWorkbook, Excel.Workbook).ReadOnly
                            Finally
                                ' The Finally restores the caller's culture even if reading the
                                ' workbook throws.
                                Threading.Thread.CurrentThread.CurrentCulture = cultureBefore
                            End Try
                            success = True
                        Else
                            ' Backoff grows with trial: 500 * trial ms, so the first empty check
                            ' does not wait at all.
                            Threading.Thread.Sleep(500 * (trial))
                        End If
                        trial += 1
                    Catch comEx As System.Runtime.InteropServices.COMException When comEx.HResult = -2147418111
                        ' trial is incremented before the sleep, so rejected calls wait 500 ms and
                        ' then 1000 ms. When trial reaches 3, the loop logs and exits with
                        ' whatever _sourcePath holds, usually empty.
                        trial += 1
                        If trial <= maxRetries Then
                            Track("Excel RPC_E_CALL_REJECTED, retry " & trial.ToString())
                            Threading.Thread.Sleep(500 * (trial))
                        Else
                            Track("Excel RPC_E_CALL_REJECTED, max retries exceeded")
                        End If
                    End Try
                End While

            ' Word allows six attempts (trial 0 to 5). With no open document the waits add up to
            ' 0+500+1000+1500+2000+2500 = 7.5 s before an empty path is returned.
            Case ADXOfficeHostApp.ohaWord
                ' Word COM retry loop for RPC_E_CALL_REJECTED
                Const maxRetries As Integer = 5
                Dim trial As Integer = 0
                Dim success As Boolean = False
                While Not success AndAlso trial <= maxRetries
                    Try
                        ' Diagnostic tracing. The Documents.Count call here is itself a COM call
                        ' and can raise the rejected-call exception handled below.
                        Track("GetSourcePath 1")
                        Track("GetSourcePath WordApp.Documents.Count " & WordApp.Documents.Count.ToString())
                        If WordApp.Documents.Count > 0 AndAlso WordApp.ActiveDocument IsNot Nothing Then
                            Track("GetSourcePath 2")

                            _sourcePath = UserInterface.OneDrive.CheckOutPathConverter.NormalizeOfficeDocumentPath(CType(Me.WordApp.ActiveDocument, Word.Document).Path, CType(Me.WordApp.ActiveDocument, Word.Document).Name)
                            isReadOnly = CType(Me.WordApp.ActiveDocument, Word.Document).ReadOnly
                            success = True
                        Else
                            ' Same growing wait as the Excel branch, while Word has no active
                            ' document.
                            Threading.Thread.Sleep(500 * (trial))
                        End If
                        trial += 1
                    Catch comEx As System.Runtime.InteropServices.COMException When comEx.HResult = -2147418111
                        trial += 1
                        If trial <= maxRetries Then
                            Track("Word RPC_E_CALL_REJECTED, retry " & trial.ToString())
                            Threading.Thread.Sleep(500 * (trial))
                        Else
                            Track("Word RPC_E_CALL_REJECTED, max retries exceeded")
                        End If
                    End Try
                End While

            ' PowerPoint uses the same six-attempt loop, reading the active presentation's path,
            ' name and read-only flag.
            Case ADXOfficeHostApp.ohaPowerPoint
                ' PowerPoint COM retry loop for RPC_E_CALL_REJECTED
                Const maxRetries As Integer = 5
                Dim trial As Integer = 0
                Dim success As Boolean = False
                While Not success AndAlso trial <= maxRetries
                    Try
                        If Me.PowerPointApp.Presentations.Count > 0 AndAlso Me.PowerPointApp.ActivePresentation IsNot Nothing Then

                            _sourcePath = UserInterface.OneDrive.CheckOutPathConverter.NormalizeOfficeDocumentPath(CType(Me.PowerPointApp.ActivePresentation, PowerPoint.Presentation).Path, CType(Me.PowerPointApp.ActivePresentation, PowerPoint.Presentation).Name)
                            isReadOnly = CType(Me.PowerPointApp.ActivePresentation, PowerPoint.Presentation).ReadOnly
                            success = True
                        Else
                            Threading.Thread.Sleep(500 * (trial))
                        End If
                        trial += 1
                    Catch comEx As System.Runtime.InteropServices.COMException When comEx.HResult = -2147418111
                        trial += 1
                        If trial <= maxRetries Then
                            Track("PowerPoint RPC_E_CALL_REJECTED, retry " & trial.ToString())
                            Threading.Thread.Sleep(500 * (trial))
                        Else
                            Track("PowerPoint RPC_E_CALL_REJECTED, max retries exceeded")
                        End If
                    End Try
                End While

            ' Visio uses the same six-attempt loop against the active document.
            Case ADXOfficeHostApp.ohaVisio
                ' Visio COM retry loop for RPC_E_CALL_REJECTED
                Const maxRetries As Integer = 5
                Dim trial As Integer = 0
                Dim success As Boolean = False
                While Not success AndAlso trial <= maxRetries
                    Try
                        If Me.VisioApp.Documents.Count > 0 AndAlso Me.VisioApp.ActiveDocument IsNot Nothing Then

                            _sourcePath = UserInterface.OneDrive.CheckOutPathConverter.NormalizeOfficeDocumentPath(CType(Me.VisioApp.ActiveDocument, Visio.Document).Path, CType(Me.VisioApp.ActiveDocument, Visio.Document).Name)
                            isReadOnly = CType(Me.VisioApp.ActiveDocument, Visio.Document).ReadOnly
                            success = True
                        Else
                            Threading.Thread.Sleep(500 * (trial))
                        End If
                        trial += 1
                    Catch comEx As System.Runtime.InteropServices.COMException When comEx.HResult = -2147418111
                        trial += 1
                        If trial <= maxRetries Then
                            Track("Visio RPC_E_CALL_REJECTED, retry " & trial.ToString())
                            Threading.Thread.Sleep(500 * (trial))
                        Else
                            Track("Visio RPC_E_CALL_REJECTED, max retries exceeded")
                        End If
                    End Try
                End While

            ' Project uses the same six-attempt loop against the active project.
            Case ADXOfficeHostApp.ohaProject
                ' Project COM retry loop for RPC_E_CALL_REJECTED
                Const maxRetries As Integer = 5
                Dim trial As Integer = 0
                Dim success As Boolean = False
                While Not success AndAlso trial <= maxRetries
                    Try
                        If Me.MSProjectApp.Projects.Count > 0 AndAlso Me.MSProjectApp.ActiveProject IsNot Nothing Then

                            _sourcePath = UserInterface.OneDrive.CheckOutPathConverter.NormalizeOfficeDocumentPath(CType(Me.MSProjectApp.ActiveProject, MSProject.Project).Path, CType(Me.MSProjectApp.ActiveProject, MSProject.Project).Name)
                            isReadOnly = CType(Me.MSProjectApp.ActiveProject, MSProject.Project).ReadOnly
                            ' The Project path is forced to end in .mpp so it can be matched
                            ' against stored check-out paths. For example, a normalized path
                            ' ending in "\Plan" becomes "\Plan.mpp", while "\Plan.MPP" stays
                            ' unchanged because the test ignores case.
                            If Not String.IsNullOrEmpty(_sourcePath) AndAlso Not _sourcePath.EndsWith(".mpp", System.StringComparison.OrdinalIgnoreCase) Then
                                _sourcePath &= ".mpp"
                            End If
                            success = True
                        Else
                            Threading.Thread.Sleep(500 * (trial))
                        End If
                        trial += 1
                    Catch comEx As System.Runtime.InteropServices.COMException When comEx.HResult = -2147418111
                        trial += 1
                        If trial <= maxRetries Then
                            Track("Project RPC_E_CALL_REJECTED, retry " & trial.ToString())
                            Threading.Thread.Sleep(500 * (trial))
                        Else
                            Track("Project RPC_E_CALL_REJECTED, max retries exceeded")
                        End If
                    End Try
                End While

        End Select
        ' Empty when the host is unsupported, no document became active, or every attempt was
        ' rejected.
        Return _sourcePath

    End Function


#Region "Common code to check out / check in documents"

    ''' <summary>
    ''' Finds the checked-out document record that matches the file open in the host. It returns
    ''' Nothing when the path is empty, no provider is connected, nothing matches, or an exception
    ''' occurs; in the last case ExceptionOccured is also set to True.
    ''' </summary>
    Public Function GetCurrentDocument(Optional ByVal Context As Object = Nothing, Optional ByRef ExceptionOccured As Boolean = False) As GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument

        Dim mostRecentlyUsedDocument As GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument = Nothing

        Try
            Dim isReadOnly As Boolean = False
            Dim sourcePath As String
            ' Without a context the host's active document is used; with one, the overload taking
            ' the context resolves the path.
            If Context Is Nothing Then
                sourcePath = Me.GetSourcePath(isReadOnly)
            Else
                sourcePath = Me.GetSourcePath(Context, isReadOnly)
            End If

            ' An unsaved document yields an empty path and skips the server lookup entirely.
            If Not String.IsNullOrEmpty(sourcePath) AndAlso Engine.Provider IsNot Nothing Then
                Dim checkOutList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem) = Me.CheckedOutDocuments


                ' The connection is marked restored before the checked-out list is read, and that
                ' read may reach the server when the cache needs refreshing.
                Engine.ConnectionCheck.ConnectionRestored()
                If checkOutList IsNot Nothing Then

                    ' Paths are compared with IsPathesToTheSameDocument rather than plain string
                    ' equality, and the first matching entry wins.
                    For Each checkOutDocument As GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument In checkOutList
                        If Client.UserInterface.OneDrive.CheckOutPathConverter.IsPathesToTheSameDocument(checkOutDocument.CheckOutPath, sourcePath) Then
                            mostRecentlyUsedDocument = checkOutDocument
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Only communication failures flip the connection state to lost. Every exception is
            ' still absorbed, so callers must check ExceptionOccured to tell a failure from "not
            ' checked out".
            If Engine.ConnectionCheck.IsCommunicationException(ex) Then
                Engine.ConnectionCheck.ConnectionLost()
            End If
            ' ExceptionOccured is ByRef and is set only here; the caller's initial value is
            ' otherwise left as it was.
            ExceptionOccured = True

        End Try

        Return mostRecentlyUsedDocument

    End Function

    ''' <summary>
    ''' Plain pass-through to _OpenedFiles with no copying or validation.
    ''' </summary>
    Public Property OpenedFiles As List(Of String)
        Set(value As List(Of String))
            _OpenedFiles = value
        End Set
        Get
            Return _OpenedFiles
        End Get
    End Property

    ''' <summary>
    ''' MRU [CHECK OUT LIST PLUS BASE 50 LSIT] documents loading
    ''' </summary>
    ''' <value>The checked out documents.</value>
    ''' <returns>the CheckOutList object</returns>
    ''' <remarks>For updating CheckOutList cash sets NeedRefreshMruCashe in to True</remarks>
    Public ReadOnly Property CheckedOutDocuments As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem)
        Get

            ' Loaded lazily and then cached. NeedRefreshMruCashe is shared with
            ' MostRecentlyUsedDocuments and each getter clears it after loading, so one refresh
            ' request reloads only whichever list is read first.
            If (_CheckedOutDocuments Is Nothing OrElse NeedRefreshMruCashe) Then
                ' A cloned provider is used for the load and disposed in the Finally, so
                ' Engine.Provider itself is never disposed here.
                Dim provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider = Engine.Provider.Clone()
                Try
                    _CheckedOutDocuments = GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem.LoadCheckedOutDocuments(provider, True, True, -1)
                Finally
                    ' Load exceptions are not caught in this getter; they propagate and leave the
                    ' refresh flag set, so the next read tries again.
                    If provider IsNot Nothing Then provider.Dispose()
                    provider = Nothing
                End Try
                ' Reached only after a successful load.
                NeedRefreshMruCashe = False
            End If
            Return _CheckedOutDocuments
        End Get
    End Property

    ''' <summary>
    ''' MRU [CHECK OUT LIST PLUS BASE 50 LSIT] documents loading
    ''' </summary>
    ''' <value>The checked out documents.</value>
    ''' <returns>the MostRecentlyUsedList object</returns>
    ''' <remarks>For updating MostRecentlyUsedList cash sets NeedRefreshMruCashe in to True</remarks>
    Public ReadOnly Property MostRecentlyUsedDocuments As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem)
        Get

            ' Same lazy cache and shared refresh flag as CheckedOutDocuments.
            If (_MostRecentlyUsedDocuments Is Nothing OrElse NeedRefreshMruCashe) Then
                Dim provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider = Engine.Provider.Clone()
                Try
                    ' Unlike CheckedOutDocuments, any load failure is swallowed. The previous
                    ' cached list, or Nothing on the first load, is returned, and the flag is
                    ' still cleared below.
                    _MostRecentlyUsedDocuments = GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem.LoadMostRecentlyUsedDocuments(provider, 50, True)
                Catch ex As Exception

                Finally
                    If provider IsNot Nothing Then provider.Dispose()
                    provider = Nothing
                End Try

                ' Cleared even after a failed load, so no reload happens until the flag is set
                ' again.
                NeedRefreshMruCashe = False
            End If
            Return _MostRecentlyUsedDocuments
        End Get
    End Property

    ''' <summary>
    ''' Record ID of the checked-out document open in the host, or 0 when there is none. A lookup
    ''' failure also yields 0 because the exception flag is not inspected.
    ''' </summary>
    Public Function GetCurrentDocumentId() As Integer
        Dim recordId As Integer = 0

        Dim exception As Boolean = False
        Dim doc As GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument = Me.GetCurrentDocument(Nothing, exception)
        If doc IsNot Nothing Then
            recordId = doc.RecordId
        End If
        Return recordId
    End Function

    ''' <summary>
    ''' Returns the record ID only when the matched entry is a template, which the code recognizes
    ''' as FileId = -1 together with DocumentType Template; otherwise it returns 0.
    ''' </summary>
    Public Function GetCurrentTemplateId() As Integer
        Dim recordId As Integer = 0

        Dim exception As Boolean = False
        Dim doc As GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument = Me.GetCurrentDocument(Nothing, exception)
        If doc IsNot Nothing Then
            ' Both conditions must hold; a template type with a real FileId still yields 0.
            If doc.FileId = -1 AndAlso doc.DocumentType = Fundamentals.Enums.DocumentType.Template Then
                recordId = doc.RecordId
            End If

        End If
        Return recordId
    End Function

    ''' <summary>
    ''' Signing is allowed only for the template entries accepted by GetCurrentTemplateId whose
    ''' parent node is one of the two phrase node types below. Failed lookups and unmatched
    ''' documents return False.
    ''' </summary>
    Private Function IsSigningAllowed(Optional ByVal Context As Object = Nothing) As Boolean
        Dim signingAllowed As Boolean = False


        Dim exception As Boolean = False
        Dim doc As GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument = Me.GetCurrentDocument(Context, exception)
        If doc IsNot Nothing Then
            If doc.FileId = -1 AndAlso doc.DocumentType = Fundamentals.Enums.DocumentType.Template Then
                ' Any other parent type leaves signingAllowed False.
                Select Case doc.ParentType
                    Case Fundamentals.Enums.NodeType.TemplatesPhr
                        signingAllowed = True
                    Case Fundamentals.Enums.NodeType.ClientInspectionPhrases
                        signingAllowed = True
                    Case Else

                End Select
            End If
        End If

        Return signingAllowed
    End Function

    ''' <summary>
    ''' Plain pass-through to _TemplateIsOnEdit.
    ''' </summary>
    Public Property TemplateIsOnEdit As Boolean
        Set(value As Boolean)
            _TemplateIsOnEdit = value
        End Set
        Get
            Return _TemplateIsOnEdit
        End Get
    End Property


#End Region

#Region "PhraseLibrary "

    ''' <summary>
    ''' Backed by the hidden client preferences file per instance name. The setter writes through to
    ''' offline storage and the getter re-reads the file on each access, so the stored value, not
    ''' the field, is authoritative while a provider exists.
    ''' </summary>
    Public Property IsPhraseLibraryEnabled As Boolean
        Set(value As Boolean)
            If Engine.Provider IsNot Nothing Then
                ' The preferences are loaded, changed and saved back in one step so that the other
                ' hidden settings in the file are kept.
                Dim hiddenClientPrefs As Fundamentals.Model.Preferences.HiddenClientPreferences = GartaNia.Fundamentals.Model.Preferences.HiddenClientPreferences.LoadSettingsFromFile(Engine.Provider, GartaNiaEnvironments.GetInstance().InstanceName)
                If hiddenClientPrefs IsNot Nothing Then
                    hiddenClientPrefs.IsPhraseLibraryEnabled = value
                    GartaNia.Fundamentals.Model.Providers.Offline.OfflineStorage.UpdateOfflineHiddenClientSettingList(Engine.Provider, hiddenClientPrefs, GartaNiaEnvironments.GetInstance().InstanceName)
                End If
                ' The field is updated even if no preferences could be loaded, in which case
                ' nothing is persisted.
                _IsPhraseLibraryEnabled = value

            Else
                ' Without a provider the value can't be stored, so the flag is forced False
                ' whatever was requested.
                _IsPhraseLibraryEnabled = False

            End If
        End Set
        Get
            ' Each read goes to the preferences file. If the file yields Nothing, the last cached
            ' field value is returned.
            If Engine.Provider IsNot Nothing Then
                Dim hiddenClientPrefs As Fundamentals.Model.Preferences.HiddenClientPreferences = GartaNia.Fundamentals.Model.Preferences.HiddenClientPreferences.LoadSettingsFromFile(Engine.Provider, GartaNiaEnvironments.GetInstance().InstanceName)
                If hiddenClientPrefs IsNot Nothing Then
                    _IsPhraseLibraryEnabled = hiddenClientPrefs.IsPhraseLibraryEnabled
                End If

            Else
                _IsPhraseLibraryEnabled = False
            End If

            Return _IsPhraseLibraryEnabled
        End Get
    End Property

    ''' <summary>
    ''' Set True by ShowPane only when the Word phrase library pane item is first created.
    ''' </summary>
    Public Property IsPhraseLibraryShown As Boolean
        Set(ByVal value As Boolean)
            _IsPhraseLibraryShown = value
        End Set
        Get
            Return _IsPhraseLibraryShown
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Plain pass-through; ShowPane does not set it when it registers the distribution pane.
    ''' </summary>
    Public Property IsDistributionMergeShown As Boolean
        Set(ByVal value As Boolean)
            _IsDistributionMergeShown = value
        End Set
        Get
            Return _IsDistributionMergeShown
        End Get
    End Property

    ''' <summary>
    ''' Dispatches on which ribbon button raised the click, compared by reference. Each pane is
    ''' registered once by class name; later clicks either refresh the existing phrase library view
    ''' or do nothing.
    ''' </summary>
    Public Sub ShowPane(sender As Object)
        If sender Is PhraseLibraryAdxRibbonButton Then
            ' If the Word phrase library item already exists, its live pane instance reloads its
            ' tree and no new item is created.
            For Each item As WD.ADXWordTaskPanesCollectionItem In GartaNiaAdxWordTaskPanesManager.Items
                If item.TaskPaneClassName = "GartaNia.Client.OutlookComAddIn.PhraseLibraryADXWordTaskPane" Then
                    If TypeOf (item) Is WD.ADXWordTaskPanesCollectionItem Then
                        Dim currentItem As WD.ADXWordTaskPanesCollectionItem
                        currentItem = CType(item, WD.ADXWordTaskPanesCollectionItem)
                        ' CurrentTaskPaneInstance can be Nothing when no pane is currently shown,
                        ' and then the refresh is skipped.
                        If Not currentItem Is Nothing AndAlso Not currentItem.CurrentTaskPaneInstance Is Nothing AndAlso TypeOf (currentItem.CurrentTaskPaneInstance) Is PhraseLibraryADXWordTaskPane Then
                            Dim PhraseLibraryADXWordTaskPane As PhraseLibraryADXWordTaskPane
                            PhraseLibraryADXWordTaskPane = TryCast(currentItem.CurrentTaskPaneInstance, PhraseLibraryADXWordTaskPane)
                            If PhraseLibraryADXWordTaskPane IsNot Nothing Then
                                PhraseLibraryADXWordTaskPane.PhraseLibraryPane1RefreshTreeAfterReconnect()
                            End If
                        End If

                    End If
                    ' Returns after the first matching item whether or not a refresh happened.
                    Return
                End If

            Next
            ' Unlike the signing pane, this pane is docked (TaskPaneVisible position) rather than
            ' floating.
            Me.PhraseLibraryAdxWordTaskPanesCollectionItem = New WD.ADXWordTaskPanesCollectionItem(components)
            GartaNiaAdxWordTaskPanesManager.Items.Add(PhraseLibraryAdxWordTaskPanesCollectionItem)
            With PhraseLibraryAdxWordTaskPanesCollectionItem
                .AllowedDropPositions = AddinExpress.WD.ADXWordAllowedDropPositions.wdAllowedDropPositionNone
                .AlwaysShowHeader = True
                .CloseButton = True
                .Position = AddinExpress.WD.ADXWordTaskPanePosition.wdTaskPanePositionTaskPaneVisible

                .TaskPaneClassName = "GartaNia.Client.OutlookComAddIn.PhraseLibraryADXWordTaskPane"
                .UseOfficeThemeForBackground = True
            End With
            ' Set only on first registration; the refresh path above leaves the flag as it was.
            IsPhraseLibraryShown = True

        ElseIf sender Is SigningAdxRibbonButton Then
            ShowSigningPane()
        ElseIf sender Is DistributionMergeAdxRibbonButton Then
            ' The distribution merge pane is registered once and never refreshed; a repeat click
            ' simply returns.
            For Each item As WD.ADXWordTaskPanesCollectionItem In GartaNiaAdxWordTaskPanesManager.Items
                If item.TaskPaneClassName = "GartaNia.Client.OutlookComAddIn.DistributionADXWordTaskPane" Then
                    Return
                End If
            Next
            Me.DistributionMergeAdxWordTaskPanesCollectionItem = New WD.ADXWordTaskPanesCollectionItem(components)
            GartaNiaAdxWordTaskPanesManager.Items.Add(DistributionMergeAdxWordTaskPanesCollectionItem)
            With DistributionMergeAdxWordTaskPanesCollectionItem
                .AllowedDropPositions = AddinExpress.WD.ADXWordAllowedDropPositions.wdAllowedDropPositionNone
                .AlwaysShowHeader = True
                .CloseButton = True
                .Position = AddinExpress.WD.ADXWordTaskPanePosition.wdTaskPanePositionTaskPaneVisible
                .TaskPaneClassName = "GartaNia.Client.OutlookComAddIn.DistributionADXWordTaskPane"
                .UseOfficeThemeForBackground = True
            End With

        ElseIf sender Is PhraseLibraryOutlookRibbonButton Then
            ' Outlook uses the forms manager. An existing phrase library form item means the form
            ' is refreshed through the PhraseLibraryOutlookForm field instead of being
            ' re-registered.
            For Each OlForm As AddinExpress.OL.ADXOlFormsCollectionItem In DocuoNoteAdxOlFormsManager.Items
                If OlForm.FormClassName = "GartaNia.Client.OutlookComAddIn.PhraseLibraryADXOlForm" Then
                    If TypeOf (OlForm) Is AddinExpress.OL.ADXOlFormsCollectionItem Then
                        Dim currentItem As AddinExpress.OL.ADXOlFormsCollectionItem
                        currentItem = CType(OlForm, AddinExpress.OL.ADXOlFormsCollectionItem)
                        ' The refresh depends on the PhraseLibraryOutlookForm field, not on the
                        ' collection item, so it is skipped when that field is Nothing.
                        If Not currentItem Is Nothing AndAlso Not PhraseLibraryOutlookForm Is Nothing AndAlso TypeOf (PhraseLibraryOutlookForm) Is PhraseLibraryADXOlForm Then
                            Dim PhraseLibraryADXOlForm As PhraseLibraryADXOlForm
                            PhraseLibraryADXOlForm = TryCast(PhraseLibraryOutlookForm, PhraseLibraryADXOlForm)
                            If PhraseLibraryADXOlForm IsNot Nothing Then
                                PhraseLibraryADXOlForm.PhraseLibraryPaneRefreshTreeAfterReconnect()
                            End If
                        End If

                    End If
                    Return
                End If
            Next
            ' Configured for mail inspectors as a background page with a cached form and regions.
            ' Here the item is configured before being added to the manager, the reverse of the
            ' Word branches.
            OutlookPhraseMergeCollectionItem = New AddinExpress.OL.ADXOlFormsCollectionItem(components)
            With OutlookPhraseMergeCollectionItem
                .Cached = AddinExpress.OL.ADXOlCachingStrategy.csControlsAndFormRegions
                .FormClassName = "GartaNia.Client.OutlookComAddIn.PhraseLibraryADXOlForm"
                .InspectorItemTypes = AddinExpress.OL.ADXOlInspectorItemTypes.sivInspectorMailItem
                .InspectorLayout = AddinExpress.OL.ADXOlInspectorLayout.ilBackgroundPage
                .AlwaysShowHeader = True
                .CloseButton = True
            End With
            DocuoNoteAdxOlFormsManager.Items.Add(OutlookPhraseMergeCollectionItem)
            ' ApplyTo the active inspector makes the new form appear in the mail window already
            ' open, not only in inspectors opened later.
            OutlookPhraseMergeCollectionItem.ApplyTo(OutlookApp.ActiveInspector)


        End If


    End Sub

#Region "Ribbon Outlook Phrase Menu"

    ''' <summary>
    ''' Outlook phrase button handler: checks the server version, registers or refreshes the form,
    ''' persists the enabled flag, hides this button and shows the form.
    ''' </summary>
    Private Sub PhraseLibraryOutlookRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles PhraseLibraryOutlookRibbonButton.OnClick
        Try

            ' An incompatible server version ends the click silently before any pane state
            ' changes.
            If (Not Me.InteropInstance.CheckServerVersion()) Then
                Return
            End If

            ShowPane(PhraseLibraryOutlookRibbonButton)
            ' The button is hidden and IsOutlookPhrasesButtonHidden is set once the pane has been
            ' requested.
            PhraseLibraryOutlookRibbonButton.Visible = False
            ' Goes through the property setter, so the enabled state is also written to the
            ' offline hidden preferences when a provider exists.
            Me.IsPhraseLibraryEnabled = True
            ' DirectCast throws if the field holds another type, and Show throws if it is Nothing;
            ' either lands in the Catch below.
            Dim OlForm As PhraseLibraryADXOlForm = DirectCast(PhraseLibraryOutlookForm, PhraseLibraryADXOlForm)
            IsOutlookPhrasesButtonHidden = True

            OlForm.Show()
            ' Runs only after the form has been shown without error.
            ScheduleWarmup()

        Catch ex As System.Exception

            ' Endpoint-not-found inner exceptions, or exception text containing these markers, are
            ' treated as an unreachable server. They are traced and reported with the localized
            ' "unresponsive" label.
            If (ex.InnerException IsNot Nothing AndAlso TypeOf (ex.InnerException) Is ServiceModel.EndpointNotFoundException) OrElse ex.ToString().Contains("The web service call encountered a Communication exception") OrElse ex.ToString().Contains("GartaNiaWcfService.ServiceSoap") Then
                Track("PhraseLibraryOutlookRibbonButton_OnClick: " & ex.ToString())
                Common.MyApplication.MsgBox_OldStyle(GartaNia.Client.Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
            Else
                ' Any other failure shows the raw exception message as a critical box, with no
                ' tracing.
                Common.MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
            End If


        End Try

    End Sub


#End Region
End Class
