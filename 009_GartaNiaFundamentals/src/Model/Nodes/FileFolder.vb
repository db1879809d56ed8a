' Tree-node classes for folders, file types, template documents and form data. Each class fixes
' its NodeType in a Friend constructor, and most are built through a shared Create factory that
' rejects a null provider. Each class supplies its own Image icon, and most extend the base ToXml
' with their own attributes. The folder node is filled from the model folder class and can be
' partly converted back to it, and the shared Move, Search and LoadTreeLevel helpers pass their
' work to the provider's NodeBase service. The folder and file-type node classes write most XML
' attributes only when the value differs from the field's default, so a reader must treat an
' absent attribute as that default.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces

Namespace Model.Nodes

    ''' <summary>
    ''' Tree node for a folder. Two separate classifications drive it: FolderType decides
    ''' ExtendedNodeType, the type labels and the icon family, while Type decides the display name
    ''' and whether the drawing icons are used.
    ''' </summary>
    Public Class FileFolder
        Inherits NodeBase
        Implements INodeWithFilePermissions 'only FileFolder has a PermissionRoot
        Implements IObjectWithOffline
        Implements IObjectWithPermissions
        ''' <summary>
        ''' Defaults to Regular, so a new folder reports NodeType.FileFolder from ExtendedNodeType.
        ''' ToXml still writes folderType for it, because only Undefined is skipped there.
        ''' </summary>
        Private _FolderType As Model.FileFolder.FolderTypes = Model.FileFolder.FolderTypes.Regular

        Public Property FolderType() As Model.FileFolder.FolderTypes
            Get
                Return _FolderType
            End Get

            Set(ByVal value As Model.FileFolder.FolderTypes)
                _FolderType = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike most fields here, ToXml writes this as FileID even when it is 0, and Create
        ''' copies it from the model folder.
        ''' </summary>
        Private _FileID As Integer

        '** Needed in SendNow
        Public Property FileId() As Integer Implements INodeWithFilePermissions.FileId
            Get
                Return _FileID
            End Get

            Set(ByVal value As Integer)
                _FileID = value
            End Set
        End Property

        ''' <summary>
        ''' ToXml writes isOffline only when this is True, so an absent attribute means False.
        ''' </summary>
        Private _IsOffline As Boolean = False

        '** Needed in SendNow
        Public Property IsOffline As Boolean Implements IObjectWithOffline.IsOffline
            Get
                Return _IsOffline
            End Get

            Set(ByVal value As Boolean)
                _IsOffline = value
            End Set
        End Property

        ''' <summary>
        ''' Left at NotSet, this is omitted from XML; any other value is written as offlineState.
        ''' </summary>
        Private _OfflineState As OfflineState = OfflineState.NotSet

        ''' <summary>
        ''' Contains the offline state of the file folder.
        ''' </summary>
        Public Property OfflineState As OfflineState Implements IObjectWithOffline.OfflineState
            Get
                Return _OfflineState
            End Get
            Set(value As OfflineState)
                _OfflineState = value
            End Set
        End Property

        ''' <summary>
        ''' Zero is the "no status" value as far as ToXml is concerned: fileStatusId is written only
        ''' for a non-zero id.
        ''' </summary>
        Private _FileStatus As Integer = 0

        '** Needed in SendNow
        Public Property FileStatusId() As Integer
            Get
                Return _FileStatus
            End Get

            Set(ByVal value As Integer)
                _FileStatus = value
            End Set
        End Property

        ''' <summary>
        ''' Copied by Create from the model folder and copied back by ConvertToFileFolder, which
        ''' makes it one of only two values that travel in both directions.
        ''' </summary>
        Private _ParentFileIsLocked As Boolean = False

        '** Needed in SendNow
        Public Property ParentFileIsLocked() As Boolean
            Get
                Return _ParentFileIsLocked
            End Get

            Set(ByVal value As Boolean)
                _ParentFileIsLocked = value
            End Set
        End Property

        ''' <summary>
        ''' Create does not copy this value, so it stays 0 on nodes built from a model folder. ToXml
        ''' omits it while it is 0.
        ''' </summary>
        Private _FileFileId As Integer = 0

        ''' <summary>
        ''' If HasChildDocuments is true then this property is filled on call from 
        ''' UI
        ''' </summary>
        Public Property FileFileId() As Integer
            Get
                Return _FileFileId
            End Get

            Set(ByVal value As Integer)
                _FileFileId = value
            End Set
        End Property

        ''' <summary>
        ''' A null or empty title is left out of the XML entirely rather than written as an empty
        ''' attribute.
        ''' </summary>
        Private _FileTitle As String

        Public Property FileTitle() As String
            Get
                Return _FileTitle
            End Get

            Set(ByVal value As String)
                _FileTitle = value
            End Set
        End Property


        ''' <summary>
        ''' Serialized as fileNumber only when not null or empty. Create does not copy it from the
        ''' model folder.
        ''' </summary>
        Private _FileNumber As String

        '** Needed in SendNow
        Public Property FileNumber() As String
            Get
                Return _FileNumber
            End Get

            Set(ByVal value As String)
                _FileNumber = value
            End Set
        End Property


        ''' <summary>
        ''' Besides being serialized, this flag chooses between the filled and the empty icon in
        ''' Image. It is independent of HasChildren, which Create always sets to True.
        ''' </summary>
        Private _HasChildDocuments As Boolean = False

        '** Needed in SendNow
        Public Property HasChildDocuments() As Boolean
            Get
                Return _HasChildDocuments
            End Get

            Set(ByVal value As Boolean)
                _HasChildDocuments = value
            End Set
        End Property


        ''' <summary>
        ''' Written to XML only when True. Image does not read it, so a folder with only subfolders
        ''' still shows the empty icon.
        ''' </summary>
        Private _HasChildFolders As Boolean = False

        '** Needed in SendNow
        Public Property HasChildFolders() As Boolean
            Get
                Return _HasChildFolders
            End Get

            Set(ByVal value As Boolean)
                _HasChildFolders = value
            End Set
        End Property

        ''' <summary>
        ''' Separate from FolderType. The Name getter passes this to GetSpecialName, and Image
        ''' checks it for DrawingFolder after the Media test. It is written as type only when it is
        ''' not Default.
        ''' </summary>
        Private _Type As FileFolderType = FileFolderType.Default

        'needed for send email from UI
        Public Property Type() As FileFolderType
            Get
                Return _Type
            End Get
            Set(ByVal value As FileFolderType)
                _Type = value
            End Set
        End Property

        ''' <summary>
        ''' Serialized as hasNotes only when True; no other member here reads it.
        ''' </summary>
        Private _HasNotes As Boolean

        '** Needed in SendNow
        Public Property HasNotes() As Boolean
            Get
                Return _HasNotes
            End Get

            Set(ByVal value As Boolean)
                _HasNotes = value
            End Set
        End Property

        ''' <summary>
        ''' Chooses the label from ExtendedNodeType. There is no Case Else, so the result depends on
        ''' ExtendedNodeType yielding one of these four values, which this class's override always
        ''' does.
        ''' </summary>
        Public Overrides ReadOnly Property TypeNameSingle As String
            Get
                Dim ret As String
                Select Case ExtendedNodeType
                    Case NodeType.FileFolder
                        ret = Label.GetLabel("@DocumentFolder")
                    Case NodeType.MediaFolder
                        ret = Label.GetLabel("@General_MediaFolder")
                    Case NodeType.EmailFolder
                        ret = Label.GetLabel("@General_EmailFolder")
                    Case NodeType.AgendaFolder
                        ret = Label.GetLabel("@Agenda_Folder")
                End Select
                Return ret
            End Get
        End Property

        ''' <summary>
        ''' Same mapping as TypeNameSingle, but any value other than the four folder kinds falls
        ''' back to the document-folders label.
        ''' </summary>
        Public Overrides ReadOnly Property TypeNamePlural As String
            Get
                Dim ret As String

                Select Case ExtendedNodeType
                    Case NodeType.FileFolder
                        ret = Label.GetLabel("@Document_DocumentFolders")
                    Case NodeType.MediaFolder
                        ret = Label.GetLabel("@General_MediaFolders")
                    Case NodeType.EmailFolder
                        ret = Label.GetLabel("@General_EmailFolders")
                    Case NodeType.AgendaFolder
                        ret = Label.GetLabel("@Agenda_Folders")
                    Case Else
                        ret = Label.GetLabel("@Document_DocumentFolders")
                End Select

                Return ret
            End Get
        End Property

        ''' <summary>
        ''' Maps FolderType onto a node type: Email, AgendaItem and Media each have their own node
        ''' type, and every other FolderTypes value, including Regular and Undefined, becomes
        ''' FileFolder. The NodeType set in the constructor stays FileFolder regardless.
        ''' </summary>
        Public Overrides ReadOnly Property ExtendedNodeType As NodeType
            Get
                Dim nodeType As NodeType

                If FolderType = Model.FileFolder.FolderTypes.Email Then
                    nodeType = NodeType.EmailFolder
                ElseIf FolderType = Model.FileFolder.FolderTypes.AgendaItem Then
                    nodeType = NodeType.AgendaFolder
                ElseIf FolderType = Model.FileFolder.FolderTypes.Media Then
                    nodeType = NodeType.MediaFolder
                Else
                    nodeType = NodeType.FileFolder
                End If

                Return nodeType
            End Get
        End Property

        ''' <summary>
        ''' Create does not copy these permission values. In ToXml, permissionRootTableId is always
        ''' written, the record id only when non-zero, and the disconnected flag only when True.
        ''' </summary>
        Public Property PermissionRootRecordId As Integer Implements IObjectWithPermissions.PermissionRootRecordId
        Public Property PermissionRootTableId As TableId Implements IObjectWithPermissions.PermissionRootTableId
        Public Property PermissionsDisconnected As Boolean Implements IObjectWithPermissions.PermissionsDisconnected

        ''' <summary>
        ''' Serialized only when True; Create does not copy it.
        ''' </summary>
        Private _IsParentFileGeneralArchive As Boolean

        Public Property IsParentFileGeneralArchive As Boolean
            Get
                Return _IsParentFileGeneralArchive
            End Get
            Set(value As Boolean)
                _IsParentFileGeneralArchive = value
            End Set
        End Property

        ''' <summary>
        ''' When True, Image switches every folder kind to its destination icon variant.
        ''' </summary>
        Private _IsOutlookDestinationFolder As Boolean


        Public Property IsOutlookDestinationFolder As Boolean
            Get
                Return _IsOutlookDestinationFolder
            End Get
            Set(value As Boolean)
                _IsOutlookDestinationFolder = value
            End Set
        End Property

        ''' <summary>
        ''' Copied by Create from the model folder and written to XML only when non-zero.
        ''' </summary>
        Private _PACReferenceId As Integer

        Public Property PACReferenceId As Integer
            Get
                Return _PACReferenceId
            End Get
            Set(value As Integer)
                _PACReferenceId = value
            End Set
        End Property

        ''' <summary>
        ''' Neither serialized by ToXml nor copied by Create; it is only set and read from outside
        ''' this class.
        ''' </summary>
        Private _EmailCustomData As String

        Public Property EmailCustomData As String
            Get
                Return _EmailCustomData
            End Get
            Set(value As String)
                _EmailCustomData = value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the raw name in the base class, and the getter recomputes the display
        ''' name on every read through GetSpecialName using the current Type. Because of this,
        ''' assigning Name before Type, as Create does, still yields the special name.
        ''' </summary>
        Public Overrides Property Name As String
            Get
                Return Model.FileFolder.GetSpecialName(Me.Provider, MyBase.Name, Type)
            End Get
            Set(value As String)
                MyBase.Name = value
            End Set
        End Property


        ''' <summary>
        ''' Written as locationPath only when not null or empty.
        ''' </summary>
        Private _LocationPath As String

        Public Property LocationPath As String
            Get
                Return _LocationPath
            End Get
            Set(value As String)
                _LocationPath = value
            End Set
        End Property

        ''' <summary>
        ''' Undefined is the default and is not serialized; any other state is written as
        ''' automaticDiscardingState.
        ''' </summary>
        Private _AutomaticDiscardingState As DiscardingState = DiscardingState.Undefined

        Public Property AutomaticDiscardingState As DiscardingState
            Get
                Return _AutomaticDiscardingState
            End Get
            Set(value As DiscardingState)
                _AutomaticDiscardingState = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 0. ToXml does not write it and Create does not copy it.
        ''' </summary>
        Private _ChildDocumentIdAsCandidateToSelection As Integer = 0

        Public Property ChildDocumentIdAsCandidateToSelection As Integer
            Get
                Return _ChildDocumentIdAsCandidateToSelection
            End Get
            Set(value As Integer)
                _ChildDocumentIdAsCandidateToSelection = value
            End Set
        End Property

        ''' <summary>
        ''' Readable by anyone but settable only inside the assembly or by subclasses. Neither
        ''' Create overload sets it, so it remains Nothing on nodes built that way.
        ''' </summary>
        Private _ModelFileFolder As Model.FileFolder = Nothing

        Public Property ModelFileFolder As Model.FileFolder
            Get
                Return _ModelFileFolder
            End Get
            Protected Friend Set(value As Model.FileFolder)
                _ModelFileFolder = value
            End Set
        End Property


        ''' <summary>
        ''' The constructor is Friend, so outside the assembly a folder node is obtained through
        ''' Create.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)

            'fill Defaults/Constants

            Me.NodeType = NodeType.FileFolder
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As FileFolder
            ' The provider is required because the Name getter and ConvertToFileFolder both use
            ' Me.Provider.
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Dim ret As New FileFolder(provider)
            Return ret
        End Function

        ''' <summary>
        ''' Builds a node from a model folder by copying a subset of its fields. FileFileId,
        ''' FileTitle, FileNumber, the permission-root values, LocationPath and the other flags are
        ''' not copied and keep their defaults.
        ''' </summary>
        Public Shared Function Create(ByVal fileFolder As Model.FileFolder) As FileFolder
            If (fileFolder Is Nothing) Then Throw New ArgumentNullException("fileFolder")
            ' A missing provider on the model folder is reported under the parameter name
            ' "provider", not "fileFolder".
            If (fileFolder.Provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Dim ret As New FileFolder(fileFolder.Provider)
            ret.Id = fileFolder.Id
            ret.Parent = fileFolder.ParentId
            ret.ParentNodeType = fileFolder.ParentType
            ret.Name = fileFolder.Name
            ret.Description = fileFolder.Description
            ret.FileId = fileFolder.FileId
            ret.FileStatusId = fileFolder.FileStatusId
            ret.FolderType = fileFolder.FolderType
            ret.ParentFileIsLocked = fileFolder.ParentFileIsLocked
            ret.HasChildDocuments = fileFolder.HasChildDocuments
            ret.HasChildFolders = fileFolder.HasChildFolders
            ' Forced to True regardless of HasChildDocuments or HasChildFolders, so the node
            ' always presents as expandable.
            ret.HasChildren = True
            ret.IsOffline = fileFolder.IsOffline
            ret.OfflineState = fileFolder.OfflineState
            ret.Type = fileFolder.Type
            ret.PACReferenceId = fileFolder.PACReferenceId
            Return ret
        End Function

        ''' <summary>
        ''' already Checked that there are no Permissions for Objects to be Moved
        ''' </summary>
        Public Overloads Shared Function Move(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
            ' Returns the folder nodes that can serve as move targets under the given parent. It
            ' asks NodeBase.LoadTreeLevel for FileFolder nodes in the DestinationSelection tree,
            ' with the remaining arguments fixed.
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.FileFolder, TreeType.DestinationSelection, 0, 0, Nothing, False, "", -2, 0, Nothing, 0, True, True, False, False, "", False, False, False)
        End Function

        Public Overloads Shared Function Search(ByVal provider As Provider, ByVal searchString As String) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            ' The search runs on fresh user preferences with only SearchText set; the other
            ' preference values are whatever SearchUserPreferences.Create supplies.
            Dim userPrefs As Model.Preferences.SearchUserPreferences = Model.Preferences.SearchUserPreferences.Create(provider)

            userPrefs.SearchText = searchString

            ' The Search object is created with 0 for both numeric arguments and is then handed to
            ' SearchFileFolders, which produces the result list.
            Dim dc As Search = Model.Search.Create(provider, userPrefs, 0, 0)
            Return provider.NodeBase.SearchFileFolders(dc, "")
        End Function

        ''' <summary>
        ''' Adds folder attributes to the element produced by the base ToXml. Apart from FileID and
        ''' permissionRootTableId, each attribute appears only when its value differs from the
        ''' field's default.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)

            ' Only Undefined is skipped, so the default Regular is written. For example, a fresh
            ' node gets folderType while a node set to Undefined does not.
            If (Me.FolderType <> Model.FileFolder.FolderTypes.Undefined) Then SetAttribute(element, "folderType", Me.FolderType)
            SetAttribute(element, "FileID", Me.FileId)
            If (Me.IsOffline = True) Then SetAttribute(element, "isOffline", Me.IsOffline)
            If (Me.OfflineState <> Enums.OfflineState.NotSet) Then SetAttribute(element, "offlineState", Me.OfflineState)
            If (Me.FileStatusId <> 0) Then SetAttribute(element, "fileStatusId", Me.FileStatusId)
            If (Me.ParentFileIsLocked = True) Then SetAttribute(element, "parentFileIsLocked", Me.ParentFileIsLocked)
            If (Me.HasChildDocuments = True) Then SetAttribute(element, "hasChildDocuments", Me.HasChildDocuments)
            If (Me.HasChildFolders = True) Then SetAttribute(element, "hasChildFolders", Me.HasChildFolders)
            If (Me.FileFileId <> 0) Then SetAttribute(element, "fileFileId", Me.FileFileId)
            If (String.IsNullOrEmpty(Me.FileTitle) = False) Then SetAttribute(element, "fileTitle", Me.FileTitle)

            If (String.IsNullOrEmpty(Me.FileNumber) = False) Then SetAttribute(element, "fileNumber", Me.FileNumber)

            If (Me.Type <> FileFolderType.Default) Then SetAttribute(element, "type", Me.Type)
            If (Me.PermissionRootRecordId <> 0) Then SetAttribute(element, "permissionRootRecordId", Me.PermissionRootRecordId)
            SetAttribute(element, "permissionRootTableId", Me.PermissionRootTableId)
            If (Me.PermissionsDisconnected = True) Then SetAttribute(element, "permissionsDisconnected", Me.PermissionsDisconnected)

            If (Me.IsParentFileGeneralArchive = True) Then SetAttribute(element, "isParentFileGeneralArchive", Me.IsParentFileGeneralArchive)
            If (Me.IsOutlookDestinationFolder = True) Then SetAttribute(element, "isOutlookDestinationFolder", Me.IsOutlookDestinationFolder)
            ' For an Integer, Nothing equals 0, so both tests check the same thing and the
            ' attribute appears only for a non-zero id.
            If (Me.PACReferenceId <> Nothing And Me.PACReferenceId <> 0) Then SetAttribute(element, "pacReferenceId", Me.PACReferenceId)
            If Not (String.IsNullOrEmpty(Me.LocationPath)) Then SetAttribute(element, "locationPath", Me.LocationPath)

            If (Me.AutomaticDiscardingState <> DiscardingState.Undefined) Then SetAttribute(element, "automaticDiscardingState", Me.AutomaticDiscardingState)
            If (Me.HasNotes) Then SetAttribute(element, "hasNotes", Me.HasNotes)

            Return element
        End Function


        ''' <summary>
        ''' Chooses the icon in three steps: first the destination or plain variant from
        ''' IsOutlookDestinationFolder, then filled or empty from HasChildDocuments, then the folder
        ''' kind.
        ''' </summary>
        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                If (Me.IsOutlookDestinationFolder = True) Then
                    If (HasChildDocuments = True) Then
                        ' Media is tested before the DrawingFolder Type, so a Media folder whose
                        ' Type is DrawingFolder still gets the media icon. Email and AgendaItem
                        ' are only reached when neither of those matches.
                        If (Me.FolderType = Model.FileFolder.FolderTypes.Media) Then
                            Return Enums.Images.MediaFolder_Destination
                        ElseIf (Me.Type = FileFolderType.DrawingFolder) Then
                            Return Enums.Images.DrawingFolder_Destination
                        ElseIf (FolderType = Model.FileFolder.FolderTypes.Email) Then
                            Return Enums.Images.EmailFolder_Destination
                        ElseIf (FolderType = Model.FileFolder.FolderTypes.AgendaItem) Then
                            ' Agenda folders have no destination variant and use the same icon as
                            ' in the non-destination branch below.
                            Return Enums.Images.Agenda_AgendaItemFolder
                        Else
                            Return Enums.Images.DocumentFolder_Destination
                        End If
                    Else
                        If (Me.FolderType = Model.FileFolder.FolderTypes.Media) Then
                            Return Enums.Images.EmptyMediaFolder_Destination
                        ElseIf (Me.Type = FileFolderType.DrawingFolder) Then
                            Return Enums.Images.EmptyDrawingFolder_Destination
                        ElseIf (FolderType = Model.FileFolder.FolderTypes.Email) Then
                            Return Enums.Images.EmptyEmailFolder_Destination
                        ElseIf (FolderType = Model.FileFolder.FolderTypes.AgendaItem) Then
                            ' As in the filled case, the empty agenda icon is shared between the
                            ' destination and plain branches.
                            Return Enums.Images.Agenda_EmptyAgendaItemFolder
                        Else
                            Return Enums.Images.EmptyDocumentFolder_Destination
                        End If
                    End If
                Else
                    If (HasChildDocuments = True) Then
                        If (Me.FolderType = Model.FileFolder.FolderTypes.Media) Then
                            Return Enums.Images.MediaFolder
                        ElseIf (Me.Type = FileFolderType.DrawingFolder) Then
                            Return Enums.Images.DrawingFolder
                        ElseIf (FolderType = Model.FileFolder.FolderTypes.Email) Then
                            Return Enums.Images.EmailFolder
                        ElseIf (FolderType = Model.FileFolder.FolderTypes.AgendaItem) Then
                            Return Enums.Images.Agenda_AgendaItemFolder
                        Else
                            Return Enums.Images.DocumentFolder
                        End If
                    Else
                        If (Me.FolderType = Model.FileFolder.FolderTypes.Media) Then
                            Return Enums.Images.EmptyMediaFolder
                        ElseIf (Me.Type = FileFolderType.DrawingFolder) Then
                            Return Enums.Images.EmptyDrawingFolder
                        ElseIf (FolderType = Model.FileFolder.FolderTypes.Email) Then
                            Return Enums.Images.EmptyEmailFolder
                        ElseIf (FolderType = Model.FileFolder.FolderTypes.AgendaItem) Then
                            Return Enums.Images.Agenda_EmptyAgendaItemFolder
                        Else
                            Return Enums.Images.EmptyDocumentFolder
                        End If
                    End If
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns a typed copy. DirectCast throws InvalidCastException if the base Clone returns
        ''' anything other than a FileFolder.
        ''' </summary>
        Public Overloads Function Clone() As FileFolder
            Return DirectCast(MyBase.Clone, FileFolder)
        End Function

        ''' <summary>
        ''' Creates a model folder carrying only Id and ParentFileIsLocked; every other model field
        ''' is left to the model constructor. Unlike the Create overload that copies from a model
        ''' folder, this copies almost nothing back.
        ''' </summary>
        Public Function ConvertToFileFolder() As Model.FileFolder
            If (Me.Provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Dim ret As New Model.FileFolder(Me.Provider)
            ret.Id = Me.Id
            ret.ParentFileIsLocked = Me.ParentFileIsLocked
            Return ret
        End Function

    End Class

    ''' <summary>
    ''' Grouping node for file types. It adds no fields, so its ToXml adds nothing to the base
    ''' element and its icon is fixed.
    ''' </summary>
    Public Class FileTypeFolder
        Inherits NodeBase

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)

            'fill Defaults/Constants

            Me.NodeType = NodeType.FileTypeFolder
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As FileTypeFolder
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Dim ret As New FileTypeFolder(provider)
            Return ret
        End Function

        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)

            Return element
        End Function


        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                Return Enums.Images.FileTypeFolder

            End Get
        End Property

    End Class

    ''' <summary>
    ''' Node with a fixed NodeType and the FileProperties icon. Its constructor is Friend, so it can
    ''' only be created from within the assembly.
    ''' </summary>
    Public Class FileTypeInnerNode
        Inherits NodeBase

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)

            'fill Defaults/Constants

            Me.NodeType = NodeType.FileTypeInnerNode
        End Sub

        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                Return Enums.Images.FileProperties

            End Get
        End Property


    End Class

    ''' <summary>
    ''' File-type node that carries created and last-edited metadata, serializes it, and formats it
    ''' as an HTML tooltip.
    ''' </summary>
    Public Class FileTypeNode
        Inherits NodeBase

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)

            'fill Defaults/Constants

            Me.NodeType = NodeType.FileTypeNode


        End Sub


        Public Shared Function Create(ByVal provider As Provider) As FileTypeNode
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Dim ret As New FileTypeNode(provider)
            Return ret
        End Function

        ''' <summary>
        ''' Nothing for a DateTime is DateTime.MinValue. The "&lt;&gt; Nothing" tests in ToXml and
        ''' GetHTMLTooltipText therefore treat MinValue as "not set".
        ''' </summary>
        Private _Created As DateTime = Nothing

        Public Property Created() As DateTime
            Get
                Return _Created
            End Get
            Set(ByVal value As DateTime)
                _Created = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing for an Integer is 0, so a CreatedBy of 0 counts as unset and is not serialized.
        ''' </summary>
        Private _CreatedBy As Integer = Nothing

        Public Property CreatedBy() As Integer
            Get
                Return _CreatedBy
            End Get
            Set(ByVal value As Integer)
                _CreatedBy = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as String.Empty rather than Nothing; ToXml skips it either way.
        ''' </summary>
        Private _CreatedBy_DisplayName As String = String.Empty


        Public Property CreatedBy_DisplayName() As String
            Get
                Return _CreatedBy_DisplayName
            End Get
            Set(ByVal value As String)
                _CreatedBy_DisplayName = value
            End Set
        End Property


        Private _LastEdited As DateTime = Nothing

        Public Property LastEdited() As DateTime
            Get
                Return _LastEdited
            End Get
            Set(ByVal value As DateTime)
                _LastEdited = value
            End Set
        End Property

        Private _LastEditedBy As Integer = Nothing

        Public Property LastEditedBy() As Integer
            Get
                Return _LastEditedBy
            End Get
            Set(ByVal value As Integer)
                _LastEditedBy = value
            End Set
        End Property

        Private _LastEditedBy_DisplayName As String = String.Empty


        Public Property LastEditedBy_DisplayName() As String
            Get
                Return _LastEditedBy_DisplayName
            End Get
            Set(ByVal value As String)
                _LastEditedBy_DisplayName = value
            End Set
        End Property


        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                Return Enums.Images.FileProperties
            End Get
        End Property

        ''' <summary>
        ''' Thin wrapper that asks NodeBase.LoadTreeLevel for FileTypeNode children of the given
        ''' parent in the caller's tree type, with the remaining arguments fixed.
        ''' </summary>
        Public Overloads Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType, ByVal treeType As TreeType) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.FileTypeNode, treeType, 0, 0, Nothing, False, "", -2, 0, Nothing, 0, True, True, False, False, "", False, False, False)
        End Function

        ''' <summary>
        ''' Builds the file-types root in memory rather than loading it. It is a VirtualNode named
        ''' from a label, marked as having children so it can be expanded, with Parent fixed at 19.
        ''' This method does not check provider for Nothing before using it.
        ''' </summary>
        Public Overloads Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim root As New VirtualNode(provider, VirtualNodeType.FileTypeFolder)
            root.Name = Label.GetLabel("@File_FileTypes", provider)
            root.HasChildren = True
            root.Parent = 19
            Return root
        End Function

        ''' <summary>
        ''' Each metadata attribute is written only when set: dates when not MinValue, user ids when
        ''' non-zero, and display names when not null or empty.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)

            If (Me.Created <> Nothing) Then SetAttribute(element, "created", Me.Created)
            If (Me.CreatedBy <> Nothing) Then SetAttribute(element, "createdBy", Me.CreatedBy)
            If Not String.IsNullOrEmpty(Me.CreatedBy_DisplayName) Then SetAttribute(element, "createdBy_DisplayName", Me.CreatedBy_DisplayName)
            If (Me.LastEdited <> Nothing) Then SetAttribute(element, "lastEdited", Me.LastEdited)
            If (Me.LastEditedBy <> Nothing) Then SetAttribute(element, "lastEditedBy", Me.LastEditedBy)
            If Not String.IsNullOrEmpty(Me.LastEditedBy_DisplayName) Then SetAttribute(element, "lastEditedBy_DisplayName", Me.LastEditedBy_DisplayName)

            Return element
        End Function

        ''' <summary>
        ''' Builds HTML with a bold "created" line and a bold "last edited" line, each followed by a
        ''' local time and/or a user name, separated by "&lt;br/&gt;". If neither date is set, it
        ''' returns an empty string even when users are passed.
        ''' </summary>
        Public Function GetHTMLTooltipText(ByVal createdUser As Users.User, ByVal lastEditedUser As Users.User) As String
            Dim text As String = ""
            If (Me.Created <> Nothing OrElse Me.LastEdited <> Nothing) Then
                'Created
                If (Me.Created <> Nothing OrElse createdUser IsNot Nothing) Then
                    text &= String.Format("<b>{0}</b>:", Label.GetLabel("@general_created"))
                End If

                If (Me.Created <> Nothing) Then
                    ' ToLocalTime treats a DateTime of Unspecified kind as UTC. Example: Created
                    ' set and createdUser named "ann" gives "<b>label</b>: " followed by the local
                    ' time, a space and "ann".
                    text &= String.Format(" {0}", Me.Created.ToLocalTime().ToString)
                End If
                If (createdUser IsNot Nothing) Then
                    text &= String.Format(" {0}", createdUser.UserName)
                End If
                'Last Edit
                If (Me.LastEdited <> Nothing OrElse lastEditedUser IsNot Nothing) Then
                    ' The break is added only if a created part was written, so a tooltip with
                    ' only last-edited data does not start with "<br/>".
                    If (String.IsNullOrEmpty(text) = False) Then text &= "<br/>"
                    text &= String.Format("<b>{0}</b>:", Label.GetLabel("@general_lastedited"))
                End If

                If (Me.LastEdited <> Nothing) Then
                    text &= String.Format(" {0}", Me.LastEdited.ToLocalTime().ToString)
                End If
                If (lastEditedUser IsNot Nothing) Then
                    text &= String.Format(" {0}", lastEditedUser.UserName)
                End If
            End If
            Return text
        End Function

    End Class

    ''' <summary>
    ''' Template document node under a file type. Its icon is chosen from its file extension.
    ''' </summary>
    Public Class FileTypeTemplateDocument
        Inherits NodeBase

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)

            'fill Defaults/Constants

            Me.NodeType = NodeType.FileTypeTemplateDocument
        End Sub


        Public Shared Function Create(ByVal provider As Provider) As FileTypeTemplateDocument
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Dim ret As New FileTypeTemplateDocument(provider)
            Return ret
        End Function

        Private _Extension As String

        Public Property Extension() As String
            Get
                Return _Extension
            End Get

            Set(ByVal value As String)
                _Extension = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to False. Unlike most flags in this file, ToXml always writes it.
        ''' </summary>
        Private _IsPublished As Boolean = False

        Public Property IsPublished As Boolean
            Get
                Return _IsPublished
            End Get
            Set(value As Boolean)
                _IsPublished = value
            End Set
        End Property

        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                ' The extension is lowercased before the lookup, so "DOCX" and "docx" map to the
                ' same icon; the three False arguments are passed unchanged.
                Return DocumentExtension.GetImage(Extension.ToLower, False, False, False)
            End Get
        End Property

        ''' <summary>
        ''' Both attributes are written unconditionally, with no default-value filtering.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "extension", Me.Extension)
            SetAttribute(element, "isPublished", Me.IsPublished)
            Return element
        End Function


    End Class

    ''' <summary>
    ''' Form-data container linked to a file through FileId, which it exposes through the same
    ''' INodeWithFilePermissions interface as folders.
    ''' </summary>
    Public Class FormData
        Inherits NodeBase
        Implements INodeWithFilePermissions

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)

            'fill Defaults/Constants

            Me.NodeType = NodeType.FormData
        End Sub


        Public Shared Function Create(ByVal provider As Provider) As FormData
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Dim ret As New FormData(provider)
            Return ret
        End Function

        Private _FileId As Integer

        Public Property FileId As Integer Implements INodeWithFilePermissions.FileId
            Get
                Return _FileId
            End Get

            Set(ByVal value As Integer)
                _FileId = value
            End Set
        End Property

        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            ' As on folders, FileID is written even when it is 0.
            SetAttribute(element, "FileID", Me.FileId)
            Return element
        End Function

        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                Return Enums.Images.FormDataContainer
            End Get
        End Property

        Public Overrides ReadOnly Property TypeNameSingle As String
            Get
                Return Label.GetLabel("@workflow_workflowform")
            End Get
        End Property

        Public Overrides ReadOnly Property TypeNamePlural As String
            Get
                Return Label.GetLabel("@workflowflow_workflowform")
            End Get
        End Property

    End Class

End Namespace
