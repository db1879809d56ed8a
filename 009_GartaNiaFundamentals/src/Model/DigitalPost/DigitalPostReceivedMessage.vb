' Models one received message and tracks it through the acquired, downloaded, receipt-sent and
' failed states, with bookkeeping for retries. ToXml writes a compact attribute form that leaves
' out a zero Id, an empty UUID or error, a zero retry count and unset dates. FromXml reads each
' attribute only when it is present, so anything left out keeps its constructor default. Saving,
' loading and retrying go through the Provider's DigitalPostReceivedMessage member, and the shared
' methods pass their arguments on unchanged.
Namespace Model.DigitalPost

  Public Class DigitalPostReceivedMessage
    Inherits GartaNiaObject

    ''' <summary>
    ''' These negative sentinels are not used inside this class. The system one is an Integer like
    ''' ReceivingSystemId, and the message one is a String like the messageIdList parameter of
    ''' RetryFailed.
    ''' </summary>
    Public Const CONST_ALL_SYSTEM_ID As Integer = -1
    Public Const CONST_ALL_MESSAGE_ID As String = "-1"

    Public Sub New(provider As Provider)
      MyBase.New(provider)
      ' An empty UUID is skipped by ToXml's IsNullOrEmpty test. Assigning Nothing to a Date gives
      ' Date.MinValue, which ToXml treats as unset.
      Me.MessageUUId = ""
      Me.RetryCount = 0
      Me.LastRetry = Nothing
      Me.ReceivedDate = Nothing
    End Sub

    Public Shared Function Create(provider As Provider) As DigitalPostReceivedMessage
      Dim msg As New DigitalPostReceivedMessage(provider)
      Return msg
    End Function

    Public Property Id As Integer
    Public Property MessageUUId As String
    Public Property Processed As Boolean
    ''' <summary>
    ''' id of the receiving system
    ''' </summary>
    ''' <returns></returns>
    Public Property ReceivingSystemId As Integer
    Public Property DocumentId As Integer
    Public Property LastError As String
    Public Property Status As ReceivedMessageStatus
    Public Property RetryCount As Integer
    Public Property LastRetry As Date
    ''' <summary>
    ''' This date is the date when the message was downloaded for processing.
    ''' </summary>
    ''' <returns></returns>
    Public Property ReceivedDate As Date

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      ' An Id of 0 is not written. FromXml then leaves Id at the Integer default of 0, so the
      ' round trip keeps the value.
      If Me.Id <> 0 Then
        SetAttribute(element, "id", Me.Id)
      End If
      If String.IsNullOrEmpty(Me.MessageUUId) = False Then
        SetAttribute(element, "msgUID", Me.MessageUUId)
      End If
      SetAttribute(element, "processed", Me.Processed)
      SetAttribute(element, "rsId", Me.ReceivingSystemId)
      SetAttribute(element, "dId", DocumentId)
      ' Status is always written as its integer, so Failed is stored as "3".
      SetAttribute(element, "status", CInt(Status))
      If String.IsNullOrEmpty(LastError) = False Then
        SetAttribute(element, "lErr", Me.LastError)
      End If
      If Me.RetryCount > 0 Then
        SetAttribute(element, "rC", Me.RetryCount)
      End If

      ' In VB, comparing a Date with Nothing compares it with Date.MinValue. This means only a
      ' date that has actually been assigned is written.
      If Me.LastRetry <> Nothing Then
        SetAttribute(element, "lR", Me.LastRetry)
      End If

      If Me.ReceivedDate <> Nothing Then
        SetAttribute(element, "rD", Me.ReceivedDate)
      End If

      Return element
    End Function

    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DigitalPostReceivedMessage
      ' A wrong element name throws before any attribute is read, so nothing is partly filled in.
      If currentElement.Name <> GetType(DigitalPostReceivedMessage).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DigitalPostReceivedMessage).Name, currentElement.Name))
      End If
      Dim receivedMessage As New DigitalPostReceivedMessage(provider)
      If currentElement.HasAttribute("id") Then
        receivedMessage.Id = SerializableObject.GetInteger(currentElement, "id")
      End If

      If currentElement.HasAttribute("msgUID") Then
        receivedMessage.MessageUUId = SerializableObject.GetString(currentElement, "msgUID")
      End If

      If currentElement.HasAttribute("processed") Then
        receivedMessage.Processed = SerializableObject.GetBoolean(currentElement, "processed")
      End If

      If currentElement.HasAttribute("rsId") Then
        receivedMessage.ReceivingSystemId = SerializableObject.GetInteger(currentElement, "rsId")
      End If

      If currentElement.HasAttribute("dId") Then
        receivedMessage.DocumentId = SerializableObject.GetInteger(currentElement, "dId")
      End If

      If currentElement.HasAttribute("lErr") Then
        receivedMessage.LastError = SerializableObject.GetString(currentElement, "lErr")
      End If

      If currentElement.HasAttribute("status") Then
        ' CType does not check the range. An integer outside 0 to 3 becomes an enum value that has
        ' no name.
        receivedMessage.Status = CType(SerializableObject.GetInteger(currentElement, "status"), ReceivedMessageStatus)
      End If

      If currentElement.HasAttribute("rC") Then
        receivedMessage.RetryCount = SerializableObject.GetInteger(currentElement, "rC")
      End If

      If currentElement.HasAttribute("lR") Then
        receivedMessage.LastRetry = SerializableObject.GetDate(currentElement, "lR")
      End If

      If currentElement.HasAttribute("rD") Then
        receivedMessage.ReceivedDate = SerializableObject.GetDate(currentElement, "rD")
      End If

      Return receivedMessage
    End Function

    ''' <summary>
    ''' Values are stored as integers by ToXml, so renumbering them changes how XML that is already
    ''' stored is read back.
    ''' </summary>
    Public Enum ReceivedMessageStatus
      <Label("@ngdp_AqcuiredMemo")>
      AqquiredMemoUUId = 0
      <Label("@ngdp_DownloadedMemo")>
      DownloadedMemo = 1
      <Label("@ngdp_SentReciept")>
      SentReceipt = 2
      <Label("@general_failed")>
      Failed = 3
    End Enum

    ''' <summary>
    ''' Unlike the system classes, Save returns nothing and does not update Id. The importOnly flag
    ''' is only passed on to the provider.
    ''' </summary>
    Public Sub Save(importOnly As Boolean)
      Me.Provider.DigitalPostReceivedMessage.Save(Me, importOnly)
    End Sub

    ''' <summary>
    ''' The provider is not checked for Nothing here, so a null provider fails with a
    ''' NullReferenceException when its member is accessed.
    ''' </summary>
    Public Shared Function LoadBySystemId(provider As Provider, systemId As Integer, status As ReceivedMessageStatus, loadNotReadyForRetry As Boolean, numberOfItems As Integer, useAscSorting As Boolean, loadRetryItems As Boolean) As GartaNiaObjectList(Of DigitalPostReceivedMessage)
      Return provider.DigitalPostReceivedMessage.LoadBySystemId(systemId, status, loadNotReadyForRetry, numberOfItems, useAscSorting, loadRetryItems)
    End Function

    Public Shared Sub RetryFailed(provider As Provider, messageIdList As String)
      provider.DigitalPostReceivedMessage.RetryFailed(messageIdList)
    End Sub
  End Class

End Namespace
