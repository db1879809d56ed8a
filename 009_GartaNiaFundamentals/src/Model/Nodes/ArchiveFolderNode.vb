Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Namespace Model.Nodes
''' <summary>
''' Archive folder node. It carries a document count and a folder type, and writes both as XML
''' attributes.
''' </summary>
Public Class ArchiveFolderNode
    Inherits NodeBase

    ''' <summary>
    ''' Plain backing field with no range check, so any integer, including a negative one, is stored
    ''' and written to XML.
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

    Private _FolderType As ArchiveFolder.FolderTypes

    ''' <summary>
    ''' Gets or sets the archivefolder type
    ''' </summary>
    ''' <value>A <see cref="Model.ArchiveFolder.FolderTypes">FolderTypes</see> value.</value>
    ''' <returns>A <see cref="Model.ArchiveFolder.FolderTypes">FolderTypes</see> value.</returns>
    ''' <remarks></remarks>
    Public Property FolderType() As ArchiveFolder.FolderTypes
        Get
            Return _FolderType
        End Get
        Set(value As ArchiveFolder.FolderTypes)
            _FolderType = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the node type that LoadTreeLevel also passes as both the parent type and the child
    ''' type.
    ''' </summary>
    Friend Sub New(provider As Model.Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.ArchiveFolder
    End Sub

   ''' <summary>
    ''' Creates a new instance of the <see cref="ArchiveFolderNode"/> class..
    ''' </summary>
    ''' <param name="provider">The provider to use.</param>
    ''' <returns>The newly created instance of <see cref="ArchiveFolderNode"/>.</returns>
    ''' <exception cref="ArgumentNullException">An exception is thrown, if <paramref name="provider"/> is <c>Nothing</c>.</exception>
    ''' <remarks></remarks>
    Public Overloads Shared Function Create(provider As Model.Provider) As ArchiveFolderNode
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
         Return New ArchiveFolderNode(provider)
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
        ' FolderType is written as its integer value, so the numbering of
        ' ArchiveFolder.FolderTypes must stay stable for XML readers.
        SetAttribute(element, "folderType", CInt(Me.FolderType))
        Return element
    End Function

    ''' <summary>
    ''' Gets the <see cref="Enums.Images">icon</see> for this node.
    ''' </summary>
    ''' <value>An <see cref="Enums.Images">Images</see> value.</value>
    ''' <returns>An <see cref="Enums.Images">Images</see> value.</returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Image() As Images
        Get
            ' Shares its icon with AutomaticDiscardingArchiveFolderNode, so the two folder kinds
            ' look the same in the tree.
            Return Enums.Images.ArchiveFolder
        End Get
    End Property


    ''' <summary>
    ''' Always loads the top level: parentId is 0 and ArchiveFolder is passed as both the parent
    ''' type and the child type. Callers cannot choose a parent.
    ''' </summary>
    Public Overloads Shared Function LoadTreeLevel(provider As Model.Provider) As GartaNiaObjectList(Of NodeBase)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.NodeBase.LoadTreeLevel(0, Enums.NodeType.ArchiveFolder, Enums.NodeType.ArchiveFolder, Enums.TreeType.UserTree, 0, 0, Enums.NodeType.None, False, "", -2, 0, Enums.NodeType.None, 0, True, True, False, False, "", False, False, False)
    End Function



End Class
End Namespace
