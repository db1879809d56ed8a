Option Explicit On

Namespace Model.Nodes

  ''' <summary>
  ''' Represents a DocumentMenuNode object
  ''' </summary>
  Public Class DocumentMenuNode
    Inherits NodeBase

#Region "Constructor"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="provider"></param>
    Friend Sub New(ByVal provider As Provider)
      ' Friend constructor. Outside the assembly, instances come from Create, which rejects a
      ' missing provider.
      MyBase.New(provider)
      'Set the NodeType
      NodeType = Enums.NodeType.DocumentMenuNode
    End Sub

#End Region

#Region "Shared Functions"
    ''' <summary>
    ''' Creates a new Instance of DocumentMenuNode
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <returns>New Instance of DocumentMenuNode Class</returns>
    Public Overloads Shared Function Create(ByVal provider As Provider) As DocumentMenuNode
      ' A missing provider fails here instead of at the node's first use of it.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      Else
        Return New DocumentMenuNode(provider)
      End If
    End Function
#End Region

#Region "Overridden Functions/Subs"

    ''' <summary>
    ''' Returns the Image of the object
    ''' </summary>
    ''' <returns>Image</returns>
    Public Overrides ReadOnly Property Image() As Enums.Images
      Get
        Return Enums.Images.GroupAdd
      End Get
    End Property

#End Region

#Region "TreeLevel overloads"

    ''' <summary>
    ''' Returns a collection of DocumentMenuNode
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <param name="parentId">Id of parentnode</param>
    ''' <param name="parentType">Type of parentnode</param>
    ''' <returns>Returns a collection of NodeBase</returns>
    Public Overloads Shared Function LoadTreeLevel(ByVal provider As Provider,
                                                   ByVal parentId As Int32,
                                                   ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
      ' Checked because provider.NodeBase is used on the next statement.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Only the child node type, DocumentMenuNode, differs from the other menu classes. Keep the
      ' fixed arguments in step with theirs.
      Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.DocumentMenuNode, Enums.TreeType.Normal,
                                             0, 0, Enums.NodeType.Unknown, False, "", -2, 0, Enums.NodeType.Unknown, 0,
                                             True, True, False, False, "", False, False, False)
    End Function

#End Region

#Region "RootLevel overloads"
    ''' <summary>
    ''' Returns the virtualnode for DocumentMenuNode
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <returns>Returns a VirtualNode</returns>
    Public Overloads Shared Function LoadTreeRoot(provider As Provider) As VirtualNode
      ' The provider is not checked here.
      Dim aNode As New VirtualNode(provider, Enums.VirtualNodeType.DocumentMenu)
      ' The label is fetched without the provider, unlike ContactMenuNode's root.
      aNode.Name = Label.GetLabel("@Documentmenu_Documentmenu")
      aNode.HasChildren = True
      ' Parent is the UserDefinedMenu type value, so this root groups with the other menu roots
      ' and does not point at an object id.
      aNode.Parent = Enums.VirtualNodeType.UserDefinedMenu
      Return aNode
    End Function
#End Region

  End Class
End Namespace
