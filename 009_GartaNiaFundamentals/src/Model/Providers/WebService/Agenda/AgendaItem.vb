' Forwards agenda item operations to a remote service instead of touching storage locally. Every
' method fills a Provider.Request with named parameters, passes it with a fixed numeric code to
' Execute on the web service provider, and turns the returned Response into its result. Agenda
' items and import items travel as XML text from ToXmlString and are rebuilt with FromXml or
' FromXmlString. A null reply from the server is mapped per method: Nothing for single-item loads,
' 0 for returned ids, and a new empty list for list loads.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.Webservice.Agenda

    Public Class AgendaItem : Inherits Model.Providers.Agenda.AgendaItem

        ''' <summary>
        ''' The provider passed here must be this namespace's Provider type, because
        ''' WebServiceProvider casts the base Provider back to it on every call and CType throws
        ''' InvalidCastException otherwise.
        ''' </summary>
        Sub New(ByVal provider As Provider)
            MyBase.new(provider)
        End Sub

        ''' <summary>
        ''' The cast is repeated on each access rather than stored, so it always reflects whatever
        ''' the base class holds as Provider.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider() As Provider
            Get
                Return CType(Me.Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' The action enum is sent as its integer value, so its numeric members must match what the
        ''' server expects. The reply text is parsed with CInt, e.g. "57" returns 57. Non-numeric
        ''' text throws, and there is no ServerReturnedNull check here.
        ''' </summary>
        Public Overrides Function Save(ByVal agendaItem As Model.Agenda.AgendaItem, ByVal logAction As Boolean, ByVal action As Enums.AgendaItemHistoryAction) As Integer
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItem", agendaItem.ToXmlString)
            request.Parameters.Add("logAction", logAction)
            request.Parameters.Add("action", CInt(action))
            Return CInt(WebServiceProvider.Execute(10620001, request).ToString)
        End Function

        Public Overrides Function LoadById(ByVal agendaItemId As Integer) As Model.Agenda.AgendaItem
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            Dim response As Provider.Response = WebServiceProvider.Execute(10620002, request)
            ' ServerReturnedNull marks that no item exists for the id, which reaches the caller as
            ' Nothing rather than an exception, so callers must test for Nothing.
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            ' The base Provider is handed to FromXml, so the rebuilt item is tied to this provider
            ' rather than created standalone.
            Return Model.Agenda.AgendaItem.FromXml(Provider, response.ToXmlElement)

        End Function

        ''' <summary>
        ''' Follows the same request, null-check and rebuild pattern as LoadById, but selects the
        ''' item by its decision id.
        ''' </summary>
        Public Overrides Function LoadByDecisionId(ByVal decisionId As Integer) As Model.Agenda.AgendaItem
            Dim request As New Provider.Request()
            request.Parameters.Add("decisionId", decisionId)
            Dim response As Provider.Response = WebServiceProvider.Execute(10620029, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return Model.Agenda.AgendaItem.FromXml(Provider, response.ToXmlElement)

        End Function

        ''' <summary>
        ''' The response is discarded, so a failure surfaces only if Execute itself throws.
        ''' </summary>
        Public Overrides Sub Delete(ByVal agendaItemId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            WebServiceProvider.Execute(10620003, request)
        End Sub

        ''' <summary>
        ''' Both ids go in one request, so the exchange of their sort positions happens in a single
        ''' server call.
        ''' </summary>
        Public Overrides Sub SwitchSorting(ByVal agendaItemId1 As Integer, ByVal agendaItemId2 As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId1", agendaItemId1)
            request.Parameters.Add("agendaItemId2", agendaItemId2)
            WebServiceProvider.Execute(10620016, request)

        End Sub

        ''' <summary>
        ''' This overload sets one explicit sorting value for a single item.
        ''' </summary>
        Public Overrides Sub SaveSorting(ByVal agendaItemId As Integer, ByVal sorting As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            request.Parameters.Add("sorting", sorting)
            WebServiceProvider.Execute(10620036, request)
        End Sub


        ''' <summary>
        ''' A Nothing list sends no request at all, while an empty list is still serialized and
        ''' sent. All positions go to the server in one call.
        ''' </summary>
        Public Overrides Sub SaveSorting(ByVal agendaItemsList As GartaNiaObjectList(Of Model.Agenda.AgendaItem))
            If agendaItemsList IsNot Nothing Then
                Dim request As New Provider.Request()
                request.Parameters.Add("agendaItemsList", agendaItemsList.ToXmlString)
                WebServiceProvider.Execute(10620037, request)

            End If

        End Sub


        ''' <summary>
        ''' Returns the id parsed from the reply. A null reply yields 0, so callers can treat 0 as
        ''' no copy created.
        ''' </summary>
        Public Overrides Function CopyToAdditionalCommittee(ByVal agendaItem As Model.Agenda.AgendaItem, ByVal newCommitteeId As Integer) As Integer
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItem", agendaItem.ToXmlString)
            request.Parameters.Add("newCommitteeId", newCommitteeId)
            Dim response As Provider.Response = WebServiceProvider.Execute(10620006, request)

            If response.ServerReturnedNull Then
                Return 0
            End If
            Return CType(response.ToString, Integer)
        End Function

        Public Overrides Function CopyToOutbox(ByVal agendaItemId As Integer) As Integer
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)

            ' The culture name is read from the calling thread at call time, e.g. "en-US", so
            ' callers on threads with different cultures send different values.
            Dim currentCulture As String = System.Globalization.CultureInfo.CurrentCulture.Name
            request.Parameters.Add("cultureName", currentCulture)
            Dim response As Provider.Response = WebServiceProvider.Execute(10620015, request)

            If response.ServerReturnedNull Then
                Return 0
            End If
            Return CType(response.ToString, Integer)
        End Function

        ''' <summary>
        ''' Differs from MoveToOtherCommitteeQueue only in the numeric code sent; the parameters are
        ''' identical.
        ''' </summary>
        Public Overrides Sub MoveToOtherCommitteeDraft(ByVal agendaItemId As Integer, ByVal newCommitteeId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            request.Parameters.Add("newCommitteeId", newCommitteeId)
            WebServiceProvider.Execute(10620008, request)
        End Sub


        Public Overrides Sub MoveToOtherCommitteeQueue(ByVal agendaItemId As Integer, ByVal newCommitteeId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            request.Parameters.Add("newCommitteeId", newCommitteeId)
            WebServiceProvider.Execute(10620009, request)

        End Sub


        ''' <summary>
        ''' Takes only the item id, so any target is left to the server.
        ''' </summary>
        Public Overrides Sub MoveToQueue(ByVal agendaItemId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            WebServiceProvider.Execute(10620007, request)

        End Sub

        ''' <summary>
        ''' The meeting id travels alongside the item id in the same request.
        ''' </summary>
        Public Overrides Sub MoveToMeeting(ByVal agendaItemId As Integer, ByVal meetingId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            request.Parameters.Add("meetingId", meetingId)
            WebServiceProvider.Execute(10620013, request)

        End Sub

        Public Overrides Sub ReturnToDraftFolder(ByVal agendaItemId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            WebServiceProvider.Execute(10620011, request)
        End Sub

        Public Overrides Sub ReturnToQueue(ByVal agendaItemId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            WebServiceProvider.Execute(10620014, request)
        End Sub


        Public Overrides Function LoadFixedItemsForImport(ByVal committeeId As Integer, ByVal meetingId As Integer) As GartaNiaObjectList(Of Model.Agenda.FixedAgendaItemForImport)
            Dim request As New Provider.Request()
            request.Parameters.Add("committeeId", committeeId)
            request.Parameters.Add("meetingId", meetingId)
            Dim response As Provider.Response = WebServiceProvider.Execute(10620030, request)
            ' A null reply gives a new empty list rather than Nothing, so callers can iterate the
            ' result without a check.
            If response.ServerReturnedNull Then
                Return New GartaNiaObjectList(Of Model.Agenda.FixedAgendaItemForImport)
            Else
                ' This list is rebuilt from an XmlElement without a provider, unlike
                ' LoadOriginatedInCase, which parses the raw text with Provider.AgendaItem.
                Return GartaNiaObjectList(Of Model.Agenda.FixedAgendaItemForImport).FromXml(response.ToXmlElement)
            End If

        End Function

        Public Overrides Function ImportFixedItem(ByVal meetingId As Integer, item As Model.Agenda.FixedAgendaItemForImport) As Integer
            Dim request As New Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            request.Parameters.Add("item", item.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(10620031, request)
            ' A null reply means nothing was imported and is reported as 0. Otherwise the reply
            ' text is converted to the new id.
            If response.ServerReturnedNull Then
                Return 0
            Else
                Return CType(response.ToString, Integer)
            End If
        End Function

        Public Overrides Function LoadOriginatedInCase(ByVal meetingId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaItem)
            Dim request As New Provider.Request()
            request.Parameters.Add("meetingId", meetingId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10620032, request)
            If response.ServerReturnedNull Then
                Return New GartaNiaObjectList(Of Model.Agenda.AgendaItem)
            Else
                ' Provider.AgendaItem is passed so that each deserialized item is bound to the
                ' agenda item provider.
                Return GartaNiaObjectList(Of Model.Agenda.AgendaItem).FromXmlString(Provider.AgendaItem, response.ToString)
            End If
        End Function

        Public Overrides Sub JournalizeDecision(ByVal agendaItemId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)

            Dim currentCulture As String = System.Globalization.CultureInfo.CurrentCulture.Name
            request.Parameters.Add("cultureName", currentCulture)
            ' Sends the caller's current culture name, read the same way as in CopyToOutbox. The
            ' response is ignored.
            WebServiceProvider.Execute(10620033, request)
        End Sub
    End Class
End Namespace
