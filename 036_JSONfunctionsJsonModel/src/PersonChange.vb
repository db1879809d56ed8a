' Packages a person contact as a before/after pair for JSON output and decides whether anything
' meaningful changed between the two states. CreateJsonModelObject reads one source object into
' the plain properties and a second into their _before twins. Nested emails, phones, addresses,
' companies and parts are converted through each element type's own CreateJsonModelObject.
' ApproveModel then compares the two halves, handing collection comparisons to those element
' types' AreEqual helpers. SerializeToJson emits the whole object, so both halves travel together.
Imports GartaNia.Fundamentals.Model

''' <summary>
''' Each property describing the current state has a _before twin of the same type, and the factory
''' fills both halves from separate source objects.
''' </summary>
Public Class PersonChange
    Inherits GartaNiaJsonModelObject

    Public Property PersonId As Integer
    Public Property FirstName As String
    Public Property LastName As String
    Public Property CPR As String
    Public Property Position As String
    Public Property NodeId As Integer
    ''' <summary>
    ''' NodeType and NodeType_before are never assigned by the factory, so both keep this Contact
    ''' default, and ApproveModel does not compare them.
    ''' </summary>
    Public Property NodeType As GartaNia.Fundamentals.Enums.NodeType = GartaNia.Fundamentals.Enums.NodeType.Contact
    Public Property ListId As Integer
    Public Property SynchronizeSource As GartaNia.Fundamentals.Enums.SynchronizeSource
    Public Property SynchronizeIdentifier As String
    Public Property Created As DateTime
    ''' <summary>
    ''' The -1 default is overwritten by the factory. Created, CreatedBy, LastEdited, LastEditedBy
    ''' and both name fields are not compared in ApproveModel, so an edit that only touches these
    ''' audit values does not count as a change.
    ''' </summary>
    Public Property CreatedBy As Integer = -1
    Public Property CreatedBy_Name As String
    Public Property LastEdited As DateTime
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
    Public Property Companies As List(Of PersonCompany)
    ''' <summary>
    ''' Only the current side carries a starter user id; it has no _before twin and takes no part in
    ''' change detection.
    ''' </summary>
    Public Overrides Property WebHookStarterUserId As Integer
    Public Property PersonId_before As Integer
    Public Property FirstName_before As String
    Public Property LastName_before As String
    Public Property CPR_before As String
    Public Property Position_before As String
    Public Property NodeId_before As Integer
    Public Property NodeType_before As GartaNia.Fundamentals.Enums.NodeType = GartaNia.Fundamentals.Enums.NodeType.Contact
    Public Property ListId_before As Integer
    Public Property SynchronizeSource_before As GartaNia.Fundamentals.Enums.SynchronizeSource
    Public Property SynchronizeIdentifier_before As String
    Public Property Created_before As DateTime
    Public Property CreatedBy_before As Integer = -1
    Public Property CreatedBy_Name_before As String
    Public Property LastEdited_before As DateTime
    Public Property LastEditedBy_before As Integer = -1
    Public Property LastEditedBy_Name_before As String
    Public Property DisplayName_before As String
    Public Property UrlAddress_before As String
    Public Property CustomData_before As Dictionary(Of String, Object)
    Public Property Account_before As String
    Public Property Disabled_before As Boolean
    Public Property Emails_before As List(Of Email)
    Public Property Phones_before As List(Of Phone)
    Public Property Addresses_before As List(Of Address)
    Public Property Parties_before As List(Of Part)
    Public Property Companies_before As List(Of PersonCompany)

    ''' <summary>
    ''' Returns Nothing if either argument is Nothing. Both arguments are cast with DirectCast to
    ''' AddressBook.Contact, which throws InvalidCastException if the runtime object is not a
    ''' Contact. FirstName, LastName, CPR and ContactCompanies are read from the Person type
    ''' directly.
    ''' </summary>
    Public Shared Function CreateJsonModelObject(provider As GartaNia.Fundamentals.Model.Provider, person As AddressBook.Person, personBefore As AddressBook.Person, Optional starterId As Integer = 0) As PersonChange
        If person Is Nothing OrElse personBefore Is Nothing Then Return Nothing

        Dim v_Result = New PersonChange

        ' PersonId and NodeId both come from ContactId, so within one result they always hold the
        ' same value; the _before pair works the same way.
        v_Result.PersonId = DirectCast(person, AddressBook.Contact).ContactId
        v_Result.NodeId = DirectCast(person, AddressBook.Contact).ContactId
        v_Result.ListId = DirectCast(person, AddressBook.Contact).ContactTypeId
        v_Result.SynchronizeSource = DirectCast(person, AddressBook.Contact).SynchronizeSource
        v_Result.SynchronizeIdentifier = DirectCast(person, AddressBook.Contact).SynchronizeIdentifier
        v_Result.Created = DirectCast(person, AddressBook.Contact).Created
        v_Result.CreatedBy = DirectCast(person, AddressBook.Contact).CreatedBy
        v_Result.CreatedBy_Name = DirectCast(person, AddressBook.Contact).CreatedBy_DisplayName
        v_Result.LastEdited = DirectCast(person, AddressBook.Contact).LastEdited
        v_Result.LastEditedBy = DirectCast(person, AddressBook.Contact).LastEditedBy
        v_Result.LastEditedBy_Name = DirectCast(person, AddressBook.Contact).LastEditedBy_DisplayName
        v_Result.DisplayName = DirectCast(person, AddressBook.Contact).DisplayName
        v_Result.FirstName = person.FirstName
        v_Result.LastName = person.LastName
        v_Result.CPR = person.CPR
        v_Result.UrlAddress = DirectCast(person, AddressBook.Contact).UrlAddress
        v_Result.Position = DirectCast(person, AddressBook.Contact).Position
        v_Result.Account = DirectCast(person, AddressBook.Contact).Account
        v_Result.Disabled = DirectCast(person, AddressBook.Contact).Disabled
        ' IIf evaluates both branches, so provider.UserId is read even when starterId is used, and
        ' provider must not be Nothing. Values are chosen like this: starterId 42 gives 42, while
        ' 0 or -5 give the provider's user id.
        v_Result.WebHookStarterUserId = IIf(starterId > 0, starterId, provider.UserId)
        v_Result.Emails = New List(Of Email)
        v_Result.Phones = New List(Of Phone)
        v_Result.Addresses = New List(Of Address)
        v_Result.Companies = New List(Of PersonCompany)

        ' EmailAddresses, Phones and Addresses are enumerated without a Nothing check, unlike
        ' ContactCompanies and Parts below, so the source must supply these three collections.
        For Each v_email As GartaNia.Fundamentals.Model.Users.EmailAddress In DirectCast(person, AddressBook.Contact).EmailAddresses
            v_Result.Emails.Add(Email.CreateJsonModelObject(v_email))
        Next
        For Each p As GartaNia.Fundamentals.Model.Users.Phone In DirectCast(person, AddressBook.Contact).Phones
            v_Result.Phones.Add(Phone.CreateJsonModelObject(p))
        Next
        For Each p As GartaNia.Fundamentals.Model.Users.Address In DirectCast(person, AddressBook.Contact).Addresses
            v_Result.Addresses.Add(Address.CreateJsonModelObject(p))
        Next

        ' Each dictionary entry pairs a company with the contact's position there and becomes one
        ' PersonCompany. When ContactCompanies is Nothing, Companies stays an empty list rather
        ' than Nothing.
        If person.ContactCompanies IsNot Nothing Then
            For Each kvp As KeyValuePair(Of AddressBook.Company, AddressBook.ContactPosition) In person.ContactCompanies
                v_Result.Companies.Add(PersonCompany.CreateJsonModelObject(kvp))
            Next
        End If

        ' Custom data is converted from the contact's custom-data XML into a dictionary. The final
        ' argument is False for the current side and True for the before side.
        v_Result.CustomData = GartaNiaJsonModelObject.GetDictionaryFromCustomDataXml(provider, DirectCast(person, AddressBook.Contact).CustomData, False)
        ' Parties is always created, so it ends up empty rather than Nothing when the contact has
        ' no Parts.
        v_Result.Parties = New List(Of Part)

        If DirectCast(person, AddressBook.Contact).Parts IsNot Nothing Then
            For Each operationParty As GartaNia.Fundamentals.Model.Part.Part In DirectCast(person, AddressBook.Contact).Parts
                v_Result.Parties.Add(Part.CreateJsonModelObject(operationParty))
            Next
        End If

        ' From here the same field mapping is repeated against personBefore, filling only the
        ' _before properties.
        v_Result.PersonId_before = DirectCast(personBefore, AddressBook.Contact).ContactId
        v_Result.NodeId_before = DirectCast(personBefore, AddressBook.Contact).ContactId
        v_Result.ListId_before = DirectCast(personBefore, AddressBook.Contact).ContactTypeId
        v_Result.SynchronizeSource_before = DirectCast(personBefore, AddressBook.Contact).SynchronizeSource
        v_Result.SynchronizeIdentifier_before = DirectCast(personBefore, AddressBook.Contact).SynchronizeIdentifier
        v_Result.Created_before = DirectCast(personBefore, AddressBook.Contact).Created
        v_Result.CreatedBy_before = DirectCast(personBefore, AddressBook.Contact).CreatedBy
        v_Result.CreatedBy_Name_before = DirectCast(personBefore, AddressBook.Contact).CreatedBy_DisplayName
        v_Result.LastEdited_before = DirectCast(personBefore, AddressBook.Contact).LastEdited
        v_Result.LastEditedBy_before = DirectCast(personBefore, AddressBook.Contact).LastEditedBy
        v_Result.LastEditedBy_Name_before = DirectCast(personBefore, AddressBook.Contact).LastEditedBy_DisplayName
        v_Result.DisplayName_before = DirectCast(personBefore, AddressBook.Contact).DisplayName
        v_Result.FirstName_before = personBefore.FirstName
        v_Result.LastName_before = personBefore.LastName
        v_Result.CPR_before = personBefore.CPR
        v_Result.UrlAddress_before = DirectCast(personBefore, AddressBook.Contact).UrlAddress
        v_Result.Position_before = DirectCast(personBefore, AddressBook.Contact).Position
        v_Result.Account_before = DirectCast(personBefore, AddressBook.Contact).Account
        v_Result.Disabled_before = DirectCast(personBefore, AddressBook.Contact).Disabled
        v_Result.Emails_before = New List(Of Email)
        v_Result.Phones_before = New List(Of Phone)
        v_Result.Addresses_before = New List(Of Address)
        v_Result.Companies_before = New List(Of PersonCompany)

        For Each v_email As GartaNia.Fundamentals.Model.Users.EmailAddress In DirectCast(personBefore, AddressBook.Contact).EmailAddresses
            v_Result.Emails_before.Add(Email.CreateJsonModelObject(v_email))
        Next
        For Each p As GartaNia.Fundamentals.Model.Users.Phone In DirectCast(personBefore, AddressBook.Contact).Phones
            v_Result.Phones_before.Add(Phone.CreateJsonModelObject(p))
        Next
        For Each p As GartaNia.Fundamentals.Model.Users.Address In DirectCast(personBefore, AddressBook.Contact).Addresses
            v_Result.Addresses_before.Add(Address.CreateJsonModelObject(p))
        Next

        If personBefore.ContactCompanies IsNot Nothing Then
            For Each kvp As KeyValuePair(Of AddressBook.Company, AddressBook.ContactPosition) In personBefore.ContactCompanies
                v_Result.Companies_before.Add(PersonCompany.CreateJsonModelObject(kvp))
            Next
        End If


        ' The before-side conversion passes True where the current side passed False; the effect
        ' of that flag lives in GetDictionaryFromCustomDataXml.
        v_Result.CustomData_before = GartaNiaJsonModelObject.GetDictionaryFromCustomDataXml(provider, DirectCast(personBefore, AddressBook.Contact).CustomData, True)
        v_Result.Parties_before = New List(Of Part)

        If DirectCast(personBefore, AddressBook.Contact).Parts IsNot Nothing Then
            For Each operationParty As GartaNia.Fundamentals.Model.Part.Part In DirectCast(personBefore, AddressBook.Contact).Parts
                v_Result.Parties_before.Add(Part.CreateJsonModelObject(operationParty))
            Next
        End If

        Return v_Result
    End Function

    ''' <summary>
    ''' Uses Newtonsoft default settings on every public property, so the output carries both the
    ''' current values and the _before values side by side.
    ''' </summary>
    Public Overrides Function SerializeToJson() As String
        Return Newtonsoft.Json.JsonConvert.SerializeObject(Me)
    End Function

    ''' <summary>
    ''' Returns True as soon as any compared pair differs. Because decider is True, each decider =
    ''' (a &lt;&gt; b) term is just a &lt;&gt; b. OrElse stops at the first difference, so the
    ''' collection helpers run only when every scalar pair matches. VB string comparison treats
    ''' Nothing and an empty string as equal, so a name going from Nothing to empty is not a change.
    ''' For example, FirstName "Anne" with FirstName_before "Ann" returns True without calling any
    ''' IsChanged helper.
    ''' </summary>
    Public Overrides Function ApproveModel() As Boolean
        Dim v_Result As Boolean = False

        Dim decider As Boolean = True
        If decider = (PersonId <> PersonId_before) OrElse
           decider = (NodeId <> NodeId_before) OrElse
           decider = (ListId <> ListId_before) OrElse
           decider = (SynchronizeSource <> SynchronizeSource_before) OrElse
           decider = (SynchronizeIdentifier <> SynchronizeIdentifier_before) OrElse
           decider = (DisplayName <> DisplayName_before) OrElse
           decider = (FirstName <> FirstName_before) OrElse
           decider = (LastName <> LastName_before) OrElse
           decider = (CPR <> CPR_before) OrElse
           decider = (UrlAddress <> UrlAddress_before) OrElse
           decider = (Position <> Position_before) OrElse
           decider = (Account <> Account_before) OrElse
           decider = (Disabled <> Disabled_before) OrElse
           decider = GartaNiaJsonModelObject.IsChangedCustomData(CustomData, CustomData_before) OrElse
           decider = IsChangedEmails() OrElse
           decider = IsChangedPhones() OrElse
           decider = IsChangedAddresses() OrElse
           decider = IsChangedParties() OrElse
           decider = IsChangedPersonCompanies() Then
            v_Result = True
        End If
        Return v_Result
    End Function

    ''' <summary>
    ''' Each IsChanged helper negates the matching element type's equality check of the current list
    ''' against its _before list.
    ''' </summary>
    Private Function IsChangedEmails() As Boolean
        Return Not Email.AreEqualEmails(Emails, Emails_before)
    End Function

    Private Function IsChangedPhones() As Boolean
        Return Not Phone.AreEqualPhones(Phones, Phones_before)
    End Function

    Private Function IsChangedAddresses() As Boolean
        ' AreEqualAddresss is called by its name as it stands on Address.
        Return Not Address.AreEqualAddresss(Addresses, Addresses_before)
    End Function

    Private Function IsChangedParties() As Boolean
        Return Not Part.AreEqualParties(Parties, Parties_before)
    End Function

    ''' <summary>
    ''' Compares the company/position entries built from ContactCompanies on each side.
    ''' </summary>
    Private Function IsChangedPersonCompanies() As Boolean
        Return Not PersonCompany.AreEqualPersonCompanies(Companies, Companies_before)
    End Function

End Class
