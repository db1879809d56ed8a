' Declares the abstract store for web colour types: load by Int32 id or Guid, list all, save,
' delete and check a name. XML reading is delegated to the model's shared FromXml.
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Web
	Public MustInherit Class WebColorType
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebColorType)

#Region "Constructor"

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Properties"

#End Region

#Region "Methods"

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebColorType
			Return GartaNia.Fundamentals.Model.Web.WebColorType.FromXml(Me.provider, currentElement)
		End Function

		''' <summary>
		''' Loads a single colour type by its Int32 id, which is passed as webStyleSheetId.
		''' </summary>
		Public MustOverride Function LoadById(webStyleSheetId As Int32) As GartaNia.Fundamentals.Model.Web.WebColorType
		Public MustOverride Function LoadByGuid(guid As Guid) As GartaNia.Fundamentals.Model.Web.WebColorType
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebColorType)
		''' <summary>
		''' Returns WebInUseItem entries for one colour type id, a different model type from the one
		''' this provider otherwise handles.
		''' </summary>
		Public MustOverride Function LoadInUseItemListByWebColorTypeId(webColorTypeId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebInUseItem)
		Public MustOverride Function Save(webColorType As GartaNia.Fundamentals.Model.Web.WebColorType) As Int32
		Public MustOverride Sub Delete(webColorTypeId As Int32)
		''' <summary>
		''' Takes an id together with the name, as WebMenuDesign.CheckName does, and answers with a
		''' Boolean.
		''' </summary>
		Public MustOverride Function CheckName(WebStyleSheetId As Integer, name As String) As Boolean

#End Region

	End Class
End Namespace
