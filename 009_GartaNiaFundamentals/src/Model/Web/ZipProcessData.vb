' Carries progress figures for building a zip archive (total files and bytes, files zipped so far,
' a token and the archive name) and converts them to and from XML. Unlike the other model objects
' here, it is created without a provider, and FromXml takes none. FromXmlString parses a whole XML
' text and hands the first element under an object root to FromXml. The text is therefore expected
' to have an object element wrapping a ZipProcessData element.
Namespace Model.Web
  Public Class ZipProcessData
    Inherits GartaNiaObject

#Region "Required definitions"

    ''' <summary>
    ''' A shared file name offered to callers as a constant; nothing in this class reads or writes
    ''' that file.
    ''' </summary>
    Public Const ZipProgressFileName As String = "ZipProgress.txt"
    Public Const ZipProgressStepKoef As Integer = 100

#End Region

#Region "Properties"

    Private _TotalFiles As Integer

    Public Property TotalFiles() As Integer
      Get
        Return _TotalFiles
      End Get
      Set(ByVal value As Integer)
        _TotalFiles = value
      End Set
    End Property

    ''' <summary>
    ''' Long, unlike the counts, and read back with GetLong so large totals survive the XML round
    ''' trip.
    ''' </summary>
    Private _TotalBytes As Long

    Public Property TotalBytes() As Long
      Get
        Return _TotalBytes
      End Get
      Set(ByVal value As Long)
        _TotalBytes = value
      End Set
    End Property

    Private _ZippedFiles As Integer

    Public Property ZippedFiles() As Integer
      Get
        Return _ZippedFiles
      End Get
      Set(ByVal value As Integer)
        _ZippedFiles = value
      End Set
    End Property

    Private _Token As String

    Public Property Token() As String
      Get
        Return _Token
      End Get
      Set(ByVal value As String)
        _Token = value
      End Set
    End Property

    Private _ArchiveName As String

    Public Property ArchiveName() As String
      Get
        Return _ArchiveName
      End Get
      Set(ByVal value As String)
        _ArchiveName = value
      End Set
    End Property

#End Region

    ''' <summary>
    ''' Calls the base parameterless constructor implicitly. Token is not set here and stays Nothing
    ''' until assigned.
    ''' </summary>
    Public Sub New()
      TotalFiles = 0
      TotalBytes = 0
      ZippedFiles = 0
      ArchiveName = String.Empty
    End Sub

    Public Overrides Sub Reload()
    End Sub

#Region "Xml"
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "totalFiles", TotalFiles)
      SetAttribute(currentElement, "zippedFiles", ZippedFiles)
      SetAttribute(currentElement, "totalBytes", TotalBytes)
      SetAttribute(currentElement, "token", Token)
      SetAttribute(currentElement, "archiveName", ArchiveName)

      Return currentElement
    End Function

    Public Shared Function FromXml(ByVal currentElement As System.Xml.XmlElement) As ZipProcessData
      ' A Nothing element, which FromXmlString passes when nothing matches, fails here with
      ' NullReferenceException rather than ArgumentException.
      If currentElement.Name <> GetType(ZipProcessData).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ZipProcessData).Name, currentElement.Name))

      Dim zipProcessData As ZipProcessData = New ZipProcessData
      zipProcessData.TotalFiles = GetInteger(currentElement, "totalFiles")
      zipProcessData.ZippedFiles = GetInteger(currentElement, "zippedFiles")
      zipProcessData.TotalBytes = GetLong(currentElement, "totalBytes")
      zipProcessData.Token = GetString(currentElement, "token")
      zipProcessData.ArchiveName = GetString(currentElement, "archiveName")

      Return zipProcessData
    End Function

    Public Shared Function FromXmlString(ByVal xml As String) As ZipProcessData
      If String.IsNullOrEmpty(xml) Then
        ' Both Nothing and an empty string give Nothing instead of a parse error.
        Return Nothing
      End If
      Dim xmlDocument As New System.Xml.XmlDocument()
      ' With no resolver, external DTDs and entities referenced in the text are not fetched while
      ' loading.
      xmlDocument.XmlResolver = Nothing
      ' Malformed text throws XmlException from LoadXml.
      xmlDocument.LoadXml(xml)

      ' For example, with <object><ZipProcessData totalFiles="3" zippedFiles="1"/></object> the
      ' XPath finds the ZipProcessData element, and the result has TotalFiles 3 and ZippedFiles 1.
      ' If the root is not object or has no child element, the cast yields Nothing.
      Return FromXml(TryCast(xmlDocument.SelectSingleNode("/object/*"), System.Xml.XmlElement))
    End Function

#End Region

  End Class
End Namespace
