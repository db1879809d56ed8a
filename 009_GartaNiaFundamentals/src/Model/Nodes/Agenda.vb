' Tree nodes for the agenda module: committees, their fixed set of child folders, agenda folders
' and agenda item groups. Committee child nodes are not loaded from storage. LoadChildNodes builds
' them in memory, one per permission flag that is set, and their names and images derive from the
' AgendaCommitteeChild kind. AgendaCommitteeNode mirrors the Agenda.Committee model:
' Create(Committee) copies identity and placement into a node, and ConvertToAgendaCommittee copies
' content and publishing settings back. Each ToXml override extends the base element with the
' node's own attributes, and the item group node picks its image from Expanded.
Imports System.Xml

Namespace Model.Nodes

	Public Class AgendaCommitteeChildNode
		Inherits AgendaNode


#Region "Fields"

		Private _ChildType As AgendaCommitteeChild
		Private _Name As String

#End Region

#Region "Constructors"

		''' <summary>
		''' Full form used by LoadChildNodes. The chained constructor first sets NodeType to
		''' AgendaCommitteeChildNode and ParentNodeType to AgendaCommitteeNode; NodeType is then
		''' overwritten with the specific kind passed in.
		''' </summary>
		Friend Sub New(provider As Provider, childType As AgendaCommitteeChild, parentId As Integer, Id As Integer, nodeType As NodeType)
			Me.New(provider)
			Me.NodeType = nodeType
			Me.ChildType = childType
			Me.Parent = parentId
			Me.Id = Id
		End Sub

		''' <summary>
		''' Used by Create. NodeType stays AgendaCommitteeChildNode and Id keeps its default,
		''' because only the kind and the parent are set.
		''' </summary>
		Friend Sub New(provider As Provider, childType As AgendaCommitteeChild, parentId As Integer)
			Me.New(provider)
			Me.ChildType = childType
			Me.Parent = parentId

		End Sub

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			Me.NodeType = NodeType.AgendaCommitteeChildNode
			Me.ParentNodeType = NodeType.AgendaCommitteeNode
		End Sub

#End Region

#Region "Factory Methods: Create, LoadById, LoadByIdList, LoadByCommittee"

		Public Shared Function Create(provider As Provider, childType As AgendaCommitteeChild, parentId As Integer) As AgendaCommitteeChildNode

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return New AgendaCommitteeChildNode(provider, childType, parentId)

		End Function

#End Region

#Region "Properties"

		Public Property ChildType As AgendaCommitteeChild
			Get
				Return _ChildType
			End Get
			Set(value As AgendaCommitteeChild)
				_ChildType = value
			End Set
		End Property

		Public Overrides ReadOnly Property Image As Images
			Get
				' Four of the five kinds share the MyCasesFolder image, and AgendaManagement uses
				' KeywordCountFolder. A value outside these falls through and returns the default
				' Images value.
				Select Case ChildType
					Case AgendaCommitteeChild.MyCases
						Return Images.MyCasesFolder
					Case AgendaCommitteeChild.AgendaAllItems
						Return Images.MyCasesFolder
					Case AgendaCommitteeChild.AgendaManagement
						Return Images.KeywordCountFolder
					Case AgendaCommitteeChild.Outbox
						Return Images.MyCasesFolder
					Case AgendaCommitteeChild.AgendaFixedItems
						Return Images.MyCasesFolder
				End Select

			End Get
		End Property

		Public Overrides Property Name As String
			Get

				' Caches the derived label on first read, and an explicitly set non-empty name
				' wins. Setting Nothing or "" makes the next read derive the name from ChildType
				' again. If the label lookup itself yields an empty string, the lookup repeats on
				' every read.
				If Not String.IsNullOrEmpty(_Name) Then
					Return _Name
				End If

				_Name = AgendaCommitteeChildNode.GetAgendaCommitteeChildName(ChildType)

				Return _Name

			End Get
			Set(value As String)
				_Name = value
			End Set
		End Property

		''' <summary>
		''' Get the name for the GartaNiaAgendaComitteeChildType
		''' </summary>
		''' <param name="childType">GartaNiaAgendaCommitteeChildType</param>
		Public Shared Function GetAgendaCommitteeChildName(childType As AgendaCommitteeChild) As String
			Dim value As String = String.Empty
			' Unmatched kinds keep String.Empty, so the Name of such a node stays empty.
			Select Case childType
				Case AgendaCommitteeChild.MyCases
					value = Label.GetLabel("@Agenda_Group_CaseManagement")
				Case AgendaCommitteeChild.AgendaAllItems
					value = Label.GetLabel("@agenda_group_inbox")
				Case AgendaCommitteeChild.AgendaManagement
					value = Label.GetLabel("@Agenda_Management")
				Case AgendaCommitteeChild.Outbox
					value = Label.GetLabel("@Agenda_Outbox")
				Case AgendaCommitteeChild.AgendaFixedItems
					value = Label.GetLabel("@Agenda_FixedItems")
			End Select

			Return value
		End Function

#End Region

		''' <summary>
		''' Returns a list of childnodes of the given Agenda Committee.
		''' </summary>
		''' <param name="parentId"> Agenda Committee Node Id </param>
		''' <param name="allowToSeeAgendaManagement"> Is the permission for showing Agenda Management child node granted </param>
		''' <param name="allowToSeeOutbox"> Is the permission for showing Outbox child node granted </param>
		Public Shared Function LoadChildNodes(provider As Provider, parentId As Integer, allowToSeeAgendaManagement As Boolean, allowToSeeOutbox As Boolean, allowToSeeDrafts As Boolean, allowToSeeFixeditems As Boolean, allowToSeeQueue As Boolean) As GartaNiaObjectList(Of NodeBase)
			' Builds nodes instead of querying for them. Each flag adds at most one node, in the
			' fixed order drafts, inbox, fixed items, management, outbox. For example, drafts and
			' outbox true with the rest false gives two nodes, MyCases then Outbox; all flags
			' false gives an empty list.
			Dim list = New GartaNiaObjectList(Of NodeBase)
			If allowToSeeDrafts Then

				' MyCases Node - draft
				list.Add(New AgendaCommitteeChildNode(provider, AgendaCommitteeChild.MyCases, parentId, 1, NodeType.AgendaCommitteeMycasesNode))


			End If

			If allowToSeeQueue Then

				' Inbox Node
				list.Add(New AgendaCommitteeChildNode(provider, AgendaCommitteeChild.AgendaAllItems, parentId, 2, NodeType.AgendaCommitteeAlleItemsNode))


			End If


			If allowToSeeFixeditems Then

				' fixed items node
				list.Add(New AgendaCommitteeChildNode(provider, AgendaCommitteeChild.AgendaFixedItems, parentId, 1, NodeType.AgendaCommitteeFixedItemsNode))


			End If

			If allowToSeeAgendaManagement Then

				' Agenda Management settings node
				list.Add(New AgendaCommitteeChildNode(provider, AgendaCommitteeChild.AgendaManagement, parentId, 3, NodeType.AgendaCommitteeManagementNode))

			End If


			If allowToSeeOutbox Then

				' Outbox for administration
				list.Add(New AgendaCommitteeChildNode(provider, AgendaCommitteeChild.Outbox, parentId, 4, NodeType.AgendaCommitteeSBoxNode))

			End If

			Return list


		End Function

#Region "Standard functions ToXml, FromXml, Save, Delete"

		Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

			Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
			' Writes ChildType as an attribute on the element the base class produced, and returns
			' that element as the base left it.
			SetAttribute(currentElement, "childType", ChildType)

			Return currentElement
		End Function

#End Region

	End Class


	Public Class AgendaCommitteeNode
		Inherits AgendaNode


#Region "Fields"

		Private _HasContent As Boolean
		Private _EnableInternalPublishing As Boolean
		Private _EnableFirstAgendaPublishing As Boolean
		Private _EnableExternalPublishing As Boolean
		Private _ExternalPublishFromYear As Integer
		Private _ExternalPublishToYear As Integer

#End Region

#Region "Constructors"

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			Me.NodeType = NodeType.AgendaCommitteeNode
		End Sub

#End Region

#Region "Factory Methods: Create"

		Public Shared Function Create(provider As Provider) As AgendaCommitteeNode

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return New AgendaCommitteeNode(provider)

		End Function

		Public Shared Function Create(Committee As GartaNia.Fundamentals.Model.Agenda.Committee) As AgendaCommitteeNode

			' A Nothing committee yields Nothing instead of an exception; otherwise the node takes
			' the committee's provider.
			If Committee Is Nothing Then Return Nothing

			' Only id, name and parent placement are copied, and HasChildren is forced False. The
			' content and publishing fields stay at their defaults.
			Return New AgendaCommitteeNode(Committee.Provider) With {
			.Id = Committee.Id,
			.Name = Committee.Name,
			.Parent = Committee.ParentId,
			.ParentNodeType = Committee.ParentType,
			.HasChildren = False
			}

		End Function

#End Region

#Region "Properties"


		Public Overrides ReadOnly Property Image As Images
			Get
				Return Images.AgendaCommittee
			End Get
		End Property

		Public Property HasContent As Boolean
			Get
				Return _HasContent
			End Get
			Set(value As Boolean)
				_HasContent = value
			End Set
		End Property

		Public Property EnableInternalPublishing As Boolean
			Get
				Return _EnableInternalPublishing
			End Get
			Set(value As Boolean)
				_EnableInternalPublishing = value
			End Set
		End Property

		Public Property EnableFirstAgendaPublishing As Boolean
			Get
				Return _EnableFirstAgendaPublishing
			End Get
			Set(value As Boolean)
				_EnableFirstAgendaPublishing = value
			End Set
		End Property

		Public Property EnableExternalPublishing As Boolean
			Get
				Return _EnableExternalPublishing
			End Get
			Set(value As Boolean)
				_EnableExternalPublishing = value
			End Set
		End Property

		Public Property ExternalPublishFromYear As Integer
			Get
				Return _ExternalPublishFromYear
			End Get
			Set(value As Integer)
				_ExternalPublishFromYear = value
			End Set
		End Property

		Public Property ExternalPublishToYear As Integer
			Get
				Return _ExternalPublishToYear
			End Get
			Set(value As Integer)
				_ExternalPublishToYear = value
			End Set
		End Property

		Private _IsAgendaPublishingNode As Boolean
		''' <summary>
		''' Check if the AgendaCommitteeNode is the Agenda Publishing node
		''' </summary>
		Public Property IsAgendaPublishingNode As Boolean
			Get
				Return _IsAgendaPublishingNode
			End Get
			Set(value As Boolean)
				_IsAgendaPublishingNode = value
			End Set
		End Property

