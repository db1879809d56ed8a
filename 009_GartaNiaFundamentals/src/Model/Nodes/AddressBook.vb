' Tree node types for the address book area: an administration entry, the address book itself,
' address formats and address types. Each constructor stamps its NodeType, and the Create
' factories reject a Nothing provider. The LoadTreeLevel overloads all delegate to
' provider.NodeBase.LoadTreeLevel with the same fixed argument list, varying only the node type
' requested. LoadTreeRoot builds an in-memory VirtualNode with a localized name, marks it as
' having children and parents it under NodeType.AddressBook, instead of reading a root record.
Namespace Model.Nodes
	Public Class AddressBookAdministrationNode
		Inherits NodeBase

		Friend Sub New(provider As Provider)
			MyBase.New(provider)

			Me.NodeType = NodeType.AddressBookAdministrationNode

		End Sub

		Public Overrides ReadOnly Property Image As Images
			Get
				Return Images.AddressBook_Administration
			End Get
		End Property

		Public Overloads Shared Function LoadTreeLevel(provider As Provider, parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
			If provider Is Nothing Then Throw New ArgumentNullException("provider")
			' Only the third argument differs between this call and the AddressFormat and
			' AddressType overloads below. The parent id and type come from the caller, and every
			' other literal is passed unchanged.
			Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.AddressBookAdministrationNode, TreeType.None, 0, 0, NodeType.None, False, "", -2, 0, NodeType.None, 0, True, True, False, False, "", False, False, False)
		End Function

		Public Overloads Shared Function LoadTreeRoot(provider As Provider) As VirtualNode
			' The root is constructed rather than loaded: its name comes from the "@AddressBook"
			' label looked up with this provider, and HasChildren is set True before any child has
			' been read.
			Return New VirtualNode(provider, VirtualNodeType.AddressBookAdministration) With {
				.Name = Label.GetLabel("@AddressBook", provider),
				.HasChildren = True,
				.Parent = NodeType.AddressBook
			}
		End Function

	End Class

	Public Class AddressBookNode
		Inherits NodeBase

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			NodeType = NodeType.AddressBook

		End Sub

		Public Shared Function Create(provider As Provider) As AddressBookNode

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Dim node As New AddressBookNode(provider)

			Return node

		End Function

		Public Overrides ReadOnly Property Image As Images

			Get

				' The image follows the current NodeType, which the constructor sets to
				' AddressBook. A node whose NodeType is later set to Company,
				' AddressBook_Administration or AddressBookParty gets the matching image. Any
				' other value falls out of the Select and returns the default Images value.
				Select Case Me.NodeType

					Case NodeType.AddressBook
						Return Images.AddressBook       ' Address Book root node

					Case NodeType.Company
						Return Images.AddressBook_Folder ' Address Book company folder levels

					Case NodeType.AddressBook_Administration
						Return Images.AddressBook_AdministrationSettings ' Address Book administration settings - for example address types

					Case NodeType.AddressBookParty
						Return Images.AddressBook_Organization ' Address Book organization

				End Select

			End Get

		End Property

	End Class

	Public Class AddressFormatNode
		Inherits NodeBase

		Friend Sub New(provider As Provider)
			MyBase.New(provider)

			Me.NodeType = NodeType.AddressFormat

		End Sub

		Public Shared Function Create(provider As Provider) As AddressFormatNode

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Dim AddressFormatNode As New AddressFormatNode(provider)

			Return AddressFormatNode

		End Function

		Public Overrides ReadOnly Property Image As Images
			Get
				Return Images.AddressFormat
			End Get
		End Property

		Public Overloads Shared Function LoadTreeLevel(provider As Provider, parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
			If provider Is Nothing Then Throw New ArgumentNullException("provider")
			' Same call shape as the other overloads in this file, requesting AddressFormat nodes
			' under the given parent.
			Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.AddressFormat, TreeType.None, 0, 0, NodeType.None, False, "", -2, 0, NodeType.None, 0, True, True, False, False, "", False, False, False)
		End Function

		Public Overloads Shared Function LoadTreeRoot(provider As Provider) As VirtualNode
			' Root for the address format list; like the other roots here, it hangs under
			' NodeType.AddressBook and reports children before any are loaded.
			Return New VirtualNode(provider, VirtualNodeType.AddressFormatAdministration) With {
				.Name = Label.GetLabel("@Adressformat_AdressFormats", provider),
				.HasChildren = True,
				.Parent = NodeType.AddressBook
			}
		End Function

	End Class

	Public Class AddressTypeNode
		Inherits NodeBase

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			NodeType = NodeType.AddressType
		End Sub

		Public Shared Function Create(provider As Provider) As AddressTypeNode
			If provider Is Nothing Then Throw New ArgumentNullException("provider")
			Dim addressTypeNode As New AddressTypeNode(provider)
			Return addressTypeNode
		End Function

		Public Overrides ReadOnly Property Image As Images
			Get
				' Address type nodes always return the same image, whatever their state.
				Return Images.OrganizationContactAddressTypeDefinition
			End Get
		End Property

		Public Overloads Shared Function LoadTreeLevel(provider As Provider, parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
			If provider Is Nothing Then Throw New ArgumentNullException("provider")
			Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.AddressType, TreeType.None, 0, 0, NodeType.None, False, "", -2, 0, NodeType.None, 0, True, True, False, False, "", False, False, False)
		End Function

		Public Overloads Shared Function LoadTreeRoot(provider As Provider) As VirtualNode
			' The root name comes from the "@AddressBook_AddressTypes" label for this provider.
			Return New VirtualNode(provider, VirtualNodeType.AddressType) With {
				.Name = Label.GetLabel("@AddressBook_AddressTypes", provider),
				.HasChildren = True,
				.Parent = NodeType.AddressBook
			}
		End Function

	End Class

End Namespace
