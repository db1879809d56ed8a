' Handles mail room batch documents through the remote service: saving and deleting them, loading
' the unassigned and the distributed sets, and storing service activity and exception text. Each
' method builds a Provider.Request, executes the matching Job, and converts the reply. The list
' loaders send an empty request and parse the reply as XML. The activity and exception methods
' pass plain strings through untouched.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class MailRoomBatchDocument
    Inherits Model.Providers.MailRoomBatchDocument

#Region "Constructor"

    Public Sub New(provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' The document is sent as XML, and the reply text is converted to the saved id. A null reply
    ''' gives 0.
    ''' </summary>
    Public Overrides Function Save(mailRoomBatchDocument As Model.MailRoomBatchDocument) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("mailRoomBatchDocument", mailRoomBatchDocument.ToXmlString)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.SaveMailRoomBatchDocument, request)
      If response.ServerReturnedNull Then Return Nothing
      Return CInt(response.ToString)
    End Function

    ''' <summary>
    ''' No parameters are sent, so the server alone decides which documents count as unassigned.
    ''' </summary>
    Public Overrides Function LoadUnassigned() As GartaNiaObjectList(Of Model.MailRoomBatchDocument)
      Dim request As New Provider.Request
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadUnassignedMailRoomBatchDocument, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim documents As New GartaNiaObjectList(Of Model.MailRoomBatchDocument)
      Return GartaNiaObjectList(Of Model.MailRoomBatchDocument).FromXmlString(Me.Provider.MailRoomBatchDocument, response.ToString)
    End Function

    Public Overrides Sub Delete(Id As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("id", Id)
      Me.WebServiceProvider.Execute(Job.DeleteMailRoomBatchDocument, request)
    End Sub

    ''' <summary>
    ''' The activity text is stored as given. GetServiceActivity reads it back.
    ''' </summary>
    Public Overrides Sub SaveServiceActivity(activityString As String)
      Dim request As New Provider.Request
      request.Parameters.Add("activityString", activityString)
      Me.WebServiceProvider.Execute(Job.SaveServiceActivityMailRoomBatchDocument, request)
    End Sub

    ''' <summary>
    ''' There is no null check here, and the reply's ToString is returned directly.
    ''' </summary>
    Public Overrides Function GetServiceActivity() As String
      Dim request As New Provider.Request
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.GetServiceActivityMailRoomBatchDocument, request)
      Return response.ToString
    End Function

    Public Overrides Function LoadDistributed() As GartaNiaObjectList(Of Model.MailRoomBatchDocument)
      Dim request As New Provider.Request
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadDistributedMailRoomBatchDocument, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim documents As New GartaNiaObjectList(Of Model.MailRoomBatchDocument)
      Return GartaNiaObjectList(Of Model.MailRoomBatchDocument).FromXmlString(Me.Provider.MailRoomBatchDocument, response.ToString)
    End Function

    ''' <summary>
    ''' All four values travel as named string parameters, and nothing is returned to the caller.
    ''' </summary>
    Public Overrides Sub SaveException(batchName As String, scanningStation As String, batchGuid As String, exceptionString As String)
      Dim request As New Provider.Request
      request.Parameters.Add("batchGuid", batchGuid)
      request.Parameters.Add("exceptionString", exceptionString)
      request.Parameters.Add("batchName", batchName)
      request.Parameters.Add("scanningStation", scanningStation)
      Me.WebServiceProvider.Execute(Job.SaveExceptionMailRoomBatchDocument, request)
    End Sub

  End Class
End Namespace
