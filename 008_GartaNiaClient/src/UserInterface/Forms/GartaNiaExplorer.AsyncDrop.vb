' Handles what happens when items are dropped on the explorer: creating shortcuts, copying
' documents and copying document shortcuts into a target node, receiving external drags through an
' async drop target, and importing a single file path through the import wizard. The three copy
' and shortcut functions work the same way: check permissions, ask the user to confirm, create and
' save records, then refresh the destination, in some cases the source, and either the favourites
' list or the OU grid. The async drop target is created once, when the handle of OUTree or
' OUTreeExplorer is created, and its drag handlers choose the drop effect and record async
' capability in _isAsyncOperation. ImportFileFromPathDnDStyle moves itself onto the UI thread,
' resolves a destination and then starts the wizard in new-version, silent or interactive mode. A
' last routine sets the visibility of the mail list UI from license and permission.
Imports System.Web.Services.Protocols
Imports System.IO
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserControls
Imports DevComponents.AdvTree
Imports System.Reflection
Imports DevComponents.DotNetBar
Imports GartaNia.Client.UserInterface.Dialogs
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums.Convert
Imports System.Runtime.InteropServices
Imports System.Messaging
Imports System.Threading
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports Microsoft.WindowsAPICodePack.Shell
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.UserInterface.User
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserControls.NodeControl
Imports GartaNia.Client.UserInterface.Controls
Imports GartaNia.Fundamentals.Model.Nodes.DocumentNode
Imports GartaNia.Client.UserInterface.Templates
Imports Gartania.WebService.Utils
Imports GartaNia.Client.UserInterface.Contacts
Imports GartaNia.Client.UserInterface.PickList
Imports GartaNia.Client.UserInterface.TermBasedFilters
Imports GartaNia.Client.UserInterface.BaseAttributes
Imports GartaNia.Client.UserInterface.BaseClasses.NodeListGartaniaConnection
Imports GartaNia.Client.UserControls.ObjectViewer
Imports GartaNia.Fundamentals.Model.SmartTagType
Imports GartaNia.Fundamentals.Enums.QueryDefinition
Imports GartaNia.Client.UserInterface.QueryDefinition
Imports GartaNia.Fundamentals.Service
Imports GartaNia.Client.UserInterface.BaseClasses.OLClasses
Imports GartaNia.Client.UserInterface.ActivitySessionTimer
Imports System.Net.Mail
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Client.UserInterface.Findaya
Imports CommonEnums
Imports GartaNia.Fundamentals.Model.Shortcut
Imports GartaNia.Client.UserInterface.AttributeScheme
Imports GartaNia.ClientControls.Constants
Imports DevComponents.AdvTree.Grid
Imports GartaNia.Fundamentals.Model.Abstract
Imports GartaNia.Client.Common
Imports GartaNia.Client.Persistence.Conversion
Imports FileNode = GartaNia.Fundamentals.Model.Nodes.FileNode
Imports GartaNia.Client.UserInterface.BaseForms
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Nodes.GartaniaShortcutNode
Imports GartaNia.Fundamentals.Model.Tagging
Imports GartaNia.Client.CacheCalls
Imports GartaNia.Fundamentals.Model.Nodes.GartaniaShortcutCollection
Imports GartaNia.Client.UserInterface.GridDefinition.ColumnDefinition
Imports Gartania.CacheHelperFunctions
Imports GartaNia.Client.ClientControls.ToastNotification
Imports GartaNia.Fundamentals.Model.LocalSetting
Imports GartaNia.Client.Persistance.Migration
Imports GartaNia.Client.Persistence
Imports GartaNia.Client.Parallelism
Imports Cells = Aspose.Cells
Imports GartaNia.Client.UserInterface.TrustedEnvironment
Imports GartaNia.Client.CustomCollections
Imports GartaNia.Client.UserInterface.FileExportImport
Imports GartaNia.Client.UserInterface.Morpheus
Imports Gartania.AsposeFunctions
Imports Gartania.Functions.Tools
Imports DevComponents.AdvTree.Template
Imports System.Reflection.Emit
Imports GartaNia.Client.CustomDialogs
Imports GartaNia.Client.UserInterface.Report
Imports GartaNia.Fundamentals.DQR
Imports GartaNia.Client.UserInterface.GroupWorkflow
Imports GartaNia.Client.UserControls.PropertyList
Imports GartaNia.Client.UserInterface.GridDefinition
Imports GartaNia.Client.Connectivity
Imports GartaNia.Client.Utils
Imports GartaNia.Fundamentals.Classifier
Imports GartaNia.Fundamentals.Classifier.Model
Imports GartaNia.Client.Classifier
Imports GartaNia.Client.ClientControls
Imports GartaNia.Client.Classifier.ClassifierUI
Imports GartaNia.Fundamentals.Classifier.Enums
Imports GartaNia.Client.Classifier.Model
Imports GartaNia.Client.ClientControls.Icons
Imports GartaNia.Fundamentals.Support
Imports GartaNia.Client.Persistence.Infrastructure
Imports GartaNia.Client.UserInterface.BaseClasses.DSO
Imports GartaNia.Client.UserInterface.DSO
Imports GartaNia.Client.UserInterface.Security.Rules

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable


    ''' <summary>
    ''' Returns True only if at least one new Shortcut was saved under selectedNode. It returns
    ''' False when there is no selection, when the user lacks permission, when the user declines the
    ''' prompt, or when every source already had a shortcut there.
    ''' </summary>
    Private Function CreateShortCuts(ByVal selectedNode As NodeBase, ByVal sourceNodes As GartaNiaObjectList(Of NodeBase), Optional ByVal performRefresh As Boolean = True) As Boolean


        If selectedNode Is Nothing Then
            Return False
        End If
        ' The permission check comes before the confirmation prompt, so a user without rights to
        ' manage shortcuts sees only the warning and nothing is saved.
        If Not CommonFunctions.CheckSelectedNodeShortCutManagePermissions(selectedNode) Then
            MsgBox(Label.GetLabel("@DNWE_NoPermissionManageShorcutsInLocation"), MsgBoxStyle.Exclamation, Nothing, Nothing)
            Return False
        End If

        Dim msg As String
        ' A single source is named in the prompt; several sources are reported by count instead.
        If sourceNodes.Count = 1 Then
            msg = Label.GetLabel("@General_NewShortCutToXConfirm", sourceNodes(0).Name)
        Else
            msg = Label.GetLabel("@General_ConfirmCreateShortcuts", sourceNodes.Count.ToString)
        End If
        If Me.MsgBox(msg, CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), Label.GetLabel("@document_newshortcut"), Nothing) = MsgBoxResult.Yes Then

            Dim success As Boolean = False
            ' Existing shortcuts under the destination are loaded once, before the loop, and
            ' matched by RecordId. A Nothing result is replaced by an empty list so the Where test
            ' below means "none exist". Because the list is not refreshed, the check covers only
            ' shortcuts that existed before this call.
            Dim userIsMemberOfOUNodes As GartaNiaObjectList(Of Shortcut) = Shortcut.LoadAllByParent(MyApplication.Provider, selectedNode)
            If userIsMemberOfOUNodes Is Nothing Then userIsMemberOfOUNodes = New GartaNiaObjectList(Of Shortcut)

            Dim shortCutExistsCount As Integer = 0

            Dim shouldShowDocShorcutDeleteNotification As Boolean = False
            Dim shouldShowFileShorcutDeleteNotification As Boolean = False

            For Each nodeToMove As NodeBase In sourceNodes
                ' testing if document shortcut already exists
                If userIsMemberOfOUNodes.Where(Function(x) x.RecordId = nodeToMove.Id).Count > 0 Then
                    shortCutExistsCount = shortCutExistsCount + 1
                Else
                    Dim sh As Shortcut = Shortcut.Create(MyApplication.Provider)
                    sh.NodeType = selectedNode.NodeType
                    sh.NodeId = selectedNode.Id
                    sh.RecordId = nodeToMove.Id

                    ' The table id comes from the source node's type, and it later decides which
                    ' refresh path runs.
                    sh.TableId = Convert.NodeTypeToTableId(nodeToMove.NodeType)

                    sh.Save()

                    ' These flags only steer the refresh below. A source mapping to any other
                    ' table still counts toward success but triggers neither node refresh.
                    If sh.TableId = TableId.Documents Then
                        shouldShowDocShorcutDeleteNotification = True
                    ElseIf sh.TableId = TableId.File Then
                        shouldShowFileShorcutDeleteNotification = True
                    End If

                    success = True
                End If

            Next

            ' Example: with three sources of which two already have shortcuts, the plural message
            ' reports "2", one shortcut is saved and the function returns True.
            If shortCutExistsCount = 1 Then
                Dim existsMsg As String
                existsMsg = Label.GetLabel("@general_shortcutexists")

                MsgBox(existsMsg, MsgBoxStyle.Exclamation, Label.GetLabel("@general_gartania"), Nothing)
            ElseIf shortCutExistsCount > 1 Then
                Dim existsMsg As String = Label.GetLabel("@General_ShortcutsAlreadyExist", shortCutExistsCount.ToString())

                MsgBox(existsMsg, MsgBoxStyle.Exclamation, Label.GetLabel("@general_gartania"), Nothing)
            End If

            If success = True Then
                If performRefresh Then
                    ' The document flag is checked first, so a mix of documents and files
                    ' refreshes only the document-related nodes. The source refresh takes its
                    ' parent from the first source node only.
                    If shouldShowDocShorcutDeleteNotification Then
                        UpdateDestinationNodeAfterDocumentMove(selectedNode)
                        UpdateSourceNodeAfterDocumentMove(sourceNodes(0).Parent, sourceNodes(0).ParentNodeType)
                    ElseIf shouldShowFileShorcutDeleteNotification Then
                        UpdateDestinationNodeAfterFileMove(selectedNode)
                    End If

                    ' An explorer opened from the favourites tab reloads its own list; otherwise
                    ' the OU grid of the selected tree node is reloaded with the shortcuts filter.
                    If CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.IsOpenedFromFavouriteTab Then
                        CurrentOUTreeExplorer.RefreshList()
                    ElseIf Me.OUTree IsNot Nothing AndAlso OUTree.SelectedNode IsNot Nothing Then
                        Me.RefreshOUGrid(OUTree.SelectedNode, False, True, FavouritesListFilter.Shortcuts)
                    End If
                End If


            End If

            Return success
        End If


        Return False
    End Function


    ''' <summary>
    ''' Copies the dragged documents into selectedNode after the user confirms. It returns True when
    ''' the single copy gets a positive id, or when the list copy returns at least one id. Declining
    ''' the prompt or failing a permission check returns False before anything is copied.
    ''' </summary>
    Private Function CopyDocuments(ByVal selectedNode As NodeBase, ByVal sourceNodes As GartaNiaObjectList(Of NodeBase), Optional ByVal performRefresh As Boolean = True, Optional performLocate As Boolean = True) As Boolean


        Dim msg As String
        If sourceNodes.Count = 1 Then
            msg = Label.GetLabel("@General_ConfirmCreateCopyX", sourceNodes(0).Name)
        Else
            msg = Label.GetLabel("@General_ConfirmCreateCopies", sourceNodes.Count.ToString)
        End If
        If Me.MsgBox(msg, CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), Label.GetLabel("@general_gartania"), Nothing) = MsgBoxResult.Yes Then


            ' All permissions are checked before any copy starts, so one denied document cancels
            ' the whole operation. Nodes that are not Document objects skip the check.
            For Each nodeToMove As NodeBase In sourceNodes
                If TypeOf nodeToMove Is Fundamentals.Model.Nodes.Document Then

                    Dim permission As PermissionHashTable = CommonFunctions.DocumentPermission(CType(nodeToMove, Fundamentals.Model.Nodes.Document).Id)

                    If Not permission.HasPermission(Fundamentals.Enums.Function.DocumentCopyAndPaste) Then
                        MsgBox(Label.GetLabel("@General_NoPermissionsToCopyDocuments"), MsgBoxStyle.Exclamation, Label.GetLabel("@general_gartania"), Nothing)
                        Return False
                    End If
                End If
            Next

            Dim success As Boolean = False

            ' Lets pending UI messages run, such as the repaint after the confirmation dialog
            ' closes, before the blocking copy begins.
            Application.DoEvents()

            Dim sourceNodesAN As ArrayList = New ArrayList

            ' With one source, only a Document node is copied. Any other single node leaves
            ' success False.
            If sourceNodes.Count = 1 Then

                ' one document copy
                If TypeOf sourceNodes(0) Is Fundamentals.Model.Nodes.Document Then

                    Dim copyId As Integer = ItemCopyHelper.CopyDocument(CacheHelperFunctions.DocumentCache.LoadById(MyApplication.Provider, sourceNodes(0).Id), selectedNode, False, False)
                    sourceNodesAN.Add(copyId)

                    ' The new id is kept in sourceNodesAN so that LocateMultipleItems can select
                    ' the copy afterwards.
                    success = If(copyId > 0, True, False)
                End If
            Else
                ' more documents copy

                Dim recordIds As String = String.Empty

                ' Builds a comma-separated id list from nodes whose NodeType is Documents. For
                ' example, ids 12 and 15 give "12,15," and the trim turns that into "12,15".
                For Each nodeToMove As NodeBase In sourceNodes
                    If nodeToMove.NodeType = NodeType.Documents Then
                        recordIds = String.Concat(recordIds, nodeToMove.Id.ToString, ",")
                    End If
                Next

                recordIds = recordIds.Trim(",".ToCharArray)

                ' The returned ArrayList replaces the empty holder and later drives locating. A
                ' Nothing result counts as failure.
                sourceNodesAN = ItemCopyHelper.CopyDocumentList(Fundamentals.Model.Document.LoadListFromIdList(MyApplication.Provider, recordIds, False), selectedNode, False, False, Nothing)

                success = If(sourceNodesAN IsNot Nothing AndAlso sourceNodesAN.Count > 0, True, False)
            End If

            If success = True Then
                If performRefresh Then
                    If performLocate Then

                        ' Locating uses the ids of the new copies, not the ids of the sources.
                        MyApplication.ExplorerManager.LocateMultipleItems(NodeType.Documents, sourceNodesAN)
                    End If

                    UpdateDestinationNodeAfterDocumentMove(selectedNode)
                    ' The source parent is refreshed as well, taken from the first source node.
                    UpdateSourceNodeAfterDocumentMove(sourceNodes(0).Parent, sourceNodes(0).ParentNodeType)

                    If CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.IsOpenedFromFavouriteTab Then
                        CurrentOUTreeExplorer.RefreshList()
                    ElseIf Me.OUTree IsNot Nothing AndAlso OUTree.SelectedNode IsNot Nothing Then
                        Me.RefreshOUGrid(OUTree.SelectedNode, False, True, FavouritesListFilter.Shortcuts)
                    End If
                End If
            End If

            Return success
        End If

        Return False
    End Function

    ''' <summary>
    ''' Creates DocumentShortCut records in selectedNode for dragged document shortcuts. It returns
    ''' False on empty input, failed permission, a declined prompt, or any source that is not a
    ''' Document whose IsShortCut is set.
    ''' </summary>
    Private Function CopyDocumentShortCuts(ByVal selectedNode As NodeBase, ByVal sourceNodes As GartaNiaObjectList(Of NodeBase), Optional ByVal performRefresh As Boolean = True) As Boolean


        If sourceNodes Is Nothing OrElse sourceNodes.Count() = 0 Then

            Return False
        End If

        Dim hasShortcutNodes As Boolean = False

        ' Shortcut-manage permission is required only if some source is a shortcut, a Document or
        ' a File node. A denial returns False without showing a message.
        For Each sourceNode In sourceNodes
            If sourceNode.IsShortcut Then
                hasShortcutNodes = True
                Exit For
            Else

                Select Case sourceNode.NodeType
                    Case NodeType.Document, NodeType.File
                        hasShortcutNodes = True
                        Exit For
                End Select

            End If
        Next

        If hasShortcutNodes AndAlso Not CommonFunctions.CheckSelectedNodeShortCutManagePermissions(selectedNode) Then

            Return False
        End If

        Dim msg As String
        If sourceNodes.Count = 1 Then
            msg = Label.GetLabel("@General_ConfrimCreateCopyDocumentShortcut", sourceNodes(0).Name)
        Else
            msg = Label.GetLabel("@General_ConfirmCopyCopiesOfDocumentShortcuts", sourceNodes.Count.ToString)
        End If

        If Me.MsgBox(msg, CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), Label.GetLabel("@general_gartania"), Nothing) = MsgBoxResult.Yes Then


            ' Validation runs after the user confirms. A single non-shortcut source makes the
            ' whole call return False, and nothing is saved.
            For Each sourceNode In sourceNodes

                If Not TypeOf sourceNode Is Fundamentals.Model.Nodes.Document OrElse Not CType(sourceNode, Fundamentals.Model.Nodes.Document).IsShortCut Then
                    Return False
                End If
            Next


            Dim success As Boolean = False

            Application.DoEvents()

            ' Same preload of the destination's existing shortcuts as in CreateShortCuts, with
            ' Nothing treated as an empty list.
            Dim userIsMemberOfOUNodes As GartaNiaObjectList(Of Shortcut) = Shortcut.LoadAllByParent(MyApplication.Provider, selectedNode)
            If userIsMemberOfOUNodes Is Nothing Then userIsMemberOfOUNodes = New GartaNiaObjectList(Of Shortcut)

            Dim shortCutExistsCount As Integer = 0

            For Each nodeToMove As NodeBase In sourceNodes
                ' testing if document shortcut already exists
                If userIsMemberOfOUNodes.Where(Function(x) x.RecordId = nodeToMove.Id).Count > 0 Then
                    shortCutExistsCount = shortCutExistsCount + 1
                Else
                    Dim sh As DocumentShortCut = DocumentShortCut.Create(MyApplication.Provider)
                    sh.NodeType = selectedNode.NodeType
                    sh.NodeId = selectedNode.Id
                    ' The new record points at the dragged node's Id.
                    sh.RecordID = nodeToMove.Id
                    sh.Save()

                    success = True
                End If


            Next

            ' A warning appears only when every source was already present. Partial duplicates are
            ' silent: for example, if two of three exist, one record is saved and no message is
            ' shown.
            If shortCutExistsCount = sourceNodes.Count Then
                If shortCutExistsCount = 1 Then
                    MsgBox(Label.GetLabel("@General_CannotCopyDocumentShortcut"), MsgBoxStyle.Exclamation, "GartaNia", Nothing)
                Else

                    MsgBox(Label.GetLabel("@general_cannotcopydocumentshortcuts", shortCutExistsCount.ToString()), MsgBoxStyle.Exclamation, "GartaNia", Nothing)
                End If
            End If


            If success = True Then


                If performRefresh Then

                    ' Only the destination is refreshed, because the source location is unchanged
                    ' by creating shortcuts elsewhere.
                    UpdateDestinationNodeAfterDocumentMove(selectedNode)

                    If CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.IsOpenedFromFavouriteTab Then
                        CurrentOUTreeExplorer.RefreshList()
                    ElseIf Me.OUTree IsNot Nothing AndAlso OUTree.SelectedNode IsNot Nothing Then
                        Me.RefreshOUGrid(OUTree.SelectedNode, False, True, FavouritesListFilter.Shortcuts)
                    End If
                End If
            End If

            Return success
        End If

        Return False
    End Function

    ''' <summary>
    ''' Does nothing when OUTreeExplorer is Nothing. Exceptions are logged and swallowed here, so
    ''' they do not reach InitializeAsyncDropTarget.
    ''' </summary>
    Private Sub SetupAsyncDropTarget()
        If Me.OUTreeExplorer IsNot Nothing Then
            Try
                AddDnDTempoLog("ASYNCH - Initializing async drop target...")
                ' Each call replaces _dropTarget and attaches the four handlers to the new
                ' instance. The once-only flag in InitializeAsyncDropTarget keeps this from
                ' repeating.
                _dropTarget = New AsyncDropTarget(Me.OUTreeExplorer)

                AddHandler _dropTarget.OnDragEnter, AddressOf AsyncDropTarget_OnDragEnter
                AddHandler _dropTarget.OnDragOver, AddressOf AsyncDropTarget_OnDragOver
                AddHandler _dropTarget.OnDragLeave, AddressOf AsyncDropTarget_OnDragLeave
                AddHandler _dropTarget.OnDrop, AddressOf AsyncDropTarget_OnDrop
            Catch ex As Exception


                AddDnDTempoLog("ASYNCH - error init drop target: " & ex.Message)
            End Try
        End If
    End Sub

    Private Sub AsyncDropTarget_OnDragEnter(ByVal sender As Object, ByVal e As AsyncDragEventArgs)
        AddDnDTempoLog("ASYNCH - AsyncDropTarget_OnDragEnter")

        If e.Data IsNot Nothing Then
            ' Copy is preferred. If the source does not allow Copy, the effect falls back to
            ' whatever part of Move or Link is allowed. Example: AllowedEffects = Move|Link makes
            ' the Copy mask None, so the effect becomes Move|Link.
            e.Effect = CType(e.AllowedEffects And DragDropEffects.Copy, DragDropEffects)

            If e.Effect = DragDropEffects.None Then
                e.Effect = CType(e.AllowedEffects And (DragDropEffects.Move Or DragDropEffects.Link), DragDropEffects)
            End If

            ' A data object implementing IDataObjectAsyncCapability reports whether it supports
            ' async extraction, and the answer is written into the form field _isAsyncOperation.
            ' Without the interface, that field keeps its previous value.
            Dim cap As IDataObjectAsyncCapability = TryCast(e.Data, IDataObjectAsyncCapability)

            If cap IsNot Nothing Then
                cap.GetAsyncMode(_isAsyncOperation)

                If _isAsyncOperation Then
                    AddDnDTempoLog("ASYNCH - Release to drop (Async operation detected)")
                Else
                    AddDnDTempoLog("ASYNCH - Release to drop (Standard operation)")
                End If
            Else
                AddDnDTempoLog("ASYNCH - Release to drop (Standard operation)")
            End If
        Else
            ' Without data, no effect is allowed, so the cursor shows that the drop is refused.
            e.Effect = DragDropEffects.None

            AddDnDTempoLog("ASYNCH - Cannot accept this type of data")
        End If
    End Sub

    ''' <summary>
    ''' Repeats the DragEnter effect choice on every move, but leaves _isAsyncOperation untouched.
    ''' </summary>
    Private Sub AsyncDropTarget_OnDragOver(ByVal sender As Object, ByVal e As AsyncDragEventArgs)

        AddDnDTempoLog("ASYNCH - AsyncDropTarget_OnDragOver")

        If e.Data IsNot Nothing Then
            e.Effect = CType(e.AllowedEffects And DragDropEffects.Copy, DragDropEffects)

            If e.Effect = DragDropEffects.None Then
                e.Effect = CType(e.AllowedEffects And (DragDropEffects.Move Or DragDropEffects.Link), DragDropEffects)
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Only logs; no state is reset when the drag leaves.
    ''' </summary>
    Private Sub AsyncDropTarget_OnDragLeave(ByVal sender As Object, ByVal e As EventArgs)
        AddDnDTempoLog("ASYNCH - Reset drop panel")
    End Sub

    ''' <summary>
    ''' Both trees raise this event. The flag inside InitializeAsyncDropTarget limits setup to the
    ''' first call.
    ''' </summary>
    Private Sub OUTree_HandleCreated(ByVal sender As Object, ByVal e As EventArgs) Handles OUTree.HandleCreated, OUTreeExplorer.HandleCreated

        InitializeAsyncDropTarget()

    End Sub

    Private Sub InitializeAsyncDropTarget()

        ' The flag is set whenever SetupAsyncDropTarget returns, including when it found no
        ' OUTreeExplorer or logged an error, so setup is not retried.
        If Not _asyncDropTargetInitialized Then
            Try


                SetupAsyncDropTarget()

                _asyncDropTargetInitialized = True
            Catch ex As Exception
                AddDnDTempoLog("ASYNCH - InitializeAsyncDropTarget failed: " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs op through Invoke when called from another thread after the handle exists. Otherwise it
    ''' runs op directly on the calling thread, which includes the case where no handle has been
    ''' created yet.
    ''' </summary>
    <DebuggerStepThrough>
    Private Function ExecuteOnUIThread(Of T)(ByVal op As Func(Of T)) As T
        If Me.IsHandleCreated AndAlso Me.InvokeRequired Then
            Return DirectCast(Me.Invoke(op), T)
        Else
            Return op()
        End If
    End Function

    Public Function ImportFileFromPathDnDStyle(ByVal fileFullPath As String, Optional ByVal destinationNode As NodeBase = Nothing, Optional ByVal silent As Boolean = False, Optional ByVal shiftNewVersion As Boolean = False) As Boolean

        ' Re-enters itself on the UI thread and passes the result back through the closure
        ' variable. In the nested call, InvokeRequired is False, so the body below runs normally.
        If Me.IsHandleCreated AndAlso Me.InvokeRequired Then
            Dim result As Boolean = False
            Me.Invoke(New MethodInvoker(Sub() result = ImportFileFromPathDnDStyle(fileFullPath, destinationNode, silent, shiftNewVersion)))
            Return result
        End If

        AddDnDTempoLog("ImportFileFromPathDnDStyle - Enter (APT=" & Thread.CurrentThread.GetApartmentState().ToString() & ")")

        Try
            ' Blank paths and paths that File.Exists rejects are refused before any UI is
            ' involved.
            If String.IsNullOrWhiteSpace(fileFullPath) OrElse Not Fundamentals.Model.File.Exists(fileFullPath) Then
                AddDnDTempoLog("ImportFileFromPathDnDStyle - Invalid path")
                Return False
            End If

            ' Without an explicit destination, the node in the OUTree selection's Tag is used, but
            ' only if it is a NodeBase.
            If destinationNode Is Nothing AndAlso OUTree IsNot Nothing AndAlso OUTree.SelectedNode IsNot Nothing AndAlso TypeOf OUTree.SelectedNode.Tag Is NodeBase Then
                destinationNode = DirectCast(OUTree.SelectedNode.Tag, NodeBase)
            End If

            If destinationNode Is Nothing Then
                AddDnDTempoLog("ImportFileFromPathDnDStyle - No destination")
                Return False
            End If

            Dim errorMessage As String = ""
            ' CanCreateDocument may fail with an empty message. In that case no dialog is shown,
            ' but the import still returns False.
            If Not ItemMoveHelper.CanCreateDocument(destinationNode, errorMessage) Then
                If Not String.IsNullOrEmpty(errorMessage) Then
                    MsgBox(errorMessage, MsgBoxStyle.Exclamation, Label.GetLabel("@General_CannotMoveItem"), Nothing)
                End If
                AddDnDTempoLog("ImportFileFromPathDnDStyle - CanCreateDocument FAILED")
                Return False
            End If

            ' The wizard receives the SEND_TO_TERM marker followed by the single file path.
            Dim args As New ReadOnlyCollection(Of String)({SEND_TO_TERM, fileFullPath})
            Dim wizard As ImportWizard = Nothing

            ' The method is already on the UI thread at this point, so ExecuteOnUIThread runs
            ' TryCreate inline.
            If Not ExecuteOnUIThread(Function() ImportWizard.TryCreate(args, wizard)) OrElse wizard Is Nothing Then
                AddDnDTempoLog("ImportFileFromPathDnDStyle - TryCreate failed")
                Return False
            End If

            ' This changes the NodeType of the passed node object itself, so a caller holding that
            ' node sees Folder afterwards.
            If destinationNode.NodeType = NodeType.File Then
                destinationNode.NodeType = NodeType.Folder
            End If

            wizard.SelectedNode = destinationNode
            wizard.IsDnDFromOutlook = False

            Dim extension As String = Path.GetExtension(fileFullPath)
            Dim isDocumentNode As Boolean = destinationNode.NodeType = NodeType.Documents

            ' The new-version path runs only when shiftNewVersion is set, the destination is a
            ' document and the extensions match. Example: a .docx dropped on a .docx document
            ' starts a new version, while a .pdf dropped on it falls through to a normal import.
            If shiftNewVersion Then
                If isDocumentNode Then
                    Dim existingDocument As Fundamentals.Model.Document = CacheHelperFunctions.DocumentCache.LoadById(MyApplication.Provider, destinationNode.Id)
                    If existingDocument IsNot Nothing AndAlso AreMatchingExtensions(extension, existingDocument.Extension) Then
                        MyApplication.ExplorerManager.GartaNiaNotifyIcon.ShowBalloonTip(5, Label.GetLabel("@ImportPrepare"))
                        wizard.Show(Nothing, True, existingDocument, True, True)
                        AddDnDTempoLog("ImportFileFromPathDnDStyle - New version started")
                        Return True
                    End If
                End If
            End If

            ' A silent import shows a balloon tip and opens the wizard with its second argument
            ' True. The interactive path below passes False.
            If silent AndAlso wizard.FileUploadCount > 0 Then
                MyApplication.ExplorerManager.GartaNiaNotifyIcon.ShowBalloonTip(5, Label.GetLabel("@ImportPrepare"))
                wizard.Show(Nothing, True, Nothing, False, False)
                AddDnDTempoLog("ImportFileFromPathDnDStyle - Silent import started")
                Return True
            End If

            ' If the wizard found no files to upload, the method returns False without showing
            ' anything.
            If wizard.FileUploadCount > 0 Then
                wizard.Show(Nothing, False, Nothing, False, False)
                AddDnDTempoLog("ImportFileFromPathDnDStyle - Wizard shown")
                Return True
            End If

            AddDnDTempoLog("ImportFileFromPathDnDStyle - Nothing to upload")
            Return False
        Catch ex As Exception
            AddDnDTempoLog("ImportFileFromPathDnDStyle - Exception: " & ex.Message)
            Return False
        Finally
            AddDnDTempoLog("ImportFileFromPathDnDStyle - End")
        End Try
    End Function

    ''' <summary>
    ''' Permission is checked only when the MailList module is licensed, so a missing license always
    ''' hides the mail list UI.
    ''' </summary>
    Private Sub MailListCheckLicenseAndPermissions()
        Dim hasLicense As Boolean = My.Application.License.HasModule(Fundamentals.Model.License.LicenseType.MailList)
        Dim hasPermission As Boolean
        If hasLicense Then
            hasPermission = CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.MailList)
        Else
            hasPermission = False
        End If

        ' The tab's visibility follows the combined license and permission result.
        MailListRibbonTabItem.Visible = hasPermission

        If MyApplication.Provider.LoggedUserUsed Then
            If hasLicense Then
                If hasPermission Then
                    MailListRibbonTabItem.Visible = True
                End If
            End If
        End If

        ' Without permission, the navigation button is removed from the pane. With permission, its
        ' label is rendered and the document mail list ribbon is checked.
        If Not hasPermission Then
            MainNavigationPane.Items.Remove(MailListButtonItem)
        Else
            MailListControlLabelRender()
        End If

        If hasPermission Then
            CheckDocumentMailListRibbon()
        End If
    End Sub
End Class
End Namespace
