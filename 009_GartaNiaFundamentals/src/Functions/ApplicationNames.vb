' Builds the suffix appended to form titles: " - GartaNia " plus the current year from the local
' clock, optionally followed by " - " and the licence's short customer name.
Imports System

Namespace Functions
	Public Class ApplicationNames

		Public Shared Function GetFormTitleApplicationName() As String
		Return " - GartaNia " & System.DateTime.Now.Year.ToString
		End Function
		
		Public Shared Function GetFormTitleApplicationNameWithCustomerName(provider As Model.Provider) As String
			If provider Is Nothing Then Throw New ArgumentNullException("provider")
			Dim customerNameByLicence As String = String.Empty
			' A failed licence lookup is swallowed, leaving just the base suffix instead of
			' breaking the title.
			Try
				customerNameByLicence = Model.License.License.GetShortCustomerName(provider)
			Catch ex As Exception
				customerNameByLicence = String.Empty
			End Try
			Dim toReturn As String = GetFormTitleApplicationName()
			If String.IsNullOrEmpty(customerNameByLicence) = False Then
				toReturn &= " - " & customerNameByLicence
			End If
			Return toReturn
		End Function
		
	End Class
End Namespace
