' Serves as the abstract base for the special root nodes of the Outlook pane, and holds the fixed
' ids and label keys that tell those roots apart. Each Create...Root factory instantiates one
' concrete subclass, assigns its reserved id and resolves its label. It also marks the node as a
' childless, image-less child of VirtualNodeType.OutlookRoot that needs no tree-level load. The
' destination-folder, search-by-number and search-by-contact roots are also hidden, by setting
' Visible False with IsOverrideVisible True. Subclasses set their own NodeType, and this base adds
' nothing to the XML.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.DtSearch
Imports GartaNia.Fundamentals.SharedMethods
Imports System.Xml

Namespace Model.Nodes
    Public MustInherit Class OutlookBase
        Inherits NodeBase

        ''' <summary>
        ''' Reserved ids from 0 down to -6 tell the special roots apart. Each *_NAME constant is a
        ''' label key passed to Label.GetLabel, not display text.
        ''' </summary>
        Public Const SEARCHBYNUMBER_ID As Integer = 0
        Public Const SEARCHBYNUMBER_NAME As String = "@outlook_searchedfiles"

        Public Const SEARCHBYCONTACT_ID As Integer = -1
        Public Const SEARCHBYCONTACT_NAME As String = "@outlook_searchedcontacts"

        Public Const MATCHINGPROJECTS_ID As Integer = -2
        Public Const MATCHINGPROJECTS_NAME As String = "@General_matchingprojects"

        Public Const LASTARCHIVED_ID As Integer = -3
        Public Const LASTARCHIVED_NAME As String = "@General_10LastArchived"

        Public Const MRU_ID As Integer = -4
        Public Const MRU_NAME As String = "@General_mru"

        '*** DESTINATION FOLDER ***
        Public Const DESTINATIONFOLDER_ID As Integer = -5
        ''' <summary>
        ''' The destination root has two label keys, and the setting checked in
        ''' CreateDestinationFolderRoot picks between them.
        ''' </summary>
        Public Const DESTINATIONFOLDER_NAME As String = "@General_DestrinationFolderFromEmail"
        Public Const CLIENTSELECTIONFOLDER_NAME As String = "@Outlook_SelectedCaseInClient"

        '*** Favourite Folder ***
        Public Const FAVOURITEFOLDER_ID As Integer = -6

        ''' <summary>
        ''' Sets no NodeType; each subclass constructor assigns its own.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

            Dim node As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            Return node
        End Function

        Public Shared Function CreateDestinationFolderRoot(ByVal provider As Provider) As NodeBase
            Dim node As OutlookDestinationFolderRootNode
            node = New OutlookDestinationFolderRootNode(provider)
            node.Id = OutlookBase.DESTINATIONFOLDER_ID
            ' When this setting is on, the label key is CLIENTSELECTIONFOLDER_NAME, otherwise it
            ' is DESTINATIONFOLDER_NAME; the id and all other fields are the same in both cases.
            If GartaNia.Fundamentals.Model.Setting.Values.GetSettingUseSelectedFileAsLocationForArchiving Then
                node.Name = Label.GetLabel(OutlookBase.CLIENTSELECTIONFOLDER_NAME, provider)
            Else
                node.Name = Label.GetLabel(OutlookBase.DESTINATIONFOLDER_NAME, provider)
            End If
            node.Parent = VirtualNodeType.OutlookRoot
            node.ParentNodeType = NodeType.None
            node.ToolTip = ""
            node.HasChildren = False
            ' IsOverrideVisible together with Visible False makes this root start hidden. The same
            ' pair is set only in the destination, search-by-number and search-by-contact
            ' factories.
            node.IsOverrideVisible = True
            node.IsNeedLoadTreeLevel = False
            node.Visible = False
            node.HasImage = False
            node.NodeKind = NodeKind.DestinationFolderNode
            Return node
        End Function

        Public Shared Function CreateSearchByNumberRoot(ByVal provider As Provider) As NodeBase
            Dim node As New OutlookSearchByNumberRootNode(provider)
            node.Id = OutlookBase.SEARCHBYNUMBER_ID
            node.Name = Label.GetLabel(OutlookBase.SEARCHBYNUMBER_NAME, provider)
            node.Parent = VirtualNodeType.OutlookRoot
            node.ParentNodeType = NodeType.None
            node.ToolTip = ""
            node.HasChildren = False
            node.IsOverrideVisible = True
            node.IsNeedLoadTreeLevel = False
            node.Visible = False
            node.HasImage = False
            node.NodeKind = NodeKind.SearchByNumber
            Return node
        End Function

        Public Shared Function CreateSearchByContactRoot(ByVal provider As Provider) As NodeBase
            Dim root As NodeBase
            root = New OutlookSearchByContactRootNode(provider)
            root.Id = OutlookBase.SEARCHBYCONTACT_ID
            root.Name = Label.GetLabel(OutlookBase.SEARCHBYCONTACT_NAME, provider)
            root.Parent = VirtualNodeType.OutlookRoot
            root.IsNeedLoadTreeLevel = False
            root.ParentNodeType = NodeType.None
            root.ToolTip = ""
            root.HasChildren = False
            root.IsOverrideVisible = True
            root.Visible = False
            root.HasImage = False
            root.NodeKind = NodeKind.SearchByContact
            Return root
        End Function

        ''' <summary>
        ''' This factory, like the favourite, last-archived and MRU factories, leaves visibility at
        ''' its defaults.
        ''' </summary>
        Public Shared Function CreateMatchingProjectsRoot(ByVal provider As Provider) As NodeBase
            Dim node As OutlookMatchingProjectsRootNode
            node = New OutlookMatchingProjectsRootNode(provider)
            node.Id = OutlookBase.MATCHINGPROJECTS_ID
            node.Name = Label.GetLabel(OutlookBase.MATCHINGPROJECTS_NAME)
            node.Parent = VirtualNodeType.OutlookRoot
            node.IsNeedLoadTreeLevel = False
            node.ParentNodeType = NodeType.None
            node.ToolTip = ""
            node.HasChildren = False
            node.HasImage = False
            node.NodeKind = NodeKind.MatchingProjectsNode
            Return node
        End Function

        Public Shared Function CreateFavouriteFolderRoot(ByVal provider As Provider) As NodeBase
            Dim root As NodeBase
            root = New OutlookFavouriteFolderRootNode(provider)
            root.Id = OutlookBase.FAVOURITEFOLDER_ID
            root.Name = Label.GetLabel("@General_FavouriteFolders", provider)
            root.Parent = VirtualNodeType.OutlookRoot
            root.IsNeedLoadTreeLevel = False
            root.ParentNodeType = NodeType.None
            root.ToolTip = ""
            root.HasChildren = False
            root.HasImage = False
            root.NodeKind = NodeKind.FavouriteFolder
            Return root
        End Function

        Public Shared Function CreateLastArchivedRoot(ByVal provider As Provider) As NodeBase
            Dim root As NodeBase
            root = New OutlookLastArchivedRootNode(provider)
            root.Id = OutlookBase.LASTARCHIVED_ID
            root.Name = Label.GetLabel(OutlookBase.LASTARCHIVED_NAME, provider)
            root.Parent = VirtualNodeType.OutlookRoot
            root.IsNeedLoadTreeLevel = False
            root.ParentNodeType = NodeType.None
            root.ToolTip = ""
            root.HasChildren = False
            root.HasImage = False
            root.NodeKind = NodeKind.LastArchivedNode
            Return root
        End Function

        Public Shared Function CreateMRURoot(ByVal provider As Provider) As NodeBase
            Dim root As NodeBase
            root = New OutlookMRURootNode(provider)
            root.Id = OutlookBase.MRU_ID
            root.Name = Label.GetLabel(OutlookBase.MRU_NAME, provider)
            root.Parent = VirtualNodeType.OutlookRoot
            root.IsNeedLoadTreeLevel = False
            root.ParentNodeType = NodeType.None
            root.ToolTip = ""
            root.HasChildren = False
            root.HasImage = False
            root.NodeKind = NodeKind.MRUNode
            Return root
        End Function

    End Class
End Namespace
