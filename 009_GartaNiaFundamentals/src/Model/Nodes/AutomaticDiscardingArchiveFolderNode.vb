Imports System.Xml

Namespace Model.Nodes
''' <summary>
''' Archive folder node for automatic discarding. It also carries a file count and uses its own
''' FolderTypes enum.
''' </summary>
Public Class AutomaticDiscardingArchiveFolderNode
    Inherits NodeBase

    ''' <summary>
    ''' Plain backing field with no range check. The value is written to XML unchanged.
    ''' </summary>
    Private _DocumentCount As Integer

    ''' <summary>
    ''' Gets or sets the number of documents that are used by this node.
    ''' </summary>
    ''' <value>An Integer value.</value>
    ''' <returns>An Integer value.</returns>
    ''' <remarks></remarks>
    Public Property DocumentCount() As Integer
        Get
            Return Me._DocumentCount
        End Get
        Set(value As Integer)
            Me._DocumentCount = value
        End Set
    End Property

    ''' <summary>
    ''' Counts files separately from documents. Both counts are written as separate attributes.
    ''' </summary>
    Private _FileCount As Integer


    Public Property FileCount() As Integer
        Get
            Return Me._FileCount
        End Get
        Set(value As Integer)
            Me._FileCount = value
        End Set
    End Property


    ''' <summary>
    ''' Uses AutomaticDiscardingArchiveFolder.FolderTypes, not ArchiveFolder.FolderTypes. The
    ''' integers written to XML follow this enum's numbering.
    ''' </summary>
    Private _FolderType As AutomaticDiscardingArchiveFolder.FolderTypes
    Public Property FolderType() As AutomaticDiscardingArchiveFolder.FolderTypes
        Get
            Return _FolderType
        End Get
        Set(value As AutomaticDiscardingArchiveFolder.FolderTypes)
            _FolderType = value
        End Set
    End Property

    Friend Sub New(provider As Model.Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.AutomaticDiscardingArchiveFolder
    End Sub

   ''' <summary>
    ''' Creates a new instance of the <see cref="AutomaticDiscardingArchiveFolderNode"/> class..
    ''' </summary>
    ''' <param name="provider">The provider to use.</param>
    ''' <returns>The newly created instance of <see cref="AutomaticDiscardingArchiveFolderNode"/>.</returns>
    ''' <exception cref="ArgumentNullException">An exception is thrown, if <paramref name="provider"/> is <c>Nothing</c>.</exception>
    ''' <remarks></remarks>
    Public Overloads Shared Function Create(provider As Model.Provider) As AutomaticDiscardingArchiveFolderNode
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
         Return New AutomaticDiscardingArchiveFolderNode(provider)
    End Function

    ''' <summary>
    ''' Generates an XML-Element that contains the @ElementName and the current property-values as attributes.
    ''' </summary>
    ''' <param name="parentElement">The parent.</param>
    ''' <returns>An XmlElement</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element = MyBase.ToXml(parentElement)
        SetAttribute(element, "documentCount", Me.DocumentCount)
         SetAttribute(element, "fileCount", Me.FileCount)
         ' FolderType is written as its integer value, so the enum numbering must stay stable for
         ' XML readers.
         SetAttribute(element, "folderType", CInt(Me.FolderType))
        Return element
    End Function

    ''' <summary>
    ''' Gets the <see cref="Enums.Images">icon</see> for this node.
    ''' </summary>
    ''' <value>An <see cref="Enums.Images">Images</see> value.</value>
    ''' <returns>An <see cref="Enums.Images">Images</see> value.</returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Image() As Enums.Images
        Get
            ' Same icon as ArchiveFolderNode.
            Return Enums.Images.ArchiveFolder
        End Get
    End Property


    ''' <summary>
    ''' Always loads the top level: parentId is 0 and this node type is passed as both the parent
    ''' type and the child type.
    ''' </summary>
    Public Overloads Shared Function LoadTreeLevel(provider As Model.Provider) As GartaNiaObjectList(Of NodeBase)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.NodeBase.LoadTreeLevel(0, Enums.NodeType.AutomaticDiscardingArchiveFolder, Enums.NodeType.AutomaticDiscardingArchiveFolder, Enums.TreeType.UserTree, 0, 0, Enums.NodeType.None, False, "", -2, 0, Enums.NodeType.None, 0, True, True, False, False, "", False, False, False)
    End Function



End Class
End Namespace
