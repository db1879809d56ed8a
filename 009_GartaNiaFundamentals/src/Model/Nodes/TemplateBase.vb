' Shared base and factory hub for the template tree. It fixes reserved non-positive Ids, each
' paired with a label key, for the virtual roots and the agenda subfolders, and builds those nodes
' with localized names and parent links. Tree loading and path lookup are forwarded to
' provider.NodeBase with NodeType.Template. The Is* and RootFolderHas* predicates are fixed
' membership tests over node types or reserved Ids. Subclasses set their own NodeType in their
' constructors, and their shared Create methods call the factories here, so the Id and NodeType
' pairings live in this one class.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public MustInherit Class TemplateBase
        Inherits NodeBase

        ''' <summary>
        ''' Reserved Ids run from 0 down to -16, each paired with a label key resolved through
        ''' Label.GetLabel; no constant here takes -7. Every Id must stay unique, because
        ''' TemplateAgendaRoot.Image and the RootFolderHas* checks switch on the number alone.
        ''' </summary>
        Public Const GLOBALROOT_ID As Integer = 0
        Public Const GLOBALROOT_NAME As String = "@General_Global"
        Public Const MAILROOT_ID As Integer = -1
        Public Const MAILROOT_NAME As String = "@General_MailTemplates"
        Public Const REPORTROOT_ID As Integer = -2
        Public Const REPORTROOT_NAME As String = "@General_ReportTemplates"
        Public Const FAVOURITESTROOT_ID As Integer = -3
        Public Const FAVOURITESTROOT_NAME As String = "@Favourite_MyFavourites"
        Public Const BLANKTEMPLATESROOT_ID As Integer = -4
        Public Const BLANKTEMPLATESROOT_NAME As String = "@Templates_BlankTemplates"
        Public Const MEETING_REQUEST_ROOT_ID As Integer = -5
        Public Const MEETING_REQUEST_ROOT_NAME As String = "@General_MeetingRequests"
        Public Const TASK_REQUEST_ROOT_ID As Integer = -6

        Public Const TASK_REQUEST_ROOT_NAME As String = "@Templates_OutlookTasks"
        Public Const MEDIAFOLDERREPORTROOT_ID As Integer = -8
        Public Const MEDIAFOLDERREPORTROOT_NAME As String = "@General_MediaFolderTemplate"
        Public Const AGENDA_TEMPLATES_ROOT_ID As Integer = -9
        Public Const AGENDA_TEMPLATES_ROOT_NAME As String = "@General_AgendaTemplates"
        ''' <summary>
        ''' The agenda subfolder Ids -10 to -14 and -16 are not placed under the Templates node.
        ''' CreateAgendaFolders and its helpers give them Parent
        ''' VirtualNodeType.AgendaTemplatesFolder.
        ''' </summary>
        Public Const AGENDA_TEMPLATES_FOLDER_AGENDA_ID As Integer = -10
        Public Const AGENDA_TEMPLATES_FOLDER_AGENDA_NAME As String = "@Agenda_Group_Agenda"
        Public Const AGENDA_TEMPLATES_FOLDER_AGENDAITEM_ID As Integer = -11
        Public Const AGENDA_TEMPLATES_FOLDER_AGENDAITEM_NAME As String = "@Agenda_AgendaItem"
        Public Const AGENDA_TEMPLATES_FOLDER_DECISIONFORMAT_ID As Integer = -12
        Public Const AGENDA_TEMPLATES_FOLDER_DECISIONFORMAT_NAME As String = "@Agenda_DecisionFormat"
        Public Const AGENDA_TEMPLATES_FOLDER_OUTBOX_ID As Integer = -13
        Public Const AGENDA_TEMPLATES_FOLDER_OUTBOX_NAME As String = "@Agenda_Outbox"
        Public Const AGENDA_TEMPLATES_FOLDER_DECISIONOUNTPUT_ID As Integer = -14
        Public Const AGENDA_TEMPLATES_FOLDER_DECISIONOUNTPUT_NAME As String = "@Agenda_DecisionInput"
        Public Const PHRASE_LIBRARY_ROOT_ID As Integer = -15
        Public Const PHRASE_LIBRARY_ROOT_NAME As String = "@PL_PhraseLibrary"

        ''' <summary>
        ''' Referenced under this exact name by CreateAgentaItemInputFolder and
        ''' RootFolderHasNoPermissions.
        ''' </summary>
        Public Const AGENDA_TEMPLATES_FOLDER_AGENDA_ITEM_INPUT As Integer = -16
        Public Const AGENDA_TEMPLATES_FOLDER_AGENDA_ITEM_INPUT_NAME As String = "@Agenda_ItemInput"

        ''' <summary>
        ''' Subclasses outside this assembly cannot call this constructor. The base sets no
        ''' NodeType, so each concrete subclass assigns its own.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        ''' <summary>
        ''' Throws ArgumentNullException when provider is missing. Otherwise it asks
        ''' provider.NodeBase for one level of children under parentId and parentType with
        ''' NodeType.Template, passing treeType and skipPermissions through and fixing every other
        ''' argument, including REPORTROOT_ID.
        ''' </summary>
        Public Shared Shadows Function LoadTreeLevel(provider As Provider,
                                                     parentId As Integer,
                                                     parentType As NodeType,
                                                     Optional treeType As TreeType = Enums.TreeType.Standard,
                                                     Optional skipPermissions As Boolean = False) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.Template, treeType, 0, 0, Enums.NodeType.Undefined, False, "", TemplateBase.REPORTROOT_ID, 0, Enums.NodeType.Undefined, 0, True, True, False, False, "", False, False, skipPermissions)
        End Function

        ''' <summary>
        ''' Makes the same call as LoadTreeLevel, except that the tree type is forced to
        ''' TreeType.Location and skipPermissions is always False.
        ''' </summary>
        Public Shared Function CreateLocation(provider As Provider, parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.Template, Enums.TreeType.Location, 0, 0, Enums.NodeType.Undefined, False, "", TemplateBase.REPORTROOT_ID, 0, Enums.NodeType.Undefined, 0, True, True, False, False, "", False, False, False)
        End Function

        ''' <summary>
        ''' After the same null check, delegates the path lookup for parentId to
        ''' provider.NodeBase.GetTreePath, scoped to NodeType.Template.
        ''' </summary>
        Public Shared Shadows Function GetTreePath(provider As Provider, parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Return provider.NodeBase.GetTreePath(parentId, parentType, Enums.NodeType.Template)
        End Function

        ''' <summary>
        ''' Builds the top Templates virtual node in memory without calling provider.NodeBase. It
        ''' always reports HasChildren True. Unlike the loaders above, it does not null-check
        ''' provider before passing it to VirtualNode and Label.GetLabel.
        ''' </summary>
        Public Shared Shadows Function LoadTreeRoot(provider As Provider) As VirtualNode
            Dim result As VirtualNode = New VirtualNode(provider, VirtualNodeType.Templates)
            result.Name = Label.GetLabel("@General_Templates", provider)
            result.HasChildren = True
            result.Parent = VirtualNodeType.Root
            result.ToolTip = ""
            Return result
        End Function

        ''' <summary>
        ''' Each Create*Root factory follows one pattern: a fixed reserved Id, a name from the
        ''' matching label key, Parent VirtualNodeType.Templates, ParentNodeType TemplateRoot and an
        ''' empty tooltip. The global root is a TemplateGlobal whose NodeType is TemplateFolder, so
        ''' type-based folder checks treat it as an ordinary template folder.
        ''' </summary>
        Public Shared Function CreateGlobalRoot(provider As Provider) As NodeBase
            Dim result As TemplateGlobal = New TemplateGlobal(provider)
            result.Id = TemplateBase.GLOBALROOT_ID
            result.Name = Label.GetLabel(GLOBALROOT_NAME, provider)
            result.Parent = VirtualNodeType.Templates
            result.ParentNodeType = NodeType.TemplateRoot
            result.ToolTip = ""
            result.HasChildren = True
            Return result
        End Function

        ''' <summary>
        ''' The mail root (Id -1) has HasChildren True, and IsMailFolderType groups its node type
        ''' with TemplateMailFolder.
        ''' </summary>
        Public Shared Function CreateMailRoot(provider As Provider) As NodeBase
            Dim result As TemplateMailRoot = New TemplateMailRoot(provider)
            result.Id = MAILROOT_ID
            result.Name = Label.GetLabel(MAILROOT_NAME, provider)
            result.Parent = VirtualNodeType.Templates
            result.ParentNodeType = NodeType.TemplateRoot
            result.ToolTip = ""
            result.HasChildren = True
            Return result
        End Function

        ''' <summary>
        ''' The phrase library root (Id -15) also has HasChildren True. IsPhraseLibraryFolderType
        ''' and IsOutlookLicensedFolderType both accept its node type.
        ''' </summary>
        Public Shared Function CreatePhraseLibraryRoot(provider As Provider) As NodeBase
            Dim result As TemplatePhraseLibraryRoot = New TemplatePhraseLibraryRoot(provider)
            result.Id = PHRASE_LIBRARY_ROOT_ID
            result.Name = Label.GetLabel(PHRASE_LIBRARY_ROOT_NAME, provider)
            result.Parent = VirtualNodeType.Templates
            result.ParentNodeType = NodeType.TemplateRoot
            result.ToolTip = ""
            result.HasChildren = True
            Return result
        End Function

        ''' <summary>
        ''' The report root gets Id -2, the same value LoadTreeLevel and CreateLocation pass as a
        ''' fixed argument.
        ''' </summary>
        Public Shared Function CreateReportRoot(provider As Provider) As NodeBase
            Dim result As TemplateReportRoot = New TemplateReportRoot(provider)
            result.Id = REPORTROOT_ID
            result.Name = Label.GetLabel(REPORTROOT_NAME, provider)
            result.Parent = VirtualNodeType.Templates
            result.ParentNodeType = NodeType.TemplateRoot
            result.ToolTip = ""
            result.HasChildren = True
            Return result
        End Function

        ''' <summary>
        ''' Unlike the other roots, Parent is 0 and ParentNodeType is TemplateFolder, the same Id
        ''' and NodeType pair that CreateGlobalRoot gives the global root. HasChildren is False.
        ''' </summary>
        Public Shared Function CreateFavouritesRoot(provider As Provider) As NodeBase
            Dim result As TemplateFavouritesRoot = New TemplateFavouritesRoot(provider)
            result.Id = FAVOURITESTROOT_ID
            result.Name = Label.GetLabel(FAVOURITESTROOT_NAME, provider)
            result.Parent = 0
            result.ParentNodeType = NodeType.TemplateFolder
            result.ToolTip = ""
            result.HasChildren = False
            Return result
        End Function

        ''' <summary>
        ''' The blank, meeting request, task and media folder roots set HasChildren False. Together
        ''' with the agenda root, their Ids are exactly the five that RootFolderHasNoSubfolders
        ''' accepts.
        ''' </summary>
        Public Shared Function CreateBlankTemplatesRoot(provider As Provider) As NodeBase
            Dim result As TemplateBlankRoot = New TemplateBlankRoot(provider)
            result.Id = BLANKTEMPLATESROOT_ID
            result.Name = Label.GetLabel(BLANKTEMPLATESROOT_NAME, provider)
            result.Parent = VirtualNodeType.Templates
            result.ParentNodeType = NodeType.TemplateRoot
            result.ToolTip = ""
            result.HasChildren = False
            Return result
        End Function

        ''' <summary>
        ''' Meeting request root, Id -5. Its class offers IsFileAllowedForMeetingRequestTemplate,
        ''' which accepts .ics and .msg names.
        ''' </summary>
        Public Shared Function CreateMeetingRequestRoot(provider As Provider) As NodeBase
            Dim result As TemplateMeetingRequestRoot = New TemplateMeetingRequestRoot(provider)
            result.Id = MEETING_REQUEST_ROOT_ID
            result.Name = Label.GetLabel(MEETING_REQUEST_ROOT_NAME, provider)

            result.Parent = VirtualNodeType.Templates
            result.ParentNodeType = NodeType.TemplateRoot
            result.ToolTip = ""
            result.HasChildren = False
            Return result
        End Function

        ''' <summary>
        ''' The instance is a TemplateTaskRoot, but its NodeType is TemplateOutlookTaskRoot, and
        ''' that is the value every predicate below tests.
        ''' </summary>
        Public Shared Function CreateTaskRoot(provider As Provider) As NodeBase
            Dim result As TemplateTaskRoot = New TemplateTaskRoot(provider)
            result.Id = TASK_REQUEST_ROOT_ID
            result.Name = Label.GetLabel(TASK_REQUEST_ROOT_NAME, provider)
            result.Parent = VirtualNodeType.Templates
            result.ParentNodeType = NodeType.TemplateRoot
            result.ToolTip = ""
            result.HasChildren = False
            Return result
        End Function

        ''' <summary>
        ''' The agenda root (Id -9) is the only one of the five no-subfolder roots whose HasChildren
        ''' is True. RootFolderHasNoSubfolders still returns True for this Id, so that check
        ''' concerns the Id, not whether the node expands.
        ''' </summary>
        Public Shared Function CreateAgendaRoot(provider As Provider) As NodeBase
            Dim result As TemplateAgendaRoot = New TemplateAgendaRoot(provider)
            result.Id = AGENDA_TEMPLATES_ROOT_ID
            result.Name = Label.GetLabel(AGENDA_TEMPLATES_ROOT_NAME, provider)

            result.Parent = VirtualNodeType.Templates
            result.ParentNodeType = NodeType.TemplateRoot
            result.ToolTip = ""
            result.HasChildren = True     '<=== Enabled
            Return result
        End Function

        ''' <summary>
        ''' The media folder report root (Id -8) is a leaf like the blank root.
        ''' IsDeletedRefNodeTypeCanRestoreToNewLocation returns False for its node type.
        ''' </summary>
        Public Shared Function CreateMediaFolderReportRoot(provider As Provider) As NodeBase
            Dim result As TemplateMediaFolderReportRoot = New TemplateMediaFolderReportRoot(provider)
            result.Id = MEDIAFOLDERREPORTROOT_ID
            result.Name = Label.GetLabel(MEDIAFOLDERREPORTROOT_NAME, provider)

            result.Parent = VirtualNodeType.Templates
            result.ParentNodeType = NodeType.TemplateRoot
            result.ToolTip = ""
            result.HasChildren = False
            Return result
        End Function

        ''' <summary>
        ''' Builds the fixed agenda subfolders in this order, each a TemplateAgendaRoot under
        ''' VirtualNodeType.AgendaTemplatesFolder with HasChildren False. The item input (-16) and
        ''' decision input (-14) folders are skipped for TreeType.AgendaItemTemplates. Any other
        ''' tree type yields six nodes (-10, -11, -12, -16, -13, -14); AgendaItemTemplates yields
        ''' four (-10, -11, -12, -13).
        ''' </summary>
        Public Shared Function CreateAgendaFolders(provider As Provider, treeType As Enums.TreeType) As GartaNiaObjectList(Of NodeBase)

            Dim list As GartaNiaObjectList(Of NodeBase) = New GartaNiaObjectList(Of NodeBase)

            'Agenda folder
            Dim newAgendaFolder As TemplateAgendaRoot = New TemplateAgendaRoot(provider)
            newAgendaFolder.Id = AGENDA_TEMPLATES_FOLDER_AGENDA_ID
            newAgendaFolder.Name = Label.GetLabel(AGENDA_TEMPLATES_FOLDER_AGENDA_NAME, provider)
            newAgendaFolder.Parent = VirtualNodeType.AgendaTemplatesFolder
            newAgendaFolder.ParentNodeType = NodeType.TemplateRoot
            newAgendaFolder.ToolTip = ""
            newAgendaFolder.HasChildren = False
            list.Add(newAgendaFolder)

            'Agenda Item folder
            list.Add(CreateAgentaItemFolder(provider))

            'Agenda Decision Format folder
            newAgendaFolder = New TemplateAgendaRoot(provider)
            newAgendaFolder.Id = AGENDA_TEMPLATES_FOLDER_DECISIONFORMAT_ID
            newAgendaFolder.Name = Label.GetLabel(AGENDA_TEMPLATES_FOLDER_DECISIONFORMAT_NAME, provider)
            newAgendaFolder.Parent = VirtualNodeType.AgendaTemplatesFolder
            newAgendaFolder.ParentNodeType = NodeType.TemplateRoot
            newAgendaFolder.ToolTip = ""
            newAgendaFolder.HasChildren = False
            list.Add(newAgendaFolder)

            ' The tree type is tested twice because the outbox folder sits between the two
            ' optional folders. Merging the two tests would change the position of outbox in the
            ' list.
            If Not treeType = Enums.TreeType.AgendaItemTemplates Then
                'Agenda item input folder
                list.Add(CreateAgentaItemInputFolder(provider))
            End If

            'Agenda outbox folder
            list.Add(CreateAgentaItemOutboxFolder(provider))

            If Not treeType = Enums.TreeType.AgendaItemTemplates Then
                'Agenda decision input folder
                newAgendaFolder = New TemplateAgendaRoot(provider)
                newAgendaFolder.Id = AGENDA_TEMPLATES_FOLDER_DECISIONOUNTPUT_ID
                newAgendaFolder.Name = Label.GetLabel(AGENDA_TEMPLATES_FOLDER_DECISIONOUNTPUT_NAME, provider)
                newAgendaFolder.Parent = VirtualNodeType.AgendaTemplatesFolder
                newAgendaFolder.ParentNodeType = NodeType.TemplateRoot
                newAgendaFolder.ToolTip = ""
                newAgendaFolder.HasChildren = False
                list.Add(newAgendaFolder)
            End If

            Return list

        End Function
        ''' <summary>
        ''' This and the next two helpers each build one agenda subfolder with the same parent
        ''' settings as the inline folders in CreateAgendaFolders, which calls all three.
        ''' </summary>
        Public Shared Function CreateAgentaItemFolder(provider As Provider) As NodeBase
            Dim result As TemplateAgendaRoot = New TemplateAgendaRoot(provider)
            result.Id = AGENDA_TEMPLATES_FOLDER_AGENDAITEM_ID
            result.Name = Label.GetLabel(AGENDA_TEMPLATES_FOLDER_AGENDAITEM_NAME, provider)

            result.Parent = VirtualNodeType.AgendaTemplatesFolder
            result.ParentNodeType = NodeType.TemplateRoot
            result.ToolTip = ""
            result.HasChildren = False
            Return result
        End Function

        Public Shared Function CreateAgentaItemInputFolder(provider As Provider) As NodeBase
            Dim result As TemplateAgendaRoot = New TemplateAgendaRoot(provider)
            result.Id = AGENDA_TEMPLATES_FOLDER_AGENDA_ITEM_INPUT
            result.Name = Label.GetLabel(AGENDA_TEMPLATES_FOLDER_AGENDA_ITEM_INPUT_NAME, provider)

            result.Parent = VirtualNodeType.AgendaTemplatesFolder
            result.ParentNodeType = NodeType.TemplateRoot
            result.ToolTip = ""
            result.HasChildren = False
            Return result
        End Function

        Public Shared Function CreateAgentaItemOutboxFolder(provider As Provider) As NodeBase
            Dim result As TemplateAgendaRoot = New TemplateAgendaRoot(provider)
            result.Id = AGENDA_TEMPLATES_FOLDER_OUTBOX_ID
            result.Name = Label.GetLabel(AGENDA_TEMPLATES_FOLDER_OUTBOX_NAME, provider)

            result.Parent = VirtualNodeType.AgendaTemplatesFolder
            result.ParentNodeType = NodeType.TemplateRoot
            result.ToolTip = ""
            result.HasChildren = False
            Return result
        End Function

        ''' <summary>
        ''' Returns True for fourteen node types: the four TemplateFolderBase kinds,
        ''' TemplateArchiveFolder and nine root types. TemplateRoot, TemplateFiletype, TemplateOU
        ''' and TemplatePersonal return False. The global root passes because its NodeType is
        ''' TemplateFolder.
        ''' </summary>
        Public Shared Function IsTempleteFolderType(nodeType As NodeType) As Boolean
            Return (nodeType = Enums.NodeType.TemplateArchiveFolder OrElse nodeType = Enums.NodeType.TemplateFolder OrElse nodeType = NodeType.TemplateMailFolder OrElse nodeType = NodeType.TemplateMailRoot OrElse nodeType = NodeType.TemplateReportFolder OrElse nodeType = NodeType.TemplateReportRoot OrElse nodeType = NodeType.TemplateFavouritesRoot OrElse nodeType = NodeType.TemplateBlankRoot OrElse nodeType = NodeType.TemplateMeetingRequestRoot OrElse nodeType = NodeType.TemplateOutlookTaskRoot OrElse nodeType = NodeType.TemplateMediaFolderReportRoot OrElse nodeType = NodeType.TemplateAgendaRoot OrElse nodeType = NodeType.TemplatePhraseLibraryRoot OrElse nodeType = NodeType.TemplatePhraseLibraryFolder)
        End Function

        ''' <summary>
        ''' Only the mail root and mail subfolder types pass; report, phrase library and other
        ''' mail-like roots such as meeting request return False.
        ''' </summary>
        Public Shared Function IsMailFolderType(nodeType As NodeType) As Boolean
            Return (nodeType = NodeType.TemplateMailFolder OrElse nodeType = NodeType.TemplateMailRoot)
        End Function

        ''' <summary>
        ''' There is no Case Else, so any type the Case does not match falls through to the final
        ''' Return False.
        ''' </summary>
        Public Shared Function IsPhraseLibraryFolderType(nodeType As NodeType) As Boolean

            Select Case nodeType
                Case NodeType.TemplatePhraseLibraryFolder, NodeType.TemplatePhraseLibraryRoot
                    Return True
            End Select

            Return False

        End Function

        ''' <summary>
        ''' Accepts six node types: mail folder and root, meeting request root, task root and both
        ''' phrase library kinds. Report, blank, media folder and agenda types return False.
        ''' </summary>
        Public Shared Function IsOutlookLicensedFolderType(nodeType As NodeType) As Boolean
            Return (nodeType = NodeType.TemplateMailFolder OrElse nodeType = NodeType.TemplateMailRoot OrElse nodeType = NodeType.TemplateMeetingRequestRoot OrElse nodeType = NodeType.TemplateOutlookTaskRoot OrElse nodeType = NodeType.TemplatePhraseLibraryRoot OrElse nodeType = NodeType.TemplatePhraseLibraryFolder)
        End Function

        ''' <summary>
        ''' Mirrors IsMailFolderType for the report pair: only TemplateReportFolder and
        ''' TemplateReportRoot return True.
        ''' </summary>
        Public Shared Function IsReportFolderType(nodeType As NodeType) As Boolean
            Return (nodeType = NodeType.TemplateReportFolder OrElse nodeType = NodeType.TemplateReportRoot)
        End Function

        ''' <summary>
        ''' True for five root node types. Every agenda subfolder is also a TemplateAgendaRoot, so a
        ''' node with Id -10 to -14 or -16 returns True here too, which agrees with the Ids that
        ''' RootFolderHasNoPermissions lists.
        ''' </summary>
        Public Shared Function IsFolderTypeWithoutPermissionCheck(nodeType As NodeType) As Boolean
            Dim result As Boolean

            Select Case nodeType
                Case NodeType.TemplateBlankRoot,
                     NodeType.TemplateMeetingRequestRoot,
                     NodeType.TemplateOutlookTaskRoot,
                     NodeType.TemplateMediaFolderReportRoot,
                     NodeType.TemplateAgendaRoot

                    result = True
                Case Else
                    result = False
            End Select
            Return result
        End Function

        ''' <summary>
        ''' False only for the meeting request, task, media folder report and agenda node types.
        ''' Every other value, including TemplateBlankRoot and NodeType.Undefined, returns True.
        ''' </summary>
        Public Shared Function IsDeletedRefNodeTypeCanRestoreToNewLocation(nodeType As NodeType) As Boolean
            Dim result As Boolean

            Select Case nodeType
                Case NodeType.TemplateMeetingRequestRoot,
                     NodeType.TemplateOutlookTaskRoot,
                     NodeType.TemplateMediaFolderReportRoot,
                     NodeType.TemplateAgendaRoot

                    result = False
                Case Else
                    result = True
            End Select
            Return result
        End Function

        'Return true if the Root id belongs to the folder , that can not have subfolders like Blank template, meeting request template, task template , image template or agenda templates
        Public Shared Function RootFolderHasNoSubfolders(id As Integer) As Boolean

            ' Matches only the reserved root Ids -4, -5, -6, -8 and -9. A user folder with a
            ' positive Id, the other roots and every agenda subfolder Id return False.
            If id = BLANKTEMPLATESROOT_ID OrElse
                        id = MEETING_REQUEST_ROOT_ID OrElse
                        id = TASK_REQUEST_ROOT_ID OrElse
                        id = MEDIAFOLDERREPORTROOT_ID OrElse
                        id = AGENDA_TEMPLATES_ROOT_ID Then

                Return True
            End If

            Return False

        End Function

        Public Shared Function RootFolderHasNoPermissions(id As Integer) As Boolean

            ' Superset of RootFolderHasNoSubfolders: the same five root Ids plus the six agenda
            ' subfolder Ids. For example, -12 (decision format) returns True, while -2 (report
            ' root), -15 (phrase library) and 0 (global root) return False.
            If id = BLANKTEMPLATESROOT_ID OrElse
                        id = MEETING_REQUEST_ROOT_ID OrElse
                        id = TASK_REQUEST_ROOT_ID OrElse
                        id = MEDIAFOLDERREPORTROOT_ID OrElse
                        id = AGENDA_TEMPLATES_ROOT_ID OrElse
                        id = AGENDA_TEMPLATES_FOLDER_AGENDA_ID OrElse
                        id = AGENDA_TEMPLATES_FOLDER_AGENDA_ITEM_INPUT OrElse
                        id = AGENDA_TEMPLATES_FOLDER_AGENDAITEM_ID OrElse
                        id = AGENDA_TEMPLATES_FOLDER_DECISIONFORMAT_ID OrElse
                        id = AGENDA_TEMPLATES_FOLDER_DECISIONOUNTPUT_ID OrElse
                        id = AGENDA_TEMPLATES_FOLDER_OUTBOX_ID Then

                Return True
            End If

            Return False

        End Function

    End Class

End Namespace
