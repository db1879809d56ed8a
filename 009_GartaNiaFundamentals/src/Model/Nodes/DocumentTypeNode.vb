' Represents a document type as a tree node whose only own value is a usage setting, defaulting to
' General. The usage picks the icon: Agenda shows a meeting-agenda image and every other usage a
' plain document. ToXml adds the usage as an attribute after the base attributes. Create,
' LoadTreeLevel and LoadTreeRoot follow the sibling pattern: a provider check, a load of
' DocumentType nodes under a parent, and a labelled root folder under the aggregator.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Namespace Model.Nodes
    Public Class DocumentTypeNode
        Inherits NodeBase

#Region " Constructor "
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = Enums.NodeType.DocumentType
        End Sub

#End Region

#Region " DataAccess "
        Public Overloads Shared Function Create(ByVal provider As Provider) As DocumentTypeNode
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New DocumentTypeNode(provider)
        End Function
#End Region

#Region " DocumentTypeUsage "
        ''' <summary>
        ''' Starts as General, so a node whose usage is never set still shows the plain document
        ''' icon and serializes General.
        ''' </summary>
        Private _DocumentTypeUsage As Enums.DocumentTypeUsage = DocumentTypeUsage.General
        Public Property DocumentTypeUsage() As DocumentTypeUsage
            Get
                Return _DocumentTypeUsage
            End Get
            Set(ByVal value As DocumentTypeUsage)
                _DocumentTypeUsage = value
            End Set
        End Property

#End Region

#Region " Properties "

        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                ' Only Agenda is special-cased. For example, a node left at General, or set to any
                ' other usage, returns Images.Document.
                If Me.DocumentTypeUsage = Enums.DocumentTypeUsage.Agenda Then
                    Return Enums.Images.MeetingAgenda
                Else
                    Return Enums.Images.Document
                End If
            End Get
        End Property

#End Region

#Region " Function / Subs "

#Region " ToXml "
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            ' Written after the base attributes under the name documentTypeUsage. Renaming the
            ' string changes the attribute name in the output.
            SetAttribute(element, "documentTypeUsage", Me.DocumentTypeUsage)
            Return element
        End Function
#End Region

#Region " LoadTreeLevel "
        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' Requests DocumentType nodes under the caller's parent, with the remaining arguments
            ' at the fixed defaults.
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.DocumentType, Enums.TreeType.Undefined, 0, 0, Enums.NodeType.Undefined, False, "", -2, 0, Enums.NodeType.Undefined, 0, True, True, False, False, "", False, False, False)
        End Function
#End Region

#Region " LoadTreeRoot "
        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.DocumentTypes)
            node.Name = Label.GetLabel("@Document_DocumentTypes")
            node.HasChildren = True
            node.Parent = Enums.VirtualNodeType.VirtualNodeAggregator 'root node
            Return node
        End Function
#End Region

#End Region

    End Class
End Namespace
