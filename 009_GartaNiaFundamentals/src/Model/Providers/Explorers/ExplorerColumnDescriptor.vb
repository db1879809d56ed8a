' Abstract provider for explorer column descriptors, which are grouped under an explorer view id.
' Subclasses load and bulk-delete them by view, save or delete single ones and check names, while
' XML parsing is delegated to the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Providers.Explorers
Imports System.Xml

Namespace Model.Providers.Explorers
	Public MustInherit Class ExplorerColumnDescriptor
		Inherits ProviderBase(Of Model.Explorers.ExplorerColumnDescriptor)

#Region "Public methods"

		Public MustOverride Function LoadByExplorerViewId(viewId As Integer) As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor)
		Public MustOverride Function Save(explorerColumnDescriptor As Model.Explorers.ExplorerColumnDescriptor) As Integer
		Public MustOverride Sub Delete(explorerColumnDescriptorId As Integer)
		''' <summary>
		''' Deletes by owning view rather than by descriptor id, so all of a view's columns can be
		''' removed in one call instead of one Delete per descriptor.
		''' </summary>
		Public MustOverride Sub DeleteByExplorerViewId(explorerViewId As Integer)
		Public MustOverride Function CheckName(explorerColumnDescriptorId As Integer, name As String) As Boolean

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.Explorers.ExplorerColumnDescriptor
			Return Model.Explorers.ExplorerColumnDescriptor.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace
