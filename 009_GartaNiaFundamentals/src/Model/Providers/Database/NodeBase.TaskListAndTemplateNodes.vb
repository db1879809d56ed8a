' Builds the child nodes for one level of the task list, task type, notification folder, document
' flow folder and template trees, using the database for data. Each loader takes the parent's id
' and node type and decides from them which children exist. It returns a new GartaNiaObjectList of
' node objects with parent links, names and HasChildren flags filled in. Some levels are fixed
' roots or folder sets built in code; others come from stored procedures, read through
' SqlDataReader objects opened with CommandBehavior.CloseConnection, so closing a reader also
' closes its connection. Template_LoadTreeLevel sends template requests to a virtual root level, a
' recycle-bin level or a database level.
Imports System.ComponentModel
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Search

Namespace Model.Providers.Database
    Partial Public Class NodeBase
        Inherits Providers.Nodes.NodeBase

#Region "LoadFolders"

#Region "Template"
        ''' <summary>
        ''' Opens a reader over TemplateTree_GetSingleLevel for the children of one parent, filtered
        ''' by the current user's id. The connection is opened here and handed to the reader, so the
        ''' caller must close the reader to release it.
        ''' </summary>
        Private Function SelectTemplate_GetLevelOU_DR(ByVal parentId As Integer, ByVal parentNodeType As NodeType) As SqlDataReader
            Dim connectionString As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim selectCommand As SqlCommand = New SqlCommand("TemplateTree_GetSingleLevel", connectionString)
            ' The command timeout is 600 seconds, which is needed alongside the connection string
            ' with the longer timeout because single-level template queries can run long.
            selectCommand.CommandTimeout = 600

            selectCommand.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            selectCommand.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = parentNodeType
            selectCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId

            selectCommand.CommandType = CommandType.StoredProcedure

            ' The connection has to be open before ExecuteReader; it is not closed here because
            ' the reader that is returned still needs it.
            connectionString.Open()
            Dim reader As SqlDataReader = selectCommand.ExecuteReader(CommandBehavior.CloseConnection)

            Return reader
        End Function

#End Region

#Region "TaskList"

        ''' <summary>
        ''' Builds a flat level with one leaf node for each task list that TaskList.LoadAll returns.
        ''' The parentId and parentType only become the parent link of each node; they do not filter
        ''' which task lists are loaded, so every parent gets the same list. If no task lists exist,
        ''' the list that comes back is empty.
        ''' </summary>
        Private Function TaskListNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim currentFolders As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim taskLists As GartaNiaObjectList(Of Model.Notification.TaskList) = Model.Notification.TaskList.LoadAll(DatabaseProvider)

            For Each taskListItem As Model.Notification.TaskList In taskLists
                Dim currentTaskListNode As TaskListNode = New TaskListNode(DatabaseProvider)
                currentTaskListNode.Id = taskListItem.TaskListId
                currentTaskListNode.Name = taskListItem.Name
                currentTaskListNode.Parent = parentId
                currentTaskListNode.ParentNodeType = parentType
                currentTaskListNode.ToolTip = ""
                ' Task list nodes are always leaves, so the tree never asks to expand them.
                currentTaskListNode.HasChildren = False
                currentTaskListNode.InUseByNotifications = taskListItem.InUseByNotifications

                currentFolders.Add(currentTaskListNode)
            Next

            Return currentFolders
        End Function

#End Region

#Region "NotificationFolder"

        ''' <summary>
        ''' Builds one leaf node for each entry in the notification folder dictionary. Each node's
        ''' display name carries the active and total counts that the folder reports.
        ''' </summary>
        Private Function TaskListNode_LoadNotificationFolders(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim currentFolders As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim notificationFolders As GartaNiaDictionary(Of Model.Notification.NotificationFolder.FolderTypes, Model.Notification.NotificationFolder) = DatabaseProvider.NotificationFolder.LoadFolders

            For Each folderEntry As KeyValuePair(Of Model.Notification.NotificationFolder.FolderTypes, Model.Notification.NotificationFolder) In notificationFolders
                Dim currentFolderNode As NotificationFolderNode = New NotificationFolderNode(DatabaseProvider)
                With currentFolderNode
                    ' The node Id is the numeric value of the folder type. This keeps Ids unique
                    ' within the level, because the dictionary has one entry per folder type.
                    .Id = CType(folderEntry.Value.FolderType, Integer)
                    .FolderType = folderEntry.Value.FolderType
                    .NotificationCount = folderEntry.Value.NotificationCount
                    .NotificationCountOfActive = folderEntry.Value.NotificationCountOfActive

                    ' Only the AssignedToMe folder copies the overdue value; every other folder
                    ' keeps the node's default.
                    If folderEntry.Value.FolderType = Model.Notification.NotificationFolder.FolderTypes.AssignedToMe Then
                        .OverDue = folderEntry.Value.OverDue
                    End If

                    .NodeType = NodeType.NotificationFolder

                    Dim folderName As String = Label.GetLabel(folderEntry.Value.FolderName, DatabaseProvider)
                    ' The bare folder name is used only when both counts are zero; if either count
                    ' is non-zero, the counts are added to the name.
                    If (folderEntry.Value.NotificationCount = 0 And folderEntry.Value.NotificationCountOfActive = 0) Then
                        .Name = folderName
                    Else
                        Dim activeLabel As String = Label.GetLabel("@General_Active", Provider)
                        ' Falls back to the literal "active" when the label lookup returns null or
                        ' empty, so the suffix is never left without a word.
                        If (Not String.IsNullOrEmpty(activeLabel)) Then activeLabel = activeLabel.ToLower() Else activeLabel = "active"
                        Dim totalLabel As String = Label.GetLabel("@General_Total", Provider)
                        If (Not String.IsNullOrEmpty(totalLabel)) Then totalLabel = totalLabel.ToLower() Else totalLabel = "total"
                        ' For example, with 3 active and 10 total notifications and labels
                        ' "Active" and "Total", the name becomes "<folder name> (3 active / 10
                        ' total)".
                        Dim notificationCount As String = " (" + folderEntry.Value.NotificationCountOfActive.ToString() + " " + activeLabel + " / " + folderEntry.Value.NotificationCount.ToString() + " " + totalLabel + ")"
                        .Name = folderName + notificationCount
                    End If

                    .HasChildren = False
                    .ToolTip = ""
                    .Parent = parentId
                    .ParentNodeType = parentType
                    .HasSpecialOutlookColor = True
                End With

                currentFolders.Add(currentFolderNode)
            Next

            Return currentFolders
        End Function

#End Region

#Region "DocumentFlowFolder"

        ''' <summary>
        ''' Returns a fixed two-level document flow hierarchy with hard-coded Ids. The virtual
        ''' DocumentFlow root gets Active (Id 1) and Completed (Id 2). Expanding Id 1 gives
        ''' ActiveStartedByMe (Id 3), and expanding Id 2 gives CompletedStartedByMe (Id 4). Any
        ''' other parent gets an empty list. Counts and names come from the folder dictionary, which
        ''' is looked up by folder type, so it must hold an entry for each folder type used at that
        ''' level.
        ''' </summary>
        Private Function DocumentFlowFolderNode_LoadDocumentFlowFolders(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim currentFolders As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim currentFolder As DocumentFlowFolderNode = New DocumentFlowFolderNode(DatabaseProvider)

            Dim DocumentFlowFolders As GartaNiaDictionary(Of Model.Notification.DocumentFlowFolder.FolderTypes, Model.Notification.DocumentFlowFolder) = DatabaseProvider.DocumentFlowFolder.LoadFolders

            ' The first level is produced only under the virtual DocumentFlow root.
            If (parentType = CInt(NodeType.Virtual) AndAlso parentId = CInt(VirtualNodeType.DocumentFlow)) Then
                currentFolder = New DocumentFlowFolderNode(DatabaseProvider)
                With currentFolder
                    .Id = 1
                    .FolderType = Model.Notification.DocumentFlowFolder.FolderTypes.Active
                    ' Overdue state is copied only for the Active and ActiveStartedByMe folders;
                    ' the completed folders leave it unset.
                    .OverDue = DocumentFlowFolders(Model.Notification.DocumentFlowFolder.FolderTypes.Active).OverDue
                    .NodeType = NodeType.DocumentFlowFolder

                    If DocumentFlowFolders(.FolderType).DocumentFlowCount = 0 Then
                        .Name = Label.GetLabel(DocumentFlowFolders(.FolderType).FolderName, Me.DatabaseProvider)
                    Else
                        ' A non-zero count is added in brackets; for example, a count of 5 gives
                        ' "<folder name> (5)".
                        .Name = Label.GetLabel(DocumentFlowFolders(.FolderType).FolderName, Me.DatabaseProvider) + " (" + DocumentFlowFolders(.FolderType).DocumentFlowCount.ToString + ")"
                    End If

                    ' Active and Completed report children, so the tree can expand them. That
                    ' expansion calls this method again with parentType DocumentFlowFolder and
                    ' parentId 1 or 2.
                    .HasChildren = True
                    .ToolTip = ""
                    .Parent = parentId
                    .ParentNodeType = parentType
                    .HasSpecialOutlookColor = True
                End With
                currentFolders.Add(currentFolder)

                currentFolder = New DocumentFlowFolderNode(DatabaseProvider)
                With currentFolder
                    .Id = 2
                    .FolderType = Model.Notification.DocumentFlowFolder.FolderTypes.Completed
                    .NodeType = NodeType.DocumentFlowFolder

                    If DocumentFlowFolders(.FolderType).DocumentFlowCount = 0 Then
                        .Name = Label.GetLabel(DocumentFlowFolders(.FolderType).FolderName, Me.DatabaseProvider)
                    Else
                        .Name = Label.GetLabel(DocumentFlowFolders(.FolderType).FolderName, Me.DatabaseProvider) + " (" + DocumentFlowFolders(.FolderType).DocumentFlowCount.ToString + ")"
                    End If

                    .HasChildren = True
                    .ToolTip = ""
                    .Parent = parentId
                    .ParentNodeType = parentType
                End With
                currentFolders.Add(currentFolder)

            ElseIf (parentType = CInt(NodeType.DocumentFlowFolder) AndAlso parentId = 1) Then
                currentFolder = New DocumentFlowFolderNode(DatabaseProvider)
                With currentFolder
                    .Id = 3
                    .FolderType = Model.Notification.DocumentFlowFolder.FolderTypes.ActiveStartedByMe
                    .OverDue = DocumentFlowFolders(Model.Notification.DocumentFlowFolder.FolderTypes.ActiveStartedByMe).OverDue
                    .NodeType = NodeType.DocumentFlowFolder

                    If DocumentFlowFolders(.FolderType).DocumentFlowCount = 0 Then
                        .Name = Label.GetLabel(DocumentFlowFolders(.FolderType).FolderName, Me.DatabaseProvider)
                    Else
                        .Name = Label.GetLabel(DocumentFlowFolders(.FolderType).FolderName, Me.DatabaseProvider) + " (" + DocumentFlowFolders(.FolderType).DocumentFlowCount.ToString + ")"
                    End If

                    ' The "started by me" folders are leaves and end the hierarchy.
                    .HasChildren = False
                    .ToolTip = ""
                    .Parent = parentId
                    .ParentNodeType = parentType
                    .HasSpecialOutlookColor = True
                End With
                currentFolders.Add(currentFolder)

            ElseIf (parentType = CInt(NodeType.DocumentFlowFolder) AndAlso parentId = 2) Then
                currentFolder = New DocumentFlowFolderNode(DatabaseProvider)
                With currentFolder
                    .Id = 4
                    .FolderType = Model.Notification.DocumentFlowFolder.FolderTypes.CompletedStartedByMe
                    .NodeType = NodeType.DocumentFlowFolder

                    If DocumentFlowFolders(.FolderType).DocumentFlowCount = 0 Then
                        .Name = Label.GetLabel(DocumentFlowFolders(.FolderType).FolderName, Me.DatabaseProvider)
                    Else
                        .Name = Label.GetLabel(DocumentFlowFolders(.FolderType).FolderName, Me.DatabaseProvider) + " (" + DocumentFlowFolders(.FolderType).DocumentFlowCount.ToString + ")"
                    End If

                    .HasChildren = False
                    .ToolTip = ""
                    .Parent = parentId
                    .ParentNodeType = parentType
                End With
                currentFolders.Add(currentFolder)

            End If

            Return currentFolders
        End Function

#End Region

#End Region

#Region "Load Trees"

#Region "TaskListTree"

#Region "TaskListLoadAll_DR"

        ''' <summary>
        ''' Opens a reader over TaskList_SelectAll, using the normal connection string and the
        ''' command's default timeout. As with the other reader helpers, closing the reader also
        ''' closes the connection it opened.
        ''' </summary>
        Private Function TaskListLoadAll_DR() As SqlDataReader

            Dim connectionString As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)

            Dim selectCommand As SqlCommand = New SqlCommand("TaskList_SelectAll", connectionString)
            selectCommand.CommandType = CommandType.StoredProcedure

            connectionString.Open()
            Dim reader As SqlDataReader = selectCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Return reader

        End Function

