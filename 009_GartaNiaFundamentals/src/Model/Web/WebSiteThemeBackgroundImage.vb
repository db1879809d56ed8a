' Describes one background image attached to a parent node (parent type plus id), pointing at a
' stored web file and carrying position, repeat, index and background-slot settings. The
' RepeatType and PositionType values carry Description strings that match CSS background-repeat
' and background-position keywords, and every enum value carries a Label key. Persistence goes
' through the provider, and the shared Save clears the pixel offsets unless the position is
' ByPixel or ByPercent. For transfer, AppenBackgroundImagesToXmlElement writes each image through
' ExportToXml with its database ids zeroed and a webFileGuid attribute added, collecting the
' referenced web files. ImportFromXml reverses this, and when saveOperation is False it re-links
' each image to an imported web file by that guid.
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Model.Base
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Web
  Public Class WebSiteThemeBackgroundImage : Inherits GartaNiaObject

#Region "Enums"
    Public Enum RepeatType
      <Description("no-repeat")>
      <Label("@General_NoRepeat")>
      NoRepeat = 0

      <Description("repeat-x")>
      <Label("@General_RepeatX")>
      RepeatX = 1

      <Description("repeat-y")>
      <Label("@General_RepeatY")>
      RepeatY = 2

      <Description("repeat")>
      <Label("@General_Repeat")>
      Repeat = 3
    End Enum

    Public Enum PositionType
      <Description("left top")>
      <Label("@General_LeftTop")>
      LeftTop = 0

      <Description("left center")>
      <Label("@General_LeftCenter")>
      LeftCenter = 1

      <Description("left bottom")>
      <Label("@General_LeftBottom")>
      LeftBottom = 2

      <Description("right top")>
      <Label("@General_RightTop")>
      RightTop = 3

      <Description("right center")>
      <Label("@General_RightCenter")>
      RightCenter = 4

      <Description("right bottom")>
      <Label("@General_RightBottom")>
      RightBottom = 5

      <Description("center top")>
      <Label("@General_CenterTop")>
      CenterTop = 6

      <Description("center center")>
      <Label("@General_CenterCenter")>
      CenterCenter = 7

      <Description("center bottom")>
      <Label("@General_CenterBottom")>
      CenterBottom = 8

      ''' <summary>
      ''' ByPercent and ByPixel have no Description, because their placement comes from PositionX
      ''' and PositionY rather than a keyword.
      ''' </summary>
      <Label("@General_ByPercent")>
      ByPercent = 9

      <Label("@General_ByPixel")>
      ByPixel = 10
    End Enum

    ''' <summary>
    ''' Values start at 1, so a freshly constructed object's BackgroundType is 0, which names no
    ''' member until something assigns it.
    ''' </summary>
    Public Enum BackgroudType
      <Label("@Workflow_Body")>
      Body = 1

      <Label("@General_Canvas")>
      Canvas = 2

      <Label("@General_SecondaryBody")>
      SecondaryBody = 3
    End Enum
#End Region ' Enums

#Region "Private fields"
    Private _WebSiteThemeBackgroundImageId As Integer
    ''' <summary>
    ''' Together with _ParentId, identifies the owning node; LoadByParentId filters on this pair.
    ''' </summary>
    Private _ParentType As NodeType
    Private _ParentId As Integer
    Private _BackgroundType As BackgroudType
    Private _WebFileId As Integer
    Private _Position As PositionType
    Private _PositionX As Integer
    Private _PositionY As Integer
    Private _Repeat As RepeatType
    Private _Index As Integer
    ''' <summary>
    ''' Cache for the WebFile property; it is not reset when WebFileId changes.
    ''' </summary>
    Private _WebFile As WebFile
#End Region ' Private fields

#Region "Constructors"
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region ' Constructors

