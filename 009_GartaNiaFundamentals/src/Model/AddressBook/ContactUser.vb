' Contact subclass whose only member is a constructor forwarding the provider and table id.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.AddressBook

	Public Class ContactUser
		Inherits Contact

		Public Sub New(provider As Provider, tableId As TableId)
			MyBase.New(provider, tableId)
		End Sub

	End Class

End Namespace
