' Represents a favourites folder in the tree, with an owner id and name, a shared flag and a
' child-documents flag. It implements the permissions interface through three auto-properties for
' root record, root table and disconnection. Its table id reads back as FavouriteFolder, and ToXml
' writes that value alongside the other four fields after the base attributes. Create validates
' the provider, LoadTreeLevel fetches entries under a given parent, and LoadTreeRoot builds the
' localized favourites virtual node.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class FavouriteFolderNode
        Inherits NodeBase
        Implements Interfaces.IObjectWithPermissions

#Region " Constructor "
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = Enums.NodeType.FavouriteFolder
        End Sub
#End Region

#Region " TableId "
        Private _TableId As Enums.TableId = Enums.TableId.FavouriteFolder
        ''' <summary>
        ''' Shadows hides the base TableId by name. Code holding the node as NodeBase reads the base
        ''' member, while code holding a FavouriteFolderNode reads this one. The getter returns the
        ''' FavouriteFolder constant, which is also the field's initial value.
        ''' </summary>
        Public Shadows Property TableId() As Enums.TableId
            Get
                Return Enums.TableId.FavouriteFolder
            End Get
            Set(ByVal Value As Enums.TableId)
                _TableId = Value
            End Set
        End Property

#End Region

#Region " HasChildDocuments "
        Private _HasChildDocuments As Boolean
        ''' <summary>
        ''' A stored flag, serialized as hasChildDocuments. This class does not derive it from
        ''' loaded children.
        ''' </summary>
        Public Property HasChildDocuments() As Boolean
            Get
                Return _HasChildDocuments
            End Get
            Set(ByVal Value As Boolean)
                _HasChildDocuments = Value
            End Set
        End Property

#End Region

#Region " UserId "
        Private _UserId As Integer
        ''' <summary>
        ''' The owner id and name are stored separately, and setting one does not fill in the other.
        ''' </summary>
        Public Property UserId() As Integer
            Get
                Return _UserId
            End Get
            Set(ByVal Value As Integer)
                _UserId = Value
            End Set
        End Property

#End Region

#Region " UserName "
        Private _UserName As String
        Public Property UserName() As String
            Get
                Return _UserName
            End Get
            Set(ByVal Value As String)
                _UserName = Value
            End Set
        End Property

#End Region

#Region " IsShared "
        Private _IsShared As Boolean
        ''' <summary>
        ''' A plain flag, serialized as isShared. Like UserId and UserName, it is set by the caller
        ''' and only written out by ToXml.
        ''' </summary>
        Public Property IsShared() As Boolean
            Get
                Return _IsShared
            End Get
            Set(ByVal Value As Boolean)
                _IsShared = Value
            End Set
        End Property

#End Region

#Region " Properties "

        ''' <summary>
        ''' Both type names are localized favourite-folder labels, looked up on each read.
        ''' </summary>
        Public Overrides ReadOnly Property TypeNameSingle() As String
            Get
                Return Label.GetLabel("@General_FavouriteFolder")
            End Get
        End Property

        Public Overrides ReadOnly Property TypeNamePlural() As String
            Get
                Return Label.GetLabel("@General_FavouriteFolders")
            End Get
        End Property

#End Region

#Region " DataAccess "
        Public Overloads Shared Function Create(ByVal provider As Provider) As FavouriteFolderNode
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New FavouriteFolderNode(provider)
        End Function

        ''' <summary>
        ''' Always the FavouriteFolder icon, whatever the shared or child flags hold.
        ''' </summary>
        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                Return Enums.Images.FavouriteFolder
            End Get
        End Property

#End Region

#Region " functions / Subs "

#Region " LoadTreeLevel "
        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' The node type passed is Favourite, not FavouriteFolder. The loader is asked for
            ' favourite entries under the given parent, with the fixed default arguments.
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.Favourite, Enums.TreeType.Undefined, 0, 0, Enums.NodeType.Undefined, False, "", -2, 0, Enums.NodeType.Undefined, 0, True, True, False, False, "", False, False, False)
        End Function
#End Region

#Region " LoadTreeRoot "
        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.Favourites)
            ' Uses the single-argument label lookup, without the provider.
            node.Name = Label.GetLabel("@general_favourites")
            node.HasChildren = True
            ' The root gives Favourites as both its own virtual type and its parent.
            node.Parent = Enums.VirtualNodeType.Favourites
            Return node
        End Function
#End Region

#Region " ToXml "
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            ' Reads through the shadowing property, so this attribute is always written as
            ' FavouriteFolder.
            SetAttribute(element, "tableId", Me.TableId)
            SetAttribute(element, "hasChildDocuments", Me.HasChildDocuments)
            SetAttribute(element, "userId", Me.UserId)
            SetAttribute(element, "userName", Me.UserName)
            SetAttribute(element, "isShared", Me.IsShared)
            Return element
        End Function
#End Region

#End Region

#Region " Permissions "

#Region " PermissionRootRecordId "
        ''' <summary>
        ''' The three permission members are auto-properties. They store whatever is assigned, start
        ''' at zero, the enum's zero value and False, and are not included in ToXml.
        ''' </summary>
        Public Property PermissionRootRecordId As Integer Implements Interfaces.IObjectWithPermissions.PermissionRootRecordId
#End Region

#Region " PermissionRootTableId "
        Public Property PermissionRootTableId As Enums.TableId Implements Interfaces.IObjectWithPermissions.PermissionRootTableId
#End Region

#Region " PermissionsDisconnected "
        Public Property PermissionsDisconnected As Boolean Implements Interfaces.IObjectWithPermissions.PermissionsDisconnected
#End Region
#End Region

    End Class
End Namespace
