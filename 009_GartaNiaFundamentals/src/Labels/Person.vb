' Holds the label key used when an address-book person lookup by id finds nothing.
#Region " Imports "

Option Explicit On
Option Strict On

#End Region

#Region " Namespace Def "

Namespace Labels

	Public Class Person

#Region " Error message comments "

#End Region

#Region " Constants "

		Public Const PersonNotFound As String = "@AddressBook_PersonWithIdNotFound"

#End Region

	End Class

End Namespace

#End Region
