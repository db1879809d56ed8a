' Handles views through the remote service, with reads going to the offline provider whenever
' CacheExists is true. LoadAll fetches the full set once through a private overload and filters it
' on the client by TableId. LoadById searches that same result in memory. The name check, in-use
' check, delete and save go straight to the service with named parameters.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class View
    Inherits Model.Providers.View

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

    Public Overrides Function ChekName(viewId As Integer, name As String) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("viewId", viewId)
      request.Parameters.Add("name", name)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.CheckNameView, request)
      ' A null reply returns Nothing, which is False for this Boolean.
      If response.ServerReturnedNull Then Return Nothing
      Return CBool(response.ToString)
    End Function

    Public Overrides Function InUse(viewId As Integer) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("viewId", viewId)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.InUseView, request)
      If response.ServerReturnedNull Then Return Nothing
      Return CBool(response.ToString)
    End Function

    Public Overrides Sub Delete(viewId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("viewId", viewId)
      Me.WebServiceProvider.Execute(Job.DeleteView, request)
    End Sub

    Public Overrides Function LoadAll(typeLoadAll As Model.View.TypeLoadAll) As GartaNiaObjectList(Of Model.View)
      ' When CacheExists is true, the request is answered entirely by SharedOfflineProvider.View
      ' and the service is not called.
      If CacheExists Then Return Me.SharedOfflineProvider.View.LoadAll(typeLoadAll)
      Dim views As GartaNiaObjectList(Of Model.View) = Me.LoadAll()
      If views IsNot Nothing Then
        Select Case typeLoadAll
          Case Model.View.TypeLoadAll.LoadFile
            ' The loop walks backwards so that RemoveAt never shifts an element that has not yet
            ' been checked. For TableIds [FileView, DocumentView, FileView] with LoadFile, i=2 is
            ' kept, i=1 is removed and i=0 is kept. Any typeLoadAll other than LoadFile or
            ' LoadDocument skips filtering and returns the full list.
            For i As Integer = views.Count - 1 To 0 Step -1
              If views.Item(i).TableId <> TableId.FileView Then
                views.RemoveAt(i)
              End If
            Next
          Case Model.View.TypeLoadAll.LoadDocument
            For i As Integer = views.Count - 1 To 0 Step -1
              If views.Item(i).TableId <> TableId.DocumentView Then
                views.RemoveAt(i)
              End If
            Next
        End Select
      End If
      Return views
    End Function

    Private Overloads Function LoadAll() As GartaNiaObjectList(Of Model.View)
      Dim request As New Provider.Request
      ' Always asks the server for the unfiltered set, with typeLoadAll 0. Narrowing by type
      ' happens in the public LoadAll.
      request.Parameters.Add("typeLoadAll", 0)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadAllView, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim view As New GartaNiaObjectList(Of Model.View)
      Return GartaNiaObjectList(Of Model.View).FromXmlString(Me.Provider.View, response.ToString)
    End Function

    Public Overrides Function LoadById(viewId As Integer) As Model.View
      If CacheExists Then Return Me.SharedOfflineProvider.View.LoadById(viewId)
      ' Loads every view and picks the one whose ViewId matches. When nothing matches, or the load
      ' returns Nothing, the result is Nothing.
      Dim views As GartaNiaObjectList(Of Model.View) = Me.LoadAll(Model.View.TypeLoadAll.LoadAll)
      If views IsNot Nothing AndAlso views.Where(Function(t) t.ViewId = viewId).Count <> 0 Then
        Return views.Where(Function(t) t.ViewId = viewId).First
      End If
      Return Nothing
    End Function

    Public Overrides Function Save(view As Model.View) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("view", view.ToXmlString)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.SaveView, request)
      ' There is no null check here, and the reply text is converted straight to the saved id.
      Return CInt(response.ToString)
    End Function

  End Class
End Namespace
