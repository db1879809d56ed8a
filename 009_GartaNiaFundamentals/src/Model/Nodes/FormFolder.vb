' Models a form folder as a tree node. A node is built either empty from a provider or by copying
' fields from a WFForm.FormFolder, and ConvertToFormFolder maps it back the other way. ToXml first
' lets the base class build the element and then adds the file, lock and permission attributes to
' it. The file and permission properties also satisfy two interfaces, so this node can be handled
' as an object with permissions.
Imports System.Xml
Namespace Model.Nodes
Public Class FormFolder
    Inherits NodeBase
    Implements Interfaces.IObjectWithPermissions
    Implements GartaNia.Fundamentals.Interfaces.INodeWithFilePermissions

#Region "Constuctors"


    ''' <summary>
    ''' NodeType is fixed here, so every instance is typed as a form folder whichever Create
    ''' overload built it. The constructor is Friend, so outside code has to go through Create.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.FormFolder
    End Sub

    ''' <summary>
    '''     Create a new formfolder
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>The new created formfolder</returns>
    Public Shared Function Create(ByVal provider As Provider) As FormFolder
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New FormFolder(provider)
    End Function

    ''' <summary>
    '''     Create a new formfolder with issue sharing settings
    ''' </summary>
    ''' <param name="formFolder">The forf format folder</param>
    ''' <returns>The new created formfolder</returns>
    Public Shared Function Create(ByVal formFolder As WFForm.FormFolder) As FormFolder
        ' Both the argument and its Provider must be set, because that provider is handed to the
        ' new node's constructor.
        If formFolder Is Nothing Then Throw New ArgumentNullException("formFolder")
        If formFolder.Provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' HasChildren is set to True for every folder built this way, without looking at its
        ' contents. FileStatusId, ParentFileIsLocked and the permission properties are not copied
        ' and keep their default values.
        Return New FormFolder(formFolder.Provider) With {
            .Name = formFolder.Name,
            .Id = formFolder.FormFolderId,
            .ParentNodeType = formFolder.ParentType,
            .FileId = formFolder.FileId,
            .Description = formFolder.Description,
            .HasChildren = True
        }
    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' Copied from the source folder in Create and written out as the "FileID" attribute in ToXml.
    ''' </summary>
    Public Property FileId() As Integer Implements GartaNia.Fundamentals.Interfaces.INodeWithFilePermissions.FileId

    ''' <summary>
    ''' The file status assigned to this folder.
    ''' </summary>
    Public Property FileStatusId As Integer

    ''' <summary>
    ''' Flag if the parent file is locked or not.
    ''' </summary>
    Public Property ParentFileIsLocked As Boolean = False


    ''' <summary>
    ''' These three are plain auto-properties with no logic of their own. ToXml serializes them, but
    ''' neither Create overload fills them.
    ''' </summary>
    Public Property PermissionRootRecordId As Integer Implements GartaNia.Fundamentals.Interfaces.IObjectWithPermissions.PermissionRootRecordId
    Public Property PermissionRootTableId As Enums.TableId Implements GartaNia.Fundamentals.Interfaces.IObjectWithPermissions.PermissionRootTableId
    Public Property PermissionsDisconnected As Boolean Implements GartaNia.Fundamentals.Interfaces.IObjectWithPermissions.PermissionsDisconnected

    ''' <summary>
    ''' Serializes the object to XML
    ''' </summary>
    ''' <param name="parentElement">The parent XML element</param>
    ''' <returns>The new XML element with all node information</returns>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        ' The base call has to run first, because every attribute below is added to the element it
        ' returns.
        Dim result = MyBase.ToXml(parentElement)

        ' The attribute name "FileID" is capitalised, unlike the other camel-case names here, and
        ' XML readers must match it exactly.
        SetAttribute(result, "FileID", FileId)
        SetAttribute(result, "fileStatusId", FileStatusId)
        SetAttribute(result, "parentFileIsLocked", ParentFileIsLocked)
        SetAttribute(result, "permissionRootRecordId", Me.PermissionRootRecordId)
        SetAttribute(result, "permissionRootTableId", Me.PermissionRootTableId)
        SetAttribute(result, "permissionsDisconnected", Me.PermissionsDisconnected)

        Return result
    End Function

#End Region

#Region "NodeBase"

    Public Overrides ReadOnly Property Image() As Enums.Images
        Get
            Return Enums.Images.FormFolder
        End Get
    End Property

    Public Overrides ReadOnly Property TypeNameSingle() As String
        Get
            Return Label.GetLabel("@General_FormFolder")
        End Get
    End Property

    Public Overrides ReadOnly Property TypeNamePlural() As String
        Get
            Return Label.GetLabel("@OuTree_FormFolders")
        End Get
    End Property

#End Region

#Region "WF Form"
    Public Function ConvertToFormFolder() As WFForm.FormFolder
        ' The Provider is required because the WFForm.FormFolder constructor takes it.
        If Provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' Only the id and the lock flag are set in this initializer. Name, FileId and Description
        ' are not copied back.
        Return New WFForm.FormFolder(Provider) With {
            .FormFolderId = Id,
            .ParentFileIsLocked = ParentFileIsLocked
        }
    End Function

#End Region
End Class
End Namespace
