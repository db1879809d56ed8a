' Gives visual feedback while items are dragged over the explorer's trees and decides which drops
' are allowed. GetImage picks a 32-pixel bitmap for the dragged data and reports through its ByRef
' flags whether one item or a folder is being dragged. ShowFlyingControl draws that bitmap and a
' hint label next to the cursor, and RemoveFlyingControl hides them again. The DragOver handlers
' set e.Effect, using Copy to mean "allowed" and Scroll to mean "refused", and the label text is
' chosen from that effect. AddDnDTempoLog collects trace lines only while a marker log file
' exists, and DnDTempoLogEnd writes them out to a timestamped copy.
Imports System.IO
Imports System.Reflection.Assembly
Imports System.Xml.Serialization
Imports System.Text
Imports System.Collections.Generic
Imports System.Drawing.Imaging

Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar.Controls


Imports System.Runtime.InteropServices


Imports DevComponents
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports GartaNia.Client.Images
Imports GartaNia.Client.Icons
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.DefaultFormOptionableControls
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes


Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase




    ''' <summary>
    ''' Builds the drag image in one of three ways: from the first selected item of an
    ''' in-application ShellDataObject, from a Windows FileDrop list, or from an Outlook drag. The
    ''' ByRef flags are written as a side effect and feed IsOneFileDnD and IsFolderDnD, which
    ''' ShowFlyingControl uses to choose its label. If nothing matches, or an exception is caught
    ''' and logged, the method falls through to the folder icon and sets folderDnD to True.
    ''' </summary>
    Private Function GetImage(ByVal e As DragEventArgs, Optional ByRef oneFileDnD As Boolean = True, Optional ByRef folderDnD As Boolean = False, Optional ByRef dndFromWindows As Boolean = True) As System.Drawing.Bitmap
        Try

            ' The flags are reset on every call, so a caller's earlier values never carry over
            ' into this drag.
            oneFileDnD = True
            folderDnD = False
            If oneFileDnD AndAlso Not dndFromWindows AndAlso TypeOf e.Data Is ShellIntegration.ShellDataObject AndAlso CType(e.Data, ShellIntegration.ShellDataObject).SelectedItems.Any() Then
                ' A File node gets its bitmap from FileImages; if the cast fails, Nothing is
                ' returned rather than falling through.
                If TypeOf CType(e.Data, ShellIntegration.ShellDataObject).SelectedItems(0) Is GartaNia.Fundamentals.Model.Nodes.File Then
                    Dim ret As Bitmap = Nothing
                    Dim fileNode As GartaNia.Fundamentals.Model.Nodes.File = TryCast(CType(e.Data, ShellIntegration.ShellDataObject).SelectedItems(0), GartaNia.Fundamentals.Model.Nodes.File)
                    If fileNode IsNot Nothing Then
                        ret = Icons.FileImages.GetBitmapForFile_ByFileNode(fileNode, ImageResolution.Large32)
                    End If
                    Return ret
                Else
                    If (e IsNot Nothing AndAlso e.Data IsNot Nothing) AndAlso (TypeOf e.Data Is ShellIntegration.ShellDataObject) Then
                        Dim data As ShellIntegration.ShellDataObject = TryCast(e.Data, ShellIntegration.ShellDataObject)
                        ' The nested null checks let only a non-empty selection whose first item
                        ' is a Document reach the overlay composition below.
                        If (data IsNot Nothing AndAlso data.SelectedItems IsNot Nothing AndAlso data.SelectedItems.Count > 0 AndAlso data.SelectedItems(0) IsNot Nothing AndAlso TypeOf data.SelectedItems(0) Is GartaNia.Fundamentals.Model.Nodes.Document) Then
                            Dim doc As GartaNia.Fundamentals.Model.Nodes.Document = TryCast(data.SelectedItems(0), GartaNia.Fundamentals.Model.Nodes.Document)
                            If doc IsNot Nothing Then

                                ' The base image ignores the shortcut and lock states, because
                                ' those are added again as overlay flags on params.
                                Dim img As GartaNia.Fundamentals.Enums.Images = GartaNia.Fundamentals.Model.Document.GetImageWithIgnoreShortcutAndLock(doc)

                                Dim params As New Icons.DocumentImageParams(img)
                                params.Extension = doc.Extension

                                params.ImageResolution = ImageResolution.Large32
                                params.IsShortcut = doc.IsShortCut
                                params.IsLocked = doc.Locked
                                params.IsConfidential = doc.ShowDocumentAsConfidential
                                params.CertifiedBySigning = doc.CertifiedBySigning
                                params.ConvertToBlackAndWhite = doc.ShowIconInGreyTone

                                params.HasAttachment = doc.HasAttachment

                                ' The link fields are copied only for linked documents, so
                                ' unlinked documents keep the default params values.
                                If doc.IsLinkedDocument Then
                                    params.Link = doc.Link
                                    params.LinkType = doc.LinkType
                                End If


                                params.IsLetterMergeDocument = doc.IsLetterMergeDocument
                                params.IsLetterMergeSource = doc.IsLetterMergeSource
                                params.UseAsSource = doc.UseAsSource


                                params.OutlookItemKind = doc.OutlookItemKind

                                Return Icons.DocumentImages.GetBitmapForDocument(params, doc)

                            End If
                        End If
                    End If
                    ' Any other node type, such as a folder, is drawn from the Images value stored
                    ' on the node itself.
                    Return Images.GetBitmap(CType(e.Data, ShellIntegration.ShellDataObject).SelectedItems(0).Image, ImageResolution.Large32)
                End If
            End If
            ' GetData is called with autoConvert True, so a FileDrop list is also found when the
            ' data was stored in a compatible format.
            Dim aFiles As String() = TryCast(e.Data.GetData(DataFormats.FileDrop, True), String())

            If aFiles IsNot Nothing AndAlso aFiles.Any() Then
                Dim extension As String = IO.Path.GetExtension(aFiles(0))
                ' Only the first path decides the icon. A single path with no extension is treated
                ' as a folder. Two or more paths get the generic copy icon and clear oneFileDnD.
                If aFiles.Count = 1 Then
                    oneFileDnD = True
                    If String.IsNullOrEmpty(extension) Then
                        folderDnD = True
                        Return My.Resources.FolderClosed_32x32
                    Else
                        ' The image enum is looked up from the lower-cased extension of the path,
                        ' for example ".DOCX" becomes ".docx".
                        Dim extensionImage As GartaNia.Fundamentals.Enums.Images = GartaNia.Fundamentals.Model.DocumentExtension.GetImage(extension.ToLower(), False, False, False)
                        ' When the payload is also an in-application Document, the extension
                        ' passed on for drawing comes from the document, but extensionImage still
                        ' comes from the file path.
                        If TypeOf e.Data Is ShellIntegration.ShellDataObject AndAlso CType(e.Data, ShellIntegration.ShellDataObject).SelectedItems.Any() AndAlso CType(e.Data, ShellIntegration.ShellDataObject).SelectedItems(0).NodeType = NodeType.Document Then
                            extension = CType(CType(e.Data, ShellIntegration.ShellDataObject).SelectedItems(0), GartaNia.Fundamentals.Model.Nodes.Document).Extension
                        End If
                        Return Images.GetBitmap(extensionImage, extension, ImageResolution.Large32)
                    End If
                Else
                    oneFileDnD = False
                    Return My.Resources.Copy_32x32
                End If
            ElseIf IsDnDFromOutlook(e) Then
                ' Outlook items are turned into file names only to read an extension; without an
                ' extension the method falls back to the folder icon.
                Dim outlookAsFile As String() = GetOutlookAsFile(e, False)
                If outlookAsFile IsNot Nothing AndAlso outlookAsFile.Any() Then
                    Dim extension As String = IO.Path.GetExtension(outlookAsFile(0))
                    If Not String.IsNullOrEmpty(extension) Then
                        Return Images.GetBitmap(GartaNia.Fundamentals.Model.DocumentExtension.GetImage(extension.ToLower(), False, False, False), extension, ImageResolution.Large32)
                    End If
                End If
            End If
        Catch ex As Exception
            CommonFunctions.ThrowDebugException("GartaNiaExplorerDragDrop - GetImage: " & vbCrLf & ex.ToString(), True, False, False)
        End Try
        ' This point is reached on every path that did not return above, including the Outlook
        ' case without an extension and caught exceptions.
        folderDnD = True
        Return My.Resources.FolderClosed_32x32
    End Function

#Region "DnD with temp images for allow add help lines under cursor when user copy/move/delete files"

    ''' <summary>
    ''' Hides the cursor panels and clears the picture. Because ShowFlyingControl loads an image
    ''' only when the picture is empty, the next drag recomputes both the image and the one-file and
    ''' folder flags.
    ''' </summary>
    Private Sub RemoveFlyingControl()
        ' Calls from a non-UI thread are re-run through Invoke, because the panels belong to the
        ' form's thread.
        If Me.InvokeRequired Then
            Dim d As New RemoveFlyingControlDelegate(AddressOf RemoveFlyingControl)
            Invoke(d)
        Else
            If DnDImagePanel IsNot Nothing Then
                DnDImagePanel.Visible = False
            End If
            If DnDInfoLabelPanel IsNot Nothing Then
                DnDInfoLabelPanel.Visible = False
            End If
            If DnDPictureBox IsNot Nothing Then
                DnDPictureBox.Image = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs on every DragOver from OUTree for shell and external drags. It marshals to the UI
    ''' thread, creates the panels lazily, places them at the cursor, loads the image once per drag
    ''' and picks a hint text from e.Effect, the key state and the destination.
    ''' </summary>
    Private Sub ShowFlyingControl(ByVal screenPoint As Point, ByVal e As System.Windows.Forms.DragEventArgs, ByVal destinationNode As NodeBase, ByVal dndFromWindows As Boolean)
        If Me.InvokeRequired Then
            Dim d As New FlyingControlDelegate(AddressOf ShowFlyingControl)
            Invoke(d, screenPoint, e, destinationNode, dndFromWindows)
        Else


            If DnDImagePanel Is Nothing Then
                InitializeDnDFlyingControls()
            End If


            ' The screen position is converted to form client coordinates. For example, a client
            ' point of (200,100) puts the image panel at (210,100), and if that panel is 40 pixels
            ' tall, the label panel goes at (210,140).
            Dim DnDLocation As Point = PointToClient(New Point(screenPoint.X, screenPoint.Y))

            DnDImagePanel.Location = New Point(DnDLocation.X + 10, DnDLocation.Y)

            Dim DnDInfoLabelLocation As Point = New Point(DnDImagePanel.Location.X, DnDImagePanel.Location.Y + DnDImagePanel.Size.Height)

            DnDInfoLabelPanel.Location = New Point(DnDInfoLabelLocation.X, DnDInfoLabelLocation.Y)

            ' The image is fetched only while the picture box is empty, so GetImage and its flag
            ' updates run once per drag, not on every mouse move.
            If DnDPictureBox.Image Is Nothing Then
                DnDPictureBox.Image = GetImage(e, IsOneFileDnD, IsFolderDnD, dndFromWindows)
            End If


            Dim labelText As String
            ' Only Copy counts as an allowed drop here; the DragOver handlers use Scroll to
            ' refuse, which leads to the "cannot" texts in the Else branch.
            If e.Effect = System.Windows.Forms.DragDropEffects.Copy Then
                If dndFromWindows Then
                    If destinationNode IsNot Nothing AndAlso destinationNode.NodeType = NodeType.Document AndAlso Not TypeOf CurrentExplorer Is GartaNia.Client.UserInterface.MediaExplorer Then
                        'In dette geval kan er gekozen worden tussen een nieuwe versie en een bijlage.
                        'Daar moet rekening mee gehouden worden.
                        If (e.KeyState And 4) = 4 AndAlso GetDropItemsCount(e) = 1 Then
                            If IsFolderDnD Then
                                labelText = Label.GetLabel("@General_ImportAsAttachmentCtrl")
                            Else
                                labelText = Label.GetLabel("@General_ImportNewVersionDrag")
                            End If
                        ElseIf IsOneFileDnD Then
                            If IsFolderDnD Then
                                labelText = Label.GetLabel("@General_ImportAsAttachmentCtrl")
                            Else
                                labelText = Label.GetLabel("@General_ImportAsAttachmentDrag")
                            End If
                        Else
                            labelText = Label.GetLabel("@General_ImportAsAttachmentCtrl")
                        End If
                    ElseIf destinationNode IsNot Nothing AndAlso TypeOf CurrentExplorer Is GartaNia.Client.UserInterface.MediaExplorer AndAlso GetDropItemsCount(e) = 1 Then
                        labelText = GartaNia.Client.Label.GetLabel("@General_ImportToFolderWithOptions")
                        If (e.KeyState And 4) = 4 AndAlso destinationNode.NodeType = NodeType.Document Then
                            labelText = "<b>" & GartaNia.Client.Label.GetLabel("@General_UploadNewVersion") & "</b>"
                        End If
                        If (e.KeyState And 8) = 8 AndAlso (e.KeyState And 4) <> 4 Then
                            labelText = "<b>" & GartaNia.Client.Label.GetLabel("@General_ImportToFolder") & "</b>"
                        End If
                    Else
                        labelText = String.Format(Client.Label.GetLabel("@General_ImportToCtrl"), destinationNode.Name)
                    End If
                ElseIf (e.KeyState And 8) = 8 AndAlso Not IsAltPressed() Then
                    labelText = String.Format(Client.Label.GetLabel("@General_DnDCopyTo"), destinationNode.Name)
                ElseIf IsAltPressed() Then
                    labelText = String.Format(Client.Label.GetLabel("@General_CreateShortcutToObject"), destinationNode.Name)
                Else
                    labelText = String.Format(Client.Label.GetLabel("@General_DnDMoveTo"), destinationNode.Name)
                End If
            Else
                If dndFromWindows Then
                    labelText = Client.Label.GetLabel("@General_CanNotBeImportedHere")
                ElseIf (e.KeyState And 8) = 8 Then
                    labelText = Client.Label.GetLabel("@General_CantBeCopiedHere")
                Else
                    labelText = Client.Label.GetLabel("@General_CanNotBeMovedHere")
                End If
            End If

            ' The label is re-measured only when its text changes, which avoids creating fonts and
            ' measuring text on every DragOver event.
            If DnDInfoLabel.Text <> labelText Then
                DnDInfoLabel.Text = labelText
                Dim maxDimention As Integer = 0
                ' Markup tags are removed, and the text is split into lines at periods after
                ' trimming the final one. For example, "<b>Copy to X.</b> Hold Ctrl." becomes the
                ' two segments "Copy to X" and " Hold Ctrl".
                Dim aLabels As String() = System.Text.RegularExpressions.Regex.Replace(labelText, "<.+?>", String.Empty).TrimEnd("."c).Split("."c)
                For i As Integer = 0 To aLabels.Count - 1

                    Dim curDimention As Integer
                    ' Bold is used while no width has been recorded yet, which normally means only
                    ' the first segment, matching the bold first sentence of the markup texts.
                    If maxDimention = 0 Then
                        Using measureFont As New Font("Segoe UI", 9, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                            curDimention = TextRenderer.MeasureText(aLabels(i), measureFont).Width
                        End Using
                    Else
                        Using measureFont As New Font("Segoe UI", 9, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                            curDimention = TextRenderer.MeasureText(aLabels(i), measureFont).Width
                        End Using
                    End If
                    If curDimention > maxDimention Then maxDimention = curDimention
                Next
                ' The width is the widest segment plus 3. The height is 18 pixels per segment
                ' minus 1, so two segments give 35.
                DnDInfoLabel.Size = New Size(maxDimention + 3, 18 * aLabels.Length - 1)
            End If

            DnDImagePanel.Visible = True
            DnDInfoLabelPanel.Visible = True

            ' Refresh repaints right away, so the panels follow the cursor during the drag instead
            ' of waiting for the next idle paint.
            Refresh()


        End If
    End Sub

#End Region

    Public Function GetDnDTempoLogFile() As String
        Return IO.Path.Combine(IO.Path.GetDirectoryName(GetExecutingAssembly().GetName.CodeBase.Replace("file:///", "").Replace("\", "/")), "client_dnd_log.txt")
    End Function

    Public Sub AddDnDTempoLog(ByVal bb As String)
        ' Trace lines are buffered only while the switch is on and the log file exists in the
        ' program directory, so that file acts as the on switch for logging.
        If TempoLogControll AndAlso IO.File.Exists(GetDnDTempoLogFile()) Then
            Try
                ' Each entry gets a 12-hour timestamp with milliseconds and an AM/PM marker.
                DndTempoLog.Add(bb & " - [" & Date.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt") & "]")
            Catch ex As Exception
                DndTempoLog.Add("Add error: " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes the buffered trace to a new timestamped file and opens it with the file's associated
    ''' program. Because the marker file is deleted first, AddDnDTempoLog stops recording until the
    ''' file is created again.
    ''' </summary>
    Public Sub DnDTempoLogEnd(ByVal sender As Object, ByVal e As EventArgs)
        If TempoLogControll Then
            Dim fname As String = GetDnDTempoLogFile()
            If IO.File.Exists(fname) Then
                Try
                    If IO.File.Exists(fname) Then
                        IO.File.Delete(fname)
                    End If
                Catch ex As Exception

                End Try
                ' The output name is built from the deleted marker's path with a timestamp
                ' inserted before its extension, so each run writes a separate file.
                Dim newFileName As String = GenerateUnicalFileName(fname)
                Dim fr As New IO.FileStream(newFileName, IO.FileMode.Create)
                Dim wr As New StreamWriter(fr)
                For Each str As String In DndTempoLog
                    wr.WriteLine(str)
                Next
                wr.Close()
                fr.Close()
                ' The buffer is cleared only after the lines have been written, so a later session
                ' starts empty.
                DndTempoLog.Clear()
                Try
                    Process.Start(newFileName)
                Catch ex As Exception
                    MessageBox.Show("Unable to open log file. Please see file location: " & newFileName)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses the effect for drags over OUTree based on the payload. A single "movedNode" and a
    ''' "movedNodes" list with "offlineState" are checked with CanMove only. A ShellDataObject is
    ''' checked according to the modifier keys. Anything else is treated as an external drop that
    ''' needs file and document management rights on the target.
    ''' </summary>
    Private Sub OUTree_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles OUTree.DragOver
        AddDnDTempoLog("OUTree.DragOver")
        Dim targetNode As Node = GetDestinationTreeNode(sender, e)

        ' With no tree node under the cursor, the drop is refused and the hint panels are not
        ' updated.
        If targetNode Is Nothing Then
            e.Effect = DragDropEffects.Scroll
            Return
        End If

        Dim reason As GartaNia.Functions.MoveRejectReason
        Dim draggedNode As NodeBase

        If (sender Is OUTree) AndAlso (e.Data.GetDataPresent("movedNode")) Then

            ' IIf turns a wrongly typed payload into Nothing, so CanMove receives Nothing instead
            ' of the cast throwing an exception.
            draggedNode = CType(IIf((TypeOf (e.Data.GetData("movedNode")) Is NodeBase), e.Data.GetData("movedNode"), Nothing), NodeBase)


            If ItemMoveHelper.CanMove(targetNode, draggedNode, False, targetNode, False, False, reason, Nothing, True, Nothing) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Scroll
            End If
        ElseIf (sender Is OUTree) AndAlso (e.Data.GetDataPresent("movedNodes")) AndAlso (e.Data.GetDataPresent("offlineState")) Then
            Dim draggedNodes As GartaNiaObjectList(Of NodeBase) = CType(IIf((TypeOf (e.Data.GetData("movedNodes")) Is GartaNiaObjectList(Of NodeBase)), e.Data.GetData("movedNodes"), New GartaNiaObjectList(Of NodeBase)()), GartaNiaObjectList(Of NodeBase))
            Dim offlineState As OfflineState = CType(IIf((TypeOf (e.Data.GetData("offlineState")) Is OfflineState), CType(e.Data.GetData("offlineState"), OfflineState), OfflineState.Undefined), OfflineState)

            If ItemMoveHelper.CanMove(targetNode, draggedNodes, offlineState, False, reason, True) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Scroll
            End If
        ElseIf (sender Is OUTree) AndAlso (TypeOf (e.Data) Is ShellIntegration.ShellDataObject) Then
            Dim data As ShellIntegration.ShellDataObject = CType(e.Data, ShellIntegration.ShellDataObject)
            Dim CanDnD As Boolean = False
            Dim reason2 As String
            ' Ctrl asks CanDnDExplorerItems, but only when the target tag is a NodeBase.
            If IsCtrlPressed() Then
                If targetNode IsNot Nothing AndAlso targetNode.Tag IsNot Nothing AndAlso TypeOf targetNode.Tag Is GartaNia.Fundamentals.Model.Nodes.NodeBase Then
                    CanDnD = CanDnDExplorerItems(data.SelectedItems, targetNode.Tag)
                End If
            ElseIf IsAltPressed() Then
                ' With Alt, a selection of only documents uses the same check as Ctrl, and a
                ' selection of only files is checked for shortcut creation. Any mixed selection
                ' leaves CanDnD False.
                Dim selectedNodeTypes = GartaNia.Functions.CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.GetObjectsNodeTypeObjectIdentTypeList(data.SelectedItems)

                If OnlyDocumentsSelected(selectedNodeTypes) Then
                    CanDnD = CanDnDExplorerItems(data.SelectedItems, targetNode.Tag)
                ElseIf OnlyFilesSelected(selectedNodeTypes) Then
                    If targetNode IsNot Nothing AndAlso targetNode.Tag IsNot Nothing AndAlso TypeOf targetNode.Tag Is GartaNia.Fundamentals.Model.Nodes.NodeBase Then
                        CanDnD = CanCreateShortcutsForFiles(data.SelectedItems, targetNode.Tag)
                    End If
                End If
            Else
                ' A plain drag must be movable and must not be dropped on a node that is already
                ' the parent of a dragged item. A selection made only of documents must also be
                ' allowed to create documents in the target.
                CanDnD = ItemMoveHelper.CanMove(targetNode, data.SelectedItems, data.OfflineState, False, reason, False) AndAlso Not ItemMoveHelper.IsTargetParentForAnyMovedNode(data.SelectedItems, targetNode.Tag)
                If CanDnD Then
                    If data.SelectedItems.All(Function(n) n.NodeType = NodeType.Document) Then
                        If Not GartaNia.Client.ItemMoveHelper.CanCreateDocument(targetNode.Tag, reason2) Then
                            CanDnD = False
                        End If
                    End If
                End If
            End If

            If CanDnD Then
                'Do not figure out how to change the icon for DnD operation, then make them always Copy
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Scroll
            End If

            'No sense to write it to temp-log-file
            Dim destinationNode As GartaNia.Fundamentals.Model.Nodes.NodeBase = Nothing
            If targetNode IsNot Nothing AndAlso targetNode.Tag IsNot Nothing AndAlso TypeOf targetNode.Tag Is GartaNia.Fundamentals.Model.Nodes.NodeBase Then
                destinationNode = CType(targetNode.Tag, GartaNia.Fundamentals.Model.Nodes.NodeBase)
            End If

            Dim dropPoint As New Point(e.X, e.Y)

            ' False marks the drag as coming from inside the application, which selects the copy,
            ' shortcut and move texts.
            ShowFlyingControl(dropPoint, e, destinationNode, False)


        Else
            ' An external drop is allowed only if the target accepts moves and the user may manage
            ' both files and documents on it. The DirectCast calls assume the target tag is a
            ' NodeBase.
            If ItemMoveHelper.CanMove(targetNode, False, Nothing, reason) Then
                If Fundamentals.Model.FileStatus.Object_CanManageFile(Common.MyApplication.Provider, DirectCast(targetNode.Tag, NodeBase).NodeType, DirectCast(targetNode.Tag, NodeBase).Id, True, Nothing) AndAlso Fundamentals.Model.FileStatus.Object_CanManageDocument(Common.MyApplication.Provider, DirectCast(targetNode.Tag, NodeBase).NodeType, DirectCast(targetNode.Tag, NodeBase).Id, targetNode.Tag, True) Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.Scroll
                End If
            Else
                e.Effect = DragDropEffects.Scroll
            End If

            Dim destinationNode As GartaNia.Fundamentals.Model.Nodes.NodeBase = Nothing
            If targetNode IsNot Nothing AndAlso targetNode.Tag IsNot Nothing AndAlso TypeOf targetNode.Tag Is GartaNia.Fundamentals.Model.Nodes.NodeBase Then
                destinationNode = CType(targetNode.Tag, GartaNia.Fundamentals.Model.Nodes.NodeBase)
            End If

            Dim dropPoint As New Point(e.X, e.Y)

            ' True selects the import texts in ShowFlyingControl.
            ShowFlyingControl(dropPoint, e, destinationNode, True)

        End If
    End Sub

