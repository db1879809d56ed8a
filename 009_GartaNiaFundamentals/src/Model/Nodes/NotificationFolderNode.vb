' Models a notification folder as a tree node that carries counts, a folder type and an overdue
' flag. FolderType chooses the icon returned by Image, and the OverDue setter switches colour
' overriding on or off. ToXml writes all four values as attributes on top of the base element.
' LoadTreeLevel always requests the same fixed level of notification folders, and LoadTreeRoot
' supplies the virtual Tasks node above them.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.SharedMethods
Imports System.Linq
Imports System.Runtime.InteropServices.ComTypes
Imports System.Xml

Namespace Model.Nodes
    Public Class NotificationFolderNode
        Inherits NodeBase

        ''' <summary>
        ''' Still written by ToXml as the notificationCount attribute, even though it is marked
        ''' obsolete.
        ''' </summary>
        <Obsolete("This property is obsolete")>
        Public Property NotificationCount As Integer

        Public Property NotificationCountOfActive As Integer
        Public Property FolderType As NotificationFolder.FolderTypes
        ''' <summary>
        ''' Setting True also turns on the colour override and paints the node red. Setting False
        ''' only turns the override off and leaves Color as it was, so a later True applies red
        ''' again.
        ''' </summary>
        Public Property OverDue As Boolean
            Get
                Return mOverDue
            End Get
            Set
                mOverDue = Value
                Me.IsOverrideColor = Value
                If Value Then
                    Me.Color = Drawing.Color.Red
                End If
            End Set
        End Property

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.NotificationFolder
        End Sub
        Public Shared Function Create(ByVal provider As Provider) As NotificationFolderNode
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return New NotificationFolderNode(provider)
        End Function

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim ToReturn As XmlElement = MyBase.ToXml(parentElement)
            MyBase.SetAttribute(ToReturn, "notificationCount", NotificationCount)
            ' The enum is written as its integer value, so anything reading the XML must map the
            ' number back to FolderTypes.
            MyBase.SetAttribute(ToReturn, "folderType", CInt(FolderType))
            MyBase.SetAttribute(ToReturn, "overDue", OverDue)
            MyBase.SetAttribute(ToReturn, "notificationCountOfActive", NotificationCountOfActive)
            Return ToReturn
        End Function

        Public Overrides ReadOnly Property Image() As GartaNia.Fundamentals.Enums.Images
            Get
                ' Any folder type other than the two handled below falls through to
                ' Images.Unknown.
                Dim folderImage As Images = Enums.Images.Unknown
                Select Case Me.FolderType
                    Case NotificationFolder.FolderTypes.AssignedToMe
                        folderImage = Enums.Images.NotificationFolderToMe
                    Case NotificationFolder.FolderTypes.AssignedToOthersByMe
                        folderImage = Enums.Images.NotificationFolderToOthers
                End Select

                Return folderImage
            End Get
        End Property

        Public Shared Function LoadTreeLevel(ByVal provider As Provider) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            ' Takes no parent from the caller: the parent id is fixed at 0 and the parent type at
            ' NotificationFolder, so every call requests the same level.
            Return provider.NodeBase.LoadTreeLevel(0, NodeType.NotificationFolder, NodeType.NotificationFolder, TreeType.None, 0, 0, NodeType.None, False, "", TreeNodeSearchType.All, 0, NodeType.None, 0, True, True, False, False, "", False, False, False)
        End Function

        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim root As VirtualNode
            root = New VirtualNode(provider, VirtualNodeType.Tasks)
            root.Name = Label.GetLabel("@task_tasks")
            root.HasChildren = True
            ' This root is a Tasks virtual node placed under TaskRoot, not under the
            ' administration branch used by other roots in this folder.
            root.Parent = VirtualNodeType.TaskRoot
            Return root
        End Function


        ''' <summary>
        ''' Backing field for OverDue; only that property's setter writes it.
        ''' </summary>
        Private mOverDue As Boolean
    End Class
End Namespace
