' Forwards letter mailing list entry operations to a remote server through the web service
' provider. Each method builds a Request, adds named parameters and passes it to Execute with a
' Job value. It then turns the Response into an integer, an entry, a list or a dictionary. A
' response flagged ServerReturnedNull becomes 0 for Save and Nothing for the loads, so callers
' must handle those values instead of expecting an exception.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Webservice.LetterMailing
	Public Class LetterMailingListEntry
		Inherits Model.Providers.LetterMailing.LetterMailingListEntry

#Region " Constructor "
		Public Sub New(ByVal provider As Model.Providers.Webservice.Provider)
			MyBase.New(provider)
		End Sub
#End Region

#Region " Private Properties "
        ''' <summary>
        ''' The constructor only accepts a Webservice.Provider, and this cast relies on Provider
        ''' still holding that type; any other type makes DirectCast throw InvalidCastException.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider As Model.Providers.Webservice.Provider
            Get
                Return DirectCast(Me.Provider, Model.Providers.Webservice.Provider)
            End Get
        End Property
#End Region


#Region " Public Methods "
		Public Overrides Function Save(letterMailingListEntry As Model.LetterMailing.LetterMailingListEntry) As Integer
			Dim request As New Model.Providers.WebService.Provider.Request

			' The whole entry travels as one XML string under this key, so the server receives
			' every serialized field at once.
			request.Parameters.Add("letterMailingListEntry", letterMailingListEntry.ToXmlString)

			Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SaveLetterMailingListEntry, request)

			If response.ServerReturnedNull Then
				Return 0
			Else
				' The response text must parse as an integer, e.g. "42" gives 42; non-numeric text
				' makes CInt throw.
				Return CInt(response.ToString)
			End If
		End Function

		Public Overrides Sub Delete(letterMailingListEntryId As Integer)
			Dim request As New Model.Providers.WebService.Provider.Request

			request.Parameters.Add("letterMailingListEntryId", letterMailingListEntryId)

			' The response is not read, so the caller gets no confirmation that anything was
			' deleted.
			WebServiceProvider.Execute(Job.DeleteLetterMailingListEntry, request)
		End Sub

		Public Overrides Function LoadByLetterMailingListId(ByVal letterMailingListId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.LetterMailing.LetterMailingListEntry)
			Dim request As New Model.Providers.WebService.Provider.Request

			request.Parameters.Add("letterMailingListId", letterMailingListId)

			Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadLetterMailingListEntryByLetterMailingListId, request)

			If response.ServerReturnedNull Then
				Return Nothing
			Else
				' The response is list XML, and the provider's LetterMailingListEntry member is
				' handed to FromXmlString to build each item.
				Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.LetterMailing.LetterMailingListEntry).FromXmlString(Provider.LetterMailingListEntry, response.ToString)
			End If
		End Function

		Public Overrides Function LoadById(ByVal id As Integer) As Model.LetterMailing.LetterMailingListEntry
			Dim request As New Model.Providers.WebService.Provider.Request

			request.Parameters.Add("id", id)

			Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadLetterMailingListEntryById, request)

			If response.ServerReturnedNull Then
				Return Nothing
			Else
				' Unlike the list load, a single entry is read from the response as an XML
				' element.
				Return Model.LetterMailing.LetterMailingListEntry.FromXml(Provider, response.ToXmlElement)
			End If
		End Function

        Public Overrides Function CreateEntriesForContactList(letterMailingListId As Integer, contactListId As Integer, addPrimaryPersonOnly As Boolean, addAllPersons As Boolean, includeCompaniesWithoutPersons As Boolean, addressPriority As AddressPriority, contactReplacement As String, sender As Integer) As GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Integer, String)
            Dim request As New Model.Providers.WebService.Provider.Request

            request.Parameters.Add("letterMailingListId", letterMailingListId)
            request.Parameters.Add("contactListId", contactListId)
            request.Parameters.Add("addPrimaryPersonOnly", addPrimaryPersonOnly)
            request.Parameters.Add("addAllPersons", addAllPersons)
            request.Parameters.Add("includeCompaniesWithoutPersons", includeCompaniesWithoutPersons)
            ' The enum is sent as its integer value, not as the enum itself.
            request.Parameters.Add("addressPriority", CInt(addressPriority))
            request.Parameters.Add("contactReplacement", contactReplacement)
            request.Parameters.Add("sender", sender)

            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.CreateEntriesForContactList, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The id-to-text map is parsed with FromXmlStringNew rather than the FromXmlString
                ' used for object lists in this class.
                Return GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Integer, String).FromXmlStringNew(response.ToString)
            End If
        End Function

#End Region

	End Class
End Namespace
