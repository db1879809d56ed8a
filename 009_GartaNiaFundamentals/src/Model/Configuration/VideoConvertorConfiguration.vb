' Holds the video conversion service's settings and round-trips them through the inherited Xml
' string, in the same shape as the other configuration classes: an <object> root wrapping one
' element named after the runtime type, with one attribute per setting. PackXml must run after
' properties change for Xml to reflect them. UnPackXml must run after Xml is assigned, and it
' overwrites only the properties whose attributes are present. Integers and booleans go through
' the base GetInteger and GetBoolean helpers, and the thumbnail choice is read back as an integer
' through the ThumbnailType enum.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class VideoConvertorConfiguration
    Inherits Configuration
    Implements ISleep

    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
      Type = ConfigurationEnum.VideoConvertor
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "GartaNia Video Conversion Service"
      End Get
    End Property

#Region " Sleep "

    Private _Sleep As Int32 = 20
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

#Region " ConvertVideoToH264 "

    ''' <summary>
    ''' There is no initialiser, so a new instance starts at False until UnPackXml finds
    ''' convertVideoToH264.
    ''' </summary>
    Private _ConvertVideoToH264 As Boolean
    ''' <summary>
    ''' Unlike Sleep and ClearLogAtSizeMb, this and the later properties carry no Category
    ''' attribute, so designers that group by Category leave them out of the Properties group.
    ''' </summary>
    Public Property ConvertVideoToH264 As Boolean
      Get
        Return _ConvertVideoToH264
      End Get
      Set(ByVal value As Boolean)
        _ConvertVideoToH264 = value
      End Set
    End Property
#End Region

#Region " ExtractThumbnailType "
    ''' <summary>
    ''' Members take the implicit values 0, 1 and 2 in declaration order, and UnPackXml maps the
    ''' stored integer back by that value. Reordering or inserting members therefore changes what
    ''' existing saved settings mean.
    ''' </summary>
    Public Enum ThumbnailType
      FirstSecond
      MiddleOfVideo
      Extract5Images
    End Enum

    ''' <summary>
    ''' The default, Extract5Images (value 2), applies whenever the stored XML has no
    ''' extractThumbnailType attribute.
    ''' </summary>
    Private _ExtractThumbnailType As ThumbnailType = ThumbnailType.Extract5Images
    Public Property ExtractThumbnailType As ThumbnailType
      Get
        Return _ExtractThumbnailType
      End Get
      Set(ByVal value As ThumbnailType)
        _ExtractThumbnailType = value
      End Set
    End Property
#End Region

#Region " LogFfmpegInfo "

    Private _LogFfmpegInfo As Boolean = False 'Set to True to enable logging.
    Public Property LogFfmpegInfo As Boolean
      Get
        Return _LogFfmpegInfo
      End Get
      Set(ByVal value As Boolean)
        _LogFfmpegInfo = value
      End Set
    End Property
#End Region

#Region " FileCheckTimeOutInMinutes "

    Private _FileCheckTimeOutInMinutes As Int32 = 10
    Public Property FileCheckTimeOutInMinutes As Int32
      Get
        Return _FileCheckTimeOutInMinutes
      End Get
      Set(ByVal value As Int32)
        _FileCheckTimeOutInMinutes = value
      End Set
    End Property

#End Region

#Region " FfmpegInfoTimeOutInMinutes "

    Private _FfmpegTimeOutInMinutes As Int32 = 60 'default to 60 minutes
    Public Property FfmpegTimeOutInMinutes As Int32
      Get
        Return _FfmpegTimeOutInMinutes
      End Get
      Set(ByVal value As Int32)
        _FfmpegTimeOutInMinutes = value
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
      SetAttribute(xmlObject, "convertVideoToH264", ConvertVideoToH264)
      ' The enum value is handed to SetAttribute, while UnPackXml reads this attribute back with
      ' GetInteger; for example, MiddleOfVideo corresponds to 1.
      SetAttribute(xmlObject, "extractThumbnailType", ExtractThumbnailType)
      SetAttribute(xmlObject, "logFfmpegInfo", LogFfmpegInfo)
      SetAttribute(xmlObject, "fileCheckTimeOutInMinutes", FileCheckTimeOutInMinutes)
      SetAttribute(xmlObject, "ffmpegTimeOutInMinutes", FfmpegTimeOutInMinutes)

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
      ' LoadXml throws XmlException when Xml is empty or malformed, so no property is touched in
      ' that case.
      xmlDocument.LoadXml(Xml)
      Dim xmlnode As XmlElement = TryCast(xmlDocument.SelectSingleNode("object"), XmlElement)
      Dim xmlObject As XmlElement
      If xmlnode IsNot Nothing AndAlso xmlnode.HasChildNodes AndAlso xmlnode.ChildNodes.Count > 0 Then
        ' If the first child of <object> is not an element, for example a comment, TryCast yields
        ' Nothing and the block below is skipped, leaving every property as it was.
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
        If xmlObject.HasAttribute("convertVideoToH264") Then
          ConvertVideoToH264 = GetBoolean(xmlObject, "convertVideoToH264")
        End If
        If xmlObject.HasAttribute("extractThumbnailType") Then
          ' CType from Integer does not range-check, so a stored 7 gives a ThumbnailType with no
          ' named member rather than an error.
          ExtractThumbnailType = CType(GetInteger(xmlObject, "extractThumbnailType"), ThumbnailType)
        End If
        If xmlObject.HasAttribute("logFfmpegInfo") Then
          LogFfmpegInfo = GetBoolean(xmlObject, "logFfmpegInfo")
        End If
        If xmlObject.HasAttribute("fileCheckTimeOutInMinutes") Then
          FileCheckTimeOutInMinutes = GetInteger(xmlObject, "fileCheckTimeOutInMinutes")
        End If
        If xmlObject.HasAttribute("ffmpegTimeOutInMinutes") Then
          FfmpegTimeOutInMinutes = GetInteger(xmlObject, "ffmpegTimeOutInMinutes")
        End If

      End If

#If DEBUG Then
      System.Diagnostics.Debug.WriteLine(Me.GetType.FullName & ".UnpackXml took " & System.Environment.TickCount - xmlStart & " ticks")
#End If
    End Sub

#End Region

  End Class

End Namespace