#End Region

#Region "Standard functions ToXml, Reload"

		Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

			' Adds the content and publishing settings to the base element, next to the node's
			' identity attributes.
			Dim xmls As XmlElement = MyBase.ToXml(parentElement)
			SetAttribute(xmls, "hasContent", HasContent)
			SetAttribute(xmls, "externalPublishFromYear", ExternalPublishFromYear)
			SetAttribute(xmls, "externalPublishToYear", ExternalPublishToYear)
			SetAttribute(xmls, "enableExternalPublishing", EnableExternalPublishing)
			SetAttribute(xmls, "enableInternalPublishing", EnableInternalPublishing)
			SetAttribute(xmls, "enableFirstAgendaPublishing", EnableFirstAgendaPublishing)
			SetAttribute(xmls, "isAgendaPublishingNode", IsAgendaPublishingNode)
			Return xmls

		End Function

#End Region

#Region "Temp Functions used by the MVP to convert between the Committee Class and the Node Class"

		Public Function ConvertToAgendaCommittee() As GartaNia.Fundamentals.Model.Agenda.Committee

			' Creates a fresh Committee through the node's provider and copies name, id, content
			' and publishing fields; parent placement is not copied. For example, a committee
			' turned into a node by Create(Committee) and converted back keeps its Id and Name,
			' but returns with HasContent and all publishing flags False and both years 0, because
			' Create(Committee) never set them.
			Dim ac = GartaNia.Fundamentals.Model.Agenda.Committee.Create(Provider)

			ac.Name = Name

			ac.HasContent = HasContent
			ac.Id = Id
			ac.EnableInternalPublishing = EnableInternalPublishing
			ac.EnableFirstAgendaPublishing = EnableFirstAgendaPublishing
			ac.EnableExternalPublishing = EnableExternalPublishing
			ac.ExternalPublishFromYear = ExternalPublishFromYear
			ac.ExternalPublishToYear = ExternalPublishToYear

			Return ac

		End Function

#End Region


	End Class

	Public Class AgendaFolderNode
		Inherits AgendaNode


#Region "Constructors"


		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			Me.NodeType = GartaNia.Fundamentals.Enums.NodeType.AgendaFolderNode
		End Sub

#End Region

#Region "Factory Methods, Create"

		Public Shared Function Create(provider As Provider) As AgendaFolderNode

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return New AgendaFolderNode(provider)

		End Function
#End Region

#Region "Properties"

		Public Overrides ReadOnly Property Image As GartaNia.Fundamentals.Enums.Images
			Get

				' Agenda folders always return the same image, whatever their state.
				Return Images.Agenda_Folder

			End Get
		End Property

#End Region


	End Class

	Public Class AgendaItemGroupNode
		Inherits NodeBase
#Region "Fields"

		''' <summary>
		''' Declared with Dim, which at class level means Private. It drives the Image property and
		''' is written out by ToXml.
		''' </summary>
		Dim _Expanded As Boolean
		Private _SubitemsNumber As Integer
		Private _FamilyAgendaItemId As Integer

#End Region

#Region "Properties"

		Public Property Expanded As Boolean
			Get
				Return _Expanded
			End Get
			Set(value As Boolean)
				_Expanded = value
			End Set
		End Property

		Public Property SubitemsNumber As Integer
			Get
				Return _SubitemsNumber
			End Get
			Set(value As Integer)
				_SubitemsNumber = value
			End Set
		End Property

		Public Property FamilyAgendaItemId As Integer
			Get
				Return _FamilyAgendaItemId
			End Get
			Set(value As Integer)
				_FamilyAgendaItemId = value
			End Set
		End Property

		''' <summary>
		''' The singular and plural type names come from fixed labels, not from the node's own Name.
		''' </summary>
		Public Overrides ReadOnly Property TypeNameSingle As String
			Get
				Return Label.GetLabel("@Agenda_ItemGroup")
			End Get
		End Property

		Public Overrides ReadOnly Property TypeNamePlural As String
			Get
				Return Label.GetLabel("@Agenda_ItemGroups")
			End Get
		End Property

#End Region

#Region "Constructors"

		Friend Sub New(provider As Provider)

			MyBase.New(provider)

			' Groups start collapsed, so a new group shows the not-expanded image until Expanded
			' is set.
			Expanded = False
			NodeType = NodeType.AgendaItemGroupNode
		End Sub

#End Region

#Region "Factory Methods: Create"

		Public Shared Function Create(provider As Provider) As AgendaItemGroupNode

			If provider Is Nothing Then Throw New ArgumentNullException("provider")
			Return New AgendaItemGroupNode(provider)
		End Function

#End Region

#Region "ToXml"

		Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

			Dim xmls As XmlElement = MyBase.ToXml(parentElement)

			' Writes the expanded state, the subitem count and the family item id as attributes on
			' the base element.
			SetAttribute(xmls, "expanded", Expanded)
			SetAttribute(xmls, "subitemsNumber", SubitemsNumber)
			SetAttribute(xmls, "familyAgendaItemId", FamilyAgendaItemId)

			Return xmls
		End Function

#End Region

		Public Overrides ReadOnly Property Image As Images
			Get

				' The image is chosen from Expanded at read time, so toggling Expanded changes the
				' image on the next read with no other update.
				If Expanded Then
					Return Images.AgendaItemIsGroup
				Else
					Return Images.AgendaItemNotExpanded
				End If

			End Get
		End Property
	End Class

End Namespace
