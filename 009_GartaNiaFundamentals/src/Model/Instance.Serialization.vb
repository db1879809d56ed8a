' Converts an Instance to and from an XML element whose attributes mirror its properties. ToXml
' writes every listed property. FromXml always reads seven core attributes and reads the rest only
' when they are present, so XML that omits them still loads and leaves those properties at their
' defaults. Attribute names must match on both sides: WorkflowServerName travels as
' workflowServiceName and MailRoomImportServerName as mailRoomImportServiceName.
' CVRImporterServerName is not carried.
Imports System.Xml

Namespace Model
  Partial Class Instance : Inherits GartaNiaObject

#Region "Public Factory"

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As Instance
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' Rejects any element not named exactly after the class.
      If currentElement.Name <> GetType(Instance).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Instance).Name, currentElement.Name))
      End If

      ' The Friend constructor is reachable because every partial part compiles into one class.
      Dim result As New Instance(provider)

      ' instanceId is optional, so an unsaved instance can be sent without a key, and InstanceId
      ' then stays 0.
      If (currentElement.HasAttribute("instanceId")) Then
        result.InstanceId = GetInteger(currentElement, "instanceId")
      End If
      ' These seven are read without a presence check; the result for an absent attribute depends
      ' on GetString.
      result.DatabaseName = GetString(currentElement, "databaseName")
      result.Description = GetString(currentElement, "description")
      result.WebServerURL = GetString(currentElement, "webServerURL")
      result.IndexServiceServerName = GetString(currentElement, "indexServiceServerName")
      result.NotificationServiceServerName = GetString(currentElement, "notificationServiceServerName")
      result.ActiveDirectoryService = GetString(currentElement, "activeDirectoryService")
      result.WorkflowServerName = GetString(currentElement, "workflowServiceName")
      ' XmlAttributeCollection's name indexer returns Nothing for an absent attribute, so this is
      ' the same presence test as HasAttribute above.
      If (currentElement.Attributes("dtSearchIndexingServiceServerName") IsNot Nothing) Then
        result.DtSearchIndexingServiceServerName = GetString(currentElement, "dtSearchIndexingServiceServerName")
      End If
      If (currentElement.Attributes("documentImportServiceServerName") IsNot Nothing) Then
        result.DocumentImportServiceServerName = GetString(currentElement, "documentImportServiceServerName")
      End If
      If (currentElement.Attributes("replyServerName") IsNot Nothing) Then
        result.ReplyServerName = GetString(currentElement, "replyServerName")
      End If
      If (currentElement.Attributes("imageIndexingServerName") IsNot Nothing) Then
        result.ImageIndexingServerName = GetString(currentElement, "imageIndexingServerName")
      End If
      If (currentElement.Attributes("tiffCreationServerName") IsNot Nothing) Then
        result.TIFFCreationServerName = GetString(currentElement, "tiffCreationServerName")
      End If
      If (currentElement.Attributes("propertyMonitorServerName") IsNot Nothing) Then
        result.PropertyMonitorServerName = GetString(currentElement, "propertyMonitorServerName")
      End If
      If (currentElement.Attributes("automaticDiscardingServiceServerName") IsNot Nothing) Then
        result.AutomaticDiscardingServiceServerName = GetString(currentElement, "automaticDiscardingServiceServerName")
      End If
      If (currentElement.Attributes("videoConversionServer") IsNot Nothing) Then
        result.VideoConversionServer = GetString(currentElement, "videoConversionServer")
      End If
      If (currentElement.Attributes("mailRoomImportServiceName") IsNot Nothing) Then
        result.MailRoomImportServerName = GetString(currentElement, "mailRoomImportServiceName")
      End If
      ' This is the encoded form held in ConnectionString, not the decoded text.
      If (currentElement.Attributes("connectionString") IsNot Nothing) Then
        result.ConnectionString = GetString(currentElement, "connectionString")
      End If
      If (currentElement.Attributes("dNWENotificationServiceServerName") IsNot Nothing) Then
        result.DNWENotificationServiceServerName = GetString(currentElement, "dNWENotificationServiceServerName")
      End If
      If (currentElement.Attributes("mobileAlertsService") IsNot Nothing) Then
        result.MobileAlertsService = GetString(currentElement, "mobileAlertsService")
      End If
      If (currentElement.Attributes("signingService") IsNot Nothing) Then
        result.SigningService = GetString(currentElement, "signingService")
      End If

      Return result
    End Function

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Every attribute is written even when its property is Nothing; how SetAttribute treats
    ''' Nothing decides what FromXml's presence checks later see.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim result As XmlElement

      result = MyBase.ToXml(parentElement)

      ' Always written, so an unsaved instance is sent with 0, which FromXml reads back as 0.
      SetAttribute(result, "instanceId", Me.InstanceId)
      SetAttribute(result, "databaseName", Me.DatabaseName)
      SetAttribute(result, "description", Me.Description)
      SetAttribute(result, "webServerURL", Me.WebServerURL)
      SetAttribute(result, "indexServiceServerName", Me.IndexServiceServerName)
      SetAttribute(result, "notificationServiceServerName", Me.NotificationServiceServerName)
      SetAttribute(result, "activeDirectoryService", Me.ActiveDirectoryService)
      SetAttribute(result, "dtSearchIndexingServiceServerName", Me.DtSearchIndexingServiceServerName)
      SetAttribute(result, "workflowServiceName", Me.WorkflowServerName)
      SetAttribute(result, "documentImportServiceServerName", Me.DocumentImportServiceServerName)
      SetAttribute(result, "replyServerName", Me.ReplyServerName)
      SetAttribute(result, "imageIndexingServerName", Me.ImageIndexingServerName)
      SetAttribute(result, "tiffCreationServerName", Me.TIFFCreationServerName)
      SetAttribute(result, "propertyMonitorServerName", Me.PropertyMonitorServerName)
      SetAttribute(result, "automaticDiscardingServiceServerName", Me.AutomaticDiscardingServiceServerName)
      ' Carries the encoded connection string, so the receiver must decode it with
      ' GetDecryptedConnectionString.
      SetAttribute(result, "connectionString", Me.ConnectionString)
      SetAttribute(result, "videoConversionServer", Me.VideoConversionServer)
      SetAttribute(result, "mailRoomImportServiceName", Me.MailRoomImportServerName)
      SetAttribute(result, "dNWENotificationServiceServerName", Me.DNWENotificationServiceServerName)
      SetAttribute(result, "mobileAlertsService", Me.MobileAlertsService)
      SetAttribute(result, "signingService", Me.SigningService)

      Return result
    End Function

#End Region

  End Class
End Namespace
