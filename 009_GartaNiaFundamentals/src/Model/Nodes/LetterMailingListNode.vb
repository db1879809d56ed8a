Imports System.Xml
Namespace Model.Nodes
''' <summary>
''' Letter mailing list node. IsShared drives both its icon and its isShared XML attribute.
''' </summary>
Public Class LetterMailingListNode
    Inherits NodeBase

#Region "Constuctors"


    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.LetterMailingList
    End Sub

    ''' <summary>
    '''     Create a new lettermailing list
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>The new created lettermailing list</returns>
    Public Shared Function Create(ByVal provider As Provider) As LetterMailingListNode
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New LetterMailingListNode(provider)
    End Function

#End Region

#Region "Properties"

    Private _IsShared As Boolean

    Public Property IsShared() As Boolean
        Get
            Return Me._IsShared
        End Get
        Set(value As Boolean)
            Me._IsShared = value
        End Set
    End Property

#End Region

#Region "NodeBase"

    Public Overrides ReadOnly Property Image() As Enums.Images
        Get
            ' A shared list shows the share folder icon instead of the mailing list icon.
            If Me.IsShared Then Return Enums.Images.ShareFolder
            Return Enums.Images.LetterMailingList
        End Get
    End Property

#End Region

#Region "TreeLevel"
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim result = MyBase.ToXml(parentElement)

        SetAttribute(result, "isShared", IsShared)


        Return result
    End Function

    ''' <summary>
    '''     Load all lettermailing list child nodes
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <param name="parentId">The id of the parent lettermailing list</param>
    ''' <param name="parentType">The type of the parent lettermailing list</param>
    ''' <returns>A GartaNiaObjectList containing all lettermailing list nodes</returns>
    Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' As in the entry node, parentType is also passed as the child type, so the caller's
        ' parent type decides which nodes come back.
        Return provider.NodeBase.LoadTreeLevel(parentId, parentType, parentType, Enums.TreeType.Standard, 0, 0, Enums.NodeType.None, False, "", -2, 0, Enums.NodeType.None, 0, True, True, False, False, "", False, False, False)
    End Function

#End Region

#Region "VirtualNode"

    ''' <summary>
    '''     Load the root item (virtual node) for the lettermailing list treelevel
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>A new VirtualNode object</returns>
    Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
        Dim root As New VirtualNode(provider, Enums.VirtualNodeType.LetterMailingListRootNode)

        ' This is the only root label in these files looked up with the provider; the others pass
        ' the key alone.
        root.Name = Label.GetLabel("@general_lettermailing", provider)
        root.HasChildren = True
        ' Shares parent 58 with the local, AD, Entra ID and contact group roots.
        root.Parent = 58

        Return root
    End Function

#End Region
End Class
End Namespace
