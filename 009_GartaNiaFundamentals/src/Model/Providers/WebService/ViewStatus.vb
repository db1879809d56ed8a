' Maintains the links between views and document statuses through the remote service. Single links
' are added or removed by the pair of view id and document status id. A whole list can be saved
' for one view as XML, and the statuses of a view can be loaded back as a parsed list.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class ViewStatus
    Inherits Model.Providers.ViewStatus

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
    ''' The link is identified only by the pair of view id and document status id, and no result is
    ''' returned.
    ''' </summary>
    Public Overrides Sub Delete(viewId As Integer, documentStatusId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("viewId", viewId)
      request.Parameters.Add("documentStatusId", documentStatusId)
      Me.WebServiceProvider.Execute(Job.DeleteViewStatus, request)
    End Sub

    Public Overrides Sub Save(viewId As Integer, documentStatusId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("viewId", viewId)
      request.Parameters.Add("documentStatusId", documentStatusId)
      Me.WebServiceProvider.Execute(Job.SaveViewStatus, request)
    End Sub

    ''' <summary>
    ''' The whole list goes in one request as XML, together with the view id it belongs to.
    ''' </summary>
    Public Overrides Sub SaveListByView(viewId As Integer, viewStatusList As GartaNiaObjectList(Of Model.ViewStatus))
      Dim request As New Provider.Request
      request.Parameters.Add("viewId", viewId)
      request.Parameters.Add("viewStatusList", viewStatusList.ToXmlString)
      Me.WebServiceProvider.Execute(Job.SaveListByViewViewStatus, request)
    End Sub

    Public Overrides Function LoadByView(view As Model.View) As GartaNiaObjectList(Of Model.ViewStatus)
      Dim request As New Provider.Request
      ' The full view is sent as XML rather than its id alone. A null reply returns Nothing,
      ' otherwise a list built with Me.Provider.ViewStatus.
      request.Parameters.Add("view", view.ToXmlString)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadByViewViewStatus, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim status As New GartaNiaObjectList(Of Model.ViewStatus)
      Return GartaNiaObjectList(Of Model.ViewStatus).FromXmlString(Me.Provider.ViewStatus, response.ToString)
    End Function

  End Class
End Namespace
