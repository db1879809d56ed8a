' Declares the abstract store for web folders, addressed by Int32 id, path string, Guid or parent
' id. GetPathById turns an id into a path string and LoadByPath turns a path into a folder, which
' lets callers move between the two forms. Unlike WebFile, no call here takes a loadData flag. XML
' reading is delegated to the model's shared FromXml.
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Web
	Public MustInherit Class WebFolder
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebFolder)

#Region "Constructor"

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Methods"

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebFolder
			Return GartaNia.Fundamentals.Model.Web.WebFolder.FromXml(Me.Provider, currentElement)
		End Function

		Public MustOverride Sub Delete(webFolderId As Int32)
		Public MustOverride Function Save(webFolder As GartaNia.Fundamentals.Model.Web.WebFolder) As Int32
		Public MustOverride Function LoadById(webFolderId As Int32) As GartaNia.Fundamentals.Model.Web.WebFolder
		Public MustOverride Function LoadByPath(webFolderPath As String) As GartaNia.Fundamentals.Model.Web.WebFolder
		Public MustOverride Function GetPathById(webFolderId As Int32) As String
		Public MustOverride Function LoadByParent(parentId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFolder)
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFolder)
		Public MustOverride Function LoadByGuid(webFolderGuid As Guid) As GartaNia.Fundamentals.Model.Web.WebFolder

#End Region


	End Class
End Namespace