#Region "DnD from TaskList"

    ''' <summary>
    ''' A task can be dropped only on a task-list node other than the one that already holds it;
    ''' every other case is refused with Scroll. Only the cursor's Y position is used to find the
    ''' node.
    ''' </summary>
    Private Sub TaskListTree_DragOver(sender As Object, e As DragEventArgs) Handles TaskListTree.DragOver
        Me.AddDnDTempoLog("TaskListTree.DragOver")
        ' Tasks travel as a Notification stored under an empty format name; any other payload
        ' casts to Nothing.
        Dim dragged As GartaNia.Fundamentals.Model.Notification.Notification = TryCast(e.Data.GetData(String.Empty), GartaNia.Fundamentals.Model.Notification.Notification)
        Dim dropPoint As Point
        Dim treeNode As Node
        If dragged IsNot Nothing Then
            dropPoint = TaskListTree.PointToClient(New Point(e.X, e.Y))
            treeNode = TaskListTree.GetNodeAt(dropPoint.Y)
            If treeNode IsNot Nothing Then
                Dim target As Nodes.NodeBase = TryCast(treeNode.Tag, Nodes.NodeBase)
                If target IsNot Nothing AndAlso target.NodeType = NodeType.TaskList Then
                    If Not dragged.TaskListId = target.Id Then
                        e.Effect = DragDropEffects.Copy
                    Else
                        e.Effect = DragDropEffects.Scroll
                    End If
                Else
                    e.Effect = DragDropEffects.Scroll
                End If
            Else
                e.Effect = DragDropEffects.Scroll
            End If
        Else
            e.Effect = DragDropEffects.Scroll
        End If
    End Sub

    Private Sub TaskListTree_DragDrop(sender As Object, e As DragEventArgs) Handles TaskListTree.DragDrop
        Me.AddDnDTempoLog("TaskListTree.DragDrop")
        Dim dragged As GartaNia.Fundamentals.Model.Notification.Notification = TryCast(e.Data.GetData(String.Empty), GartaNia.Fundamentals.Model.Notification.Notification)
        Dim dropPoint As Point
        Dim treeNode As Node
        Dim target As Nodes.NodeBase
        If dragged IsNot Nothing Then
            dropPoint = TaskListTree.PointToClient(New Point(e.X, e.Y))
            ' Unlike DragOver, the drop looks up the node at the full point rather than at Y
            ' alone.
            treeNode = TaskListTree.GetNodeAt(dropPoint)
            If treeNode IsNot Nothing Then
                target = TryCast(treeNode.Tag, Nodes.NodeBase)
                If target IsNot Nothing Then
                    If target.NodeType = NodeType.TaskList Then
                        If dragged.TaskListId <> target.Id Then
                            ' With several tasks selected, the whole selection is moved to the
                            ' target list; otherwise only the dragged task is moved.
                            If Me.TaskList.SelectedTasksCount > 1 Then
                                Me.TaskList.MoveSelectedItems(target.Id)
                            Else
                                Me.TaskList.MoveItem(target, dragged)
                            End If

                            ' The selection handler is re-run and the flag is set, so the moved
                            ' tasks are selected again after the grid reloads.
                            Me.TaskList_GridSelectionChanged(Nothing, Nothing)
                            Me.TaskList.NeedSetMovedTasksSelected = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only Notification payloads get Copy on entry; everything else gets None.
    ''' </summary>
    Private Sub TaskListTree_DragEnter(sender As Object, e As DragEventArgs) Handles TaskListTree.DragEnter
        Me.AddDnDTempoLog("TaskListTree.DragEnter")
        If TypeOf e.Data.GetData(String.Empty) Is GartaNia.Fundamentals.Model.Notification.Notification Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Finds the tree node a drop targets. Drops on OUTree use the node at the cursor's Y. Drops on
    ''' OUTreeExplorer or MediaExplorer use OUTree's currently selected node. The most-recently-used
    ''' list wraps its selected file in a new Node. For any other sender the result stays Nothing.
    ''' </summary>
    Private Function GetDestinationTreeNode(ByVal sender As Object, ByVal e As DragEventArgs) As Node
        Dim targetNode As Node

        If (sender Is OUTree) Then
            Dim targetPoint As Point = OUTree.PointToClient(New Point(e.X, e.Y))
            targetNode = OUTree.GetNodeAt(targetPoint.Y)

        ElseIf (sender Is OUTreeExplorer) Then
            targetNode = OUTree.SelectedNode
        ElseIf (sender Is Me.MediaExplorer) Then
            targetNode = OUTree.SelectedNode
        Else
            If StartUpPage IsNot Nothing AndAlso sender Is StartUpPage.MostRecentlyUsedFile Then
                targetNode = New Node
                targetNode.Tag = StartUpPage.MostRecentlyUsedFile.SelectedFile.ConvertToNode()
            End If

        End If
        Return targetNode

    End Function

    ''' <summary>
    ''' Inserts a dash and an unpadded timestamp (year, month, day, hour, minute, second,
    ''' millisecond) before the extension. For example, "client_dnd_log.txt" becomes
    ''' "client_dnd_log-&lt;stamp&gt;.txt".
    ''' </summary>
    Public Function GenerateUnicalFileName(ByVal name As String) As String
        Dim info As FileInfo = New FileInfo(name)
        Dim sExt As String = info.Extension
        name = name.Replace(sExt, "-" & Date.Now.Year.ToString() & Date.Now.Month.ToString() & Date.Now.Day.ToString() & Date.Now.Hour.ToString() & Date.Now.Minute.ToString() & Date.Now.Second.ToString() & Date.Now.Millisecond.ToString() & sExt)
        Return name
    End Function

    ''' <summary>
    ''' Returns False for a null or empty name and for any exception from FileInfo, such as an
    ''' invalid path, so callers never see an exception from this check.
    ''' </summary>
    Public Shared Function FileExists(ByVal fileName As String) As Boolean
        If String.IsNullOrEmpty(fileName) Then
            Return False
        End If

        Try
            Dim fi As New FileInfo(fileName)
            If fi.Exists Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function


End Class
End Namespace
