' Represents a link between a person and a company, holding the person's position, two primary
' flags and the company's display name. Instances come from the shared Create overloads or
' FromXml. They are written out with ToXml. The shared load methods check the provider and pass
' the call on to provider.CompanyPersonRelation. ConvertToContactCompaniesDictionary turns a
' loaded list into Company-to-ContactPosition pairs for callers that work with companies rather
' than relations.
Imports GartaNia.Fundamentals.SerializableObject

Namespace Model.AddressBook

	Public Class CompanyPersonRelation
		Inherits GartaNiaObject

		''' <summary>
		''' Friend scope means code outside the assembly must go through Create or FromXml to get an
		''' instance.
		''' </summary>
		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#Region " Properties "

		Public Property PersonId As Integer

		Public Property CompanyId As Integer

		Public Property DisplayName_Company As String

		Public Property ContactPositionId As Integer

		Public Property IsPrimaryPerson As Boolean

		Public Property IsPrimaryCompany As Boolean

#End Region

#Region " Shared Methods, Functions"

		Public Shared Function Create(provider As Provider) As CompanyPersonRelation
			If provider Is Nothing Then Throw New System.ArgumentNullException("provider")

			Return New CompanyPersonRelation(provider)
		End Function

		''' <summary>
		''' Copies the company's ContactId and DisplayName so a Company can later be rebuilt from
		''' the relation alone. Both primary flags are left False.
		''' </summary>
		Public Shared Function Create(provider As Provider, personId As Integer, company As Company,
									  contactPositionId As Integer) _
																	   As CompanyPersonRelation
			If provider Is Nothing Then Throw New System.ArgumentNullException("provider")

			Return New CompanyPersonRelation(provider) With {
				.PersonId = personId,
				.CompanyId = company.ContactId,
				.DisplayName_Company = company.DisplayName,
				.ContactPositionId = contactPositionId
			}
		End Function

#End Region

#Region " Methods, Functions"

		''' <summary>
		''' Adds the ids and flags as attributes on the element that the base class creates under
		''' parentElement. DisplayName_Company is not among the attributes written.
		''' </summary>
		Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

			SetAttribute(element, "personId", PersonId)
			SetAttribute(element, "companyId", CompanyId)
			SetAttribute(element, "contactPositionId", ContactPositionId)
			SetAttribute(element, "isPrimaryPerson", IsPrimaryPerson)
			SetAttribute(element, "isPrimaryCompany", IsPrimaryCompany)

			Return element
		End Function

		Public Shared Function FromXml(provider As Provider,
									   currentElement As System.Xml.XmlElement) As CompanyPersonRelation
			' The element name must equal the class name exactly. For example, an element named
			' "Company" throws an ArgumentException before any attribute is read.
			If currentElement.Name <> GetType(CompanyPersonRelation).Name Then _
																   Throw New System.ArgumentException(
						String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
									  GetType(CompanyPersonRelation).Name, currentElement.Name))

			Return New CompanyPersonRelation(provider) With {
				.PersonId = GetInteger(currentElement, "personId"),
				.CompanyId = GetInteger(currentElement, "companyId"),
				.ContactPositionId = GetInteger(currentElement, "contactPositionId"),
				.IsPrimaryPerson = GetBoolean(currentElement, "isPrimaryPerson"),
				.IsPrimaryCompany = GetBoolean(currentElement, "isPrimaryCompany")
			}
		End Function

		Public Shared Function _
				LoadCompanyPersonRelationsByPersonId(provider As Provider, personId As Integer) _
																								As _
				GartaNiaObjectList(Of CompanyPersonRelation)
			If provider Is Nothing Then Throw New System.ArgumentNullException("provider")

			Return provider.CompanyPersonRelation.LoadCompanyPersonRelationsByPersonId(personId)
		End Function

		Public Shared Function _
				LoadCompanyPersonRelationsByCompanyId(provider As Provider, companyId As Integer) _
																							   As _
				GartaNiaObjectList(Of CompanyPersonRelation)
			If provider Is Nothing Then Throw New System.ArgumentNullException("provider")

			Return provider.CompanyPersonRelation.LoadCompanyPersonRelationsByCompanyId(companyId)
		End Function

		''' <summary>
		''' Passes the lookup for the person's primary company name straight to the provider after
		''' the null check.
		''' </summary>
		Public Shared Function GetPrimaryCompanyRelationName(provider As Provider,
															 personId As Integer) As String
			If provider Is Nothing Then Throw New System.ArgumentNullException("provider")

			Return provider.CompanyPersonRelation.GetPrimaryCompanyRelationName(personId)
		End Function

		Public Shared Function _
				ConvertToContactCompaniesDictionary(provider As Provider,
													companyPersonRelations _
														As GartaNiaObjectList(
														Of CompanyPersonRelation)) _
																			   As _
				GartaNiaDictionary(Of Company, ContactPosition)
			' Each relation becomes one entry, with a newly created Company as the key and a new
			' ContactPosition as the value.
			Dim contactCompaniesDictionary As _
				New GartaNiaDictionary(Of Company, ContactPosition)
			For Each companyPersonRelation As CompanyPersonRelation In companyPersonRelations
				' The Company gets only its id, display name and primary flag, taken from the
				' relation's company-side fields. The person-side flag IsPrimaryPerson is not
				' carried over.
				Dim company As Company = company.Create(provider)
				company.ContactId = companyPersonRelation.CompanyId
				company.DisplayName = companyPersonRelation.DisplayName_Company
				company.IsPrimary = companyPersonRelation.IsPrimaryCompany
				' The ContactPosition gets only its id. Its other data would have to be loaded
				' separately.
				Dim contactPosition As ContactPosition = contactposition.Create(provider)
				contactPosition.ContactPositionId = companyPersonRelation.ContactPositionId
				contactCompaniesDictionary.Add(company, contactPosition)
			Next
			Return contactCompaniesDictionary
		End Function

		''' <summary>
		''' Empty override, so calling Reload leaves the current property values unchanged.
		''' </summary>
		Public Overrides Sub Reload()
		End Sub

#End Region
	End Class

End Namespace
