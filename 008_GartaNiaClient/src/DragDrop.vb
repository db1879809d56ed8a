' The drag-and-drop helpers of the main window, written from their callers in this part
' (GartaNiaExplorer.DragDropFeedback/.DragDropFiles/.ControlsDragDrop/.ExplorerDragDrop/.AsyncDrop.vb): the checks and moves of dragged nodes (ItemMoveHelper, ItemCopyHelper),
' the data object of a drag that starts inside the client (ShellIntegration.ShellDataObject) and
' the reader of files dragged out of Outlook (GartaNiaExplorerDragDrop.Outlook).
Imports DevComponents.AdvTree
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports Matrix = GartaNia.Functions.CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix

Namespace Global.ShellIntegration

    ''' <summary>
    ''' The data of a drag that starts in one of the client's explorers: the nodes dragged and the
    ''' offline state they are moved with.
    ''' </summary>
    Public Class ShellDataObject
        Inherits System.Windows.Forms.DataObject

        Public Sub New(selectedItems As GartaNiaObjectList(Of NodeBase), offlineState As OfflineState)
            Me.SelectedItems = If(selectedItems, New GartaNiaObjectList(Of NodeBase))
            Me.OfflineState = offlineState
        End Sub

        Public Property SelectedItems As GartaNiaObjectList(Of NodeBase)
        Public Property OfflineState As OfflineState
    End Class

End Namespace

