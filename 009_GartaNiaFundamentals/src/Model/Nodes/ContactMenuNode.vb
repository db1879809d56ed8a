Option Explicit On

Namespace Model.Nodes

  ''' <summary>
  ''' Represents a ContactMenuNode object
  ''' </summary>
  Public Class ContactMenuNode
    Inherits NodeBase

#Region "Constructor"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="provider"></param>
    Friend Sub New(ByVal provider As Provider)
      ' Friend constructor. Outside the assembly, Create is the way to get an instance, and it
      ' requires a provider.
      MyBase.New(provider)
      'Set the NodeType
      NodeType = Enums.NodeType.ContactMenuNode
    End Sub

#End Region

#Region "Shared Functions"
    ''' <summary>
    ''' Creates a new Instance of ContactMenuNode
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <returns>New Instance of ContactMenuNode Class</returns>
    Public Overloads Shared Function Create(ByVal provider As Provider) As ContactMenuNode
      ' A missing provider fails here rather than later, when the node first uses it.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      Else
        Return New ContactMenuNode(provider)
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
    ''' Returns a collection of ContactMenuNode
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <param name="parentId">Id of parentnode</param>
    ''' <param name="parentType">Type of parentnode</param>
    ''' <returns>Returns a collection of NodeBase</returns>
    Public Overloads Shared Function LoadTreeLevel(ByVal provider As Provider,
                                                   ByVal parentId As Int32,
                                                   ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
      ' Checked before provider.NodeBase is dereferenced below.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' The child node type passed is ContactMenuNode. All other arguments match the other menu
      ' classes, including the fixed -2, and should be changed together with them.
      Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.ContactMenuNode, Enums.TreeType.Normal,
                                             0, 0, Enums.NodeType.Unknown, False, "", -2, 0, Enums.NodeType.Unknown, 0,
                                             True, True, False, False, "", False, False, False)
    End Function

#End Region

#Region "RootLevel overloads"
    ''' <summary>
    ''' Returns the virtualnode for ContactMenuNode
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <returns>Returns a VirtualNode</returns>
    Public Overloads Shared Function LoadTreeRoot(provider As Provider) As VirtualNode
      ' The provider is not checked here. Unlike the document, file and global menu roots, the
      ' label is looked up with the provider.
      Dim aNode As New VirtualNode(provider, Enums.VirtualNodeType.ContactMenu) With {
        .Name = Label.GetLabel("@Contactmenu_Contactmenu", provider),
        .HasChildren = True,
        .Parent = Enums.VirtualNodeType.UserDefinedMenu
      }
      Return aNode
    End Function
#End Region

  End Class
End Namespace
