' Handles the explorer form's start-up command line and the XML .dno shortcut files passed on it.
' CheckCommandLine picks one primary mode from CommandLines: debug, send-to import, scan-note
' import, a .dno shortcut or automatic file creation. It then runs every extra key that is
' present, such as opening or locating a case, folder or document, and it always clears
' CommandLines at the end. For a shortcut, LoadXmlFromDno parses the file into
' XmlDocumentFromShortcut and the ItemNumber, ActionType, ObjectType and related fields. LoadDno
' then starts a search or calls ShowLocatedObject, which picks a locate routine based on
' ObjectType.
Imports System.ComponentModel
Imports DevComponents.AdvTree.Functions

Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Styles
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Client.UserInterface.UserControls
Imports GartaNia.Client.UserInterface.UserControls.ScanNote
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.UI
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UI.GartaniaTreeView.Nodes
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UserInterface.Designer
Imports GartaNia.Client.UserInterface.Designer.Properties
Imports GartaNia.Client.UserInterface.Designer.Search
Imports GartaNia.Client.UserInterface.Dialogs
Imports GartaNia.Client.UserInterface.Events
Imports GartaNia.Client.UserInterface.Import
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.Task
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Client.GartaNiaFunctionality
Imports AttachmentMode = GartaNia.Client.GartaNiaFunctionality.AttachmentMode
Imports Document = GartaNia.Fundamentals.Model.Document
Imports NodeBase = GartaNia.Fundamentals.Model.Nodes.NodeBase
Imports AddressBookContact = GartaNia.Fundamentals.Model.AddressBook.Contact
Imports GartaNia.Fundamentals.Model.Section
Imports GartaNia.Client.ClientObjects
Imports GartaNia.Client.DectectionClient
Imports GartaNia.Client.HotKeys
Imports GartaNia.Client.IndexingClient
Imports GartaNia.Client.UserInterface.EmailAttachmentDecoders
Imports GartaNia.Client.UserInterface.Forms.Email
Imports DocumentFormat.OpenXml.Office.CustomUI
Imports System.Runtime.InteropServices
Imports GartaNia.Client.GartaNiaMenuClient
Imports GartaNia.Client.UserInterface.DiskSpaceAnalysis
Imports GartaNia.Client.OfflineMode
Imports GartaNia.Client.UserInterface.Properties
Imports System.Runtime.CompilerServices
Imports GartaNia.Client.UserInterface.UserControls.Archive
Imports GartaNia.Client.UserInterface.Designer.Navigator
Imports System.Xml
Imports System.Collections.ObjectModel
Imports GartaNia.Client.Forms

Imports GartaNia.Client.UserInterface.Forms.CreateDocument
Imports GartaNia.Client.UserInterface.Forms.Searching
Imports GartaNia.Client.Product
Imports GartaNia.Client.UserInterface.Dialogs.Commons
Imports GartaNia.Client.MenuClient
Imports GartaNia.Fundamentals.Model.Tables
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.SuperGrid.Style

Namespace UserInterface.Forms