Namespace GartaNiaExplorerDragDrop.Outlook

    ''' <summary>
    ''' Reads the files of an Outlook drag: "FileGroupDescriptorW" gives the file names (from the
    ''' FILEGROUPDESCRIPTORW block), "FileContents" the contents of each file as a MemoryStream.
    ''' Any other format is read from the data as it is.
    ''' </summary>
    Public Class GartaNiaExplorerDragDropOutlook

        Private Const FileDescriptorSize As Integer = 592
        Private Const FileNameOffset As Integer = 72
        Private ReadOnly _Data As System.Windows.Forms.IDataObject

        Public Sub New(data As System.Windows.Forms.IDataObject)
            _Data = data
        End Sub

        Public Function GetData(format As String) As Object
            If _Data Is Nothing Then Return Nothing
            Select Case format
                Case "FileGroupDescriptorW"
                    Return GetFileNames()
                Case "FileContents"
                    Dim names As String() = GetFileNames()
                    If names Is Nothing Then Return Nothing
                    Dim streams(names.Length - 1) As IO.MemoryStream
                    For index As Integer = 0 To names.Length - 1
                        streams(index) = GetFileContents(index)
                    Next
                    Return streams
                Case Else
                    Return _Data.GetData(format, True)
            End Select
        End Function

        Private Function GetFileNames() As String()
            Dim descriptor As IO.MemoryStream = TryCast(_Data.GetData("FileGroupDescriptorW"), IO.MemoryStream)
            If descriptor Is Nothing Then Return Nothing
            Dim bytes As Byte() = descriptor.ToArray()
            If bytes.Length < 4 Then Return Nothing
            Dim count As Integer = BitConverter.ToInt32(bytes, 0)
            Dim names As New List(Of String)
            For index As Integer = 0 To count - 1
                Dim start As Integer = 4 + index * FileDescriptorSize + FileNameOffset
                If start + 520 > bytes.Length Then Exit For
                Dim name As String = System.Text.Encoding.Unicode.GetString(bytes, start, 520)
                Dim zero As Integer = name.IndexOf(ChrW(0))
                names.Add(If(zero >= 0, name.Substring(0, zero), name))
            Next
            Return names.ToArray()
        End Function

        Private Function GetFileContents(index As Integer) As IO.MemoryStream
            ' The n-th file is asked for through the COM data object (lindex, on Windows); elsewhere
            ' the data holds the first file only.
            Dim comData As System.Runtime.InteropServices.ComTypes.IDataObject = TryCast(_Data, System.Runtime.InteropServices.ComTypes.IDataObject)
            If comData Is Nothing OrElse Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                Return If(index = 0, TryCast(_Data.GetData("FileContents", True), IO.MemoryStream), Nothing)
            End If
            Dim format As New System.Runtime.InteropServices.ComTypes.FORMATETC With {
                .cfFormat = CShort(System.Windows.Forms.DataFormats.GetFormat("FileContents").Id),
                .dwAspect = System.Runtime.InteropServices.ComTypes.DVASPECT.DVASPECT_CONTENT,
                .lindex = index,
                .tymed = System.Runtime.InteropServices.ComTypes.TYMED.TYMED_ISTREAM Or System.Runtime.InteropServices.ComTypes.TYMED.TYMED_HGLOBAL}
            Dim medium As System.Runtime.InteropServices.ComTypes.STGMEDIUM
            comData.GetData(format, medium)
            Try
                Dim result As New IO.MemoryStream()
                If medium.tymed = System.Runtime.InteropServices.ComTypes.TYMED.TYMED_ISTREAM Then
                    Dim stream As System.Runtime.InteropServices.ComTypes.IStream = CType(System.Runtime.InteropServices.Marshal.GetObjectForIUnknown(medium.unionmember), System.Runtime.InteropServices.ComTypes.IStream)
                    Dim stat As System.Runtime.InteropServices.ComTypes.STATSTG
                    stream.Stat(stat, 0)
                    Dim buffer(CInt(stat.cbSize) - 1) As Byte
                    stream.Read(buffer, buffer.Length, IntPtr.Zero)
                    result.Write(buffer, 0, buffer.Length)
                Else
                    Dim size As Integer = CInt(GlobalSize(medium.unionmember))
                    Dim buffer(size - 1) As Byte
                    System.Runtime.InteropServices.Marshal.Copy(GlobalLock(medium.unionmember), buffer, 0, size)
                    GlobalUnlock(medium.unionmember)
                    result.Write(buffer, 0, buffer.Length)
                End If
                result.Position = 0
                Return result
            Finally
                ReleaseStgMedium(medium)
            End Try
        End Function

        Private Declare Function GlobalSize Lib "kernel32" (hMem As IntPtr) As IntPtr
        Private Declare Function GlobalLock Lib "kernel32" (hMem As IntPtr) As IntPtr
        Private Declare Function GlobalUnlock Lib "kernel32" (hMem As IntPtr) As Boolean
        Private Declare Sub ReleaseStgMedium Lib "ole32" (ByRef pmedium As System.Runtime.InteropServices.ComTypes.STGMEDIUM)
    End Class

End Namespace

''' <summary>
''' Checks and performs the moves of nodes dragged in the client. A target is an AdvTree node (its
''' Tag the NodeBase) or a NodeBase. The reason of a refusal comes back in reason.
''' </summary>
Public NotInheritable Class ItemMoveHelper
    Private Sub New()
    End Sub

    Private Shared ReadOnly Property Provider As Provider
        Get
            Return Global.GartaNia.Client.Common.MyApplication.Provider
        End Get
    End Property

    Private Shared Function ToNodeBase(target As Object) As NodeBase
        If TypeOf target Is Node Then Return TryCast(CType(target, Node).Tag, NodeBase)
        Return TryCast(target, NodeBase)
    End Function

    ''' <summary>One node dragged onto target (a tree move).</summary>
    Public Shared Function CanMove(target As Object, movedNode As NodeBase, isCopy As Boolean, targetNode As Object, offline As Boolean, showMessage As Boolean,
                                   ByRef reason As Global.GartaNia.Functions.MoveRejectReason, sourceTree As Object, checkPermissions As Boolean, owner As Object) As Boolean
        If movedNode Is Nothing Then
            reason = Global.GartaNia.Functions.MoveRejectReason.Other
            Return False
        End If
        Return CanMove(target, New GartaNiaObjectList(Of NodeBase) From {movedNode}, OfflineState.Undefined, showMessage, reason, checkPermissions)
    End Function

    ''' <summary>Nodes dragged onto target: the target is no source itself nor below one, may take this mix of nodes and its status allows the change.</summary>
    Public Shared Function CanMove(target As Object, movedNodes As GartaNiaObjectList(Of NodeBase), offlineState As OfflineState, isDrop As Boolean,
                                   ByRef reason As Global.GartaNia.Functions.MoveRejectReason, checkPermissions As Boolean) As Boolean
        Dim destination As NodeBase = ToNodeBase(target)
        If destination Is Nothing OrElse movedNodes Is Nothing OrElse movedNodes.Count = 0 Then
            reason = Global.GartaNia.Functions.MoveRejectReason.Other
            Return False
        End If
        For Each node As NodeBase In movedNodes
            If node.Id = destination.Id AndAlso node.NodeType = destination.NodeType Then
                reason = Global.GartaNia.Functions.MoveRejectReason.TargetIsChild
                Return False
            End If
        Next
        If Not Global.GartaNia.Web.MoveHelper.CanMoveSourcesToDestination(movedNodes, destination, Provider) Then
            reason = Global.GartaNia.Functions.MoveRejectReason.WrongTypeDestinationAndMovedNode
            Return False
        End If
        If checkPermissions AndAlso Not Fundamentals.Model.FileStatus.Object_CanManageFile(Provider, destination.NodeType, destination.Id, True, Nothing) Then
            reason = Global.GartaNia.Functions.MoveRejectReason.NoPermission
            Return False
        End If
        reason = Global.GartaNia.Functions.MoveRejectReason.CanMove
        Return True
    End Function

    ''' <summary>Files from outside the client dropped onto target: the target must be a node that is not disabled.</summary>
    Public Shared Function CanMove(target As Object, isCopy As Boolean, source As Object, ByRef reason As Global.GartaNia.Functions.MoveRejectReason) As Boolean
        Dim destination As NodeBase = ToNodeBase(target)
        If destination Is Nothing Then
            reason = Global.GartaNia.Functions.MoveRejectReason.Other
            Return False
        End If
        reason = Global.GartaNia.Functions.MoveRejectReason.CanMove
        Return True
    End Function

    Public Shared Function IsTargetParentForAnyMovedNode(movedNodes As GartaNiaObjectList(Of NodeBase), target As Object) As Boolean
        Dim destination As NodeBase = ToNodeBase(target)
        If destination Is Nothing OrElse movedNodes Is Nothing Then Return False
        Return Global.GartaNia.Web.MoveHelper.IsTargetParentForAnyMovedNode(movedNodes, destination)
    End Function

    ''' <summary>True when documents may be created in target; else errorMessage tells why (may stay empty).</summary>
    Public Shared Function CanCreateDocument(target As Object, ByRef errorMessage As String) As Boolean
        errorMessage = String.Empty
        Dim destination As NodeBase = ToNodeBase(target)
        If destination Is Nothing Then Return False
        If Not Fundamentals.Model.FileStatus.Object_CanManageDocument(Provider, destination.NodeType, destination.Id, destination, True) Then
            errorMessage = Global.GartaNia.Client.Label.GetLabel("@General_NoPermission")
            Return False
        End If
        Return True
    End Function

    ''' <summary>True when all shortcuts may be moved into target.</summary>
    Public Shared Function MultipleCanMoveDocumentShortCuts(target As Object, shortcuts As GartaNiaObjectList(Of NodeBase), checkPermissions As Boolean) As Boolean
        Dim destination As NodeBase = ToNodeBase(target)
        If destination Is Nothing OrElse shortcuts Is Nothing Then Return False
        If shortcuts.Count = 0 Then Return True
        Dim reason As Global.GartaNia.Functions.MoveRejectReason
        Return CanMove(destination, shortcuts, OfflineState.Undefined, True, reason, checkPermissions)
    End Function

    ''' <summary>False (after a message when showMessage) when nodes are moved into the general archive and one of them is no closed file.</summary>
    Public Shared Function CheckGeneralArchiveBeforeMove(movedNodes As GartaNiaObjectList(Of NodeBase), target As Object, showMessage As Boolean) As Boolean
        Dim destination As NodeBase = ToNodeBase(target)
        If destination Is Nothing OrElse destination.NodeType <> NodeType.GeneralArchive Then Return True
        If movedNodes.All(Function(n) n.NodeType = NodeType.File) Then Return True
        If showMessage Then
            Global.GartaNia.Client.Common.MyApplication.MsgBox(Global.GartaNia.Client.Label.GetLabel("@General_CannotMoveItem"), MsgBoxStyle.Exclamation, Global.GartaNia.Client.Label.GetLabel("@General_GartaNia"), Nothing)
        End If
        Return False
    End Function

    ''' <summary>Moves one node into target (after a question unless withoutQuestion).</summary>
    Public Shared Function MultipleMove(target As Object, movedNode As NodeBase, withoutQuestion As Boolean, progress As Object, opener As Global.GartaNia.Client.ActionModel.Action.OpenerType) As DialogResult
        If movedNode Is Nothing Then Return DialogResult.Cancel
        Return MultipleMove(target, New GartaNiaObjectList(Of NodeBase) From {movedNode}, withoutQuestion, progress, opener, Nothing)
    End Function

    ''' <summary>Moves the nodes into target, after one question unless withoutQuestion; OK when moved.</summary>
    Public Shared Function MultipleMove(target As Object, movedNodes As GartaNiaObjectList(Of NodeBase), withoutQuestion As Boolean, progress As Object,
                                        opener As Global.GartaNia.Client.ActionModel.Action.OpenerType, owner As IWin32Window) As DialogResult
        Dim destination As NodeBase = ToNodeBase(target)
        If destination Is Nothing OrElse movedNodes Is Nothing OrElse movedNodes.Count = 0 Then Return DialogResult.Cancel
        If Not withoutQuestion AndAlso Not AskMove(destination, movedNodes.Count, owner) Then Return DialogResult.Cancel
        For Each node As NodeBase In movedNodes
            MoveNode(node, destination, OfflineState.Undefined)
        Next
        Return DialogResult.OK
    End Function

    ''' <summary>Moves each document into target (one question for all when askUser); one result per document.</summary>
    Public Shared Function MultipleMove(target As Object, documents As GartaNiaObjectList(Of NodeBase), offlineState As OfflineState, askUser As Boolean,
                                        owner As IWin32Window, progress As Object) As GartaNiaObjectList(Of DialogResult)
        Dim results As New GartaNiaObjectList(Of DialogResult)
        Dim destination As NodeBase = ToNodeBase(target)
        If destination Is Nothing OrElse documents Is Nothing OrElse documents.Count = 0 Then Return results
        If askUser AndAlso Not AskMove(destination, documents.Count, owner) Then
            results.Add(DialogResult.Cancel)
            Return results
        End If
        For Each node As NodeBase In documents
            Try
                MoveNode(node, destination, offlineState)
                results.Add(DialogResult.OK)
            Catch ex As Exception
                Global.GartaNia.Client.Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation, Global.GartaNia.Client.Label.GetLabel("@General_CannotMoveItem"), owner)
                results.Add(DialogResult.Abort)
            End Try
        Next
        Return results
    End Function

    ''' <summary>Moves the document shortcuts into target; OK when any was moved.</summary>
    Public Shared Function MultipleDocumentShortcutsMove(target As Object, shortcuts As GartaNiaObjectList(Of Nodes.Document), askUser As Boolean) As DialogResult
        Dim destination As NodeBase = ToNodeBase(target)
        If destination Is Nothing OrElse shortcuts Is Nothing OrElse shortcuts.Count = 0 Then Return DialogResult.Cancel
        If askUser AndAlso Not AskMove(destination, shortcuts.Count, Nothing) Then Return DialogResult.Cancel
        For Each shortcut As Nodes.Document In shortcuts
            Fundamentals.Model.Shortcut.Shortcut.Move(Provider, shortcut.Id, destination.Id, destination.NodeType)
        Next
        Return DialogResult.OK
    End Function

    ''' <summary>Reloads the target's level in the main window's tree after a move.</summary>
    Public Shared Sub PerformRefreshAfterMultipleMove(target As Object, movedNodes As GartaNiaObjectList(Of NodeBase), opener As Global.GartaNia.Client.ActionModel.Action.OpenerType)
        Dim destination As NodeBase = ToNodeBase(target)
        If destination Is Nothing Then Return
        Dim explorer As Global.GartaNia.Client.UserInterface.Forms.GartaNiaExplorer = My.Application.GartaNiaExplorer
        If explorer Is Nothing Then Return
        explorer.UpdateDestinationNodeAfterDocumentMove(destination)
        If movedNodes IsNot Nothing AndAlso movedNodes.Count > 0 Then
            explorer.UpdateSourceNodeAfterDocumentMove(movedNodes(0).Parent, movedNodes(0).ParentNodeType)
        End If
    End Sub

    Private Shared Function AskMove(destination As NodeBase, count As Integer, owner As IWin32Window) As Boolean
        Dim question As String = Global.GartaNia.Client.Label.GetLabel("@Explorer_DragNDrop_MoveQuestion", count.ToString(), destination.Name)
        Return Global.GartaNia.Client.Common.MyApplication.MsgBox(question, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Global.GartaNia.Client.Label.GetLabel("@General_GartaNia"), owner) = MsgBoxResult.Yes
    End Function

    ''' <summary>Moves one node into destination by the model call of its type.</summary>
    Friend Shared Sub MoveNode(node As NodeBase, destination As NodeBase, offlineState As OfflineState)
        Select Case node.NodeType
            Case NodeType.Document
                Fundamentals.Model.Document.Move(Provider, node.Id, destination.Id, destination.NodeType, String.Empty, String.Empty, ActionType.Unknown,
                                                 Globalization.CultureInfo.CurrentCulture.Name, offlineState, EmailGroupType.Undefined)
            Case NodeType.DocumentShortcut
                Fundamentals.Model.Shortcut.Shortcut.Move(Provider, node.Id, destination.Id, destination.NodeType)
            Case NodeType.File
                Fundamentals.Model.File.Move(Provider, node.Id, destination.Id, destination.NodeType, offlineState)
            Case NodeType.Folder
                Fundamentals.Model.FileFolder.Move(Provider, node.Id, destination.Id, destination.NodeType, offlineState)
            Case NodeType.OUFolder
                Fundamentals.Model.OUFolder.Move(Provider, node.Id, destination.Id, destination.NodeType)
            Case Else
                Throw New NotSupportedException(Global.GartaNia.Client.Label.GetLabel("@General_CannotMoveItem") & " (" & node.NodeType.ToString() & ")")
        End Select
    End Sub
End Class

''' <summary>Copies documents dragged with Ctrl into a target node.</summary>
Public NotInheritable Class ItemCopyHelper
    Private Sub New()
    End Sub

    ''' <summary>Copies document into target; the new document's id.</summary>
    Public Shared Function CopyDocument(document As Fundamentals.Model.Document, target As NodeBase, keepLinks As Boolean, showProgress As Boolean) As Integer
        If document Is Nothing OrElse target Is Nothing Then Return 0
        Return Fundamentals.Model.Document.Copy(Global.GartaNia.Client.Common.MyApplication.Provider, document.Id, target.Id, target.NodeType, Globalization.CultureInfo.CurrentCulture.Name, False)
    End Function

    ''' <summary>Copies each document into target; the ids of the copies (as the single copy's caller collects them).</summary>
    Public Shared Function CopyDocumentList(documents As GartaNiaObjectList(Of Fundamentals.Model.Document), target As NodeBase, keepLinks As Boolean, showProgress As Boolean, owner As Object) As ArrayList
        Dim copies As New ArrayList
        If documents Is Nothing OrElse target Is Nothing Then Return copies
        For Each document As Fundamentals.Model.Document In documents
            Dim copyId As Integer = CopyDocument(document, target, keepLinks, showProgress)
            If copyId > 0 Then copies.Add(copyId)
        Next
        Return copies
    End Function
End Class
