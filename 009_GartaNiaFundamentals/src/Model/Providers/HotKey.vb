' Abstract provider for hot keys that only passes the provider to ProviderBase and delegates XML
' parsing to the HotKey model's own FromXml; its property and method regions are empty.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model.Providers
	Public MustInherit Class HotKey
		Inherits ProviderBase(Of Model.HotKeys.HotKey)

#Region "Properties"

#End Region

#Region "Methodes"

#End Region

#Region "Constructor and Methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Fundamentals.Model.HotKeys.HotKey
			Return Model.HotKeys.HotKey.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace
