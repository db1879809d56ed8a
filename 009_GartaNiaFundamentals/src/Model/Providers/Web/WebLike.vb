' Declares the abstract store for likes on records, each record identified by an id and a TableId.
' Like and Unlike both return an Int32. GetCountByRecord and Exists query one record, and
' LoadByRecord lists its likes. LoadStreamWebLikes batches over document ids and web comment ids
' given as strings. XML reading is delegated to the model's shared FromXml.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Web
	Public MustInherit Class WebLike
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebLike)

#Region "Constructor"

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Methods"

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebLike
			Return GartaNia.Fundamentals.Model.Web.WebLike.FromXml(Me.Provider, currentElement)
		End Function

		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebLike)
		''' <summary>
		''' Like is bracketed because it is a Visual Basic keyword; after a dot, callers can write
		''' provider.Like(...) without brackets.
		''' </summary>
		Public MustOverride Function [Like](recordId As Int32, tableId As TableId) As Int32
		Public MustOverride Function Unlike(recordId As Int32, tableId As TableId) As Int32
		Public MustOverride Function GetCountByRecord(recordId As Int32, tableId As TableId) As Int32
		Public MustOverride Function LoadByRecord(recordId As Int32, tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebLike)
		Public MustOverride Function Exists(recordId As Int32, tableId As TableId) As Boolean
		Public MustOverride Function LoadStreamWebLikes(documentIds As String, webCommentIds As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebLike)

#End Region

	End Class
End Namespace
