' Forwards agenda annotated document operations to the web service, with each argument sent as a
' named request parameter under a job from Enums.Job. Single loads read the reply as one XML
' element. List loads parse the reply text as a list. Both loads give Nothing when the server
' returns null. No offline cache is checked here, so every call goes to the server.
Option Strict On
Option Explicit On
Option Infer Off
'-----------------------------------------------------------------------------------------------
Namespace Model.Providers.Webservice.Agenda
  Public Class AgendaAnnotatedDocument
    Inherits Providers.Agenda.AgendaAnnotatedDocument

    ''' <summary>
    ''' Casts the inherited Provider to the web-service type; if it holds another provider type, the
    ''' cast throws InvalidCastException when the property is first read.
    ''' </summary>
    Private ReadOnly Property WebServiceProvider() As WebService.Provider
      Get
        Return CType(Provider, WebService.Provider)
      End Get
    End Property

#Region "Constructors"

    Public Sub New(ByVal provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns the number the server replies with, parsed from the reply text by CInt. Reply text
    ''' that is not numeric makes CInt throw InvalidCastException instead of returning a default.
    ''' </summary>
    Public Overrides Function Save(AgendaAnnotatedDocument As Fundamentals.Model.Agenda.AgendaAnnotatedDocument) As Integer
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("agendaAnnotatedDocument", AgendaAnnotatedDocument.ToXmlString)
      Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaAnnotatedDocument_Save, request)
      Return CInt(response.ToString)
    End Function

    Public Overrides Sub Delete(AgendaAnnotatedDocumentId As Integer)
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("agendaAnnotatedDocumentId", AgendaAnnotatedDocumentId)
      WebServiceProvider.Execute(Enums.Job.AgendaAnnotatedDocument_Delete, request)
    End Sub

    ''' <summary>
    ''' Finds the one annotated copy for a user, original document and version. All three ids go to
    ''' the server as separate parameters.
    ''' </summary>
    Public Overrides Function LoadByOriginal(userId As Integer, originalDocumentId As Integer, originalDocumentVersionId As Integer) As Fundamentals.Model.Agenda.AgendaAnnotatedDocument
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("userId", userId)
      request.Parameters.Add("originalDocumentId", originalDocumentId)
      request.Parameters.Add("originalDocumentVersionId", originalDocumentVersionId)
      Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaAnnotatedDocument_LoadByOriginal, request)
      If response.ServerReturnedNull Then
        Return Nothing
      Else
        ' The reply is read as a single XML element, not as a list.
        Return Fundamentals.Model.Agenda.AgendaAnnotatedDocument.FromXml(Provider, response.ToXmlElement)
      End If
    End Function

    ''' <summary>
    ''' Only the original document id is sent, so unlike LoadByOriginal no user or version narrows
    ''' the result.
    ''' </summary>
    Public Overrides Function LoadAllByOriginal(originalDocumentId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaAnnotatedDocument)
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("originalDocumentId", originalDocumentId)
      Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaAnnotatedDocument_LoadAllByOriginal, request)
      If response.ServerReturnedNull Then
        Return Nothing
      Else
        Return GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaAnnotatedDocument).FromXmlString(Provider.AgendaAnnotatedDocument, response.ToString)
      End If
    End Function

    ''' <summary>
    ''' Removes the documents by meeting id in one server job, without loading them first.
    ''' </summary>
    Public Overrides Sub DeleteByMeetingId(meetingId As Integer)
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("meetingId", meetingId)
      WebServiceProvider.Execute(Enums.Job.AgendaAnnotatedDocument_DeleteByMeeting, request)
    End Sub

#End Region

  End Class
End Namespace
