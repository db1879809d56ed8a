' Declares the abstract store for IP address records. Delete and SetLoginState identify a record
' by its address string, with SetLoginState also taking a blocked flag and an attempt count. Save
' takes the full model object, and XML reading goes to the model's shared FromXml.
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Web
	Public MustInherit Class IPAddress
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.IPAddress)

#Region "Constructor"

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Methods"

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.IPAddress
			Return GartaNia.Fundamentals.Model.Web.IPAddress.FromXml(Me.provider, currentElement)
		End Function

		Public MustOverride Sub Delete(address As String)
		Public MustOverride Function Save(iPAddress As GartaNia.Fundamentals.Model.Web.IPAddress) As Int32
		Public MustOverride Sub SetLoginState(iPAddress As String, blocked As Boolean, attempts As Int32)
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.IPAddress)
#End Region

	End Class
End Namespace
