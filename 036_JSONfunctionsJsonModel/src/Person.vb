' Builds a JSON-ready snapshot of an address-book person for serialization with Json.NET. The
' factory copies the person's scalar fields and converts each email, phone, address, company link
' and part through that type's own CreateJsonModelObject factory. It also turns the person's
' custom-data XML into a dictionary. SerializeToJson then writes the whole object out, except the
' webhook starter id.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Users
Imports Newtonsoft.Json

Public Class Person
Inherits GartaNiaJsonModelObject


	Public Property PersonId() As Integer
	Public Property FirstName() As String
	Public Property LastName() As String
	Public Property CPR() As String
	Public Property Position() As String

	Public Property NodeId() As Integer
	''' <summary>
	''' Defaults to Person, and the factory never changes it, so every model it builds reports this
	''' node type.
	''' </summary>
	Public Property NodeType() As NodeType = NodeType.Person
	Public Property ListId() As Integer
	Public Property SynchronizeSource() As SynchronizeSource
	Public Property SynchronizeIdentifier() As String
	Public Property Created() As DateTime

	''' <summary>
	''' Stays -1 only on instances created without the factory, which always copies the source
	''' value.
	''' </summary>
	Public Property CreatedBy() As Integer = -1
	Public Property CreatedBy_Name() As String
	Public Property LastEdited() As DateTime

	Public Property LastEditedBy() As Integer = -1
	Public Property LastEditedBy_Name() As String
	Public Property DisplayName() As String

	Public Property UrlAddress As String
	Public Property CustomData() As Dictionary(Of String, Object)

	Public Property Account() As String
	Public Property Disabled() As Boolean


	Public Property Emails() As List(Of JSON_functions.JsonModel.Email)
	Public Property Phones() As List(Of JSON_functions.JsonModel.Phone)
	Public Property Addresses() As List(Of JSON_functions.JsonModel.Address)
	Public Property Parties() As List(Of JSON_functions.JsonModel.Part)
	Public Property Companies() As List(Of JSON_functions.JsonModel.PersonCompany)

	''' <summary>
	''' Json.NET skips this property, so the starter id is carried on the object but never appears
	''' in SerializeToJson output.
	''' </summary>
	<JsonIgnore()> _
	Public Overrides Property WebHookStarterUserId() As Integer

	''' <summary>
	''' Returns Nothing for a Nothing person. PersonId and NodeId both take ContactId.
	''' </summary>
	Public Shared Function CreateJsonModelObject(provider As GartaNia.Fundamentals.Model.Provider, person As GartaNia.Fundamentals.Model.AddressBook.Person, Optional starterId As Integer = 0) As Person
		If person Is Nothing Then Return Nothing

		Dim model As New Person With {
				.PersonId = person.ContactId,
				.NodeId = person.ContactId,
				.ListId = person.ContactTypeId,
				.SynchronizeSource = person.SynchronizeSource,
				.SynchronizeIdentifier = person.SynchronizeIdentifier,
				.Created = person.Created,
				.CreatedBy = person.CreatedBy,
				.CreatedBy_Name = person.CreatedBy_DisplayName,
				.LastEdited = person.LastEdited,
				.LastEditedBy = person.LastEditedBy,
				.LastEditedBy_Name = person.LastEditedBy_DisplayName,
				.DisplayName = person.DisplayName,
				.FirstName = person.FirstName,
				.LastName = person.LastName,
				.CPR = person.CPR,
				.UrlAddress = person.UrlAddress,
				.Position = person.Position,
				.Account = person.Account,
				.Disabled = person.Disabled,
				.WebHookStarterUserId = IIf(starterId > 0, starterId, provider.UserId)
			}

		model.Emails = New List(Of Email)
		model.Phones = New List(Of Phone)
		model.Addresses = New List(Of Address)
		' Each list starts empty, so a source with no entries serializes as [] rather than null.
		model.Companies = New List(Of PersonCompany)

		For Each emailAddress In person.EmailAddresses
			model.Emails.Add(JSON_functions.JsonModel.Email.CreateJsonModelObject(emailAddress))
		Next

		For Each phone In person.Phones
			model.Phones.Add(JSON_functions.JsonModel.Phone.CreateJsonModelObject(phone))
		Next

		For Each address In person.Addresses
			model.Addresses.Add(JSON_functions.JsonModel.Address.CreateJsonModelObject(address))
		Next

		' Companies and Parts are checked for Nothing and leave an empty list when absent.
		If person.ContactCompanies IsNot Nothing Then
			For Each kvp In person.ContactCompanies
				model.Companies.Add(JSON_functions.JsonModel.PersonCompany.CreateJsonModelObject(kvp))
			Next
		End If

		model.CustomData = GetDictionaryFromCustomDataXml(provider, person.CustomData, False)

		model.Parties = New List(Of Part)
		Dim parts = person.Parts
		If parts IsNot Nothing Then
			For Each partyRole In parts
				model.Parties.Add(JSON_functions.JsonModel.Part.CreateJsonModelObject(partyRole))
			Next
		End If

		Return model
	End Function

	Public Overrides Function SerializeToJson() As String
		Return JsonConvert.SerializeObject(Me)
	End Function

End Class
