' Defines a system-generated alert whose message, body and two images are kept as XML in the
' alert's CustomData string. SetAlert and SetImage fill the private fields, PackXml writes them
' into CustomData and UnpackXml reads them back, so the fields and CustomData agree only after the
' matching call. Following is not allowed for this alert type.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Alert

  Public Class SystemAlert
    Inherits Alert

    ' User custom data template:
    ' <object>
    '   <element alertMessageBody="" alertMessage="" image="" rightImage=""/>
    ' </object>

#Region " Private vars "

    Private _AlertMessageBody As String
    Private _AlertMessage As String
    ''' <summary>
    ''' GartaNia is the default for both images and is also the value PackXml leaves out, so an
    ''' unpacked alert without image attributes keeps this default.
    ''' </summary>
    Private _Image As Images = Images.GartaNia
    Private _RightImage As Images = Images.GartaNia

#End Region

    ''' <summary>
    ''' Sets the provider through SetProvider rather than a base constructor argument, and fixes
    ''' EventType to SystemAlert.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      SetProvider(provider)
      Me.EventType = AlertEventType.SystemAlert
    End Sub

    Public Shared Shadows Function Create(ByVal provider As Provider) As SystemAlert
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New SystemAlert(provider)
    End Function

#Region " Metoder for XML serialization "

    Friend Overrides Sub PackXml()
      Dim currentXmlDocument As New XmlDocument
      Dim currentXmlElement As XmlElement
      Dim currentXmlOuterElement As XmlElement

      'Add root element in xml document that we use to store data
      currentXmlOuterElement = currentXmlDocument.CreateElement("object")
      ' The inner element is named after the runtime type, e.g. <object><SystemAlert
      ' alertMessage="Disk full"/></object> when only the message is set.
      currentXmlElement = currentXmlOuterElement.OwnerDocument.CreateElement(Me.GetType().Name)
      currentXmlOuterElement.AppendChild(currentXmlElement)
      currentXmlDocument.AppendChild(currentXmlOuterElement)

      'Add attributes
      If Not String.IsNullOrEmpty(_AlertMessageBody) Then SetAttribute(currentXmlElement, "alertMessageBody", _AlertMessageBody)
      If Not String.IsNullOrEmpty(_AlertMessage) Then SetAttribute(currentXmlElement, "alertMessage", _AlertMessage)
      If _Image <> Images.GartaNia Then SetAttribute(currentXmlElement, "image", CInt(_Image))
      If _RightImage <> Images.GartaNia Then SetAttribute(currentXmlElement, "rightImage", CInt(_RightImage))

      Me.CustomData = currentXmlDocument.OuterXml
    End Sub

    Friend Overrides Sub UnpackXml()
      Dim currentXmlDocument As New XmlDocument
      Dim currentXmlElement As XmlElement
      Dim currentXmlBaseName As XmlElement

      ' LoadXml throws XmlException if CustomData is empty or not well-formed XML.
      currentXmlDocument.LoadXml(Me.CustomData)
      currentXmlBaseName = TryCast(currentXmlDocument.SelectSingleNode("object"), XmlElement)

      ' Prefers the first child of an <object> root; if there is none, attributes are read from
      ' the document's root element itself. If that first child is not an element, TryCast gives
      ' Nothing and no field changes.
      If currentXmlBaseName IsNot Nothing AndAlso currentXmlBaseName.HasChildNodes AndAlso currentXmlBaseName.ChildNodes.Count > 0 Then
        currentXmlElement = TryCast(currentXmlBaseName.ChildNodes(0), XmlElement)
      Else
        currentXmlElement = TryCast(currentXmlDocument.SelectSingleNode("/*"), XmlElement)
      End If

      If currentXmlElement IsNot Nothing Then
        If currentXmlElement.HasAttribute("alertMessageBody") Then _AlertMessageBody = GetString(currentXmlElement, "alertMessageBody")
        If currentXmlElement.HasAttribute("alertMessage") Then _AlertMessage = GetString(currentXmlElement, "alertMessage")
        ' Images are stored as integers and cast back with CType, which does not check enum
        ' ranges, so any integer becomes an Images value.
        If currentXmlElement.HasAttribute("image") Then _Image = CType(GetInteger(currentXmlElement, "image"), Enums.Images)
        If currentXmlElement.HasAttribute("rightImage") Then _RightImage = CType(GetInteger(currentXmlElement, "rightImage"), Enums.Images)
      End If
    End Sub

    Public Overrides Function IsFollowAllowed() As Boolean
      Return False
    End Function

#End Region


    ''' <summary>
    ''' Leaves the left Image unchanged; SetImage sets that one.
    ''' </summary>
    Shadows Sub SetAlert(ByVal alertMessageBody As String, ByVal alertMessage As String, ByVal rightImage As Enums.Images)
      _AlertMessageBody = alertMessageBody
      _AlertMessage = alertMessage
      _RightImage = rightImage
    End Sub

    Shadows Sub SetImage(ByVal image As Enums.Images)
      _Image = image
    End Sub

    Public ReadOnly Property RightImage As Images
      Get
        Return _RightImage
      End Get
    End Property


    Overrides ReadOnly Property Image As Images
      Get
        Return _Image
      End Get
    End Property


    Overrides ReadOnly Property AlertMessage As String
      Get
        Return _AlertMessage
      End Get
    End Property


    Overrides ReadOnly Property AlertMessageBody As String
      Get
        Return _AlertMessageBody
      End Get
    End Property
  End Class

End Namespace
