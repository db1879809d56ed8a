' Represents one company that a person belongs to as a JSON model, and compares lists of such
' entries field by field.
Imports GartaNia.Fundamentals.Model.AddressBook
Imports Newtonsoft.Json

Public Class PersonCompany
	Inherits GartaNiaJsonModelObject

	''' <summary>
	''' Json.NET leaves this property out of the serialized output.
	''' </summary>
	<JsonIgnore>
	Public Overrides Property WebHookStarterUserId As Integer

	Public Property CompanyId As Integer
	Public Property DisplayName As String
	Public Property [Primary] As Boolean
	Public Property ContactRelationId As Integer

	Public Shared Function CreateJsonModelObject(ByVal contactRelation As KeyValuePair(Of GartaNia.Fundamentals.Model.AddressBook.Company, ContactPosition)) As PersonCompany
		' The Company key is read through its Contact base, and the relation id comes from the
		' ContactPosition value.
		Dim jsonObject = New PersonCompany With {.CompanyId = CType(contactRelation.Key, Contact).ContactId,
			.DisplayName = CType(contactRelation.Key, Contact).DisplayName,
			.Primary = CType(contactRelation.Key, Contact).IsPrimary, .ContactRelationId = contactRelation.Value.ContactPositionId}

		Return jsonObject
	End Function

	Public Overrides Function SerializeToJson() As String
		Return JsonConvert.SerializeObject(Me)
	End Function

	''' <summary>
	''' Two entries are equal when all four serialized fields match; WebHookStarterUserId is not
	''' compared.
	''' </summary>
	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		If TypeOf obj IsNot PersonCompany Then Return False
		Dim other = CType(obj, PersonCompany)
		If CompanyId = other.CompanyId AndAlso DisplayName = other.DisplayName AndAlso [Primary] = other.Primary _
		AndAlso ContactRelationId = other.ContactRelationId Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' The counts must match, and every entry in the first list must have an equal entry in the
	''' second. Duplicates are not paired, so the lists [A, A] and [A, B] compare as equal.
	''' </summary>
	Public Shared Function AreEqualPersonCompanies(ByVal personCompanies1 As List(Of PersonCompany),
												   ByVal personCompanies2 As List(Of PersonCompany)) As Boolean
		If personCompanies1.Count <> personCompanies2.Count Then Return False
		For Each personCompany In personCompanies1
			If personCompanies2.FirstOrDefault(Function(p) p.Equals(personCompany)) Is Nothing Then Return False
		Next
		Return True
	End Function
End Class
