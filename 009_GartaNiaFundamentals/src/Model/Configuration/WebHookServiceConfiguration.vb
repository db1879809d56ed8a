' Holds the webhook service's Sleep setting and saves and restores it through the inherited Xml
' string, using the same <object>-wrapped element as the other configuration classes. Sleep
' defaults to 120 on a new instance. UnPackXml overwrites it only when the parsed element carries
' a sleep attribute, and PackXml always writes the current value.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class WebHookServiceConfiguration
    Inherits Configuration
    Implements ISleep

    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
      ' The type tag is WebHookOptions, not a member named after this class.
      Type = ConfigurationEnum.WebHookOptions
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "GartaNia Webhook Service"
      End Get
    End Property

#Region " Sleep "
    Private _Sleep As Int32 = 120 'two minutes default
    <Category("Properties")>
    Public Property Sleep As Int32 Implements ISleep.Sleep
      Get
        Return _Sleep
      End Get
      Set(ByVal value As Int32)
        _Sleep = value
      End Set
    End Property

#End Region

#Region " XML "

    Public Overrides Sub PackXml()

#If DEBUG Then
      Dim xmlStart As Int32 = System.Environment.TickCount
#End If

      Dim xmlDocument As New XmlDocument
      Dim xmlRoot As XmlElement = xmlDocument.CreateElement("object")
      Dim xmlObject As XmlElement = xmlRoot.OwnerDocument.CreateElement(Me.GetType.Name)
      xmlRoot.AppendChild(xmlObject)
      xmlDocument.AppendChild(xmlRoot)

      ' The attribute name must stay "sleep" to match the HasAttribute and GetInteger calls in
      ' UnPackXml.
      SetAttribute(xmlObject, "sleep", Sleep)

      Xml = xmlDocument.OuterXml

#If DEBUG Then
      System.Diagnostics.Debug.WriteLine(Me.GetType.FullName & ".PackXml took " & System.Environment.TickCount - xmlStart & " ticks")
#End If
    End Sub

    Public Overrides Sub UnPackXml()

#If DEBUG Then
      Dim xmlStart As Int32 = System.Environment.TickCount
#End If

      Dim xmlDocument As New XmlDocument
      xmlDocument.LoadXml(Xml)
      Dim xmlnode As XmlElement = TryCast(xmlDocument.SelectSingleNode("object"), XmlElement)
      Dim xmlObject As XmlElement
      If xmlnode IsNot Nothing AndAlso xmlnode.HasChildNodes AndAlso xmlnode.ChildNodes.Count > 0 Then
        xmlObject = TryCast(xmlnode.ChildNodes(0), XmlElement)
      Else
        xmlObject = TryCast(xmlDocument.SelectSingleNode("/*"), XmlElement)
      End If

      If xmlObject IsNot Nothing Then

        If xmlObject.HasAttribute("sleep") Then
          Sleep = GetInteger(xmlObject, "sleep")
        End If

      End If

#If DEBUG Then
      System.Diagnostics.Debug.WriteLine(Me.GetType.FullName & ".UnpackXml took " & System.Environment.TickCount - xmlStart & " ticks")
#End If
    End Sub

#End Region

  End Class

End Namespace