#Region "Properties"
    Public Property WebSiteThemeBackgroundImageId() As Integer
      Get
        Return _WebSiteThemeBackgroundImageId
      End Get
      Set(ByVal value As Integer)
        _WebSiteThemeBackgroundImageId = value
      End Set
    End Property
    Public Property ParentType() As NodeType
      Get
        Return _ParentType
      End Get
      Set(value As NodeType)
        _ParentType = value
      End Set
    End Property
    Public Property ParentId() As Integer
      Get
        Return _ParentId
      End Get
      Set(ByVal value As Integer)
        _ParentId = value
      End Set
    End Property
    Public Property BackgroundType() As BackgroudType
      Get
        Return _BackgroundType
      End Get
      Set(value As BackgroudType)
        _BackgroundType = value
      End Set
    End Property
    Public Property WebFileId() As Integer
      Get
        Return _WebFileId
      End Get
      Set(ByVal value As Integer)
        _WebFileId = value
      End Set
    End Property
    Public Property Position() As PositionType
      Get
        Return _Position
      End Get
      Set(value As PositionType)
        _Position = value
      End Set
    End Property
    Public Property PositionX() As Integer
      Get
        Return _PositionX
      End Get
      Set(value As Integer)
        _PositionX = value
      End Set
    End Property
    Public Property PositionY() As Integer
      Get
        Return _PositionY
      End Get
      Set(value As Integer)
        _PositionY = value
      End Set
    End Property
    Public Property Repeat() As RepeatType
      Get
        Return _Repeat
      End Get
      Set(value As RepeatType)
        _Repeat = value
      End Set
    End Property
    Public Property Index() As Integer
      Get
        Return _Index
      End Get
      Set(ByVal value As Integer)
        _Index = value
      End Set
    End Property
    Public ReadOnly Property WebFile As WebFile
      Get
        ' Loads only for a positive WebFileId; for 0 or a negative id it returns Nothing and
        ' checks again on every read.
        If _WebFile Is Nothing AndAlso WebFileId > 0 Then
          ' Fully qualified because the property's own name, WebFile, would otherwise shadow the
          ' type name inside this class.
          _WebFile = Global.GartaNia.Fundamentals.Model.Web.WebFile.LoadById(Provider, WebFileId, String.Empty, String.Empty)
        End If
        Return _WebFile
      End Get
    End Property
#End Region ' Properties

#Region "Create"
    Public Shared Function Create(ByVal provider As Provider) As WebSiteThemeBackgroundImage
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New WebSiteThemeBackgroundImage(provider)
    End Function
#End Region ' Create

#Region "LoadById"
    Public Shared Function LoadById(ByVal provider As Provider, ByVal webSiteThemeBackgroundImageId As Integer) As WebSiteThemeBackgroundImage
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebSiteThemeBackgroundImage.LoadById(webSiteThemeBackgroundImageId)
    End Function 'LoadById
#End Region ' LoadById

#Region "Reload"
    Public Overrides Sub Reload()
    End Sub
#End Region ' Reload

#Region "ToXml"
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(element, "webSiteThemeBackgroundImageId", WebSiteThemeBackgroundImageId)
      ' Enums are written as their integer values, which is why FromXml can read them back with
      ' GetInteger.
      SetAttribute(element, "parentType", CInt(ParentType))
      SetAttribute(element, "parentId", ParentId)
      SetAttribute(element, "backgroundType", CInt(BackgroundType))
      SetAttribute(element, "webFileId", WebFileId)
      SetAttribute(element, "position", CInt(Position))
      SetAttribute(element, "positionX", PositionX)
      SetAttribute(element, "positionY", PositionY)
      SetAttribute(element, "repeat", CInt(Repeat))
      SetAttribute(element, "index", Index)
      Return element
    End Function
#End Region ' ToXml

