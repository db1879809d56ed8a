Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.Designer

Namespace Model.Nodes


#Region "File"

''' <summary>
''' The IsShortCut flag switches the node between a plain file and a file shortcut, and this changes
''' Image, ExtendedNodeType and both type-name properties.
''' </summary>
Public Class File


    Inherits NodeBase
    Implements INodeWithFilePermissions, IObjectWithOffline, IObjectWithPermissions

    Public Const WEBENABLD_CASES_CONTEXT_MENU_TAG As String = "DNWE"


#Region "Enums"

    Public Enum TypeOfDetails
        None = 0
        Defined = 1
        NotDefined = 2
    End Enum

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The constructor is Friend, so outside callers go through Create. NodeType is set after the
    ''' base constructor, so it replaces any value the base set.
    ''' </summary>
    Friend Sub New(provider As Provider)
        MyBase.New(provider)
        NodeType = NodeType.File
    End Sub

    ''' <summary>
    ''' Checking the argument here means a missing provider fails at creation and not later, when
    ''' lazy properties try to load.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As File
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
        Return New File(provider)
    End Function


    ''' <summary>
    ''' This maps names across: RefNodeId becomes Parent, the source NodeType becomes
    ''' ParentNodeType, ParentFileId becomes FileId and TypeId becomes FileTypeId. Title fills both
    ''' Name and Title. HasChildDocuments is derived from the count, so 3 documents gives True and 0
    ''' gives False. HasChildren is set to True for every file, whatever that count is.
    ''' </summary>
    Public Shared Function Create(file As GartaNia.Fundamentals.Model.File) As File
        If file Is Nothing Then Throw New ArgumentNullException(NameOf(file))
        ' NameOf(file.Provider) yields just "Provider" as the parameter name in the exception.
        If file.Provider Is Nothing Then Throw New ArgumentNullException(NameOf(file.Provider))

        Dim newFile As New File(file.Provider)
        newFile.Id = file.Id
        newFile.Parent = file.RefNodeId
        newFile.ParentNodeType = file.NodeType
        newFile.Name = file.Title
        newFile.Title = file.Title
        newFile.Number = file.Number
        newFile.Description = file.Description
        newFile.FileId = file.ParentFileId
        newFile.FileTypeId = file.TypeId
        newFile.OfflineState = file.OfflineState
        newFile.Status = file.Status
        newFile.HasWebPage = file.HasWebPage
        newFile.HasNotes = file.HasNotes
        newFile.HasAgendaFolder = file.HasAgendaFolder
        newFile.HasShortcut = file.HasShortcut
        newFile.HasChildDocuments = file.DocumentCount > 0
        newFile.HasChildren = True
        newFile.SynchronizeSource = file.SynchronizeSource
        newFile.PACReferenceId = file.PACReferenceId
        newFile.Locked = file.Locked
        newFile.PermissionRootRecordId = file.PermissionRootRecordId
        newFile.PermissionRootTableId = file.PermissionRootTableId
        newFile.PermissionsDisconnected = file.PermissionsDisconnected
        Return newFile
    End Function

    ''' <summary>
    ''' This is the reverse mapping, but the node's Name (not Title) becomes the file's Title.
    ''' HasNotes, HasAgendaFolder, HasShortcut and the permission fields are not copied, so a
    ''' Create/ConvertToFile round trip does not carry them.
    ''' </summary>
    Public Function ConvertToFile() As GartaNia.Fundamentals.Model.File
        If Provider Is Nothing Then Throw New ArgumentNullException(NameOf(Provider))

        Dim file = New GartaNia.Fundamentals.Model.File(Provider) With {
            .Id = Me.Id,
            .RefNodeId = Me.Parent,
            .NodeType = Me.ParentNodeType,
            .Title = Me.Name,
            .Number = Me.Number,
            .Description = Me.Description,
            .ParentFileId = Me.FileId,
            .TypeId = Me.FileTypeId,
            .OfflineState = Me.OfflineState,
            .Status = Me.Status,
            .HasWebPage = Me.HasWebPage
            }

        ' Only children already present in ChildNodes are counted. If none are loaded,
        ' DocumentCount is 0 even when the file has documents.
        file.DocumentCount = Me.ChildNodes.Where(Function(o) o.NodeType = NodeType.Document).Count()

        file.SynchronizeSource = Me.SynchronizeSource
        file.PACReferenceId = Me.PACReferenceId
        file.Locked = Me.Locked
        Return file
    End Function

