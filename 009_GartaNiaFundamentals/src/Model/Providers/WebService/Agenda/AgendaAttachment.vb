' Sends agenda attachment operations to a remote service. Each method builds a fresh Request and
' adds named parameters: integers as they are, and objects and lists as XML text. It then hands
' the request, with a job code, to the web-service provider's Execute. The provider given to the
' constructor is held by the base class and read back through WebServiceProvider, so every call
' goes through that one provider instance. Replies are rebuilt into model objects from XML, passed
' back as text, or ignored by the Sub operations. A reply flagged ServerReturnedNull becomes
' Nothing for loads and an empty string for the text-returning calls.
#If Not DEBUG Then
Imports GartaNia.Fundamentals.Utils
#End If
Imports GartaNia.Fundamentals.Utils.Common
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.Webservice.Agenda
    Public Class AgendaAttachment
        Inherits GartaNia.Fundamentals.Model.Providers.Agenda.AgendaAttachment

        ''' <summary>
        ''' Accepts only the web-service provider type, which is what WebServiceProvider later casts
        ''' the stored Provider back to.
        ''' </summary>
        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Narrows the base Provider to the web-service type so Execute can be reached; CType
        ''' raises InvalidCastException if the stored provider is of any other type.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return CType(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Sends the attachment as XML and returns the reply text, which VB converts to Integer on
        ''' return, e.g. "42" becomes 42; non-numeric text raises InvalidCastException.
        ''' </summary>
        Public Overrides Function Save(ByVal agendaAttachment As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment) As Integer
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaAttachment", agendaAttachment.ToXmlString)
            Return WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaAttachment_Save, request).ToString()
        End Function
        ''' <summary>
        ''' Delete and DeleteEntirely send the same single parameter and differ only in job code, so
        ''' what each one removes is decided by the service.
        ''' </summary>
        Public Overrides Sub Delete(ByVal agendaAttachmentId As Integer)
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaAttachmentId", agendaAttachmentId)
            WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaAttachment_Delete, request)
        End Sub
        Public Overrides Sub DeleteEntirely(ByVal agendaAttachmentId As Integer)
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaAttachmentId", agendaAttachmentId)
            WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaAttachment_DeleteEntirely, request)
        End Sub

        ''' <summary>
        ''' Sends one id and its sorting value as two separate integer parameters in a single call.
        ''' </summary>
        Public Overrides Sub SaveSorting(ByVal agendaAttachmentId As Integer, ByVal sorting As Integer)
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaAttachmentId", agendaAttachmentId)
            request.Parameters.Add("sorting", sorting)
            WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaAttachment_SaveSorting, request)
        End Sub

        Public Overrides Sub SaveSortingList(sortingList As GartaNiaDictionary(Of Integer, Integer))
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' A null dictionary is replaced by an empty one so ToXmlStringNew can be called and
            ' the service still receives a sortingList parameter.
            If sortingList Is Nothing Then sortingList = New GartaNiaDictionary(Of Integer, Integer)()
            request.Parameters.Add("sortingList", sortingList.ToXmlStringNew)
            WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaAttachment_SaveSortingList, request)
        End Sub

        Public Overrides Function LoadById(ByVal agendaAttachmentId As Integer) As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaAttachmentId", agendaAttachmentId)
            Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaAttachment_LoadById, request)
            ' A reply flagged null is returned as Nothing without any parsing, so callers must
            ' check the result before using it.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.Agenda.AgendaAttachment.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        Public Overrides Function LoadByAgendaItemId(ByVal agendaItemId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment)
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaAttachment_LoadByAgendaItemId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Unlike LoadById, the list is parsed from the reply's raw text, and the
                ' provider's AgendaAttachment member is passed to FromXmlString along with it.
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment).FromXmlString(Provider.AgendaAttachment, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Sends every change to one agenda item's attachments in a single service call: the added,
        ''' deleted, edited and updated lists together with the sort order.
        ''' </summary>
        Public Overrides Sub UpdateAttachments(ByVal agendaItemId As Integer, ByVal addedAttachments As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment), ByVal deletedAttachments As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment), ByVal editedAttachments As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment), ByVal updatedAttachments As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment), ByVal sortingList As GartaNiaDictionary(Of Integer, Integer))
            ' Null arguments become empty collections so all five serializations below succeed and
            ' the request always carries all six parameters, giving the service an empty list
            ' rather than a missing one.
            If addedAttachments Is Nothing Then addedAttachments = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment)()
            If deletedAttachments Is Nothing Then deletedAttachments = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment)()
            If editedAttachments Is Nothing Then editedAttachments = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment)()
            If updatedAttachments Is Nothing Then updatedAttachments = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment)()
            If sortingList Is Nothing Then sortingList = New GartaNiaDictionary(Of Integer, Integer)()
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            request.Parameters.Add("addedAttachments", addedAttachments.ToXmlString)
            request.Parameters.Add("deletedAttachments", deletedAttachments.ToXmlString)
            request.Parameters.Add("editedAttachments", editedAttachments.ToXmlString)
            request.Parameters.Add("updatedAttachments", updatedAttachments.ToXmlString)
            request.Parameters.Add("sortingList", sortingList.ToXmlStringNew)
            WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaAttachment_UpdateAttachments, request)
        End Sub

        Public Overrides Function UpdateAttachmentToTheLatestVersion(ByVal agendaAttachmentId As Integer) As String
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaAttachmentId", agendaAttachmentId)
            Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaAttachment_UpdateAttachmentToTheLatestVersion, request)
            ' Returns the reply text unchanged, or String.Empty when the reply is flagged null;
            ' CreateAttachment and SaveTitle follow the same pattern.
            If response.ServerReturnedNull Then
                Return String.Empty
            Else
                Return response.ToString()
            End If
        End Function

        Public Overrides Function CreateAttachment(ByVal addedAttachment As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment, ByVal agendaItemId As Integer) As String
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' addedAttachment is serialized with no null check, so it must not be Nothing.
            request.Parameters.Add("addedAttachment", addedAttachment.ToXmlString())
            request.Parameters.Add("agendaItemId", agendaItemId)
            Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaAttachment_CreateAttachment, request)
            If response.ServerReturnedNull Then
                Return String.Empty
            Else
                Return response.ToString()
            End If
        End Function

        Public Overrides Function SaveTitle(ByVal attachment As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment) As String
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' The whole attachment is serialized, not just its title, and the reply text is
            ' returned as is.
            request.Parameters.Add("attachment", attachment.ToXmlString())
            Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaAttachment_SaveTitle, request)
            If response.ServerReturnedNull Then
                Return String.Empty
            Else
                Return response.ToString()
            End If
        End Function

    End Class
End Namespace
