' Performs subscription operations through the web service: deleting, saving one or several, and
' loading by id, by owner, by attached record or all. It also loads the list produced by the
' ready-to-send job and looks up one user's subscription id on a record. Each method fills a
' Provider.Request with named arguments and runs the matching Job through WebServiceProvider, and
' records are identified by a record id together with a TableId. XML replies become a subscription
' or a GartaNiaObjectList, null replies give Nothing, and id replies are converted from text.
Namespace Model.Providers.WebService
  Public Class Subscription : Inherits Providers.Subscription

    Public Sub New(provider As Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the inherited Provider to the web-service type so that Execute can be reached. The
    ''' cast holds because the constructor accepts only that type.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As Providers.WebService.Provider
      Get
        Return CType(Me.Provider, Providers.WebService.Provider)
      End Get
    End Property

    'Delete subscription by id
    Public Overrides Sub Delete(subscriptionId As Integer)
      Dim request As New Provider.Request()

      request.Parameters.Add("subscriptionId", subscriptionId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubscriptionDelete, request)

    End Sub

    'Load subscription by id
    Public Overrides Function LoadById(subscriptionId As Integer) As Model.Subscription.Subscription
      Dim request As New Provider.Request()

      request.Parameters.Add("subscriptionId", subscriptionId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubscriptionLoadById, request)

      ' Only a non-null reply is parsed, and it is read as a single XML element.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Return Model.Subscription.Subscription.FromXml(Me.Provider, response.ToXmlElement())
      End If

    End Function

    'Save subscription and return the Id
    Public Overrides Function Save(subscription As Model.Subscription.Subscription) As Integer
      Dim request As New Provider.Request()

      request.Parameters.Add("subscription", subscription.ToXmlString())
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubscriptionSave, request)

      ' The conversion from reply text to Integer is implicit, so non-numeric text raises
      ' InvalidCastException.
      Return response.ToString() 'Return the Id
    End Function

    'Load list of all subscriptions by owner Id
    Public Overrides Function LoadByOwnerId(ownerId As Integer) As Model.GartaNiaObjectList(Of Model.Subscription.Subscription)
      Dim request As New Provider.Request()

      request.Parameters.Add("ownerId", ownerId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubscriptionLoadByOwnerId, request)

      ' A null reply gives Nothing rather than an empty list.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Dim resultList As New Model.GartaNiaObjectList(Of Model.Subscription.Subscription)()
        Return resultList.FromXmlString(Me.Provider.Subscription, response.ToString())
      End If

    End Function

    'Delete subscription by recordId and tableId
    Public Overrides Sub DeleteByObject(recordId As Integer, tableId As Enums.TableId)
      Dim request As New Provider.Request()

      request.Parameters.Add("recordId", recordId)
      request.Parameters.Add("tableId", tableId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubscriptionDeleteByObject, request)

    End Sub

    'Load subscription by recordId and tableId
    Public Overrides Function LoadByObject(recordId As Integer, tableId As Enums.TableId) As Model.Subscription.Subscription
      Dim request As New Provider.Request()

      request.Parameters.Add("recordId", recordId)
      request.Parameters.Add("tableId", tableId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubscriptionLoadByObject, request)

      ' A null reply yields Nothing; a non-null reply is parsed as a single subscription element.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Return Model.Subscription.Subscription.FromXml(Me.Provider, response.ToXmlElement())
      End If

    End Function

    'Save subscription for a list of object Ids
    Public Overrides Function SaveMultiple(subscription As Model.Subscription.Subscription, listOfIds As String) As Integer
      Dim request As New Provider.Request()

      request.Parameters.Add("subscription", subscription.ToXmlString())
      ' The id list is sent as one unparsed string alongside the serialized subscription.
      request.Parameters.Add("listOfIds", listOfIds)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubscriptionSaveMultiple, request)

      Return response.ToString() 'Return the Id
    End Function

    'Load list of all subscriptions
    Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Subscription.Subscription)
      Dim request As New Provider.Request()

      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubscriptionLoadAll, request)

      ' A null reply gives Nothing; otherwise every returned subscription is parsed into a new
      ' list.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Dim resultList As New Model.GartaNiaObjectList(Of Model.Subscription.Subscription)()
        Return resultList.FromXmlString(Me.Provider.Subscription, response.ToString())
      End If

    End Function

    ''' <summary>
    ''' Sends no parameters, so the choice of subscriptions is made entirely by the ready-to-send
    ''' job.
    ''' </summary>
    Public Overrides Function LoadReadyToSendMessage() As Model.GartaNiaObjectList(Of Model.Subscription.Subscription)
      Dim request As New WebService.Provider.Request()

      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubscriptionLoadReadyToSend, request)

      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Dim resultList As New Model.GartaNiaObjectList(Of Model.Subscription.Subscription)()
        Return resultList.FromXmlString(Me.Provider.Subscription, response.ToString())
      End If

    End Function

    ''' <summary>
    ''' Unlike LoadByObject, which parses a single element, this returns every subscription the job
    ''' reports for the record and table.
    ''' </summary>
    Public Overrides Function LoadAllByObject(recordId As Integer, tableId As Enums.TableId) As Model.GartaNiaObjectList(Of Model.Subscription.Subscription)
      Dim request As New Provider.Request()

      request.Parameters.Add("recordId", recordId)
      request.Parameters.Add("tableId", tableId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubscriptionGetAllByObject, request)

      ' A null reply yields Nothing, not an empty list.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Dim resultList As New Model.GartaNiaObjectList(Of Model.Subscription.Subscription)()
        Return resultList.FromXmlString(Me.Provider.Subscription, response.ToString())
      End If

    End Function

    Public Overrides Function GetSubscriptionIdByObjectAndSubscribedUserId(recordId As Integer, tableId As Enums.TableId, subscribedUserId As Integer) As Integer
      ' An Integer cannot hold Nothing, so this starts at 0, and 0 is also what a null or
      ' unparsable reply returns.
      Dim result As Integer = Nothing

      Dim request As New Provider.Request()

      request.Parameters.Add("recordId", recordId)
      request.Parameters.Add("tableId", tableId)
      ' The subscribed user id narrows the record-and-table lookup to a single user's
      ' subscription.
      request.Parameters.Add("subscribedUserId", subscribedUserId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubscriptionGetIdByObjectAndSubscribedUserId, request)

      If response.ServerReturnedNull() Then
        result = Nothing
      Else
        Dim responseId As Integer = Nothing
        ' TryParse keeps a bad reply from throwing: "42" gives 42, while "abc" leaves the result
        ' at 0.
        If Integer.TryParse(response.ToString(), responseId) Then
          result = responseId
        Else
          result = Nothing
        End If
      End If

      Return result
    End Function

  End Class
End Namespace