#End Region

#Region "Methods"

    ''' <summary>
    ''' Most attributes are written only when they differ from their default, so a reader must treat
    ''' a missing attribute as the default. Title, number and permissionRootTableId are always
    ''' written.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

        Dim e As XmlElement = MyBase.ToXml(parentElement)

        If Me.IsShortCut Then SetAttribute(e, "isshortcut", Me.IsShortCut)


        If Me.IsOffline Then SetAttribute(e, "isOffline", Me.IsOffline)

        If Not OfflineState = OfflineState.NotSet Then
            SetAttribute(e, "offlineState", OfflineState)
        End If


        ' This reads the backing field of the RootNodeType auto-property, which holds the same
        ' value. It is written as the enum name, not a number.
        If Not _RootNodeType = NodeType.None Then
            SetAttribute(e, "rootNodeType", _RootNodeType.ToString)
        End If

        ' For an Integer, Nothing means 0, so a FileTypeId of 0 is left out. The same holds for
        ' Status, FileId, ShortCutId and PACReferenceId below.
        If Not FileTypeId = Nothing Then
            SetAttribute(e, "fileTypeId", FileTypeId)
        End If

        If Not String.IsNullOrEmpty(DisplayNamePattern) Then
            SetAttribute(e, "displayNamePattern", DisplayNamePattern)
        End If

        If Not Status = Nothing Then
            SetAttribute(e, "statusId", Status)
        End If

        SetAttribute(e, "title", Title)

        SetAttribute(e, "number", Number)

        If Not String.IsNullOrEmpty(TypeName) Then
            SetAttribute(e, "typeName", TypeName)
        End If

        If Not Me.FileId = Nothing Then
            SetAttribute(e, "fileId", Me.FileId)
        End If

        If Not Me.ShortCutId = Nothing Then
            SetAttribute(e, "shortCutId", Me.ShortCutId)
        End If


        If Me.HasShortcut Then
            SetAttribute(e, "hasShortcut", Me.HasShortcut)
        End If

        If Me.HasWebPage Then
            SetAttribute(e, "hasWebPage", Me.HasWebPage)
        End If

        If Me.IsInFavourites Then
            SetAttribute(e, "isInFavourites", Me.IsInFavourites)
        End If

        If Not String.IsNullOrEmpty(Me.LocationPath) Then
            SetAttribute(e, "locationPath", Me.LocationPath)
        End If

        ' A record id of 0 is omitted, while the table id on the next line is written in every
        ' case.
        If Me.PermissionRootRecordId <> 0 Then
            SetAttribute(e, "permissionRootRecordId", Me.PermissionRootRecordId)
        End If
        SetAttribute(e, "permissionRootTableId", Me.PermissionRootTableId)

        If Me.PermissionsDisconnected Then
            SetAttribute(e, "permissionsDisconnected", Me.PermissionsDisconnected)
        End If

        ' Only write the SynchronizeSource if we have a value (source) in the XML
        If Not Me.SynchronizeSource = SynchronizeSource.NoSyncronized Then
            ' Unlike rootNodeType, the sync source is written as its integer value.
            SetAttribute(e, "synchronizeSource", (CInt(Me.SynchronizeSource)))
        End If

        If Me.HasChildDocuments Then
            SetAttribute(e, "hasChildDocuments", Me.HasChildDocuments)
        End If

        If Not Me.PACReferenceId = Nothing Then
            SetAttribute(e, "pacReferenceId", Me.PACReferenceId)
        End If

        If Me.HasAgendaFolder Then
            SetAttribute(e, "hasAgendaFolder", Me.HasAgendaFolder)
        End If

        If Me.Locked Then
            SetAttribute(e, "locked", Me.Locked)
        End If

        If Me.IsInDNWECasesFolder Then
            SetAttribute(e, "isInDNWECasesFolder", Me.IsInDNWECasesFolder)
        End If

        ' Only positive departments are written, so both 0 and negative values are omitted.
        If Me.PrimaryDepartment > 0 Then
            SetAttribute(e, "primaryDepartment", Me.PrimaryDepartment)
        End If


        If Not Me.AutomaticDiscardingState = Nothing Then
            SetAttribute(e, "automaticDiscardingState", Me.AutomaticDiscardingState)
        End If

        If Me.HasNotes Then
            SetAttribute(e, "hasNotes", Me.HasNotes)
        End If

        Return e
    End Function

    ''' <summary>
    ''' This returns one tree level of File nodes under the given parent, loaded in TreeType.Move
    ''' mode, so only the parent id and type select what comes back.
    ''' </summary>
    Public Shared Function Move(provider As Provider, parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.NodeBase.LoadTreeLevel(
            parentId,
            parentType,
            NodeType.File,
            TreeType.Move)

    End Function

    ''' <summary>
    ''' Shadows hides the base Clone only when the caller's reference is typed as File. DirectCast
    ''' throws InvalidCastException if the base clone is not a File.
    ''' </summary>
    Public Shadows Function Clone() As File
        Return DirectCast(MyBase.Clone, File)
    End Function

#End Region

#Region "Properties"
    Public Property FileTypeId As Integer

    ''' <summary>
    ''' The loaded FileType is cached. While FileTypeId is 0, or the load returns Nothing, each read
    ''' returns Nothing and may try the load again. Changing FileTypeId after a successful load does
    ''' not refresh the cache.
    ''' </summary>
    Public ReadOnly Property FileType As FileType
        Get
            If _FileType Is Nothing AndAlso FileTypeId > 0 Then
                _FileType = FileType.LoadById(Provider, FileTypeId)
            End If

            Return _FileType
        End Get
    End Property
    Private _FileType As FileType

    Public Property IsOffline As Boolean Implements IObjectWithOffline.IsOffline
    Public Property OfflineState As OfflineState = OfflineState.NotSet Implements IObjectWithOffline.OfflineState

    Public Property IsShortCut As Boolean
    Public Property ShortCutId As Integer

    ''' <summary>
    ''' There are eight outcomes, chosen by shortcut, web page and lock. The locked images are used
    ''' only when ForMobileApi is set. For example, a locked shortcut without a web page gives
    ''' FileShortCut for the desktop but FileShortCutLocked once ForMobileApi is True.
    ''' </summary>
    Public Overrides ReadOnly Property Image As Images
        Get
            If IsShortCut Then

                If HasWebPage Then
                    If ForMobileApi AndAlso Locked Then
                        Return Images.FileWebShortCutLocked
                    End If
                    Return Images.FileWebShortCut
                Else
                    If ForMobileApi AndAlso Locked Then
                        Return Images.FileShortCutLocked
                    End If
                    Return Images.FileShortCut
                End If
            Else
                If HasWebPage Then
                    If ForMobileApi AndAlso Locked Then
                        Return Images.FileWebLocked
                    End If
                    Return Images.FileWeb
                Else
                    If ForMobileApi AndAlso Locked Then
                        Return Images.FileLocked
                    End If
                    Return Images.File
                End If

            End If
        End Get
    End Property

    Public Overrides ReadOnly Property MobileImage As Images
        Get
            ' Setting ForMobileApi stays in effect on this instance, so later reads of Image will
            ' also return the locked variants.
            ForMobileApi = True
            Return Image
        End Get
    End Property

    Public Property RootNodeType As NodeType
    Public Const TitleMaxLength As Integer = 255

    Public Property Title As String = String.Empty


    Public Property DisplayNamePattern As String


    Public Property Number As String
    Public Property FileId As Integer

    Public Property HasShortcut As Boolean
    Public Property Status As Integer


    ''' <summary>
    ''' This uses the same lazy, cache-once pattern as FileType, keyed on Status. It loads only when
    ''' Status is positive.
    ''' </summary>
    Public ReadOnly Property FileStatus As FileStatus
        Get
            If _FileStatus Is Nothing AndAlso Status > 0 Then
                _FileStatus = FileStatus.LoadById(Provider, Status)
            End If

            Return _FileStatus
        End Get
    End Property
    Private _FileStatus As FileStatus

    ''' <summary>
    ''' For INodeWithFilePermissions, the file's id is this node's own Id, not the FileId property,
    ''' which holds ParentFileId. Setting the value through the interface changes Id.
    ''' </summary>
    Private Property INodeWithFilePermissions_FileId As Integer Implements INodeWithFilePermissions.FileId
        Get
            Return Id
        End Get
        Set(value As Integer)
            Id = value
        End Set
    End Property

    Public Property HasChildDocuments As Boolean
    Public Property HasNotes As Boolean

    Public Overrides ReadOnly Property TypeNameSingle As String
        Get
            ' ExtendedNodeType only ever returns File or FileShortCut, so one of these cases
            ' always matches. TypeNamePlural below relies on the same fact.
            Select Case ExtendedNodeType
                Case NodeType.File
                    Return Label.GetLabel("@General_File")
                Case NodeType.FileShortCut
                    Return Label.GetLabel("@{fileshortcut}f")
            End Select
        End Get
    End Property

    Public Overrides ReadOnly Property TypeNamePlural As String
        Get
            Select Case ExtendedNodeType
                Case NodeType.File
                    Return Label.GetLabel("@Diagnostics_Files")
                Case NodeType.FileShortCut
                    Return Label.GetLabel("@{fileshortcuts}f")
            End Select
        End Get
    End Property

    Public Overrides ReadOnly Property ExtendedNodeType As NodeType
        Get
            If IsShortCut Then
                Return NodeType.FileShortCut
            End If
            Return NodeType.File


        End Get
    End Property


    Public Property TypeName As String


    Public Property HasWebPage As Boolean
    Public Property IsInFavourites As Boolean = False
    Public Property LocationPath As String

    Public Property PermissionRootRecordId As Integer Implements IObjectWithPermissions.PermissionRootRecordId
    Public Property PermissionRootTableId As TableId Implements IObjectWithPermissions.PermissionRootTableId

    Public Property PermissionsDisconnected As Boolean = False Implements IObjectWithPermissions.PermissionsDisconnected
    Public Property SynchronizeSource As SynchronizeSource = SynchronizeSource.NoSyncronized

    Public ReadOnly Property IsGeneralArchive As Boolean
        Get
            ' A file counts as general archive when either its tree parent or its real parent is
            ' the FileArchive level with id 0.
            Return (Me.Parent = 0 AndAlso Me.ParentNodeType = NodeType.FileArchive) OrElse
            (Me.RealParentId = 0 AndAlso Me.RealParentType = NodeType.FileArchive)
        End Get
    End Property

    Public Property CustomIconId As Integer
    Public Property _RowArgbBackgroundColor As Integer
    ''' <summary>
    ''' This wrapper reads and writes the public _RowArgbBackgroundColor property, so both names
    ''' expose one value.
    ''' </summary>
    Public Property RowArgbBackgroundColor As Integer
        Get
            Return _RowArgbBackgroundColor
        End Get
        Set(value As Integer)
            _RowArgbBackgroundColor = value
        End Set
    End Property

    Public Property PACReferenceId As Integer
    Public Property HasAgendaFolder As Boolean
    Public Property Locked As Boolean
    Public Property PrimaryDepartment As Integer


    Public Property IsInDNWECasesFolder As Boolean
    Public Property AutomaticDiscardingState As Enums.DiscardingState = 0

    Public Property FileStatusIconId As Integer = 0
    Public Property FileTypeIconId As Integer = 0

    ''' <summary>
    ''' The value -1 marks "not yet looked up". Setting 0 before loading means that when no file
    ''' type is found the result stays 0 and the lookup is not repeated.
    ''' </summary>
    Private _DesignId As Integer = -1
    Public ReadOnly Property DesignId As Integer
        Get
            If _DesignId = -1 Then
                _DesignId = 0
                ' This loads the FileType again instead of using the cached FileType property. It
                ' also runs when FileTypeId is 0.
                Dim designFileType As FileType = FileType.LoadById(Provider, Me.FileTypeId)
                If designFileType IsNot Nothing Then
                    _DesignId = designFileType.DesignId
                End If
            End If
            Return _DesignId
        End Get
    End Property


    Private _MetaForm As Model.MetaForms.Form
    ''' <summary>
    ''' The form is loaded only for a positive DesignId, so files whose type has no design get
    ''' Nothing. When that happens the later steps of the chain also yield Nothing.
    ''' </summary>
    Private ReadOnly Property MetaForm As Model.MetaForms.Form
        Get

            If _MetaForm Is Nothing AndAlso DesignId > 0 Then
                _MetaForm = Model.MetaForms.Form.LoadById(Provider, DesignId)
            End If

            Return _MetaForm

        End Get
    End Property

    Private _TabControl As Designer.TabControl
    Private ReadOnly Property TabControl As Designer.TabControl
        Get
            ' Only forms marked IsNewDesign have their XAML parsed. Older designs leave the
            ' TabControl as Nothing, which makes IsNameFieldReadOnly False.
            If _TabControl Is Nothing AndAlso MetaForm IsNot Nothing AndAlso MetaForm.IsNewDesign Then
                _TabControl = Designer.TabControl.FromXmlString(Provider, MetaForm.Xaml)
            End If
            Return _TabControl
        End Get
    End Property


    Private _NameField As Designer.BuiltInControl
    ''' <summary>
    ''' This scans the tabs and their controls in order and keeps the first built-in control bound
    ''' to the Name field. If none is found, the field stays Nothing and the scan runs again on each
    ''' read.
    ''' </summary>
    Private ReadOnly Property NameField As Designer.BuiltInControl
        Get
            If _NameField Is Nothing AndAlso TabControl IsNot Nothing Then
                For Each tabPage As TabItem In TabControl.Items
                    For Each ctrl As XamlControl In tabPage.Controls
                        If TypeOf (ctrl) Is BuiltInControl Then
                            If CType(ctrl, BuiltInControl).BuiltInField = BuiltInField.Name Then
                                _NameField = CType(ctrl, BuiltInControl)
                                Return _NameField
                            End If
                        End If
                    Next
                Next
            End If
            Return _NameField
        End Get
    End Property

    Private _IsNameFieldReadOnly As Boolean?

    ''' <summary>
    ''' The result is computed once and cached in the nullable, and defaults to False when there is
    ''' no design or no name field. Later changes to the file type or design do not change it.
    ''' </summary>
    Public ReadOnly Property IsNameFieldReadOnly As Boolean
        Get
            If Not _IsNameFieldReadOnly.HasValue Then
                _IsNameFieldReadOnly = False
                If NameField IsNot Nothing Then
                    _IsNameFieldReadOnly = NameField.ReadOnly
                End If
            End If
            Return _IsNameFieldReadOnly.Value
        End Get
    End Property

#End Region

End Class

#End Region

End Namespace
