' Abstract provider for folders on an external publish site. Every method takes the
' ExternalPublishSite to work against. Subclasses fetch the root folder, the child folders of a
' node, the shared root folders and the folders matching a name, and they create a folder under a
' parent node. XML parsing is delegated to the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.ExternalPublish
Imports System.Xml

Namespace Model.Providers.ExternalPublish
	Public MustInherit Class ExternalPublishNode
		Inherits ProviderBase(Of Model.ExternalPublish.ExternalPublishNode)

#Region "Public methods"

		Public MustOverride Function GetRootFolder(externalPublishSite As Model.ExternalPublish.ExternalPublishSite) As Model.ExternalPublish.ExternalPublishNode
		Public MustOverride Function GetChildFolderList(externalPublishSite As Model.ExternalPublish.ExternalPublishSite, node As Model.ExternalPublish.ExternalPublishNode) As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishNode)
		Public MustOverride Function GetSharedRootFolderList(externalPublishSite As Model.ExternalPublish.ExternalPublishSite) As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishNode)

		Public MustOverride Function GetFolderListByName(externalPublishSite As Model.ExternalPublish.ExternalPublishSite, folderName As String) As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishNode)

		''' <summary>
		''' CreateFolder returns nothing, so a caller that needs the new folder has to read it back,
		''' for example through GetChildFolderList on parentNode.
		''' </summary>
		Public MustOverride Sub CreateFolder(externalPublishSite As Model.ExternalPublish.ExternalPublishSite, parentNode As Model.ExternalPublish.ExternalPublishNode, nodeName As String)
#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.ExternalPublish.ExternalPublishNode
			Return Model.ExternalPublish.ExternalPublishNode.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace
