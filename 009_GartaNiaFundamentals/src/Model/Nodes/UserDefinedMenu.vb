Option Explicit On

Namespace Model.Nodes

  ''' <summary>
  ''' Represents a UserDefinedMenu object
  ''' </summary>
  Public Class UserDefinedMenu
    Inherits NodeBase

#Region "Constructor"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="provider"></param>
    Friend Sub New(ByVal provider As Provider)
      ' Friend and no shared Create is declared here, so code outside the assembly cannot build
      ' this node directly.
      MyBase.New(provider)
      'Set the NodeType
      NodeType = Enums.NodeType.UserDefinedMenu
    End Sub
#End Region

#Region "Overridden Functions/Subs"

    ''' <summary>
    ''' Returns the Image of the object
    ''' </summary>
    ''' <returns>Image</returns>
    Public Overrides ReadOnly Property Image() As Enums.Images
      Get
        Return Enums.Images.New_UserDefinedMenues
      End Get
    End Property

#End Region

#Region "TreeLevel overloads"
    ''' <summary>
    ''' Returns a collection of commands inherited from NodeBase
    ''' </summary>
    ''' <param name="provider">The provider of the object</param>
    ''' <param name="parentId">The id of the parent</param>
    ''' <param name="parentType">The nodetype of the parent object</param>
    ''' <returns>Returns all child nodes level</returns>
    Public Overloads Shared Function LoadTreeLevel(ByVal provider As Provider,
                                                   ByVal parentId As Int32,
                                                   ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
      ' Checked here because the provider is dereferenced on the next line.
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      ' Only parentId, parentType and the child node type vary. The remaining fixed arguments are
      ' the same in every menu node class and should be kept in step across them.
      Return provider.NodeBase.LoadTreeLevel(parentId,
                                             parentType,
                                             Enums.NodeType.UserDefinedMenu,
                                             Enums.TreeType.Normal, 0,
                                             0, Enums.NodeType.Unknown, False, "", -2, 0, Enums.NodeType.Unknown, 0,
                                             True, True, False, False, "", False, False, False)
    End Function
#End Region

#Region "RootLevel overloads"
    ''' <summary>
    ''' Returns the root node for a UserDefinedMenu
    ''' </summary>
    ''' <param name="provider">Current provider</param>
    ''' <returns>Returns a VirtualNode</returns>
    Public Overloads Shared Function LoadTreeRoot(provider As Provider) As VirtualNode
      ' The provider is not checked here. The label on the next line is fetched without the
      ' provider, unlike in ContactMenuNode.
      Dim aNode As New Nodes.VirtualNode(provider, Enums.VirtualNodeType.UserDefinedMenu)
      aNode.Name = Label.GetLabel("@MenuBuilder_UserDefinedMenues")
      aNode.HasChildren = True
      ' Parent holds the numeric value of VirtualNodeType.UserDefinedMenu, not an object id. The
      ' contact, document, file and global menu roots use the same value.
      aNode.Parent = Enums.VirtualNodeType.UserDefinedMenu
      Return aNode
    End Function
#End Region

  End Class
End Namespace
