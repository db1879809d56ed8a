' Declares the abstract store for web menu designs. LoadById and LoadBranchById both take a
' checkInUse flag, so each call decides whether that check runs. CheckName takes an id with the
' name. XML reading is delegated to the model's shared FromXml.
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Web
    Public MustInherit Class WebMenuDesign
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebMenuDesign)

#Region "Constructor"

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Methods"

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebMenuDesign
			Return GartaNia.Fundamentals.Model.Web.WebMenuDesign.FromXml(Me.Provider, currentElement)
		End Function

		Public MustOverride Function LoadById(webSiteId As Int32, checkInUse As Boolean) As GartaNia.Fundamentals.Model.Web.WebMenuDesign
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebMenuDesign)
		Public MustOverride Function LoadBranchById(webSiteId As Int32, checkInUse As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebMenuDesign)
		Public MustOverride Function CheckName(id As Int32, name As String) As Boolean
		Public MustOverride Function Save(webSite As GartaNia.Fundamentals.Model.Web.WebMenuDesign) As Int32
		Public MustOverride Sub Delete(webSiteId As Int32)

#End Region


	End Class
End Namespace
