' Forwards the letter mailing list provider's operations to a web service, each through a named
' Job. Each method fills a Request with named parameters, calls WebServiceProvider.Execute and
' converts the Response: XML text becomes lists or objects via FromXmlString and FromXml, and
' plain text becomes Integer, Boolean or UseStatus. LoadAllPersons and LoadAllCompanies fetch
' contacts of mixed types and keep only the wanted type on the client side.
' SetPropertiesForContacts first reshapes its map of parts into a map of XML strings so it can
' travel as one parameter. Methods returning no value ignore the reply.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.LetterMailing
Imports GartaNia.Fundamentals.Model.Providers.LetterMailing
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Namespace Model.Providers.Webservice.LetterMailing

    Public Class LetterMailingList
        Inherits GartaNia.Fundamentals.Model.Providers.LetterMailing.LetterMailingList

#Region "Contructors"
        ''' <summary>
        ''' The provider goes to the base constructor and is read back by the private
        ''' WebServiceProvider property below.
        ''' </summary>
        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region "Properties"
        Private ReadOnly Property WebServiceProvider As Provider
            Get
                ' Inside this class WebServiceProvider is private, so outside code reaches the
                ' provider only through the inherited Provider.
                Return CType(Provider, Provider)
            End Get
        End Property
#End Region

        Public Overrides Sub Delete(letterMailingListId As Integer)
            Dim Request As New Provider.Request
            ' Delete names its key "letterMailingListId", while LoadById, InUse and CheckName use
            ' "id".
            Request.Parameters.Add("letterMailingListId", letterMailingListId)
            WebServiceProvider.Execute(Job.LetterMailingListDelete, Request)
        End Sub

        Public Overrides Function Save(letterMailingList As GartaNia.Fundamentals.Model.LetterMailing.LetterMailingList) As Integer
            Dim Request As New Provider.Request
            ' The list is sent whole as one XML string.
            Request.Parameters.Add("letterMailingList", letterMailingList.ToXmlString)
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.LetterMailingListSave, Request)
            ' A null reply returns Nothing, which becomes 0 for this Integer result.
            If Response.ServerReturnedNull Then Return Nothing
            Return CInt(Response.ToString)
        End Function

        Public Overrides Function LoadByUserId(userId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LetterMailing.LetterMailingList)
            Dim Request As New Provider.Request
            Request.Parameters.Add("userId", userId)
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.LetterMailingListLoadByUserId, Request)
            If Response.ServerReturnedNull Then Return Nothing
            ' The reply text is parsed into a list, with Provider.LetterMailingList given to
            ' FromXmlString.
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LetterMailing.LetterMailingList).FromXmlString(Provider.LetterMailingList, Response.ToString)
        End Function

        Public Overrides Function LoadById(id As Integer) As GartaNia.Fundamentals.Model.LetterMailing.LetterMailingList
            Dim Request As New Provider.Request
            Request.Parameters.Add("id", id)
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.LetterMailingListLoadById, Request)
            If Response.ServerReturnedNull Then Return Nothing
            ' The reply is parsed as an XML element into one list object bound to this Provider.
            Return GartaNia.Fundamentals.Model.LetterMailing.LetterMailingList.FromXml(Provider, Response.ToXmlElement)
        End Function

        Public Overrides Function InUse(id As Integer) As UseStatus
            Dim Request As New Provider.Request
            Request.Parameters.Add("id", id)
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.LetterMailingListInUse, Request)
            ' The reply text is an integer that CInt parses and CType maps onto UseStatus, for
            ' example "2" gives the UseStatus member whose value is 2.
            Return CType(CInt(Response.ToString()), UseStatus)
        End Function

        Public Overrides Function CheckName(id As Integer, name As String) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            request.Parameters.Add("name", name)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LetterMailingListCheckName, request)
            ' The reply text is turned into a Boolean by CBool, for example "False" gives False.
            Return CBool(response.ToString())
        End Function

        Public Overrides Sub SetPropertiesForContacts(letterMailingListId As Integer, customdata As String, setPropertiesType As GartaNia.Fundamentals.Model.LetterMailing.LetterMailingList.ItemsType, changedParts As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Model.Part.Part)))
            Dim request As New Provider.Request()
            request.Parameters.Add("letterMailingListId", letterMailingListId)
            request.Parameters.Add("customdata", customdata)
            ' The enum is sent as its integer value.
            request.Parameters.Add("setPropertiesType", CInt(setPropertiesType))

            ' Each contact's parts are flattened into one XML string, so the whole map can travel
            ' as a single string parameter.
            Dim changedPartsDict As New GartaNiaDictionary(Of Integer, String)()
            ' A Nothing or empty changedParts leaves the dictionary empty, and the empty
            ' dictionary is still sent.
            If Not changedParts Is Nothing AndAlso changedParts.Count > 0 Then
                For Each contactId In changedParts.Keys
                    Dim partList As GartaNiaObjectList(Of Model.Part.Part) = changedParts(contactId)
                    Dim partsXmlString As String = String.Empty
                    ' A Nothing or empty part list still gets an entry, with String.Empty as its
                    ' value; for {5: [two parts], 7: empty} the map sent is {5: the two parts as
                    ' XML, 7: ""}.
                    If Not partList Is Nothing AndAlso partList.Count > 0 Then
                        partsXmlString = partList.ToXmlString()
                    End If
                    changedPartsDict.Add(contactId, partsXmlString)
                Next
            End If

            ' The string-valued dictionary is serialized with ToXmlStringNew.
            request.Parameters.Add("changedParts", changedPartsDict.ToXmlStringNew())
            ' The reply is stored but never read, so the caller learns nothing about the outcome.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LetterMailingListSetPropertiesForContacts, request)
        End Sub

        ''' <summary>Load all persons that exist in this list (personIds or personIds derived from companyIds)</summary>
        Public Overrides Function LoadAllPersons(letterMailingListId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Person)
            Dim request As New Provider.Request
            request.Parameters.Add("letterMailingListId", letterMailingListId)
            ' The server answers with contacts of any kind; the person filter runs here on the
            ' client.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LetterMailingListLoadAllPersons, request)
            If response.ServerReturnedNull Then Return Nothing
            ' The reply is parsed as generic Contact items first, so people and companies come
            ' back in one list.
            Dim contacts As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact) = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact).FromXmlString(Provider.Contact, response.ToString)
            Dim persons As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Person)
            If Not contacts Is Nothing AndAlso contacts.Count > 0 Then
                For Each contact In contacts
                    ' Only items that are Person at runtime are kept, for example a reply of two
                    ' people and one company yields two persons.
                    If TypeOf contact Is GartaNia.Fundamentals.Model.AddressBook.Person Then
                        persons.Add(DirectCast(contact, GartaNia.Fundamentals.Model.AddressBook.Person))
                    End If
                Next
            End If
            ' If no contacts come back, the result is an empty list; Nothing is returned only for
            ' a null server reply.
            Return persons
        End Function

        ''' <summary>Load all companies that exist in this list (companyIds or companyIds derived from personIds)</summary>
        Public Overrides Function LoadAllCompanies(letterMailingListId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Company)
            Dim request As New Provider.Request
            request.Parameters.Add("letterMailingListId", letterMailingListId)
            ' Same flow as LoadAllPersons with its own Job; filtering to companies again happens
            ' on the client.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LetterMailingListLoadAllCompanies, request)
            If response.ServerReturnedNull Then Return Nothing
            Dim contacts As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact) = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact).FromXmlString(Provider.Contact, response.ToString)
            Dim companies As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Company)
            If Not contacts Is Nothing AndAlso contacts.Count > 0 Then
                For Each contact In contacts
                    ' Only items that are Company at runtime are kept; people in the reply are
                    ' dropped.
                    If TypeOf contact Is GartaNia.Fundamentals.Model.AddressBook.Company Then
                        companies.Add(DirectCast(contact, GartaNia.Fundamentals.Model.AddressBook.Company))
                    End If
                Next
            End If
            Return companies
        End Function

        ''' <summary>Load all contacts that exist in this list (personIds or personIds derived from companyIds + companyIds or companyIds derived from personIds)</summary>
        Public Overrides Function LoadAllContacts(letterMailingListId As Integer, Optional loadCompanyName As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
            Dim request As New Provider.Request
            request.Parameters.Add("letterMailingListId", letterMailingListId)
            ' loadCompanyName is passed on unchanged and is False when the caller omits it.
            request.Parameters.Add("loadCompanyName", loadCompanyName)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LetterMailingListLoadAllContacts, request)
            If response.ServerReturnedNull Then Return Nothing
            ' No filtering here: people and companies come back together as Contact items.
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact).FromXmlString(Provider.Contact, response.ToString)
        End Function

        Public Overrides Function IsSharedByAnyUser(id As Integer) As Boolean
            Dim Request As New Provider.Request
            Request.Parameters.Add("id", id)
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.LetterMailingListIsSharedByAnyUser, Request)
            ' The reply text is converted straight to a Boolean with CBool.
            Return CBool(Response.ToString)
        End Function
        ''' <summary>
        ''' Copy contacts from Source to target Letter MailingList
        ''' </summary>
        Public Overrides Sub CopyContacts(sourceId As Integer, targetId As Integer)
            Dim Request As New Provider.Request
            ' Source and target go as two separately named parameters, so swapping the arguments
            ' swaps the direction of the copy.
            Request.Parameters.Add("SourceLetterMailingListId", sourceId)
            Request.Parameters.Add("TargetLetterMailingListId", targetId)
            ' The reply is stored but not read.
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.LetterMailingListCopyContacts, Request)
        End Sub

    End Class

End Namespace
