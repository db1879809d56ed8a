' Abstract provider for the icon folder tree. Subclasses check names under a parent, report
' whether a folder is in use, load the children of a parent or one folder by id, save and delete.
' XML parsing is delegated to the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Icon
Imports System.Xml

Namespace Model.Providers.Icon
	Public MustInherit Class IconFolder
		Inherits ProviderBase(Of Fundamentals.Model.Icon.IconFolder)

#Region "Public methods"

		Public MustOverride Function CheckName(iconFolderId As Integer, name As String, parentId As Integer) As Boolean
		''' <summary>
		''' InUse is a separate call from Delete, so a caller that must keep used folders has to
		''' check it before deleting.
		''' </summary>
		Public MustOverride Function InUse(iconFolderId As Integer) As Boolean

		Public MustOverride Function LoadByParentId(parentId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Icon.IconFolder)
		Public MustOverride Function LoadById(iconFolderId As Integer) As Fundamentals.Model.Icon.IconFolder

		Public MustOverride Function Save(iconFolder As Fundamentals.Model.Icon.IconFolder) As Integer
		Public MustOverride Sub Delete(iconFolderId As Integer)

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Fundamentals.Model.Icon.IconFolder
			Return Fundamentals.Model.Icon.IconFolder.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace
