' The row type of the client's explorers, written from its callers in this part.
Imports System.Reflection
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace UserInterface.OU

    ''' <summary>
    ''' One row of an explorer: a snapshot of a hierarchy item, node, document or file, taken when
    ''' the explorer lists it. The document and the tree nodes behind the row load on demand.
    ''' </summary>
    Partial Public Class OUItem

#Region "Data"
        Public Property Type As NodeType
        Public Property Id As Integer
        Public Property ParentType As NodeType
        Public Property ParentId As Integer
        Public Property ItemName As String
        Public Property Title As String = String.Empty
        Public Property Number As String
        Public Property Description As String
        Public Property Summary As String
        Public Property TypeId As Integer
        Public Property TypeName As String
        Public Property TableId As TableId
        Public Property Extension As String = String.Empty
        Public Property ReadOnlyExtension As Boolean
        Public Property DocumentType As Global.GartaNia.Fundamentals.Enums.DocumentType
        Public Property MajorVersion As Integer
        Public Property MinorVersion As Integer
        Public Property FileId As Integer
        Public Property FileFileId As Integer
        Public Property FileSize As Long
        Public Property FileStatusId As Integer
        Public Property StatusId As Integer
        Public Property FolderType As Global.GartaNia.Fundamentals.Model.FileFolder.FolderTypes = Global.GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Regular
        Public Property PACReferenceId As Integer
        Public Property AgendaItemId As Integer
        Public Property FamilyAgendaItemId As Integer
        Public Property Locked As Boolean
        Public Property ParentFileIsLocked As Boolean
        Public Property Deleted As Boolean
        Public Property DeletedById As Integer
        Public Property Discarded As Boolean
        Public Property InDiscardingRecycleBin As Boolean
        Public Property CreatedById As Integer
        Public Property Created_LocalTime As Date
        Public Property LastEdited_LocalTime As Date
        Public Property CheckedOutTo As Global.GartaNia.Fundamentals.Model.Users.UserInformation
        Public Property CheckedOutToId As Integer
        ''' <summary>The user who has the document checked out: CheckedOutToId under the name the ribbon's checks read.</summary>
        Public ReadOnly Property CheckedOutToUserId As Integer
            Get
                Return CheckedOutToId
            End Get
        End Property
        Public Property CheckOutDate As Date = Date.MinValue
        Public Property CheckOutDate_LocalTime As Date
        Public Property DateTaken As Date?
        Public Property IsShortCut As Boolean
        Public Property HasShortcut As Boolean
        Public Property IsLinkedDocument As Boolean
        Public Property IsNativeDocument As Boolean
        Public Property IsTemplateReference As Boolean
        Public Property IsBlankTemplate As Boolean
        Public Property IsAgendaTemplate As Boolean
        Public Property IsNotJournalizedDailyMailDocument As Boolean
        Public Property IsDailyMail As Boolean
        Public Property IsGeneralArchive As Boolean
        Public Property IsLetterMergeSource As Boolean
        Public Property IsLetterMergeSourceShortcut As Boolean
        Public Property IsLetterMergeDocument As Boolean
        Public Property IsUsedAsLetterMergeSource As Boolean
        Public Property UseAsSource As Boolean
        Public Property IsInProcessSigning As Boolean
        Public Property CertifiedBySigning As SigningEnums.SigningType = SigningEnums.SigningType.NotDefined
        Public Property SigningRoleTypeId As Integer
        Public Property SkipSigningMarkerEditor As Boolean
        Public Property SkipRequestSigningForm As Boolean
        Public Property EnvelopesSubStatusesBitSum As Integer
        Public Property IsPublishedOnExternalSite As Boolean
        Public Property IsOffline As Boolean
        Public Property OfflineState As OfflineState
        Public Property OneDriveId As String
        Public Property ETag As String
        Public Property IsInFavourites As Boolean
        Public Property HasAgendaFolder As Boolean
        Public Property IsOwnAgendaItem As Boolean
        Public Property IsEditableAdHocAgendaItem As Boolean
        Public Property HasWebPage As Boolean
        Public Property HasAttachments As Boolean
        Public Property HasAttachment As Boolean
        Public Property AttachmentsNumber As Integer
        Public Property SynchronizeSource As Integer
        Public Property ResponsibleUserName As String = ""
        Public Property LinkType As LinkType = LinkType.FolderPath
        Public Property Link As String
        Public Property DisplayNamePattern As String = String.Empty
        Public Property Image As Global.GartaNia.Fundamentals.Enums.Images
        Public Property CanConvertToPdf As Boolean
        Public Property NeedShowVersionsForPACFile As Boolean = True
#End Region

#Region "Source"
        ''' <summary>
        ''' The hierarchy item or node that the row was made from, if any.
        ''' </summary>
        Private _SourceItem As Global.GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem
        Private _SourceNode As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
        Private _Document As Global.GartaNia.Fundamentals.Model.Document
        Private _AgendaItem As Global.GartaNia.Fundamentals.Model.Agenda.AgendaItem

        Private Shared ReadOnly Property Provider As Global.GartaNia.Fundamentals.Model.Provider
            Get
                Return Common.MyApplication.Provider
            End Get
        End Property
