' Builds a flat JSON model of an address-book company and serializes it with Newtonsoft.
' CreateJsonModelObject copies the scalar fields and converts each email, phone and address
' through that type's own factory. It turns the company's custom-data XML into a dictionary with
' the provider's help and converts the contact's parts into Part objects. The provider also
' supplies the fallback webhook starter user id.
Imports GartaNia.Fundamentals

Public Class Company
    Inherits JSON_functions.JsonModel.GartaNiaJsonModelObject

    Public Property CompanyId As Integer
    Public Property CVR As String

    Public Property NodeId As Integer
    Public Property NodeType As GartaNia.Fundamentals.Enums.NodeType = GartaNia.Fundamentals.Enums.NodeType.Contact
    Public Property ListId As Integer
    Public Property SynchronizeSource As GartaNia.Fundamentals.Enums.SynchronizeSource
    Public Property SynchronizeIdentifier As String
    Public Property Created As Date
    ''' <summary>
    ''' The -1 defaults on CreatedBy and LastEditedBy hold only until CreateJsonModelObject copies
    ''' the domain values.
    ''' </summary>
    Public Property CreatedBy As Integer = -1
    Public Property CreatedBy_Name As String
    Public Property LastEdited As Date
    Public Property LastEditedBy As Integer = -1
    Public Property LastEditedBy_Name As String

    Public Property DisplayName As String
    Public Property UrlAddress As String
    Public Property CustomData As Dictionary(Of String, Object)

    Public Property Account As String
    Public Property Disabled As Boolean

    Public Property Emails As List(Of Email)
    Public Property Phones As List(Of Phone)
    Public Property Addresses As List(Of Address)

    Public Property Parties As List(Of Part)

    ''' <summary>
    ''' This property has no ignore attribute, unlike the one on Address, so the starter user id
    ''' appears in the company JSON.
    ''' </summary>
    Public Overrides Property WebHookStarterUserId As Integer


    Public Shared Function CreateJsonModelObject(provider As GartaNia.Fundamentals.Model.Provider, company As GartaNia.Fundamentals.Model.AddressBook.Company, Optional starterId As Integer = 0) As Company
        ' A missing company gives Nothing instead of an empty model, so callers must check the
        ' result before serializing.
        If (company Is Nothing) Then
            Return Nothing
        End If

        Dim jsonModelObject As New Company
        jsonModelObject.CompanyId = company.ContactId
        jsonModelObject.CVR = company.CVR

        ' CompanyId, NodeId and ListId all take the same ContactId, and NodeType is always
        ' Contact.
        jsonModelObject.NodeId = company.ContactId
        jsonModelObject.NodeType = Enums.NodeType.Contact
        jsonModelObject.ListId = company.ContactId
        jsonModelObject.SynchronizeSource = company.SynchronizeSource
        jsonModelObject.SynchronizeIdentifier = company.SynchronizeIdentifier
        jsonModelObject.Created = company.Created
        jsonModelObject.CreatedBy = company.CreatedBy
        jsonModelObject.CreatedBy_Name = company.CreatedBy_DisplayName
        jsonModelObject.LastEdited = company.LastEdited
        jsonModelObject.LastEditedBy = company.LastEditedBy
        jsonModelObject.LastEditedBy_Name = company.LastEditedBy_DisplayName

        jsonModelObject.DisplayName = company.DisplayName
        jsonModelObject.UrlAddress = company.UrlAddress
        jsonModelObject.Account = company.Account
        jsonModelObject.Disabled = company.Disabled

        ' IIf evaluates both branches, so provider.UserId is read even when starterId is used. A
        ' starterId of 42 gives 42, while 0 or any negative value falls back to provider.UserId.
        jsonModelObject.WebHookStarterUserId = CInt(IIf(starterId > 0, starterId, provider.UserId))

        'emails
        jsonModelObject.Emails = New List(Of Email)
        ' Each collection starts as a new list, so a company with no items serializes as [] rather
        ' than null.
        For Each item As GartaNia.Fundamentals.Model.Users.EmailAddress In company.EmailAddresses
            jsonModelObject.Emails.Add(Email.CreateJsonModelObject(item))
        Next

        'phones
        jsonModelObject.Phones = New List(Of Phone)
        For Each item As GartaNia.Fundamentals.Model.Users.Phone In company.Phones

            jsonModelObject.Phones.Add(Phone.CreateJsonModelObject(item))
        Next

        'addresses
        jsonModelObject.Addresses = New List(Of Address)
        For Each item As GartaNia.Fundamentals.Model.Users.Address In company.Addresses

            jsonModelObject.Addresses.Add(Address.CreateJsonModelObject(item))
        Next

        jsonModelObject.CustomData = JSON_functions.JsonModel.GartaNiaJsonModelObject.GetDictionaryFromCustomDataXml(provider, company.CustomData, False)

        jsonModelObject.Parties = New List(Of Part)
        ' Parts is read through the Contact type that the company is cast to. When it is Nothing,
        ' Parties stays an empty list.
        Dim parts As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part) = DirectCast(company, GartaNia.Fundamentals.Model.AddressBook.Contact).Parts
        If Not parts Is Nothing Then
            For Each partItem As GartaNia.Fundamentals.Model.Part.Part In parts
                jsonModelObject.Parties.Add(JSON_functions.JsonModel.Part.CreateJsonModelObject(partItem))
            Next
        End If

        Return jsonModelObject
    End Function

    ''' <summary>
    ''' The JSON includes the nested email, phone, address and party lists, the custom data, and
    ''' WebHookStarterUserId.
    ''' </summary>
    Public Overrides Function SerializeToJson() As String
        Return Newtonsoft.Json.JsonConvert.SerializeObject(Me)
    End Function

End Class
