' Declares the abstract store for web comments, each hung off a parent given as an Int32 id plus
' an Int32 parent type. Single comments load by id or by URL. Lists load by parent, by branch, by
' several parent ids at once, or per web site. Save takes a skipLastEdited flag, and XML reading
' is delegated to the model type's shared FromXml.
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Web
	Public MustInherit Class WebComment
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebComment)

#Region "Constructor"

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Methods"

#Region "Serialization"

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebComment
			Return GartaNia.Fundamentals.Model.Web.WebComment.FromXml(Me.Provider, currentElement)
		End Function

#End Region

		Public MustOverride Sub Delete(webCommentId As Int32)
		Public MustOverride Function Save(webComment As GartaNia.Fundamentals.Model.Web.WebComment, skipLastEdited As Boolean) As Int32
		Public MustOverride Function LoadById(webCommentId As Int32) As GartaNia.Fundamentals.Model.Web.WebComment
		Public MustOverride Function LoadBranchById(webCommentParentId As Int32, webCommentParentType As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebComment)
		''' <summary>
		''' Batch form of LoadBranchById: several parent ids packed into one string, one parent type
		''' shared by all of them, and a count argument.
		''' </summary>
		Public MustOverride Function LoadBranchByIds(parentIds As String, parentType As Int32, webCommentCountToLoad As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebComment)
		Public MustOverride Function LoadByParentId(parentId As Int32, parentType As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebComment)
		Public MustOverride Function LoadAll(webSiteId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebComment)
		''' <summary>
		''' Checks a URL against an id and returns a Boolean; LoadByUrl is the matching single
		''' lookup by URL.
		''' </summary>
		Public MustOverride Function CheckUrl(id As Int32, url As String) As Boolean
		Public MustOverride Function LoadByUrl(url As String) As GartaNia.Fundamentals.Model.Web.WebComment


#End Region

	End Class
End Namespace
