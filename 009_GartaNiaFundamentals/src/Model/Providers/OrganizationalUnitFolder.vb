' Abstract provider for organizational unit folders that declares a single usage check for
' subclasses and has no FromXml override of its own.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers

	Public MustInherit Class OrganizationalUnitFolder
		Inherits ProviderBase(Of HierachyItems.Organization.OrganizationalUnitFolder)

#Region "Properties"

	
#End Region

#Region "Public methods"

		Public MustOverride Function InUse(organizationalUnitFolderId As Integer) As Boolean

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

	End Class
End Namespace
