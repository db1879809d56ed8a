' Carries the result of a subscription check for one identifier: the identifier, whether it is
' subscribed, and an error message. Instances come from the provider-backed shared calls, from
' FromXml, or from the convenience constructors. ToXml and FromXml move all three values through
' attributes on an element named after the class.
Namespace Model.DigitalPost

Public Class SubscriptionInfo
    Inherits GartaNiaObject
    Implements ISubscriptionInfo, ICloneable


    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Fills the result directly without passing a provider; errorMessage defaults to an empty
    ''' string, matching the property default.
    ''' </summary>
    Public Sub New(CPR As String, subscribed As Boolean, Optional errorMessage As String = "")
        Me.CPR = CPR
        Me.Subscribed = subscribed
        Me.ErrMsg = errorMessage
    End Sub

    ''' <summary>
    ''' Builds an error-only result in which CPR stays "" and Subscribed stays False.
    ''' </summary>
    Public Sub New(errorMessage As String)
        Me.ErrMsg = errorMessage
    End Sub

    ''' <summary>
    ''' All three attributes are written every time, empty strings included.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        Me.SetAttribute(currentElement, "cpr", CPR)
        Me.SetAttribute(currentElement, "errMsg", ErrMsg)
        Me.SetAttribute(currentElement, "subscribed", Subscribed)
        Return currentElement
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SubscriptionInfo
        If currentElement.Name <> GetType(SubscriptionInfo).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                                         GetType(SubscriptionInfo).Name,
                                                         currentElement.Name))
        End If
        Dim returnValue As New SubscriptionInfo(provider)

        ' Each attribute is optional on read; a missing one leaves the property default, "" or
        ' False.
        If currentElement.HasAttribute("cpr") Then
            returnValue.CPR = SerializableObject.GetString(currentElement, "cpr")
        End If

        If currentElement.HasAttribute("errMsg") Then
            returnValue.ErrMsg = SerializableObject.GetString(currentElement, "errMsg")
        End If

        If currentElement.HasAttribute("subscribed") Then
            returnValue.Subscribed = SerializableObject.GetBoolean(currentElement, "subscribed")
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Passes the list strings to the provider unchanged and returns its list of results; no
    ''' argument is checked here.
    ''' </summary>
    Public Shared Function CheckNGDPSubscription(provider As Provider, systemId As Integer, cprListString As String, cvrListString As String) As GartaNiaObjectList(Of SubscriptionInfo)
        Return provider.SubscriptionInfo.CheckNGDPSubscription(systemId, cprListString, cvrListString)
    End Function

    Public Shared Function GetContactData(provider As Provider, systemId As Integer, cpr As String, cvr As String) As String
        Return provider.SubscriptionInfo.GetContactData(systemId, cpr, cvr)
    End Function

    ''' <summary>
    ''' The defaults keep both strings non-Nothing for objects built by constructors that do not set
    ''' them.
    ''' </summary>
    Public Property CPR As String = "" Implements ISubscriptionInfo.CPR
    Public Property ErrMsg As String = "" Implements ISubscriptionInfo.ErrMsg
    Public Property Subscribed As Boolean = False Implements ISubscriptionInfo.Subscribed
End Class

End Namespace
