' Abstract contract for subscriptions: load by id, owner, object or all; save one or many; delete
' by id or by object; list those ready to send; and look up an id from an object plus a subscribed
' user. Objects are identified throughout by a recordId and Enums.TableId pair, and the base adds
' only the constructor and XML parsing.
Imports System.Xml
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
  Public MustInherit Class Subscription
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Subscription.Subscription)

    Public MustOverride Function LoadById(ByVal subscriptionId As Integer) As GartaNia.Fundamentals.Model.Subscription.Subscription
    Public MustOverride Function Save(ByVal subscription As GartaNia.Fundamentals.Model.Subscription.Subscription) As Integer
    ''' <summary>
    ''' The extra ids arrive as one String whose format caller and implementation must share, and
    ''' the Integer result matches that of Save.
    ''' </summary>
    Public MustOverride Function SaveMultiple(ByVal subscription As GartaNia.Fundamentals.Model.Subscription.Subscription, ByVal listOfIds As String) As Integer
    Public MustOverride Sub Delete(ByVal subscriptionId As Integer)
    Public MustOverride Function LoadByOwnerId(ByVal ownerId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.Subscription)
    ''' <summary>
    ''' Returns a single Subscription, while LoadAllByObject returns a list for the same recordId
    ''' and tableId pair.
    ''' </summary>
    Public MustOverride Function LoadByObject(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As GartaNia.Fundamentals.Model.Subscription.Subscription
    Public MustOverride Sub DeleteByObject(ByVal recordId As Integer, ByVal tableId As Enums.TableId)
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.Subscription)
    Public MustOverride Function LoadAllByObject(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.Subscription)
    Public MustOverride Function LoadReadyToSendMessage() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.Subscription)
    Public MustOverride Function GetSubscriptionIdByObjectAndSubscribedUserId(ByVal recordId As Integer, ByVal tableId As Enums.TableId, ByVal subscribedUserId As Integer) As Integer


    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Subscription.Subscription
      Return GartaNia.Fundamentals.Model.Subscription.Subscription.FromXml(Provider, currentElement)
    End Function

  End Class
End Namespace