#End Region

#End Region

#Region "TaskTypeTree"

        ''' <summary>
        ''' Returns task type leaf nodes, but only when the parent is the virtual TaskType root; for
        ''' any other parent the list is empty. Rows are read one at a time from TaskTypeLoadAll_DR
        ''' through the TaskTypeLoadAll wrapper.
        ''' </summary>
        Private Function TaskTypeNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim currentTaskTypes As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            If (parentType = CInt(NodeType.Virtual) AndAlso parentId = CInt(VirtualNodeType.TaskType)) Then
                Dim taskTypes As GartaNiaObjectList(Of Model.Notification.TaskType) = New GartaNiaObjectList(Of Model.Notification.TaskType)

                Dim taskTypeLoadAllDR As TaskTypeLoadAll
                Try
                    ' If opening the reader throws, the wrapper variable stays Nothing. The
                    ' Finally block checks for that before calling Close.
                    taskTypeLoadAllDR = New TaskTypeLoadAll(TaskTypeLoadAll_DR)

                    Do While taskTypeLoadAllDR.Read
                        Dim currentTaskTypeNode As TaskTypeNode = New TaskTypeNode(DatabaseProvider)
                        currentTaskTypeNode.Id = taskTypeLoadAllDR.TaskTypeId
                        currentTaskTypeNode.Name = taskTypeLoadAllDR.Name
                        currentTaskTypeNode.Parent = parentId
                        currentTaskTypeNode.ParentNodeType = parentType
                        currentTaskTypeNode.ToolTip = ""
                        currentTaskTypeNode.HasChildren = False

                        currentTaskTypes.Add(currentTaskTypeNode)
                    Loop
                Finally
                    ' Closing the wrapper in Finally releases the reader, and through
                    ' CloseConnection its connection, even when building a node throws partway
                    ' through the rows.
                    If taskTypeLoadAllDR IsNot Nothing Then taskTypeLoadAllDR.Close()
                End Try
            End If

            Return currentTaskTypes
        End Function

#Region "TaskTypeLoadAll_DR"

        ''' <summary>
        ''' Opens a reader over TaskType_SelectAll. The caller owns the reader and must close it to
        ''' release the connection.
        ''' </summary>
        Private Function TaskTypeLoadAll_DR() As SqlDataReader

            Dim connectionString As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)

            Dim selectCommand As SqlCommand = New SqlCommand("TaskType_SelectAll", connectionString)
            selectCommand.CommandType = CommandType.StoredProcedure

            connectionString.Open()
            Dim reader As SqlDataReader = selectCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Return reader

        End Function

#End Region

#End Region

#Region "TemplateTree"

#Region "Template_LoadTreeLevel"

        ''' <summary>
        ''' Picks how to load one template tree level from the parent. The virtual Template root
        ''' gives the built-in root folders. The template recycle bin gives its archive folders, but
        ''' only when the load type is LoadAll. Every other parent, including the recycle bin with
        ''' any other load type, is queried from the database.
        ''' </summary>
        Private Function Template_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal selectedLoadType As LoadType, ByVal loadEmptyFolders As Boolean, ByVal selectedTreeType As TreeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim currentTemplates As GartaNiaObjectList(Of Model.Nodes.NodeBase)

            If (parentType = CInt(NodeType.Virtual) AndAlso
                parentId = VirtualNodeType.Template) Then
                currentTemplates = Template_LoadVirtualLevel(selectedLoadType)
            Else
                If (parentType = NodeType.TemplateRecycleBin AndAlso selectedLoadType = LoadType.LoadAll) Then
                    currentTemplates = Template_LoadRecycleBin(parentId, parentType)
                Else
                    ' Get the Templates directly under the given fileFolderID (Only 1 level below the given folder)
                    currentTemplates = Template_LoadTemplateLevel(parentId, parentType, selectedLoadType, loadEmptyFolders, selectedTreeType)
                End If
            End If

            Return currentTemplates
        End Function

#End Region

#Region "TemplateLoadTemplateLevel"

        ''' <summary>
        ''' Loads the template level directly under one parent from Tree_GetSingleLevel. It creates
        ''' one node per row, choosing the concrete node class from the row's node type and filling
        ''' in the fields that are specific to that type. It then sorts the result and, for the top
        ''' of the full template tree, puts the favourites root first.
        ''' </summary>
        Private Function Template_LoadTemplateLevel(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal selectedLoadType As LoadType, ByVal loadEmptyFolders As Boolean, ByVal selectedTreeType As TreeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            ' Get inherited fileFolders and OE Files directly under the given fileFolderID (Only 1 level below the given folder)
            Dim currentTemplates As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            ' For this fixed pair of parent type and id, the level is built in code by
            ' CreateAgendaFolders. The method returns early, so that level is neither sorted nor
            ' given a favourites root.
            If (parentType = 234) AndAlso (parentId = -9) Then
                currentTemplates = TemplateBase.CreateAgendaFolders(Provider, selectedTreeType)
                Return currentTemplates
            End If

            Dim dr As Template_GetLevelOU
            Try
                ' Only the parent, load type and empty-folder flag vary here. The view id and next
                ' node id are passed as 0, Nothing for the NodeType enum becomes its default value
                ' 0, and the offline flag is always False.
                dr = New Template_GetLevelOU(Template_GetLevelOU_DR(parentId, parentType, 0, 0, Nothing, False, selectedLoadType, loadEmptyFolders))

                Do While dr.Read
                    Dim currentNodeType As NodeType = CType(dr.NodeType, NodeType)
                    Dim currentNode As Model.Nodes.NodeBase

                    Select Case currentNodeType
                        Case NodeType.Document
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.Document(DatabaseProvider)
                            Dim doc As GartaNia.Fundamentals.Model.Nodes.Document = CType(currentNode, GartaNia.Fundamentals.Model.Nodes.Document)
                            doc.CheckedOutTo = dr.CheckedOutTo
                            doc.Extension = dr.Extension
                            doc.FileStatusId = dr.Status
                            doc.ParentFileIsLocked = dr.ParentFileIsLocked
                            doc.FileSize = dr.FileSize
                        Case NodeType.File
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.File(DatabaseProvider)
                            Dim fileNode As GartaNia.Fundamentals.Model.Nodes.File = CType(currentNode, GartaNia.Fundamentals.Model.Nodes.File)
                            fileNode.Status = dr.Status
                        Case NodeType.FileFolder
                            currentNode = New GartaNia.Fundamentals.Model.Nodes.FileFolder(DatabaseProvider)
                            Dim fileFolderNode As GartaNia.Fundamentals.Model.Nodes.FileFolder = CType(currentNode, GartaNia.Fundamentals.Model.Nodes.FileFolder)
                            fileFolderNode.FileId = dr.FileId
                            fileFolderNode.FileStatusId = dr.Status
                            fileFolderNode.ParentFileIsLocked = dr.ParentFileIsLocked
                        Case NodeType.OU
                            currentNode = New OU(DatabaseProvider)
                        Case NodeType.OUFolder
                            currentNode = New Model.Nodes.OUFolder(DatabaseProvider)
                        Case NodeType.TemplateOU
                            currentNode = New TemplateOU(DatabaseProvider)
                        Case NodeType.TemplateFolder
                            ' A TemplateFolder row takes its class from the parent's type.
                            ' Subfolders under a mail, report or phrase library parent therefore
                            ' become folders of that same kind, and any other parent gives a plain
                            ' TemplateFolder.
                            If (TemplateBase.IsMailFolderType(parentType)) Then
                                currentNode = New TemplateMailFolder(DatabaseProvider)
                            Else
                                If (TemplateBase.IsReportFolderType(parentType)) Then
                                    currentNode = New TemplateReportFolder(DatabaseProvider)
                                Else
                                    If (TemplateBase.IsPhraseLibraryFolderType(parentType)) Then
                                        currentNode = New TemplatePhraseLibraryFolder(DatabaseProvider)
                                    Else
                                        currentNode = New Model.Nodes.TemplateFolder(DatabaseProvider)
                                    End If
                                End If
                            End If
                        Case NodeType.TemplateMail
                            currentNode = New TemplateMailFolder(DatabaseProvider)
                        Case NodeType.TemplateReport
                            currentNode = New TemplateReportFolder(DatabaseProvider)
                        Case NodeType.TemplatePersonal
                            currentNode = New TemplatePersonal(DatabaseProvider)
                        Case NodeType.TemplateFileType
                            currentNode = New TemplateFileType(DatabaseProvider)
                        Case NodeType.TemplatePhraseLibrary
                            currentNode = New TemplatePhraseLibraryFolder(DatabaseProvider)
                        Case Else
                            ' A row with a node type that is not listed above stops the whole
                            ' level. The Finally block still closes the reader.
                            Throw New Exception("Uh no... Missing implementation in TreeLoaderOU")
                    End Select

                    currentNode.Id = dr.Id
                    currentNode.Name = dr.Name
                    currentNode.Parent = parentId
                    currentNode.ParentNodeType = parentType
                    currentNode.ToolTip = ""
                    ' Every node from the database is marked as having children, so the tree
                    ' offers to expand it. Whether there are real children is found out only by
                    ' the next level query.
                    currentNode.HasChildren = True
                    currentNode.Description = dr.Description

                    currentTemplates.Add(currentNode)
                Loop
            Finally
                If (dr IsNot Nothing) Then dr.Close()
            End Try

            If (currentTemplates IsNot Nothing) Then
                ' Sorts ascending by each node's SortValue property. The favourites root is
                ' inserted after the sort, so it stays at index 0 whatever its own sort value is.
                currentTemplates.Sort("SortValue", ListSortDirection.Ascending)
            End If
            ' The favourites root is added only in a full load of the top template folder level,
            ' which is a TemplateFolder parent with Id 0.
            If (selectedLoadType = LoadType.LoadAll) AndAlso (parentType = CInt(NodeType.TemplateFolder)) AndAlso (parentId = 0) Then
                currentTemplates.Insert(0, TemplateBase.CreateFavouritesRoot(DatabaseProvider))
            End If

            Return currentTemplates
        End Function

#End Region

#Region "TemplateLoadVirtualLevel"

        ''' <summary>
        ''' Builds the root folders shown under the virtual Template node. Which roots appear
        ''' depends on the load type, and some also depend on the Outlook feature switch, the
        ''' license and a permission. The order of the Add calls is the order of the returned list.
        ''' For example, LoadOnlyReportTemplates returns only the report root. LoadMailOnly returns
        ''' only the mail root, or an empty list when advanced Outlook features are off.
        ''' </summary>
        Private Function Template_LoadVirtualLevel(Optional ByVal selectedLoadType As LoadType = LoadType.LoadAll) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim nodes As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            ' The blank and global roots are used only by LoadAll, LoadOnlyDocumentTemplates and
            ' LoadOnlyGlobalTemplates. Inside this block, LoadAll and LoadOnlyDocumentTemplates
            ' get the blank templates root followed by the global root. LoadOnlyGlobalTemplates
            ' gets only the global root.
            If selectedLoadType = LoadType.LoadAll OrElse
               selectedLoadType = LoadType.LoadOnlyDocumentTemplates OrElse
               selectedLoadType = LoadType.LoadOnlyGlobalTemplates Then

                Select Case selectedLoadType
                    Case LoadType.LoadOnlyGlobalTemplates
                        ' Don't add this root folder when only loading global templates
                    Case LoadType.LoadPhraseTemplates
                        ' Don't add this root folder when only loading phrase library templates
                    Case Else
                        ' Only make blank templates root available when load type is not 'only document' templates!
                        nodes.Add(TemplateBase.CreateBlankTemplatesRoot(DatabaseProvider))
                End Select

                nodes.Add(TemplateBase.CreateGlobalRoot(DatabaseProvider))

            End If

            Dim modalTitle As String = String.Empty

            If selectedLoadType = LoadType.LoadAll OrElse selectedLoadType = LoadType.LoadMailOnly Then
                ' The mail, meeting request and task roots are added, each for LoadAll or its own
                ' load type, only while advanced Outlook features are enabled.
                If Global.GartaNia.Fundamentals.Model.Email.Email.AdvancedOutlookFeaturesEnabled Then
                    nodes.Add(TemplateBase.CreateMailRoot(DatabaseProvider))
                End If
            End If
            If selectedLoadType = LoadType.LoadAll OrElse selectedLoadType = LoadType.LoadMeetingRequests Then
                If Global.GartaNia.Fundamentals.Model.Email.Email.AdvancedOutlookFeaturesEnabled Then
                    nodes.Add(TemplateBase.CreateMeetingRequestRoot(DatabaseProvider))
                End If
            End If
            If selectedLoadType = LoadType.LoadAll OrElse selectedLoadType = LoadType.LoadTasks Then
                If Global.GartaNia.Fundamentals.Model.Email.Email.AdvancedOutlookFeaturesEnabled Then
                    nodes.Add(TemplateBase.CreateTaskRoot(DatabaseProvider))
                End If
            End If

            If selectedLoadType = LoadType.LoadAll OrElse selectedLoadType = LoadType.LoadOnlyReportTemplates Then
                nodes.Add(TemplateBase.CreateReportRoot(DatabaseProvider))
            End If

            If selectedLoadType = LoadType.LoadAll OrElse selectedLoadType = LoadType.LoadAgendaTemplates Then
                ' The agenda root needs both a license object and the Agenda module. Checking for
                ' Nothing first avoids calling HasModule on a missing license.
                If Me.License IsNot Nothing Then
                    If License.HasModule(LicenseType.Agenda) Then
                        nodes.Add(TemplateBase.CreateAgendaRoot(DatabaseProvider))
                    End If
                End If
            End If

            If selectedLoadType = LoadType.LoadAll OrElse selectedLoadType = LoadType.LoadPhraseTemplates Then
                nodes.Add(TemplateBase.CreatePhraseLibraryRoot(DatabaseProvider))

                ' The media folder report root appears only in a full load, not when only phrase
                ' templates are requested.
                If selectedLoadType = LoadType.LoadAll Then
                    nodes.Add(TemplateBase.CreateMediaFolderReportRoot(DatabaseProvider))
                End If
            End If

            ' The recycle bin root is added only in a full load and only when the current user has
            ' the permission to view the template recycle bin.
            If (selectedLoadType = LoadType.LoadAll) AndAlso
               (AdministrativeFunction.HasPermission(DatabaseProvider, DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.TemplateRecycleBinManager_View)) Then

                Dim recycleBinNode As VirtualNode = New VirtualNode(DatabaseProvider)
                ' The node type TemplateRecycleBin is what Template_LoadTreeLevel checks for when
                ' this node is expanded, so that expansion is sent to Template_LoadRecycleBin.
                recycleBinNode.NodeType = CInt(NodeType.TemplateRecycleBin)
                recycleBinNode.Parent = CInt(VirtualNodeType.Template)
                recycleBinNode.ParentNodeType = CInt(NodeType.Virtual)
                recycleBinNode.VirtualNodeType = VirtualNodeType.TemplateRecycleBin
                recycleBinNode.Name = Label.GetLabel("@RecycleBin_RecycleBin", DatabaseProvider)
                recycleBinNode.HasChildren = True
                recycleBinNode.ToolTip = ""

                nodes.Add(recycleBinNode)

            End If

            Return nodes

        End Function