#Region "FromXml"
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebSiteThemeBackgroundImage
      If currentElement.Name <> GetType(WebSiteThemeBackgroundImage).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebSiteThemeBackgroundImage).Name, currentElement.Name))
      ' The Integer results are assigned to enum-typed properties through implicit conversion,
      ' which the compiler accepts only with Option Strict Off.
      Return New WebSiteThemeBackgroundImage(provider) With
        {
          .WebSiteThemeBackgroundImageId = GetInteger(currentElement, "webSiteThemeBackgroundImageId"),
          .ParentType = GetInteger(currentElement, "parentType"),
          .ParentId = GetInteger(currentElement, "parentId"),
          .BackgroundType = GetInteger(currentElement, "backgroundType"),
          .WebFileId = GetInteger(currentElement, "webFileId"),
          .Position = GetInteger(currentElement, "position"),
          .PositionX = GetInteger(currentElement, "positionX"),
          .PositionY = GetInteger(currentElement, "positionY"),
          .Repeat = GetInteger(currentElement, "repeat"),
          .Index = GetInteger(currentElement, "index")
        }
    End Function 'FromXml

    ''' <summary>
    ''' Reads through the caller's WebSerializableObject helpers instead of the base GetInteger.
    ''' When useBackgroundType is False, any backgroundType attribute is ignored and Body is used;
    ''' for example, XML with backgroundType 2 still yields Body.
    ''' </summary>
    Public Shared Function FromXmlWithDefault(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByRef webSerializableObject As WebSerializableObject, useBackgroundType As Boolean) As WebSiteThemeBackgroundImage
      If currentElement.Name <> GetType(WebSiteThemeBackgroundImage).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebSiteThemeBackgroundImage).Name, currentElement.Name))
      Return New WebSiteThemeBackgroundImage(provider) With
        {
          .WebSiteThemeBackgroundImageId = webSerializableObject.GetIntegerWithDefault(currentElement, "webSiteThemeBackgroundImageId"),
          .ParentType = CType(webSerializableObject.GetEnumValueWithDefault(currentElement, "parentType", GetType(NodeType)), NodeType),
          .ParentId = webSerializableObject.GetIntegerWithDefault(currentElement, "parentId"),
          .BackgroundType = If(useBackgroundType, CType(webSerializableObject.GetEnumValueWithDefault(currentElement, "backgroundType", GetType(BackgroudType)), BackgroudType), BackgroudType.Body),
          .WebFileId = webSerializableObject.GetIntegerWithDefault(currentElement, "webFileId"),
          .Position = CType(webSerializableObject.GetEnumValueWithDefault(currentElement, "position", GetType(PositionType)), PositionType),
          .PositionX = webSerializableObject.GetIntegerOrDefault(currentElement, "positionX"),
          .PositionY = webSerializableObject.GetIntegerOrDefault(currentElement, "positionY"),
          .Repeat = CType(webSerializableObject.GetEnumValueWithDefault(currentElement, "repeat", GetType(RepeatType)), RepeatType),
          .Index = webSerializableObject.GetIntegerWithDefault(currentElement, "index")
        }
    End Function 'FromXmlWithDefault

    Public Function ExportToXml(ByVal provider As Provider, ByVal currentXmlDocument As System.Xml.XmlDocument) As String
      ' The new element is passed to ToXml as the parent, and the returned element is the one
      ' edited and serialized below.
      Dim xmlElement As System.Xml.XmlElement = currentXmlDocument.CreateElement("WebSiteThemeBackgroundImage")
      Dim element As System.Xml.XmlElement = Me.ToXml(xmlElement)

      ' The three database ids are set to "0" so the exported text carries no row keys from this
      ' database; each attribute is touched only if ToXml actually wrote it.
      If element.HasAttribute("webFileId") Then
        element.Attributes("webFileId").Value = "0"
      End If
      If element.HasAttribute("webSiteThemeBackgroundImageId") Then
        element.Attributes("webSiteThemeBackgroundImageId").Value = "0"
      End If
      If element.HasAttribute("parentId") Then
        element.Attributes("parentId").Value = "0"
      End If

      Return element.OuterXml
    End Function

    ''' <summary>
    ''' Parses the string, builds the image through FromXmlWithDefault, and then replaces ParentType
    ''' with the parameter, so the exported parentType attribute never survives. When saveOperation
    ''' is True, the ids are kept as read, which is 0 for text produced by ExportToXml.
    ''' </summary>
    Public Shared Function ImportFromXml(ByVal provider As Provider, ByVal importedWebFilesList As GartaNiaObjectList(Of WebFile), ByVal webSiteThemeBackgroundImageXmlString As String, ByVal saveOperation As Boolean, ByRef webSerializableObject As WebSerializableObject, parentType As NodeType, useBackgroundType As Boolean) As WebSiteThemeBackgroundImage
      Dim xmlDocument As New System.Xml.XmlDocument()
      xmlDocument.LoadXml(webSiteThemeBackgroundImageXmlString)

      Dim currentElement As System.Xml.XmlElement = xmlDocument.DocumentElement

      Dim newContact As WebSiteThemeBackgroundImage = WebSiteThemeBackgroundImage.FromXmlWithDefault(provider, currentElement, webSerializableObject, useBackgroundType)
      newContact.ParentType = parentType

      ' When not saved yet - match the web file by its guid
      If Not saveOperation Then
        ' Set default values
        newContact.WebFileId = 0
        ' The image id and parent id are cleared so the caller can attach the image to a new
        ' parent and save it as a new row.
        newContact.WebSiteThemeBackgroundImageId = 0
        newContact.ParentId = 0

        ' First match wins, compared as strings against Guid.ToString(). The element must carry
        ' webFileGuid, which AppenBackgroundImagesToXmlElement always adds. With an empty list,
        ' the attribute is never read and the result is the no-match branch below.
        For Each webFile As WebFile In importedWebFilesList
          If currentElement.Attributes("webFileGuid").Value = webFile.WebFileGuid.ToString() Then
            newContact.WebFileId = webFile.WebFileId
            Exit For
          End If
        Next

        ' No file matched, including the case where the export wrote Guid.Empty and no imported
        ' file has that guid. The problem is flagged on the shared serializer object and Nothing
        ' is returned instead of an image.
        If newContact.WebFileId = 0 Then
          webSerializableObject.SerializationProblemExist = True

          Return Nothing
        End If
      End If

      Return newContact
    End Function 'ImportFromXml

    ''' <summary>
    ''' For each image, the export string is parsed back into a fragment of webStyleSheetXmlDocument
    ''' so that the resulting node belongs to that document. currentXmlElement must belong to the
    ''' same document, or AppendChild throws. The ByRef parameters are only mutated, never
    ''' reassigned.
    ''' </summary>
    Public Shared Sub AppenBackgroundImagesToXmlElement(provider As Provider, ByRef currentXmlElement As System.Xml.XmlElement, ByRef webStyleSheetXmlDocument As System.Xml.XmlDocument, ByRef webFileListToExplort As List(Of WebFile), backgroundImages As GartaNiaObjectList(Of WebSiteThemeBackgroundImage))
      For Each webSiteThemeBackgroundImage As WebSiteThemeBackgroundImage In backgroundImages
        ' Loaded by id so its guid can be written; it is Nothing when no file is found, which the
        ' branch below handles.
        Dim webFile As WebFile = Global.GartaNia.Fundamentals.Model.Web.WebFile.LoadById(provider, webSiteThemeBackgroundImage.WebFileId, True, String.Empty, String.Empty)

        Dim xmlFragment As System.Xml.XmlDocumentFragment = webStyleSheetXmlDocument.CreateDocumentFragment()
        xmlFragment.InnerXml = webSiteThemeBackgroundImage.ExportToXml(provider, webStyleSheetXmlDocument)

        ' ExportToXml returns a single element's OuterXml, so the fragment's first child is that
        ' element.
        Dim wPElement As System.Xml.XmlElement = CType(xmlFragment.FirstChild, System.Xml.XmlElement)

        Dim webFileGuidAttribute As System.Xml.XmlAttribute = webStyleSheetXmlDocument.CreateAttribute("webFileGuid")
        If webFile IsNot Nothing Then
          ' Each web file is added to the export list at most once, keyed by guid, even when
          ' several images share it.
          If Not webFileListToExplort.Exists(Function(x) x.WebFileGuid = webFile.WebFileGuid) Then
            webFileListToExplort.Add(webFile)
          End If

          webFileGuidAttribute.Value = webFile.WebFileGuid.ToString()
        Else
          ' An image with no loadable file still gets the attribute, set to the empty guid, so the
          ' import side always finds webFileGuid.
          webFileGuidAttribute.Value = System.Guid.Empty.ToString()
        End If
        wPElement.Attributes.Append(webFileGuidAttribute)

        currentXmlElement.AppendChild(wPElement)
      Next
    End Sub

