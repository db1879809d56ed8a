' Holds the vacation service's settings (Sleep, ClearLogAtSizeMb, ServicePriority) and converts
' them to and from the inherited Xml string. PackXml builds an <object> root wrapping one element
' named after the runtime type, and writes each setting as an attribute through the base
' SetAttribute helper. UnPackXml parses Xml, finds that element and copies back only the
' attributes that are present. Set the properties and call PackXml before Xml is saved; assign Xml
' before calling UnPackXml. A missing attribute leaves the property at its current value, which on
' a new instance is the field default.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class VacationServiceConfiguration
    Inherits Configuration
    Implements ISleep
    Implements IServicePriority

    ''' <summary>
    ''' Friend limits construction to this assembly; Type is set after the base constructor runs, so
    ''' the instance is tagged as the vacation service.
    ''' </summary>
    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
      Type = ConfigurationEnum.VacationService
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "GartaNia vacation service"
      End Get
    End Property

#Region " Sleep "

    Private _Sleep As Int32 = 60
    ''' <summary>
    ''' Category groups the property under "Properties" in designers that honour
    ''' System.ComponentModel attributes.
    ''' </summary>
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

#Region " ClearLogAtSizeMb "

    Private _ClearLogAtSizeMb As Int32 = 5
    <Category("Properties")>
    Public Property ClearLogAtSizeMb As Int32
      Get
        Return _ClearLogAtSizeMb
      End Get
      Set(ByVal value As Int32)
        _ClearLogAtSizeMb = value
      End Set
    End Property

#End Region

#Region " ServicePriority "

    Private _ServicePriority As Int32 = 3
    <Category("Properties")>
    Public Property ServicePriority As Int32 Implements IServicePriority.ServicePriority
      Get
        Return _ServicePriority
      End Get
      Set(ByVal value As Int32)
        _ServicePriority = value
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

      SetAttribute(xmlObject, "sleep", Sleep)
      SetAttribute(xmlObject, "clearLogAtSizeMb", ClearLogAtSizeMb)
      SetAttribute(xmlObject, "servicePriority", ServicePriority)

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
        If xmlObject.HasAttribute("clearLogAtSizeMb") Then
          ClearLogAtSizeMb = GetInteger(xmlObject, "clearLogAtSizeMb")
        End If
        If xmlObject.HasAttribute("servicePriority") Then
          ServicePriority = GetInteger(xmlObject, "servicePriority")
        End If

      End If

#If DEBUG Then
      System.Diagnostics.Debug.WriteLine(Me.GetType.FullName & ".UnpackXml took " & System.Environment.TickCount - xmlStart & " ticks")
#End If
    End Sub

#End Region

  End Class

End Namespace