#End Region

#Region "TemplateLoadRecycleBin"

        ''' <summary>
        ''' Builds one leaf node for each template archive folder type returned by LoadFolders. The
        ''' node Id is the numeric folder type, and the parent link comes from the arguments.
        ''' </summary>
        Private Function Template_LoadRecycleBin(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim currentFolders As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim templateArchiveFolders As GartaNiaDictionary(Of GartaNia.Fundamentals.Model.TemplateArchiveFolder.FolderTypes, GartaNia.Fundamentals.Model.TemplateArchiveFolder) = DatabaseProvider.TemplateArchiveFolder.LoadFolders

            For Each archiveFolderEntry As KeyValuePair(Of GartaNia.Fundamentals.Model.TemplateArchiveFolder.FolderTypes, GartaNia.Fundamentals.Model.TemplateArchiveFolder) In templateArchiveFolders
                Dim currentFolderNode As TemplateArchiveFolderNode = New TemplateArchiveFolderNode(DatabaseProvider)

                With currentFolderNode
                    .Id = CType(archiveFolderEntry.Value.FolderType, Integer)
                    .NodeType = NodeType.TemplateRecycleBinFolder

                    If (archiveFolderEntry.Value.TemplateCount = 0) Then
                        .Name = Label.GetLabel(archiveFolderEntry.Value.FolderName, DatabaseProvider)
                    Else
                        ' A non-zero count is shown with the folder's own suffix label; for
                        ' example, a count of 7 gives "<folder name> (7 <suffix>)".
                        .Name = Label.GetLabel(archiveFolderEntry.Value.FolderName, DatabaseProvider) + " (" + archiveFolderEntry.Value.TemplateCount.ToString + " " + Label.GetLabel(archiveFolderEntry.Value.TemplateSuffix, DatabaseProvider) + ")"
                    End If

                    .HasChildren = False
                    .ToolTip = ""
                    .Parent = parentId
                    .ParentNodeType = parentType
                End With

                currentFolders.Add(currentFolderNode)
            Next

            Return currentFolders
        End Function

#End Region

#Region "Template_GetLevelOU_DR"

        ''' <summary>
        ''' Opens a reader over Tree_GetSingleLevel with every parameter the procedure takes. It
        ''' uses the connection string with the longer timeout and a 600-second command timeout.
        ''' Enum arguments are sent as their integer values, and the two Boolean arguments as bits.
        ''' The returned reader owns the open connection and must be closed by the caller.
        ''' </summary>
        Private Function Template_GetLevelOU_DR(ByVal parentId As Integer, ByVal parentNodeType As NodeType, ByVal viewId As Integer, ByVal nextNodeId As Integer, ByVal nextNodeType As NodeType, ByVal isOfflineNode As Boolean, ByVal selectedLoadType As LoadType, ByVal loadEmptyFolders As Boolean) As SqlDataReader
            Dim connectionString As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim selectCommand As SqlCommand = New SqlCommand("Tree_GetSingleLevel", connectionString)
            selectCommand.CommandTimeout = 600

            selectCommand.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            selectCommand.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = parentNodeType
            selectCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            selectCommand.Parameters.Add("@ViewId", SqlDbType.Int).Value = viewId
            selectCommand.Parameters.Add("@NextNodeId", SqlDbType.Int).Value = nextNodeId
            selectCommand.Parameters.Add("@NextNodeType", SqlDbType.Int).Value = nextNodeType
            selectCommand.Parameters.Add("@IsOfflineNode", SqlDbType.Bit).Value = isOfflineNode
            selectCommand.Parameters.Add("@loadType", SqlDbType.Int).Value = selectedLoadType
            selectCommand.Parameters.Add("@loadEmptyFolders", SqlDbType.Bit).Value = loadEmptyFolders


            selectCommand.CommandType = CommandType.StoredProcedure

            connectionString.Open()
            Dim reader As SqlDataReader = selectCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Return reader
        End Function

#End Region

#End Region

#End Region

    End Class
End Namespace