#End Region

#Region "Derived"
        ''' <summary>
        ''' A document of an agenda item: agenda rules decide what may be done with it.
        ''' </summary>
        Public ReadOnly Property IsItemWithAgendaPermissions As Boolean
            Get
                Return AgendaItemId > 0
            End Get
        End Property

        Public Function LockedOrParentFileLocked() As Boolean
            Return Locked OrElse ParentFileIsLocked
        End Function

        ''' <summary>
        ''' The agenda item of the row, loaded the first time it is asked for (or set by a caller that has it).
        ''' </summary>
        Public Property AgendaItem As Global.GartaNia.Fundamentals.Model.Agenda.AgendaItem
            Get
                If _AgendaItem Is Nothing AndAlso AgendaItemId > 0 Then
                    _AgendaItem = Global.GartaNia.Fundamentals.Model.Agenda.AgendaItem.LoadById(Provider, AgendaItemId)
                End If
                Return _AgendaItem
            End Get
            Set(value As Global.GartaNia.Fundamentals.Model.Agenda.AgendaItem)
                _AgendaItem = value
            End Set
        End Property

        ''' <summary>
        ''' The document of a document row, loaded once.
        ''' </summary>
        Public Function GetDocument() As Global.GartaNia.Fundamentals.Model.Document
            If _Document Is Nothing AndAlso Id > 0 Then
                _Document = Global.GartaNia.Fundamentals.Model.Document.LoadById(Provider, Id)
            End If
            Return _Document
        End Function

        Public Function GetDocumentNode() As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
            Dim document As Global.GartaNia.Fundamentals.Model.Document = GetDocument()
            Return If(document Is Nothing, Nothing, Global.GartaNia.Fundamentals.Model.Nodes.Document.Create(document))
        End Function

        Public Function GetFileNode() As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
            Dim file As Global.GartaNia.Fundamentals.Model.File = Global.GartaNia.Fundamentals.Model.File.LoadById(Provider, Id)
            Return If(file Is Nothing, Nothing, Global.GartaNia.Fundamentals.Model.Nodes.File.Create(file))
        End Function

        Public Function GetFileFolderNode() As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
            Dim fileFolder As Global.GartaNia.Fundamentals.Model.FileFolder = Global.GartaNia.Fundamentals.Model.FileFolder.LoadById(Provider, Id)
            Return If(fileFolder Is Nothing, Nothing, Global.GartaNia.Fundamentals.Model.Nodes.FileFolder.Create(fileFolder))
        End Function

        ''' <summary>
        ''' The tree node of the row: the node it was made from, else the node its source item gives,
        ''' else the node loaded for its type.
        ''' </summary>
        Public Function ToNodeBase() As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
            If _SourceNode IsNot Nothing Then Return _SourceNode
            If _SourceItem IsNot Nothing Then
                Dim node As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = _SourceItem.ToNodeBase()
                If node IsNot Nothing Then Return node
            End If
            Select Case Type
                Case NodeType.Document
                    Return GetDocumentNode()
                Case NodeType.File, NodeType.FileLight, NodeType.WingateJobRun
                    Return GetFileNode()
                Case NodeType.FileFolder
                    Return GetFileFolderNode()
            End Select
            Return Nothing
        End Function
#End Region

#Region "Conversion"
        ''' <summary>
        ''' Copies each readable property of source into the property of the same name and type.
        ''' </summary>
        Private Shared Sub CopyMatchingProperties(source As Object, target As OUItem)
            For Each targetProperty As PropertyInfo In GetType(OUItem).GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If Not targetProperty.CanWrite Then Continue For
                ' The first of the name is the most derived one (a Shadows property, as the document's, hides its base's).
                Dim sourceProperty As PropertyInfo = source.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance).FirstOrDefault(Function(p) p.Name = targetProperty.Name)
                If sourceProperty Is Nothing OrElse Not sourceProperty.CanRead OrElse sourceProperty.GetIndexParameters().Length > 0 Then Continue For
                If Not targetProperty.PropertyType.IsAssignableFrom(sourceProperty.PropertyType) Then Continue For
                targetProperty.SetValue(target, sourceProperty.GetValue(source))
            Next
        End Sub

        Public Shared Function ConvertHierarchyItemToOUItem(item As Global.GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem, resolution As Object, explorerType As Object, tag As Object) As OUItem
            If item Is Nothing Then Return Nothing
            Dim result As New OUItem()
            CopyMatchingProperties(item, result)
            result.ItemName = item.DisplayName
            ' The creator, whom the item names CreatedBy_Id.
            If TypeOf item Is Global.GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationItem Then result.CreatedById = DirectCast(item, Global.GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationItem).CreatedBy_Id
            result._SourceItem = item
            Return result
        End Function

        Public Shared Function ConvertItemToOUItem(item As Global.GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem, resolution As Object, explorerType As Object, tag As Object) As OUItem
            Return ConvertHierarchyItemToOUItem(item, resolution, explorerType, tag)
        End Function

        Public Shared Function ConvertNodeToOUItem(node As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase, Optional resolution As ImageResolution = ImageResolution.size16px) As OUItem
            If node Is Nothing Then Return Nothing
            Dim result As New OUItem()
            CopyMatchingProperties(node, result)
            result.Type = node.NodeType
            result.ParentId = node.Parent
            result.ParentType = node.ParentNodeType
            result.ItemName = node.Name
            result._SourceNode = node
            Return result
        End Function

        ''' <summary>
        ''' A document row; a shortcutId above 0 makes it the row of that shortcut.
        ''' </summary>
        Public Shared Function ConvertDocumentToOUItem(document As Global.GartaNia.Fundamentals.Model.Document, shortcutId As Integer) As OUItem
            If document Is Nothing Then Return Nothing
            Dim result As New OUItem()
            CopyMatchingProperties(document, result)
            result.Type = NodeType.Document
            result.ItemName = document.Title
            result.IsShortCut = shortcutId > 0
            result._Document = document
            Return result
        End Function

        ''' <summary>
        ''' A file row; a shortcutId above 0 makes it the row of that shortcut.
        ''' </summary>
        Public Shared Function ConvertFileToOUItem(file As Global.GartaNia.Fundamentals.Model.File, shortcutId As Integer) As OUItem
            If file Is Nothing Then Return Nothing
            Dim result As New OUItem()
            CopyMatchingProperties(file, result)
            result.Type = NodeType.File
            result.ItemName = file.Title
            result.IsShortCut = shortcutId > 0
            result._SourceNode = Global.GartaNia.Fundamentals.Model.Nodes.File.Create(file)
            Return result
        End Function

        ''' <summary>
        ''' The row that stands for several selected rows: their common type and parent, locked if
        ''' any of them is locked.
        ''' </summary>
        Public Shared Function SelectedItemsGetAverageOUItem(items As IEnumerable(Of OUItem)) As OUItem
            If items Is Nothing OrElse Not items.Any() Then Return Nothing
            Dim first As OUItem = items.First()
            Dim result As New OUItem()
            result.Type = If(items.All(Function(i) i.Type = first.Type), first.Type, NodeType.Unknown)
            result.ParentType = If(items.All(Function(i) i.ParentType = first.ParentType), first.ParentType, NodeType.Unknown)
            result.ParentId = If(items.All(Function(i) i.ParentId = first.ParentId), first.ParentId, 0)
            result.Locked = items.Any(Function(i) i.Locked)
            result.ParentFileIsLocked = items.Any(Function(i) i.ParentFileIsLocked)
            result.IsShortCut = items.All(Function(i) i.IsShortCut)
            Return result
        End Function

        Public Shared Function Debug_GetInfo(item As OUItem) As String
            If item Is Nothing Then Return String.Empty
            Return String.Format("OUItem Id={0} Type={1} ParentId={2} ParentType={3} Name={4}", item.Id, item.Type, item.ParentId, item.ParentType, item.ItemName)
        End Function
#End Region

    End Class

End Namespace
