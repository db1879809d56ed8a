' Holds the web server settings: five text values and one integer interval. The text values cover
' the client and workflow locations, the persistence database connection, the web service address
' and the conversion folder. PackXml writes each setting as an attribute on an element named after
' the runtime type inside an <object> root, and stores the text in the inherited Xml property.
' UnPackXml parses Xml and restores only the attributes it finds, reading strings through
' GetString and the interval through GetInteger. This class implements no ISleep.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class WebServerConfiguration
    Inherits Configuration

    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
      Type = ConfigurationEnum.WebServer
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "GartaNia web server"
      End Get
    End Property

#Region " ClientLocation "

    ''' <summary>
    ''' These field defaults apply until UnPackXml finds the matching attribute; a fresh instance
    ''' packed without changes writes them out as they are.
    ''' </summary>
    Private _ClientLocation As String = "C:\Temp\Client107"
    <Category("Properties")>
    Public Property ClientLocation As String
      Get
        Return _ClientLocation
      End Get
      Set(ByVal value As String)
        _ClientLocation = value
      End Set
    End Property

#End Region

#Region " Persistance DB "

    ''' <summary>
    ''' The connection string is a single attribute value, so its semicolon-separated parts are
    ''' stored and restored as one unsplit string.
    ''' </summary>
    Private _PersistanceDBConnectionString As String = "data source=YOUR_SOURCE;User id=USER;password=PASSWORD;initial catalog=DB_NAME"
    <Category("Properties")>
    Public Property PersistanceDBConnectionString As String
      Get
        Return _PersistanceDBConnectionString
      End Get
      Set(ByVal value As String)
        _PersistanceDBConnectionString = value

      End Set
    End Property

#End Region

#Region " TempWorkflowLocation "

    Private _TempWorkflowLocation As String = "YOUR SHARE NAME"
    <Category("Properties")>
    Public Property TempWorkflowLocation As String
      Get
        Return _TempWorkflowLocation
      End Get
      Set(ByVal value As String)
        _TempWorkflowLocation = value
      End Set
    End Property

#End Region

#Region " WebServer "

    Private _WebServer As String = "http://localhost/GartaNia/GartaNiaWebServer/Service.asmx"
    <Category("Properties")>
    Public Property WebServer As String
      Get
        Return _WebServer
      End Get
      Set(ByVal value As String)
        _WebServer = value
      End Set
    End Property

#End Region

#Region " ConversionServerFolder "

    Private _ConversionServerFolder As String = "\\192.168.1.163\Conversion"
    <Category("Properties")>
    Public Property ConversionServerFolder As String
      Get
        Return _ConversionServerFolder
      End Get
      Set(ByVal value As String)
        _ConversionServerFolder = value
      End Set
    End Property

#End Region

#Region " LoginIntervalBetweenRequests "

    ''' <summary>
    ''' This is the only non-string setting; it is read back with GetInteger rather than GetString.
    ''' </summary>
    Private _LoginIntervalBetweenRequests As Int32 = 2000
    <Category("Properties")>
    Public Property LoginIntervalBetweenRequests As Int32
      Get
        Return _LoginIntervalBetweenRequests
      End Get
      Set(ByVal value As Int32)
        _LoginIntervalBetweenRequests = value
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

      ' Attribute names here must match those tested in UnPackXml exactly, including case, because
      ' XML attribute names are case-sensitive. If a name is changed on only one side, that
      ' setting keeps its current value on load.
      SetAttribute(xmlObject, "clientLocation", ClientLocation)
      SetAttribute(xmlObject, "persistanceDBConnectionString", PersistanceDBConnectionString)
      SetAttribute(xmlObject, "tempWorkflowLocation", TempWorkflowLocation)
      SetAttribute(xmlObject, "webServer", WebServer)
      SetAttribute(xmlObject, "conversionServerFolder", ConversionServerFolder)
      SetAttribute(xmlObject, "loginIntervalBetweenRequests", LoginIntervalBetweenRequests)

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
      ' Lookup order: a root named object with at least one child uses its first child; otherwise
      ' the root element is used, whatever its name.
      Dim xmlnode As XmlElement = TryCast(xmlDocument.SelectSingleNode("object"), XmlElement)
      Dim xmlObject As XmlElement
      If xmlnode IsNot Nothing AndAlso xmlnode.HasChildNodes AndAlso xmlnode.ChildNodes.Count > 0 Then
        xmlObject = TryCast(xmlnode.ChildNodes(0), XmlElement)
      Else
        xmlObject = TryCast(xmlDocument.SelectSingleNode("/*"), XmlElement)
      End If

      If xmlObject IsNot Nothing Then

        If xmlObject.HasAttribute("clientLocation") Then
          ' An attribute that is present but empty still overwrites the property with whatever
          ' GetString returns for it; only a missing attribute keeps the current value.
          ClientLocation = GetString(xmlObject, "clientLocation")
        End If
        If xmlObject.HasAttribute("persistanceDBConnectionString") Then
          PersistanceDBConnectionString = GetString(xmlObject, "persistanceDBConnectionString")
        End If
        If xmlObject.HasAttribute("tempWorkflowLocation") Then
          TempWorkflowLocation = GetString(xmlObject, "tempWorkflowLocation")
        End If
        If xmlObject.HasAttribute("webServer") Then
          WebServer = GetString(xmlObject, "webServer")
        End If
        If xmlObject.HasAttribute("conversionServerFolder") Then
          ConversionServerFolder = GetString(xmlObject, "conversionServerFolder")
        End If
        If xmlObject.HasAttribute("loginIntervalBetweenRequests") Then
          ' Example: loginIntervalBetweenRequests="500" sets 500, while omitting the attribute
          ' keeps 2000 on a new instance.
          LoginIntervalBetweenRequests = GetInteger(xmlObject, "loginIntervalBetweenRequests")
        End If

      End If

#If DEBUG Then
      ' This runs only in DEBUG builds; the elapsed value comes from TickCount and is in
      ' milliseconds.
      System.Diagnostics.Debug.WriteLine(Me.GetType.FullName & ".UnpackXml took " & System.Environment.TickCount - xmlStart & " ticks")
#End If
    End Sub

#End Region

  End Class

End Namespace