#End Region ' FromXml

#Region "LoadAll"
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebSiteThemeBackgroundImage)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebSiteThemeBackgroundImage.LoadAll()
    End Function 'LoadAll
#End Region ' LoadAll

#Region "Delete"
    Public Shared Sub Delete(ByVal provider As Provider, ByVal webSiteThemeBackgroundImageId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.WebSiteThemeBackgroundImage.Delete(webSiteThemeBackgroundImageId)
    End Sub
#End Region ' Delete

#Region "Save"
    Public Shared Function Save(ByVal provider As Provider, ByVal webSiteThemeBackgroundImage As WebSiteThemeBackgroundImage) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      ' Offsets mean something only for ByPixel and ByPercent, so for any keyword position both
      ' are cleared on the passed object itself before saving; for example, CenterTop with
      ' PositionX 15 is stored as 0.
      If (Not (webSiteThemeBackgroundImage.Position = PositionType.ByPixel)) AndAlso (Not (webSiteThemeBackgroundImage.Position = PositionType.ByPercent)) Then
        webSiteThemeBackgroundImage.PositionX = 0
        webSiteThemeBackgroundImage.PositionY = 0
      End If

      ' Returns the provider's Integer without assigning it to the object, unlike the instance
      ' Save below.
      Return provider.WebSiteThemeBackgroundImage.Save(webSiteThemeBackgroundImage)
    End Function 'Save

    ''' <summary>
    ''' Instance form: writes the provider's result into WebSiteThemeBackgroundImageId, but skips
    ''' the provider check and the offset clearing done by the shared Save.
    ''' </summary>
    Public Sub Save()
      WebSiteThemeBackgroundImageId = Provider.WebSiteThemeBackgroundImage.Save(Me)
    End Sub
#End Region ' Save

#Region "LoadByParentId"
    Public Shared Function LoadByParentId(ByVal provider As Provider, ByVal parentType As Integer, ByVal parentId As Integer) As GartaNiaObjectList(Of WebSiteThemeBackgroundImage)
      ' A parent id of 0 returns Nothing before the provider check, so even a Nothing provider
      ' does not throw in that case; callers must handle a Nothing list.
      If parentId = 0 Then Return Nothing
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebSiteThemeBackgroundImage.LoadByParentId(parentType, parentId)
    End Function

#End Region ' LoadByParentId
  End Class 'WebSiteThemeBackgroundImage
End Namespace