Partial Public Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

    ''' <summary>
    ''' These flag properties only store and return their backing fields, with no side effects or
    ''' checks.
    ''' </summary>
    Public Property ActivateTemplateExplorer() As Boolean
        Get
            Return Me._ActivateTemplateExplorer
        End Get
        Set(ByVal value As Boolean)
            Me._ActivateTemplateExplorer = value
        End Set
    End Property
    Public Property ActivateSharedPropertyForm() As Boolean
        Get
            Return Me._ActivateSharedPropertyForm
        End Get
        Set(ByVal value As Boolean)
            Me._ActivateSharedPropertyForm = value
        End Set
    End Property
    Public Property DoNotActivateExplorer() As Boolean
        Get
            Return Me._DoNotActivateExplorer
        End Get
        Set(ByVal value As Boolean)
            Me._DoNotActivateExplorer = value
        End Set
    End Property

    ''' <summary>
    ''' Called from the logging form
    ''' </summary>
    Private Property CalledFromLoggingForm() As Boolean
        Get
            Return Me._CalledFromLoggingForm
        End Get
        Set(ByVal value As Boolean)
            Me._CalledFromLoggingForm = value
        End Set
    End Property


    Private Property DoNotCreateNewTemplateExploreForm() As Boolean
        Get
            Return Me._DoNotCreateNewTemplateExploreForm
        End Get
        Set(ByVal value As Boolean)
            Me._DoNotCreateNewTemplateExploreForm = value
        End Set
    End Property

    Public Property FocusOuTree() As Boolean
        Get
            Return Me._FocusOuTree
        End Get
        Set(ByVal value As Boolean)
            Me._FocusOuTree = value
        End Set
    End Property
    Public Property FocusOUTreeExplorer() As Boolean
        Get
            Return Me._FocusOUTreeExplorer
        End Get
        Set(ByVal value As Boolean)
            Me._FocusOUTreeExplorer = value
        End Set
    End Property

#Region "Command Line"

    ''' <summary>
    ''' Builds the tree path for a file node with NodeBase.GetTreePath, passing File as both node
    ''' types. It returns Nothing when the path is empty or when any exception is thrown, because
    ''' the exception is swallowed, so callers must test for Nothing instead of catching errors.
    ''' </summary>
    Private Function AutomaticFileCreation_GetCreatedFileNodeList(fileId As Int32) As GartaNiaObjectList(Of NodeBase)

        Try

            Dim templateNodeList = NodeBase.GetTreePath(My.MyApplication.Provider, fileId, NodeType.File, NodeType.File)
            If templateNodeList IsNot Nothing AndAlso templateNodeList.Count > 0 Then
                Return templateNodeList
            End If
        Catch ex As Exception

        End Try


        Return Nothing

    End Function

    ''' <summary>
    ''' False for both a missing collection and an empty one; in either case CheckCommandLine skips
    ''' all processing and only clears CommandLines.
    ''' </summary>
    Private ReadOnly Property CommandLineArgsExists() As Boolean
        Get
            If CommandLines Is Nothing OrElse CommandLines.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Private ReadOnly Property ScanNoteKeyExists() As Boolean
        Get
            Return My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.ScanNote, CommandLines)
        End Get
    End Property

    Private ReadOnly Property SendToKeyExists() As Boolean
        Get
            Return My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.SendTo, CommandLines)
        End Get
    End Property

    Private ReadOnly Property OfflineKeyExists() As Boolean
        Get
            Return False
        End Get
    End Property

    Private ReadOnly Property CheckOfflineKeyExists() As Boolean
        Get
            Return False
        End Get
    End Property

    Private ReadOnly Property DebugKeyExists() As Boolean
        Get
            Return My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.DebugMode, CommandLines)
        End Get
    End Property

    Private ReadOnly Property DebugExtendedKeyExists() As Boolean
        Get
            Return My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.DebugExtendedMode, CommandLines)
        End Get
    End Property

    ''' <summary>
    ''' A .dno path counts only when neither import key is present, so scan-note and send-to
    ''' arguments win over a shortcut. For example, arguments holding the SendTo key and "Item.dno"
    ''' give False here.
    ''' </summary>
    Private ReadOnly Property DnoExists() As Boolean
        Get
            Return Not String.IsNullOrEmpty(PathToDnoFile) AndAlso Not ScanNoteKeyExists AndAlso Not SendToKeyExists
        End Get
    End Property

    ''' <summary>
    ''' Reading this property has a side effect: it calls LoadXmlFromDno, which replaces
    ''' XmlDocumentFromShortcut and the item fields. Search shortcuts are tested first because
    ''' LoadXmlFromDno returns before it sets ObjectType and ActionType for them, so those possibly
    ''' stale values are read only for non-search files. A file opened with the "properties" action,
    ''' or a shortcut to a template, is not located.
    ''' </summary>
    Private ReadOnly Property GartaNiaExplorerShouldLocateDno() As Boolean
        Get

            If DnoExists Then
                LoadXmlFromDno()

                If XmlDocumentFromShortcut("gartaniaSearch") IsNot Nothing Then
                    Return True
                Else
                    If ObjectType.ToLower = "file" AndAlso ActionType = "properties" Then
                        Return False
                    ElseIf IsDnoTemplate Then
                        Return False
                    Else
                        Return True
                    End If
                End If

            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Looks up the shortcut target again from the raw command-line path, and only when that file
    ''' exists on disk. It returns True only when DocumentByDNO_GetByDNOShortcut returns a document
    ''' whose Type is Template. A missing file or a missing document gives False.
    ''' </summary>
    Private ReadOnly Property IsDnoTemplate() As Boolean
        Get
            Dim isTemplate As Boolean = False
            If DnoExists Then
                Dim dnoPath = My.Application.PathToDnoFileFromCommandLine(CommandLines)

                Dim shortcutTargetDocument As Document
                If Not String.IsNullOrEmpty(dnoPath) AndAlso IO.File.Exists(dnoPath) Then
                    shortcutTargetDocument = My.MyApplication.DocumentByDNO_GetByDNOShortcut(dnoPath)
                End If
                If shortcutTargetDocument IsNot Nothing Then
                    isTemplate = shortcutTargetDocument.Type = Fundamentals.Enums.DocumentType.Template
                End If

            End If

            Return isTemplate
        End Get
    End Property


    Private Property DNOProcessed() As Boolean
        Get
            Return _DNOProcessed
        End Get
        Set(ByVal value As Boolean)
            _DNOProcessed = value
        End Set
    End Property

    ''' <summary>
    ''' The extension check ignores case. "Item.DNO" gives ".DNO", which lowers to ".dno", so the
    ''' path is returned. "Item.txt" or a name with no extension gives String.Empty, and DnoExists
    ''' and LoadDno treat that as no shortcut.
    ''' </summary>
    Private ReadOnly Property PathToDnoFile() As String
        Get
            Dim pathToDNO = My.Application.PathToDnoFileFromCommandLine(CommandLines)
            If String.IsNullOrEmpty(pathToDNO) Then
                Return String.Empty
            Else
                Dim fileExtension = System.IO.Path.GetExtension(pathToDNO)
                If String.IsNullOrEmpty(fileExtension) OrElse fileExtension.ToLower <> ".dno" Then
                    Return String.Empty
                Else
                    Return pathToDNO
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' The ElseIf chain allows only one primary mode, in this order. With the debug key present, a
    ''' .dno path or import key in the same arguments is ignored. The later If blocks are
    ''' independent, so several locate or open keys can run one after another in a single call.
    ''' </summary>
    Public Sub CheckCommandLine()
        Try
            If CommandLineArgsExists Then
                If DebugKeyExists Then
                    ' Debug mode
                    Providers.WebService.Provider.DebugMode = True
                    ' A debug message provider is created only when none is set, so an existing
                    ' provider is kept.
                    If Providers.WebService.Provider.DebugMessageProvider Is Nothing Then Providers.WebService.Provider.DebugMessageProvider = New Global.GartaNia.Client.ClientServices.MsmqDebugMessageProvider()
                ElseIf OfflineKeyExists Then
                    ' Offline mode
                    ShowOfflineMode()

                ElseIf SendToKeyExists Then

                    ' Import files mode
                    ShowImportWizard(False)

                ElseIf ScanNoteKeyExists Then

                    ' Scan notes mode
                    ShowImportWizard(True)

                ElseIf DnoExists Then
                    ' The processed flag is reset before every shortcut load started from the
                    ' command line.
                    DNOProcessed = False
                    LoadDno()
                ElseIf My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.AutomationFileCreation, CommandLines) Then
                    AutomaticFileCreation_CreateFile(CommandLines)
                End If
                If DebugExtendedKeyExists Then
                    ' Debug mode
                    Providers.WebService.Provider.DebugExtendedMode = True
                End If
                ' These keys take their values from My.Application.CaseNumber and DocumentNumber,
                ' not from CommandLines directly.
                If My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.CaseNumber, CommandLines) Then
                    ProcessCaseNumber(My.Application.CaseNumber)
                End If
                If My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.LocateCaseNumber, CommandLines) Then
                    LocateCaseNumber(My.Application.CaseNumber)
                End If
                If My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.LocateFolderId, CommandLines) Then
                    LocateFolderId(My.Application.CaseNumber)
                End If
                If My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.LocateDocumentNumber, CommandLines) Then
                    LocateDocumentNumber(My.Application.DocumentNumber)
                End If
                If My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.ShowPropertiesDocumentNumber, CommandLines) Then
                    LocateDocumentNumber(My.Application.DocumentNumber, "properties")
                End If
                If My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.OpenDocumentNumber, CommandLines) Then
                    LocateDocumentNumber(My.Application.DocumentNumber, "view")
                End If
                If My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.ShowPropertiesCaseNumber, CommandLines) Then
                    LocateCaseNumber(My.Application.CaseNumber, "properties")
                End If
                If My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.SearchCaseIdentifier, CommandLines) Then
                    My.Application.GartaNiaExplorer.PerformSearchByIdentityForCase(My.Application.CaseNumber)
                End If
            End If

        Catch ex As Exception
            ' Any failure in the steps above is logged and then shown as an
            ' object-not-found-or-no-rights message that includes the full exception text.
            LogException.LogFromClient(My.MyApplication.Provider, ex, False)
            MsgBox(Label.GetLabel("@GartaNiaExplorer_ObjectNotFoundOrNoRights") + vbNewLine + ex.ToString, MsgBoxStyle.Exclamation, Label.GetLabel("@General_CannotLocateObject"))
        Finally
            ' Clearing CommandLines here, even after an exception, makes a second call find no
            ' arguments, so each set of arguments is acted on at most once.
            CommandLines = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Opens the case's file through the action model: a FileAction with Job.Open, the OU tree and
    ''' explorer, and the file's RefNodeId as parent. The early Return skips the final not-found
    ''' message. When no file comes back, noPermissions selects between the permission message and
    ''' the generic case-not-found message.
    ''' </summary>
    Public Sub ProcessCaseNumber(caseNumber As String)

        Dim noPermissions As Boolean
        Dim fileWithNumber = File.LoadFilesByNumber(Common.MyApplication.Provider, caseNumber, noPermissions)
        If fileWithNumber IsNot Nothing Then
            Dim fileAction As New FileAction
            fileAction.Job = Job.Open
            fileAction.Tree = OUTree
            fileAction.Explorer = OUTreeExplorer
            fileAction.OpenerType = ActionModel.Action.OpenerType.None
            fileAction.Id = fileWithNumber.Id
            fileAction.Type = NodeType.File
            fileAction.Name = fileWithNumber.Title
            fileAction.ParentId = fileWithNumber.RefNodeId
            Dim act = New ActionModel.Action(fileAction)
            act.Execute()
            Return

        Else
            If noPermissions = True Then
                MsgBox(Label.GetLabel("@GartaNiaExplorer_NoPermissionToSeeFile", caseNumber), MsgBoxStyle.Information, Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
                Return

            End If
        End If
        MsgBox(Label.GetLabel("@General_CaseNotFound"), MsgBoxStyle.OkOnly, "GartaNia")

    End Sub

    ''' <summary>
    ''' ActionType and ItemNumber are stored on the form before LoadFileDNO runs. The window is
    ''' shown and brought to the foreground only when that call returns True. CheckCommandLine
    ''' passes "properties" for the show-properties key and uses the default "locate" otherwise.
    ''' </summary>
    Public Sub LocateCaseNumber(caseNumber As String, Optional ByVal actionType As String = "locate")
        Me.ActionType = actionType
        Me.ItemNumber = caseNumber

        If LoadFileDNO(caseNumber, String.Empty, 0, 0) Then
            ShowWindow(Handle.ToInt32, 3)
            SetForegroundWindow(Handle.ToInt32)
        End If


    End Sub
    ''' <summary>
    ''' CheckCommandLine calls this with "locate", "properties" or "view".
    ''' </summary>
    Public Sub LocateDocumentNumber(documentNumber As String, Optional ByVal actionType As String = "locate")
        Me.ActionType = actionType
        Me.ItemNumber = documentNumber

        ' Reset to "0", the same default LoadXmlFromDno uses when a shortcut has no
        ' documentVersionId attribute.
        Me.DocumentVersionId = "0"
        If LoadDocumentDNO(documentNumber, String.Empty, 0, 0) Then
            ShowWindow(Handle.ToInt32, 3)
            SetForegroundWindow(Handle.ToInt32)
        End If


    End Sub
    Public Sub LocateFolderId(folderId As String)

        ' A non-numeric id returns silently, with no message.
        If Not IsNumeric(folderId) Then
            Return
        End If
        Dim noPermissions As Boolean
        Dim folderWithId = Fundamentals.Model.FileFolder.LoadById(Common.MyApplication.Provider, CInt(folderId), False)
        If folderWithId IsNot Nothing Then
            ' A folder that is found is handed to ExplorerManager.LocateItem, and the early Return
            ' skips the not-found message.
            Common.MyApplication.ExplorerManager.LocateItem(NodeType.FileFolder, folderWithId.Id, True, -1, False)
            Return

        Else
            If noPermissions = True Then
                MsgBox(Label.GetLabel("@ExplorerCommandLine_NoPermisionToViewFolderId", folderId), MsgBoxStyle.Information, Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
                Return

            End If
        End If
        MsgBox(Label.GetLabel("@ExplorerCommandLine_FolderWasNotFound"), MsgBoxStyle.OkOnly, "GartaNia")
    End Sub

    Private Sub ShowImportWizard(ImportFromScanNote As Boolean)
        ' The read-only collection wraps the current list object. Setting CommandLines to Nothing
        ' later in CheckCommandLine does not affect what the wizard received.
        Dim readOnlyCommandLines = New ReadOnlyCollection(Of String)(CommandLines)
        Dim wizard As ImportWizard = Nothing
        ' The wizard is shown only when TryCreate succeeds; on failure nothing is shown here. The
        ' flag selects scan-note import instead of send-to import.
        If ImportWizard.TryCreate(wizard, readOnlyCommandLines, ImportFromScanNote, Nothing, Nothing) Then
            wizard.Show(Nothing, False, Nothing, False, False)
        End If
    End Sub

    Private Sub ShowOfflineMode()
        Me.OfflineButtonItem_Click()
    End Sub

    ''' <summary>
    ''' LoadingDNO stays True for the whole load and is reset in Finally, which also runs on the
    ''' early Exit Sub and on exceptions.
    ''' </summary>
    Private Sub LoadDno()
        LoadingDNO = True
        Try
            ' XML that is already loaded, for example by GartaNiaExplorerShouldLocateDno, is
            ' reused instead of reading the file again.
            If XmlDocumentFromShortcut Is Nothing Then
                If String.IsNullOrEmpty(PathToDnoFile) Then
                    Exit Sub
                End If

                LoadXmlFromDno()

            End If

            If XmlDocumentFromShortcut IsNot Nothing Then
                ' Both the form's and the application's copies of the arguments are cleared before
                ' the dispatch below.
                IsDnoLoaded = True
                CommandLines = Nothing
                Common.MyApplication.CommandLines = Nothing

                If XmlDocumentFromShortcut("gartaniaSearch") IsNot Nothing Then
                    ExecuteSearchByDNO()
                Else
                    ShowLocatedObject()
                End If

                ' Clearing the XML after dispatch means the next LoadDno reads the file again, and
                ' a later ShowLocatedObject call does nothing until new XML is loaded.
                XmlDocumentFromShortcut = Nothing
            End If
        Finally
            LoadingDNO = False
        End Try
    End Sub

    ''' <summary>
    ''' XmlDocument.Load throws on a missing or malformed file; the exception reaches the caller.
    ''' The return value is False both for an empty path and for a search shortcut. LoadDno tests
    ''' XmlDocumentFromShortcut rather than this result, so a search shortcut still keeps its loaded
    ''' XML.
    ''' </summary>
    Private Function LoadXmlFromDno() As Boolean
        If String.IsNullOrEmpty(PathToDnoFile) Then
            Return False
        End If

        XmlDocumentFromShortcut = New XmlDocument
        XmlDocumentFromShortcut.Load(PathToDnoFile)

        ' A document whose root is "gartaniaSearch" stops here, so ItemNumber, ActionType and
        ' ObjectType keep their earlier values.
        If XmlDocumentFromShortcut("gartaniaSearch") IsNot Nothing Then
            Return False
        End If

        ' The first child of the first "gartania" element must carry number, action and type. If
        ' any of these is missing, .Value throws a NullReferenceException, which CheckCommandLine
        ' catches and reports.
        Dim elements As XmlNode = XmlDocumentFromShortcut.GetElementsByTagName("gartania").Item(0)
        ItemNumber = elements.ChildNodes(0).Attributes("number").Value
        ActionType = elements.ChildNodes(0).Attributes("action").Value
        ObjectType = elements.ChildNodes(0).Attributes("type").Value

        If elements.ChildNodes(0).Attributes("parentId") IsNot Nothing Then
            DNOParentId = elements.ChildNodes(0).Attributes("parentId").Value

        End If
        If elements.ChildNodes(0).Attributes("parentType") IsNot Nothing Then
            DNOParentType = elements.ChildNodes(0).Attributes("parentType").Value
        End If

        If elements.ChildNodes(0).Attributes("templateId") IsNot Nothing Then
            DNOTemplateId = elements.ChildNodes(0).Attributes("templateId").Value
        End If

        ' When isShortcut is present, shortcutId must be present too; otherwise the .Value read
        ' throws.
        If elements.ChildNodes(0).Attributes("isShortcut") IsNot Nothing Then
            IsItemShortcut = elements.ChildNodes(0).Attributes("isShortcut").Value
            CurrShortcutId = elements.ChildNodes(0).Attributes("shortcutId").Value
        Else
            IsItemShortcut = False
        End If

        ' A missing recordId becomes "0", and LocateContact's ContactLocateEventArgs converts it
        ' with CInt.
        If elements.ChildNodes(0).Attributes("recordId") IsNot Nothing Then
            RecordId = elements.ChildNodes(0).Attributes("recordId").Value
        Else
            RecordId = "0"
        End If

        ' CInt throws when selectTab is not numeric. The conversation flag is only ever set to
        ' True here, so a True value from an earlier shortcut stays in place.
        If elements.ChildNodes(0).Attributes("selectTab") IsNot Nothing AndAlso CInt(elements.ChildNodes(0).Attributes("selectTab").Value) = ShortcutSelectTabId.ConversationTab Then
            NewModelFormDesignBase.ActivateTabWithConversation = True
        End If

        ' recordTableId starts at MAX_NOTIFICATION_MARK_NUMBER and is replaced by the tableId
        ' attribute when present. Only Enums.TableId.Document triggers the version lookup below.
        Dim recordTableId As Enums.TableId = MAX_NOTIFICATION_MARK_NUMBER
        If elements.ChildNodes(0).Attributes("tableId") IsNot Nothing Then
            recordTableId = CInt(elements.ChildNodes(0).Attributes("tableId").Value)
        End If

        ' An explicit documentVersionId wins. Otherwise the default is "0", and for Document
        ' records the latest version is looked up. For example, with tableId set to Document,
        ' recordId "42" and no version attribute, document 42 is loaded and its LatestVersion.Id
        ' becomes the value. With recordId "0", or when no document or version is found, the value
        ' stays "0".
        If elements.ChildNodes(0).Attributes("documentVersionId") IsNot Nothing Then
            DocumentVersionId = elements.ChildNodes(0).Attributes("documentVersionId").Value
        Else
            DocumentVersionId = "0"
            If recordTableId = Enums.TableId.Document Then
                If Not String.IsNullOrEmpty(RecordId) Then
                    Dim docId As Integer = 0
                    If (Integer.TryParse(RecordId, docId) AndAlso docId > 0) Then
                        Dim doc = Document.LoadById(Common.MyApplication.Provider, docId, False, False, False, False, False, False, False)
                        If doc IsNot Nothing AndAlso doc.LatestVersion IsNot Nothing Then
                            DocumentVersionId = doc.LatestVersion.Id.ToString
                        End If
                    End If
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Does nothing when the form is disposed or no shortcut XML is loaded. A failure while
    ''' restoring a minimized window is swallowed, so locating still goes ahead.
    ''' </summary>
    Public Sub ShowLocatedObject()

        If Not Me.IsDisposed AndAlso XmlDocumentFromShortcut IsNot Nothing Then
            Try
                If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                    Me.RestoreForm()
                End If
            Catch ex As Exception

            End Try

            ' These comparisons are case-sensitive ("fileFolder"), unlike the ToLower check on
            ' "file" in GartaNiaExplorerShouldLocateDno.
            If ObjectType = "notification" Then
                ' CInt throws for a non-numeric ItemNumber. When the conversation tab was
                ' requested, a context-menu job then opens the notification with its conversation.
                LocateTaskItem(CInt(ItemNumber))
                If (NewModelFormDesignBase.ActivateTabWithConversation) Then
                    Dim menuRuntime = New GartaNia.Client.Menu.ContextMenu.Runtime(Job.OpenNotificationWithConversation, CInt(ItemNumber), NodeType.Task, 0, Nothing, CurrentNotificationFolderExplorer)
                    menuRuntime.Execute()
                End If
                ' Notifications, document flows and contacts return early, so LocateOuItem and
                ' BringToFrontRespectingState run only for the other object types.
                Return
            ElseIf ObjectType = "documentflow" Then
                LocateDocumentFlowItem(CInt(ItemNumber))
                Return
            ElseIf ObjectType = "contact" Then
                Dim contactLocateEventArs As ContactLocateEventArgs = New ContactLocateEventArgs(ItemNumber, ActionType, ObjectType, CInt(RecordId))
                LocateContact(contactLocateEventArs)
                Return
            End If

            LocateOuItem()
            BringToFrontRespectingState()

            ' The slideshow starts only when the media explorer already holds a positive folder id
            ' from the shortcut and the form has finished loading.
            If ObjectType = "fileFolder" AndAlso ActionType = "slideshow" Then
                ' Start the slideshow
                If Me.MediaExplorer.FolderIdFromDNOCommandLine > 0 AndAlso IsLoaded Then
                    Media_FullScreenSlideShowButton_Click(Media_FullScreenSlideShowButton, EventArgs.Empty)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True once the contact is located, and its properties are shown if requested. It
    ''' returns False when the contact is not found, when permissions are lacking, or after an
    ''' exception, which is shown in a dialog. Finally makes the form visible on every path.
    ''' </summary>
    Public Function LocateContact(contactLocateArgs As ContactLocateEventArgs) As Boolean

        Try

            Dim foundContact As AddressBookContact
            ' A nonzero ContactId is looked up directly. Otherwise ItemNumber is used as an
            ' account, and the found id is written back into the args so the messages below can
            ' use it.
            If contactLocateArgs.ContactId <> 0 Then
                foundContact = AddressBookContact.LoadById(My.MyApplication.Provider, contactLocateArgs.ContactId, False, False)
                If foundContact Is Nothing Then
                    Dim message = Label.GetLabel("@General_ContactCouldNotBeFound", contactLocateArgs.ContactId.ToString)
                    ShowErrorMessage(message, Label.GetLabel("@Contact_ConflictWithContact"))
                    Return False
                End If
            Else
                foundContact = AddressBookContact.LoadByAccount(My.MyApplication.Provider, contactLocateArgs.ItemNumber)
                If foundContact IsNot Nothing Then contactLocateArgs.ContactId = foundContact.ContactId
                If foundContact Is Nothing Then
                    Dim message = Label.GetLabel("@General_ContactWithAccountCouldNotBeFound", contactLocateArgs.ItemNumber)
                    ShowErrorMessage(message, Label.GetLabel("@Contact_ConflictWithContact"))
                    Return False
                End If
            End If

            ' The contact-type permission is checked only when address-book permissions are in
            ' force. UpdateABPermission must run first so ABPermission reflects this contact's
            ' type.
            If AddressBookContact.ArePermissionsAllowed() Then
                UpdateABPermission(foundContact.ContactTypeId)
                If Not ABPermission.HasPermission(Enums.[Function].ContactTypeView) Then
                    Dim message = Label.GetLabel("@General_NoPermissionsToViewContactX", foundContact.DisplayName)
                    ShowErrorMessage(message, Label.GetLabel("@Contact_ConflictWithContact"))
                    Return False
                End If
            End If

            AB_LocateContact(foundContact)

            ' Only the "properties" action also needs the general ContactView permission and opens
            ' the properties view.
            If contactLocateArgs.ActionType = "properties" Then

                If Not HasGeneralPermission(Enums.[Function].ContactView) Then
                    Dim message = Label.GetLabel("@General_NoPermissionsToViewContactProperties", contactLocateArgs.ContactId.ToString)
                    ShowErrorMessage(message, Label.GetLabel("@Contact_ConflictWithContact"))
                    Return False
                End If

                Dim selectedItems As List(Of Object) = ContactGroupExplorer.GetSelectedItems
                ' ContactView was already checked above, so here this comes down to the explorer
                ' having at least one selected item.
                Dim propertiesPermission As Boolean = (selectedItems IsNot Nothing AndAlso selectedItems.Count > 0 AndAlso HasGeneralPermission(Enums.[Function].ContactView))
                SetPropertiesButtonEnabled(ABPropertiesButtonItem, propertiesPermission)

                ABPButtonItem_Click(Me.ABPropertiesButtonItem, contactLocateArgs)
                Me.Visible = True
            End If

            Return True

        Catch ex As Exception
            Dim exMessageForm As New ExceptionMessage(ex, ExceptionMessageDialogImage.Error)
            exMessageForm.ShowDialog()
        Finally
            Me.Visible = True

        End Try

        Return False

    End Function


#End Region

End Class

End Namespace
