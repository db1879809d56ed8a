' Represents a document-flow folder as a tree node. It carries a flow count, a folder type and an
' overdue flag, and it chooses its icon from the folder type. When the base class serializes the
' node to XML, the three values are added as attributes. Instances come from Create, which rejects
' a missing provider before calling the assembly-only constructor. The shared LoadTreeLevel and
' LoadTreeRoot supply the loaded nodes and the labelled virtual root for this part of the tree.
Imports GartaNia.Fundamentals.Enums
Imports System.Drawing
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Notification
Namespace Model.Nodes
    Public Class DocumentFlowFolderNode
        Inherits NodeBase

#Region " Constructor "
        ''' <summary>
        ''' Fixes NodeType at construction, so every instance identifies as a document-flow folder.
        ''' Because the constructor is Friend, code outside the assembly must go through Create.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = Enums.NodeType.DocumentFlowFolder
        End Sub
#End Region

#Region " DocumentFlowCount "
        Private _DocumentFlowCount As Integer
        Public Property DocumentFlowCount() As Integer
            Get
                Return _DocumentFlowCount
            End Get
            Set(ByVal Value As Integer)
                _DocumentFlowCount = Value
            End Set
        End Property

#End Region

#Region " FolderType "
        Private _FolderType As DocumentFlowFolder.FolderTypes
        Public Property FolderType() As DocumentFlowFolder.FolderTypes
            Get
                Return _FolderType
            End Get
            Set(ByVal Value As DocumentFlowFolder.FolderTypes)
                _FolderType = Value
            End Set
        End Property

#End Region

#Region " OverDue "
        Private _OverDue As Boolean
        ''' <summary>
        ''' Setting this also drives the base colour override. True turns the override on and paints
        ''' the node red. False turns the override off but leaves Color unchanged, so a node set
        ''' True and then False still has Red stored but no longer forces it.
        ''' </summary>
        Public Property OverDue() As Boolean
            Get
                Return _OverDue
            End Get
            Set(ByVal value As Boolean)
                _OverDue = value
                Me.IsOverrideColor = value
                If value Then
                    Me.Color = Drawing.Color.Red
                End If
            End Set
        End Property
#End Region

#Region " DataAccess "

#Region " Create "
        Public Shared Function Create(ByVal provider As Provider) As DocumentFlowFolderNode
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New DocumentFlowFolderNode(provider)
        End Function
#End Region

#Region " ToXml "
        ''' <summary>
        ''' The base class builds the element first and this node's three values are appended, so
        ''' the base attributes always come before these.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "documentFlowCount", Me.DocumentFlowCount)
            SetAttribute(element, "folderType", Me.FolderType)
            SetAttribute(element, "overDue", Me.OverDue)
            Return element
        End Function
#End Region

#End Region

#Region " Properties "

        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                ' ActiveStartedByMe and CompletedStartedByMe share one icon. Any other FolderType
                ' matches no case, so the property returns the default value of Enums.Images.
                Select Case Me.FolderType
                    Case DocumentFlowFolder.FolderTypes.Active
                        Return Enums.Images.ActiveDocumentFlow
                    Case DocumentFlowFolder.FolderTypes.Completed
                        Return Enums.Images.CompletedDocumentFlow
                    Case DocumentFlowFolder.FolderTypes.ActiveStartedByMe
                        Return Enums.Images.documentflow_flows
                    Case DocumentFlowFolder.FolderTypes.CompletedStartedByMe
                        Return Enums.Images.documentflow_flows
                End Select
            End Get
        End Property

#End Region

#Region " Functions / Subs "

#Region " LoadTreeLevel "
        Public Shared Function LoadTreeLevel(ByVal provider As Provider) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' Asks the provider's NodeBase loader for DocumentFlow nodes under parent id 0 with
            ' parent type DocumentFlow. The remaining arguments are the same fixed values the
            ' other node classes here pass. The requested type is DocumentFlow, not
            ' DocumentFlowFolder.
            Return provider.NodeBase.LoadTreeLevel(0, Enums.NodeType.DocumentFlow, Enums.NodeType.DocumentFlow, Enums.TreeType.Undefined, 0, 0, Enums.NodeType.Undefined, False, "", -2, 0, Enums.NodeType.Undefined, 0, True, True, False, False, "", False, False, False)
        End Function
#End Region

#Region " LoadTreeRoot "
        ''' <summary>
        ''' Builds a virtual node with a localized label, marked as having children, and placed
        ''' under the DocumentFlow virtual node. Unlike LoadTreeLevel, it does not check provider
        ''' for Nothing before using it.
        ''' </summary>
        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.DocumentFlowFolders)
            node.Name = Label.GetLabel("@documentflow_flows")
            node.HasChildren = True
            node.Parent = Enums.VirtualNodeType.DocumentFlow
            Return node
        End Function
#End Region

#End Region

    End Class
End Namespace
