' Decides whether a shortcut may be created from a source node into a destination node, and turns
' the documents in a node set into comma-separated id strings. CanCreateShortcut is the main entry
' point. It rejects missing nodes, the source's own parent and locked destinations, then hands
' File and Document sources to the matching private rule method. CanCreateDocumentShortcutAt only
' forwards to it, while CanCreateFileShortcut and CanCreateFileShortcutAt are separate checks
' outside that path. Node identity is compared on both Id and node type.
Imports System.Text
Imports GartaNia.Fundamentals
Imports Gartania.StringHelperFunctions

Public Class NodeHelper
    ''' <summary>
    ''' Only a File destination can take the shortcut, and never a general archive file; the source
    ''' may be neither that same file nor its parent.
    ''' </summary>
    Public Shared Function CanCreateFileShortcut(sourceNode As Fundamentals.Model.Nodes.NodeBase, destinationNode As Fundamentals.Model.Nodes.NodeBase) As Boolean

        If TypeOf destinationNode Is Fundamentals.Model.Nodes.File Then

            If CType(destinationNode, Fundamentals.Model.Nodes.File).IsGeneralArchive Then
                Return False
            ElseIf destinationNode.ParentNodeType = Enums.NodeType.Archive Then
                ' For a file whose parent is an archive, the parent test uses RealParentType and
                ' RealParentId instead of the archive parent.
                Return (sourceNode.NodeType <> Enums.NodeType.File OrElse destinationNode.Id <> sourceNode.Id) _
                 AndAlso (destinationNode.RealParentType <> sourceNode.NodeType OrElse destinationNode.RealParentId <> sourceNode.Id)
            End If

            ' Example: a folder source with Id 7 and a file destination whose Parent is 7 with the
            ' same parent type gives False.
            Return (sourceNode.NodeType <> Enums.NodeType.File OrElse destinationNode.Id <> sourceNode.Id) _
            AndAlso (destinationNode.ParentNodeType <> sourceNode.NodeType OrElse destinationNode.Parent <> sourceNode.Id)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks whether sourceNode can hold a shortcut to initialNode: it must not already be
    ''' initialNode's parent, must be of a qualifying kind, and must not be a general archive file,
    ''' sit under one, or be locked.
    ''' </summary>
    Public Shared Function CanCreateFileShortcutAt(sourceNode As Fundamentals.Model.Nodes.NodeBase, initialNode As Fundamentals.Model.Nodes.NodeBase) As Boolean
        Dim isValidNodeType As Boolean = False
        If sourceNode.Id <> initialNode.Parent OrElse sourceNode.NodeType <> initialNode.ParentNodeType Then
            If (TypeOf sourceNode Is Fundamentals.Model.Nodes.FileFolder AndAlso CType(sourceNode, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.Regular) OrElse
                (TypeOf sourceNode Is Fundamentals.Model.Nodes.File AndAlso sourceNode.Id <> initialNode.Id) OrElse
                (TypeOf sourceNode Is Fundamentals.Model.Nodes.OU AndAlso sourceNode.Id <> 1) OrElse
                (TypeOf sourceNode Is Fundamentals.Model.Nodes.OUFolder) Then

                If Not (TypeOf sourceNode Is Fundamentals.Model.Nodes.File AndAlso
                    CType(sourceNode, Fundamentals.Model.Nodes.File).IsGeneralArchive) Then

                    If TypeOf sourceNode Is Fundamentals.Model.Nodes.FileFolder Then
                        ' A folder qualifies only if its parent file is not a general archive.
                        isValidNodeType = Not CType(sourceNode, Fundamentals.Model.Nodes.FileFolder).IsParentFileGeneralArchive
                    Else
                        isValidNodeType = True
                    End If

                End If
            End If
        End If

        Dim canCreateShortcut As Boolean = isValidNodeType

        If canCreateShortcut Then
            ' Lock checks run only once the node type has qualified; a folder under a locked file
            ' and a locked file are both rejected.
            If TypeOf sourceNode Is Fundamentals.Model.Nodes.FileFolder AndAlso
                CType(sourceNode, Fundamentals.Model.Nodes.FileFolder).ParentFileIsLocked Then
                Return False
            End If
            If TypeOf sourceNode Is Fundamentals.Model.Nodes.File AndAlso CType(sourceNode, Fundamentals.Model.Nodes.File).Locked Then
                Return False
            End If
        End If

        If canCreateShortcut Then
            If TypeOf sourceNode Is Fundamentals.Model.Nodes.File OrElse TypeOf sourceNode Is Fundamentals.Model.Nodes.FileFolder Then
                If sourceNode.LockedOrParentFileLocked Then
                    Return False
                End If
            End If
        End If

        Return canCreateShortcut
    End Function

    Public Shared Function CanCreateDocumentShortcutAt(sourceNode As Fundamentals.Model.Nodes.NodeBase, destinationNode As Fundamentals.Model.Nodes.NodeBase) As Boolean
        Return CanCreateShortcut(sourceNode, destinationNode)
    End Function

    ''' <summary>
    ''' Returns True when destination is the source's current parent, matched on both parent id and
    ''' parent type.
    ''' </summary>
    Public Shared Function IsTargetNodeIsTheParentNode(sourceNode As Fundamentals.Model.Nodes.NodeBase, destinationNode As Fundamentals.Model.Nodes.NodeBase) As Boolean
        If sourceNode.Parent = destinationNode.Id AndAlso sourceNode.ParentNodeType = destinationNode.NodeType Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Equal ids of different node types count as different nodes.
    ''' </summary>
    Public Shared Function IsTargetIsTheSourceNode(sourceNode As Fundamentals.Model.Nodes.NodeBase, destinationNode As Fundamentals.Model.Nodes.NodeBase) As Boolean
        If sourceNode.Id = destinationNode.Id AndAlso sourceNode.NodeType = destinationNode.NodeType Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Letter merge sources and their shortcuts are never allowed, nor is any destination whose own
    ''' parent is a document or mail folder.
    ''' </summary>
    Private Shared Function GetCanCreateDocumentShortcut(source As Fundamentals.Model.Nodes.Document, destination As Fundamentals.Model.Nodes.NodeBase) As Boolean
        If source Is Nothing OrElse destination Is Nothing Then
            Return False
        End If

        Dim result = True

        If source.IsLetterMergeSource OrElse source.IsLetterMergeSourceShortcut Then
            Return False
        End If


        If destination.ParentNodeType = Enums.NodeType.Document OrElse destination.ParentNodeType = Enums.NodeType.MailFolder Then
            Return False
        End If
        ' Document destinations pass here unchecked; files and archive versions must be unlocked
        ' and not a general archive; file folders need an unlocked parent file and must be
        ' regular, or an email folder when the source extension is recognised as email.
        Select Case destination.NodeType
            Case Enums.NodeType.Document
                'target for attachment documents!
                Dim doc = DirectCast(destination, Fundamentals.Model.Nodes.Document)
            Case Enums.NodeType.File, Enums.NodeType.ArchiveVersion
                Dim file = DirectCast(destination, Fundamentals.Model.Nodes.File)
                result = result AndAlso Not file.Locked AndAlso Not file.IsGeneralArchive
            Case Enums.NodeType.FileFolder
                Dim folder = DirectCast(destination, Fundamentals.Model.Nodes.FileFolder)
                result = result AndAlso Not folder.ParentFileIsLocked
                result = result AndAlso (folder.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Regular OrElse (folder.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Email AndAlso Gartania.StringHelperFunctions.ExtensionHelper.IsExtensionEmail(source.Extension)))
            ' Any other destination type is refused.
            Case Else
                Return False
        End Select

        Return result
    End Function

    ''' <summary>
    ''' A file shortcut may never go into the file itself or into the OU with Id 1. It may always go
    ''' into an OU folder, into unlocked non-archive files and archive versions, and only into
    ''' regular folders whose parent file is neither locked nor a general archive.
    ''' </summary>
    Private Shared Function GetCanCreateFileShortcut(source As Fundamentals.Model.Nodes.File, destination As Fundamentals.Model.Nodes.NodeBase) As Boolean
        If source Is Nothing OrElse destination Is Nothing Then
            Return False
        End If

        Dim result = True

        If IsTargetIsTheSourceNode(source, destination) Then
            Return False
        End If

        Select Case destination.NodeType
            Case Enums.NodeType.OU
                Dim ou = DirectCast(destination, Fundamentals.Model.Nodes.OU)
                result = result AndAlso Not ou.Id = 1
            Case Enums.NodeType.OUFolder
                Dim ouFolder = DirectCast(destination, Fundamentals.Model.Nodes.OUFolder)
            Case Enums.NodeType.File, Enums.NodeType.ArchiveVersion
                Dim file = DirectCast(destination, Fundamentals.Model.Nodes.File)
                result = result AndAlso Not file.Locked AndAlso Not file.IsGeneralArchive
            Case Enums.NodeType.FileFolder
                Dim folder = DirectCast(destination, Fundamentals.Model.Nodes.FileFolder)
                result = result AndAlso Not folder.ParentFileIsLocked AndAlso Not folder.IsParentFileGeneralArchive
                result = result AndAlso folder.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Regular
            Case Else
                Return False
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Null nodes, the source's current parent and any destination that is locked or under a locked
    ''' file are refused before the per-type rules.
    ''' </summary>
    Public Shared Function CanCreateShortcut(source As Fundamentals.Model.Nodes.NodeBase, destination As Fundamentals.Model.Nodes.NodeBase) As Boolean
        If source Is Nothing OrElse destination Is Nothing Then
            Return False
        End If

        If IsTargetNodeIsTheParentNode(source, destination) Then
            Return False
        End If

        Dim result = True

        If destination.LockedOrParentFileLocked Then Return False
        ' Sources other than File and Document match no case, so they return True once the checks
        ' above pass.
        Select Case source.NodeType
            Case Enums.NodeType.File
                Dim file = DirectCast(source, Fundamentals.Model.Nodes.File)
                result = result AndAlso GetCanCreateFileShortcut(file, destination)
            Case Enums.NodeType.Document
                Dim document = DirectCast(source, Fundamentals.Model.Nodes.Document)
                result = result AndAlso Not destination.LockedOrParentFileLocked AndAlso GetCanCreateDocumentShortcut(document, destination)

                ' A document with attachments is refused for document and mail folder destinations
                ' whatever the earlier result, so result ends False here.
                If document.HasAttachments AndAlso (destination.NodeType = Enums.NodeType.Document OrElse destination.NodeType = Enums.NodeType.MailFolder) Then
                    result = If(result, False, False)
                    Return result
                End If

        End Select

        Return result
    End Function

    ''' <summary>
    ''' Collects the Ids of Document nodes with positive Ids, returns them distinct and
    ''' comma-separated, and reports the distinct count and the Ids seen more than once through the
    ''' ByRef arguments. Example: document Ids 5, 3, 5, 0, 5 give "3,5", uniqueCount 2 and
    ''' duplicateIdList "5".
    ''' </summary>
    Public Shared Function BuildUniqueDocumentIdList(
        nodes As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase),
        Optional sortIds As Boolean = True,
        Optional ByRef uniqueCount As Integer = Nothing,
        Optional ByRef duplicateIdList As String = ""
    ) As String
        ' Outputs are reset first, so a Nothing list still leaves a count of 0 and an empty
        ' duplicate list.
        uniqueCount = 0
        duplicateIdList = String.Empty
        If nodes Is Nothing Then Return String.Empty

        Dim seen As New HashSet(Of Integer)
        Dim dup As New HashSet(Of Integer)

        For Each n In nodes
            Dim d = TryCast(n, Fundamentals.Model.Nodes.Document)
            If d Is Nothing Then Continue For
            Dim id = d.Id
            If id <= 0 OrElse id = -1 Then
                Continue For
            End If
            ' HashSet.Add returns False for a repeat, so each repeated Id lands in dup once
            ' however often it recurs.
            If Not seen.Add(id) Then
                dup.Add(id)
            End If
        Next

        uniqueCount = seen.Count

        Dim uniqueList = New List(Of Integer)(seen)
        If sortIds Then uniqueList.Sort()

        Dim sbUnique As New StringBuilder
        For Each u In uniqueList
            ' Commas go only between items, with no spaces and no trailing comma.
            If sbUnique.Length > 0 Then sbUnique.Append(","c)
            sbUnique.Append(u.ToString)
        Next

        If dup.Count > 0 Then
            Dim dupList = New List(Of Integer)(dup)
            If sortIds Then dupList.Sort()
            Dim sbDup As New StringBuilder
            For Each dd In dupList
                If sbDup.Length > 0 Then sbDup.Append(","c)
                sbDup.Append(dd.ToString)
            Next
            duplicateIdList = sbDup.ToString
        End If

        Return sbUnique.ToString
    End Function
End Class
