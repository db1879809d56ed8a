' Models a web part design: a named set of area designs (whole web part, header, content, odd,
' even, first and last rows), each with its own side designs, plus flags that switch odd/even and
' first/last row styling on. The areas live only in one list, loaded lazily from the provider by
' parent id; the per-area properties find areas in that list by type. Storage goes through the
' provider's WebPartDesign members. ToXml/FromXml and the ExportToXml/ImportFromXml pair move
' designs through XML, the pair also carrying areas, referenced web files and colour types.
' GetCssStyles turns the areas into CSS rules, resolving colours through the StyleSheetColors
' palette, which the website overloads fill from the site's style sheet before rendering.
Imports GartaNia.Fundamentals.Enums
Imports System.Text
Imports GartaNia.Fundamentals.Model.Web.Simulator
Imports GartaNia.Fundamentals.Serialization.EnumFunctions

Namespace Model.Web
  ''' <summary>
  ''' Scalar settings sit in fields, but areas are kept only in the WebPartAreaDesigns list. The
  ''' seven area properties are views onto that list keyed by AreaType, not separate storage.
  ''' </summary>
  Public Class WebPartDesign
    Inherits GartaNiaObject

    '*************************************************************************
    '* Class Variables
    '*************************************************************************

    Private Const WebPartDesignVersion As Integer = 1

    ''' <summary>
    ''' 0 means the design has no stored record. LoadById returns Nothing for it, the instance
    ''' Delete resets the id to it, and both export and import write 0, so an imported design never
    ''' carries the source system's id.
    ''' </summary>
    Private _WebPartDesignId As Integer

    Public Const NameMaxLength As Integer = 200
    Private _Name As String
    Private _UseOddEvenRows As Boolean
    Private _WebSiteThemeId As Integer
    Private _InUse As Boolean
    Private _UseFirstLastRows As Boolean

    ''' <summary>
    ''' Backing list for every area design. It is Nothing until first read through
    ''' WebPartAreaDesigns, and Clone sets a copy's list here directly.
    ''' </summary>
    Private _WebPartAreaDesigns As GartaNiaObjectList(Of WebPartAreaDesign)
    Private _WebPartDesign As WebPartAreaDesign
    Private _WebPartHeaderDesign As WebPartAreaDesign
    Private _WebPartContentDesign As WebPartAreaDesign
    Private _WebPartOddRowDesign As WebPartAreaDesign
    Private _WebPartEvenRowDesign As WebPartAreaDesign
    Private _WebPartFirstRowDesign As WebPartAreaDesign
    Private _WebPartLastRowDesign As WebPartAreaDesign

    Private _Created As DateTime
    Private _CreatedBy As Integer
    Private _LastEdited As DateTime
    Private _LastEditedBy As Integer

    Private _WebStyleSheetId As Integer

    ''' <summary>
    ''' Palette that turns colour type ids and variants into CSS values. It starts empty and is
    ''' replaced by the website overloads of GetCssStyles, so CSS always uses whichever palette was
    ''' last assigned.
    ''' </summary>
    Private _StyleSheetColors As New GartaNiaObjectList(Of WebStyleSheetColor)

    '*************************************************************************
    '* Constructors
    '*************************************************************************

    ''' <summary>
    ''' Standard constructor
    ''' </summary>
    ''' <param name="provider">Provider
    ''' </param><remarks>
    ''' Will initialize the internal variables and set the provider.
    ''' </remarks>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Public factory. Unlike the Friend constructor, which passes the provider straight to the
    ''' base class, it refuses Nothing.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As WebPartDesign
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return New WebPartDesign(provider)
    End Function

    '*************************************************************************
    '* Class Properties
    '*************************************************************************


    Public Property WebPartDesignId() As Integer
      Get
        Return _WebPartDesignId
      End Get
      Set(ByVal value As Integer)
        _WebPartDesignId = value
      End Set
    End Property

    Public Property Name() As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

    Public Property UseOddEvenRows() As Boolean
      Get
        Return _UseOddEvenRows
      End Get
      Set(ByVal value As Boolean)
        _UseOddEvenRows = value
      End Set
    End Property

    Public Property WebSiteThemeId() As Integer
      Get
        Return _WebSiteThemeId
      End Get
      Set(ByVal value As Integer)
        _WebSiteThemeId = value
      End Set
    End Property

    Public Property InUse() As Boolean
      Get
        Return _InUse
      End Get
      Set(ByVal value As Boolean)
        _InUse = value
      End Set
    End Property

    Public Property UseFirstLastRows() As Boolean
      Get
        Return _UseFirstLastRows
      End Get
      Set(ByVal value As Boolean)
        _UseFirstLastRows = value
      End Set
    End Property

    Public ReadOnly Property WebPartAreaDesigns() As GartaNiaObjectList(Of WebPartAreaDesign)
      Get
        ' Reloads when the list is Nothing or empty. A design whose stored areas are empty
        ' therefore asks the provider again on every access, and a list emptied in memory is
        ' replaced by the stored one. For a design with id 0 the load asks for areas of parent 0.
        If _WebPartAreaDesigns Is Nothing OrElse _WebPartAreaDesigns.Count < 1 Then
          _WebPartAreaDesigns = WebPartAreaDesign.LoadByParentId(Provider, WebPartDesignId, NodeType.WebPartDesign)
        End If
        Return _WebPartAreaDesigns
      End Get
    End Property

    Public Property DesignWebPart() As WebPartAreaDesign
      Get
        ' Every area property follows this pattern. The getter returns Nothing when no area of the
        ' type is in the list. The setter appends when none exists, otherwise it replaces the
        ' first match in place. The setter does not check value's WebPartAreaType, so the getter
        ' finds an appended value only if its type matches the property's.
        If GetIndexByType(WebPartAreaDesign.AreaType.WebPart) < 0 Then Return Nothing
        Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.WebPart))
      End Get
      Set(ByVal value As WebPartAreaDesign)
        If GetIndexByType(WebPartAreaDesign.AreaType.WebPart) < 0 Then
          WebPartAreaDesigns.Add(value)
        Else
          WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.WebPart)) = value
        End If
      End Set
    End Property

    ''' <summary>
    ''' Same lookup and append-or-replace rule as DesignWebPart, here for the Header type.
    ''' </summary>
    Public Property WebPartHeaderDesign() As WebPartAreaDesign
      Get
        If GetIndexByType(WebPartAreaDesign.AreaType.Header) < 0 Then Return Nothing
        Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.Header))
      End Get
      Set(ByVal value As WebPartAreaDesign)
        If GetIndexByType(WebPartAreaDesign.AreaType.Header) < 0 Then
          WebPartAreaDesigns.Add(value)
        Else
          WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.Header)) = value
        End If
      End Set
    End Property

    Public Property WebPartContentDesign() As WebPartAreaDesign
      Get
        If GetIndexByType(WebPartAreaDesign.AreaType.Content) < 0 Then Return Nothing
        Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.Content))
      End Get
      Set(ByVal value As WebPartAreaDesign)
        If GetIndexByType(WebPartAreaDesign.AreaType.Content) < 0 Then
          WebPartAreaDesigns.Add(value)
        Else
          WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.Content)) = value
        End If
      End Set
    End Property

    Public Property WebPartOddRowDesign() As WebPartAreaDesign
      Get
        If GetIndexByType(WebPartAreaDesign.AreaType.OddRow) < 0 Then Return Nothing
        Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.OddRow))
      End Get
      Set(ByVal value As WebPartAreaDesign)
        If GetIndexByType(WebPartAreaDesign.AreaType.OddRow) < 0 Then
          WebPartAreaDesigns.Add(value)
        Else
          WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.OddRow)) = value
        End If
      End Set
    End Property

    Public Property WebPartEvenRowDesign() As WebPartAreaDesign
      Get
        If GetIndexByType(WebPartAreaDesign.AreaType.EvenRow) < 0 Then Return Nothing
        Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.EvenRow))
      End Get
      Set(ByVal value As WebPartAreaDesign)
        If GetIndexByType(WebPartAreaDesign.AreaType.EvenRow) < 0 Then
          WebPartAreaDesigns.Add(value)
        Else
          WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.EvenRow)) = value
        End If
      End Set
    End Property

    Public Property WebPartFirstRowDesign() As WebPartAreaDesign
      Get
        If GetIndexByType(WebPartAreaDesign.AreaType.FirstRow) < 0 Then Return Nothing
        Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.FirstRow))
      End Get
      Set(ByVal value As WebPartAreaDesign)
        If GetIndexByType(WebPartAreaDesign.AreaType.FirstRow) < 0 Then
          WebPartAreaDesigns.Add(value)
        Else
          WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.FirstRow)) = value
        End If
      End Set
    End Property

    Public Property WebPartLastRowDesign() As WebPartAreaDesign
      Get
        If GetIndexByType(WebPartAreaDesign.AreaType.LastRow) < 0 Then Return Nothing
        Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.LastRow))
      End Get
      Set(ByVal value As WebPartAreaDesign)
        If GetIndexByType(WebPartAreaDesign.AreaType.LastRow) < 0 Then
          WebPartAreaDesigns.Add(value)
        Else
          WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.LastRow)) = value
        End If
      End Set
    End Property

    Public Property Created() As DateTime
      Get
        Return _Created
      End Get
      Set(ByVal value As DateTime)
        _Created = value
      End Set
    End Property

    Public Property CreatedBy() As Integer
      Get
        Return _CreatedBy
      End Get
      Set(ByVal value As Integer)
        _CreatedBy = value
      End Set
    End Property

    Public Property LastEdited() As DateTime
      Get
        Return _LastEdited
      End Get
      Set(ByVal value As DateTime)
        _LastEdited = value
      End Set
    End Property

    Public Property LastEditedBy() As Integer
      Get
        Return _LastEditedBy
      End Get
      Set(ByVal value As Integer)
        _LastEditedBy = value
      End Set
    End Property

    Public Property WebStyleSheetId() As Integer
      Get
        Return _WebStyleSheetId
      End Get
      Set(ByVal value As Integer)
        _WebStyleSheetId = value
      End Set
    End Property

    Public Property StyleSheetColors() As GartaNiaObjectList(Of WebStyleSheetColor)
      Get
        Return _StyleSheetColors
      End Get
      Set(value As GartaNiaObjectList(Of WebStyleSheetColor))
        _StyleSheetColors = value
      End Set
    End Property

    ''' <summary>
    ''' Linear scan returning the index of the first area with the given type, or -1 when none
    ''' matches. Reading WebPartAreaDesigns may trigger the lazy load. With duplicate types only the
    ''' first counts, which is why the area setters replace only that one. Each area getter calls
    ''' this twice.
    ''' </summary>
    Public Function GetIndexByType(ByVal type As WebPartAreaDesign.AreaType) As Integer
      For n As Integer = 0 To WebPartAreaDesigns.Count - 1
        If WebPartAreaDesigns(n).WebPartAreaType = type Then
          Return n
        End If
      Next
      Return -1
    End Function

    '*************************************************************************
    '* Class Load / Save / Delete Methods
    '*************************************************************************

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Writes only the scalar settings and audit fields as attributes on the element created by the
    ''' base ToXml. Area designs are not written here; ExportToXml adds them as child elements.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "webPartDesignId", WebPartDesignId)
      SetAttribute(currentElement, "name", Name)
      SetAttribute(currentElement, "useOddEvenRows", UseOddEvenRows)
      SetAttribute(currentElement, "useFirstLastRows", UseFirstLastRows)
      SetAttribute(currentElement, "webSiteThemeId", WebSiteThemeId)
      SetAttribute(currentElement, "webStyleSheetId", WebStyleSheetId)

      SetAttribute(currentElement, "created", Created)
      SetAttribute(currentElement, "createdBy", CreatedBy)
      SetAttribute(currentElement, "lastEdited", LastEdited)
      SetAttribute(currentElement, "lastEditedBy", LastEditedBy)

      Return currentElement
    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebPartDesign
      ' The element name must equal the class name, WebPartDesign. FromXml reads back exactly the
      ' attributes ToXml writes. Areas come later from the lazy load by the read id, or from
      ' ImportFromXml.
      If currentElement.Name <> GetType(WebPartDesign).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebPartDesign).Name, currentElement.Name))
      End If

      Dim result As New WebPartDesign(provider)
      result.WebPartDesignId = GetInteger(currentElement, "webPartDesignId")
      result.Name = GetString(currentElement, "name")
      result.UseOddEvenRows = GetBoolean(currentElement, "useOddEvenRows")
      result.UseFirstLastRows = GetBoolean(currentElement, "useFirstLastRows")
      result.WebSiteThemeId = GetInteger(currentElement, "webSiteThemeId")
      result.WebStyleSheetId = GetInteger(currentElement, "webStyleSheetId")

      result.Created = GetDate(currentElement, "created")
      result.CreatedBy = GetInteger(currentElement, "createdBy")
      result.LastEdited = GetDate(currentElement, "lastEdited")
      result.LastEditedBy = GetInteger(currentElement, "lastEditedBy")

      Return result
    End Function

    ''' <summary>
    ''' Same tag check and fields as FromXml, but every value goes through the given serializer's
    ''' WithDefault getters. How absent or bad attributes are handled, and any problem flag, is
    ''' decided by that object. ImportFromXml passes its shared serializer here.
    ''' </summary>
    Public Shared Shadows Function FromXmlWithDefault(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByRef WebSerializableObject As WebSerializableObject) As WebPartDesign
      If currentElement.Name <> GetType(WebPartDesign).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebPartDesign).Name, currentElement.Name))
      End If

      Dim result As New WebPartDesign(provider)
      result.WebPartDesignId = WebSerializableObject.GetIntegerWithDefault(currentElement, "webPartDesignId")
      result.Name = WebSerializableObject.GetStringWithDefault(currentElement, "name")
      result.UseOddEvenRows = WebSerializableObject.GetBooleanWithDefault(currentElement, "useOddEvenRows")
      result.UseFirstLastRows = WebSerializableObject.GetBooleanWithDefault(currentElement, "useFirstLastRows")
      result.WebSiteThemeId = WebSerializableObject.GetIntegerWithDefault(currentElement, "webSiteThemeId")
      result.WebStyleSheetId = WebSerializableObject.GetIntegerWithDefault(currentElement, "webStyleSheetId")

      result.Created = WebSerializableObject.GetDateWithDefault(currentElement, "created")
      result.CreatedBy = WebSerializableObject.GetIntegerWithDefault(currentElement, "createdBy")
      result.LastEdited = WebSerializableObject.GetDateWithDefault(currentElement, "lastEdited")
      result.LastEditedBy = WebSerializableObject.GetIntegerWithDefault(currentElement, "lastEditedBy")

      Return result
    End Function

    Public Shared Function LoadById(ByVal provider As Provider, ByVal webPartDesignId As Integer) As WebPartDesign
      ' Order matters: id 0 returns Nothing before the provider is checked, so LoadById(Nothing,
      ' 0) does not throw. Negative ids throw ArgumentOutOfRangeException.
      If webPartDesignId = 0 Then Return Nothing
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      If webPartDesignId <= 0 Then Throw New ArgumentOutOfRangeException("webPartDesignId", webPartDesignId, "The parameter have a value above 0")

      Return provider.WebPartDesign.LoadById(webPartDesignId)
    End Function

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebPartDesign)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return provider.WebPartDesign.LoadAll()
    End Function

    ''' <summary>
    ''' No id check here; the provider receives any value, including 0.
    ''' </summary>
    Public Shared Sub Delete(ByVal provider As Provider, ByVal webPartDesignId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      provider.WebPartDesign.Delete(webPartDesignId)
    End Sub

    Public Sub Delete()
      Provider.WebPartDesign.Delete(WebPartDesignId)

      ' Clearing the id leaves the in-memory object without a stored record, matching the 0
      ' convention used by LoadById and the import.
      WebPartDesignId = 0
    End Sub

    Public Function ExportToXml(ByVal provider As Provider) As String
      Dim webFiles As New List(Of WebFile)
      Dim webColorTypes As New GartaNiaObjectList(Of WebColorType)

      Dim doc As New Xml.XmlDocument

      ' Root layout: a GartaNiaWebPartDesign element with created, gartaNiaVersion and version
      ' attributes. Inside it come the WebPartDesign element with its areas as children, then one
      ' WebFile element per referenced file, then one WebColorType element per distinct colour
      ' type.
      Dim XmlRootElement As System.Xml.XmlElement = doc.CreateElement("GartaNiaWebPartDesign")
      doc.AppendChild(XmlRootElement)

      'Attaching all the needed xml-attributes to current root, saying something about version and what gartania version exported the document

      'Create the gartania  'created date' attribute
      Dim docAttrCreated As Xml.XmlAttribute = doc.CreateAttribute("created")
      With docAttrCreated
        ' UTC, so the stamp does not depend on the exporting server's time zone.
        .Value = Date.UtcNow.ToString("yyyy-MM-dd HH:mm:ss")
      End With
      XmlRootElement.Attributes.Append(docAttrCreated)

      'Create the gartania 'version' attribute
      Dim docAttrVersion As Xml.XmlAttribute = doc.CreateAttribute("gartaNiaVersion")
      docAttrVersion.Value = General.GetApplicationVersion()
      XmlRootElement.Attributes.Append(docAttrVersion)

      'Create the  'serialversion' attribute
      Dim webSiteThemeAttr As Xml.XmlAttribute = doc.CreateAttribute("version")
      With webSiteThemeAttr
        ' Serial format version. ImportFromXml warns when the imported value is anything other
        ' than 1.
        .Value = WebPartDesignVersion.ToString()
      End With
      XmlRootElement.Attributes.Append(webSiteThemeAttr)

      ' The root is already the document element. Appending it again only moves it to the same
      ' place, so the document still has one root.
      doc.AppendChild(XmlRootElement)

      ' ToXml builds the design element under the root; some of its attributes are overwritten
      ' just below.
      Dim jobElement As System.Xml.XmlElement = ToXml(XmlRootElement)

      ' Ids and audit values are blanked so the file carries nothing tied to this database;
      ' ImportFromXml resets the same fields again on its side. Dates become DateTime.MinValue
      ' text in the current culture's format.
      If jobElement.HasAttribute("webPartDesignId") Then jobElement.Attributes("webPartDesignId").Value = "0"
      If jobElement.HasAttribute("webSiteThemeId") Then jobElement.Attributes("webSiteThemeId").Value = "0"
      If jobElement.HasAttribute("webStyleSheetId") Then jobElement.Attributes("webStyleSheetId").Value = "0"
      If jobElement.HasAttribute("created") Then jobElement.Attributes("created").Value = DateTime.MinValue.ToString()
      If jobElement.HasAttribute("createdBy") Then jobElement.Attributes("createdBy").Value = "0"
      If jobElement.HasAttribute("lastEdited") Then jobElement.Attributes("lastEdited").Value = DateTime.MinValue.ToString()
      If jobElement.HasAttribute("lastEditedBy") Then jobElement.Attributes("lastEditedBy").Value = "0"

      ' Each area adds its colour types to one list de-duplicated by WebColorTypeId, so a colour
      ' used by several areas is exported once. For example, two areas both using colour type 7
      ' produce a single WebColorType element.
      For Each areaDesign As WebPartAreaDesign In WebPartAreaDesigns
        Dim xmlFrag As Xml.XmlDocumentFragment = doc.CreateDocumentFragment()

        For Each colorType As WebColorType In areaDesign.ProcessWebColorTypesToExport(provider)
          If Not webColorTypes.ContainsId(colorType.WebColorTypeId) Then
            webColorTypes.Add(colorType)
          End If
        Next

        ' The area's XML string is parsed into a fragment of this document so it can be appended.
        ' FirstChild is taken as the area element, so the string must begin with that element.
        xmlFrag.InnerXml = areaDesign.ExportToXml(provider, doc)

        Dim backgroundImagesElement As System.Xml.XmlElement = xmlFrag.FirstChild
        ' Adds the area's background images to its element and gathers the web files they need
        ' into webFiles. That list is not filled anywhere else, and the file loop below reads it.
        WebSiteThemeBackgroundImage.AppenBackgroundImagesToXmlElement(provider, backgroundImagesElement, doc, webFiles, areaDesign.BackgroundImages)
        jobElement.AppendChild(backgroundImagesElement)
      Next

      ' The root holds no other element yet, so the design element ends up as its first child.
      ' ImportFromXml rejects files whose first child is not WebPartDesign.
      XmlRootElement.AppendChild(jobElement)

      For Each exportFile As WebFile In webFiles
        Dim xmlFrag As Xml.XmlDocumentFragment = doc.CreateDocumentFragment()
        xmlFrag.InnerXml = exportFile.ExportToXml(provider, doc)
        Dim webFileElement As System.Xml.XmlElement = xmlFrag.FirstChild
        ' The parent folder's Guid is attached as parentGuid. An import on another system can then
        ' place the file in the folder with the same Guid, whose numeric id may differ.
        Dim parentWebFolder As WebFolder = WebFolder.LoadById(provider, exportFile.ParentId)
        Dim attrXmlParentGuid As Xml.XmlAttribute = doc.CreateAttribute("parentGuid")
        attrXmlParentGuid.Value = parentWebFolder.WebFolderGuid.ToString
        webFileElement.Attributes.Append(attrXmlParentGuid)
        XmlRootElement.AppendChild(webFileElement)
      Next

      ' Colour types are written last; import reads them in its first pass wherever they sit among
      ' the root's children.
      For Each colorType As WebColorType In webColorTypes
        Dim xmlFrag As Xml.XmlDocumentFragment = doc.CreateDocumentFragment()
        xmlFrag.InnerXml = colorType.ExportToXml(provider, doc)
        Dim webColorTypeElement As System.Xml.XmlElement = xmlFrag.FirstChild
        XmlRootElement.AppendChild(webColorTypeElement)
      Next

      ' Returns the serialized text; the XmlDocument itself is not kept.
      Return doc.OuterXml
    End Function

    ''' <summary>
    ''' Rebuilds a design from an exported file and saves it under webPartDesignName. On an
    ''' unreadable or wrongly rooted file it returns Nothing with importResult set. Otherwise it
    ''' returns the saved design. importResult stays empty on a clean import, or holds a warning for
    ''' a version other than 1 or for parts flagged by the serializer or the integrity check.
    ''' </summary>
    Public Shared Function ImportFromXml(ByVal provider As Provider, ByVal xmlContentStream As System.IO.Stream, ByVal webPartDesignName As String, ByRef importResult As String, ByVal appRoot As String, ByVal relativePath As String) As WebPartDesign
      ' One serializer is shared by every read, so its SerializationProblemExist flag gathers
      ' problems from files, colour types, the design and its areas.
      Dim importSerializer As New WebSerializableObject(True)
      ' Stays 0 when the root has no version attribute, which then leads to the wrong-format
      ' warning.
      Dim webPartDesignVersionImported As Integer = 0

      Dim webPartDesignForImport As WebPartDesign = Nothing

      importResult = String.Empty

      Try
        Dim doc As New Xml.XmlDocument()
        Try
          doc.Load(xmlContentStream)
        Catch ex As Exception
          ' Any load failure, not only malformed XML, is reported as an invalid format instead of
          ' being thrown.
          importResult = Label.GetLabel("@General_InvalidFileFormat")
          Return Nothing
        End Try

        Dim XmlRootElement As System.Xml.XmlElement = doc.DocumentElement

        ' The root must be GartaNiaWebPartDesign and its first child must be the WebPartDesign
        ' element. ExportToXml writes the design before the files and colour types for this
        ' reason.
        If Not XmlRootElement.Name = "GartaNiaWebPartDesign" OrElse Not XmlRootElement.FirstChild.Name = "WebPartDesign" Then
          importResult = Label.GetLabel("@General_InvalidFileFormat")
          Return Nothing
        End If

        If XmlRootElement.HasAttribute("version") Then
          webPartDesignVersionImported = importSerializer.GetIntegerWithDefault(XmlRootElement, "version")
        End If

        Dim webFilesOriginal As New GartaNiaObjectList(Of WebFile)
        Dim webColorTypes As New GartaNiaObjectList(Of WebColorType)

        ' First pass: web files and colour types are resolved before the design, because each area
        ' import is handed webFilesOriginal.
        For Each node As Xml.XmlNode In XmlRootElement.ChildNodes
          If node.Name = "WebFile" Then
            Dim importedWebFile As WebFile = WebFile.ImportFromXml(provider, node.OuterXml, importSerializer)
            ' Files are matched by Guid. An existing file is reused as is and only unknown files
            ' are saved, so importing the same export twice does not store its files twice.
            Dim webFileFromDB As WebFile = WebFile.LoadByGuid(provider, importedWebFile.WebFileGuid, False)
            If webFileFromDB Is Nothing Then
              Dim parentWebFolderGuid As New Guid(node.Attributes("parentGuid").Value)
              Dim availableWebFolders As GartaNiaObjectList(Of WebFolder) = WebFolder.LoadAll(provider)
              ' No early exit: if several folders share the Guid, the last one wins.
              For Each folder As WebFolder In availableWebFolders
                If folder.WebFolderGuid = parentWebFolderGuid Then
                  importedWebFile.ParentId = folder.WebFolderId
                End If
              Next

              ' Falls back to the images upload folder when no folder matched and the imported
              ' ParentId is still 0.
              If importedWebFile.ParentId = 0 Then
                importedWebFile.ParentId = WebFolder.GetImagesUploadFolderId(provider)
              End If

              importedWebFile.Save(appRoot, relativePath)
              webFilesOriginal.Add(importedWebFile)
            Else
              webFilesOriginal.Add(webFileFromDB)
            End If
          ElseIf node.Name = "WebColorType" Then
            ' Colour types are only parsed here. Saving waits until after the design is saved, and
            ' happens only for Guids not already stored.
            webColorTypes.Add(WebColorType.ImportFromXml(provider, node.OuterXml, importSerializer))
          End If
        Next

        ' Second pass builds the design. If the root held more than one WebPartDesign element, the
        ' last one wins.
        For Each node As Xml.XmlNode In XmlRootElement.ChildNodes
          Select Case node.Name
            Case "WebPartDesign"
              Dim xmlDoc As New Xml.XmlDocument
              ' The node is copied into its own document so FromXmlWithDefault receives it as a
              ' document element.
              xmlDoc.LoadXml(node.OuterXml)
              Dim element As System.Xml.XmlElement = xmlDoc.DocumentElement

              webPartDesignForImport = FromXmlWithDefault(provider, element, importSerializer)
              ' The caller's name replaces the exported one, and ids and audit fields are reset so
              ' nothing from the source system is kept.
              webPartDesignForImport.Name = webPartDesignName
              webPartDesignForImport.WebPartDesignId = 0
              webPartDesignForImport.WebSiteThemeId = 0
              webPartDesignForImport.WebStyleSheetId = 0
              webPartDesignForImport.Created = DateTime.MinValue
              webPartDesignForImport.CreatedBy = 0
              webPartDesignForImport.LastEdited = DateTime.MinValue
              webPartDesignForImport.LastEditedBy = 0

              For Each childNode1 As Xml.XmlNode In element.ChildNodes
                If childNode1.Name = "WebPartAreaDesign" Then
                  ' An area is dropped without raising the problem flag if its type is unknown or
                  ' not an area type, repeats a type already added, or has unreadable XML.
                  If CheckWebPartDesignAreaTypeToImport(webPartDesignForImport.WebPartAreaDesigns, childNode1.OuterXml) Then
                    webPartDesignForImport.WebPartAreaDesigns.Add(WebPartAreaDesign.ImportFromXml(provider, webFilesOriginal, childNode1.OuterXml, False, importSerializer, NodeType.WebPartDesign, False))
                  End If
                End If
              Next
          End Select
        Next

        ' Fills in missing areas before saving. The stored design then has every mandatory area,
        ' plus the row areas its flags require.
        CheckImportedWebPartDesignIntegrity(provider, webPartDesignForImport, importSerializer)

        ' The design is saved first because its new id becomes each area's ParentId below.
        webPartDesignForImport.Save()

        ' Colour types are saved before the areas so the border colour Guid lookups on the side
        ' designs can find newly imported types.
        For Each colorType As WebColorType In webColorTypes
          If WebColorType.LoadByGuid(provider, colorType.WebColorTypeGuid) Is Nothing Then
            colorType.Save()
          End If
        Next

        'save all areas
        For Each areaDesign As WebPartAreaDesign In webPartDesignForImport.WebPartAreaDesigns
          ' Every area, including those added by the integrity check, is re-parented to the new
          ' design id before it is saved.
          areaDesign.ParentId = webPartDesignForImport.WebPartDesignId
          areaDesign.ParentType = NodeType.WebPartDesign
          areaDesign.InitializeAreaColorsToImport()
          areaDesign.Save()

          For Each sideDesign As WebPartAreaSideDesign In areaDesign.WebPartAreaSideDesigns
            ' Side designs need the area's id, which exists only after areaDesign.Save. The border
            ' colour type id is remapped by Guid to this system's id. It is left unchanged when
            ' the Guid is unknown.
            sideDesign.WebPartAreaDesignId = areaDesign.WebPartAreaDesignId
            Dim borderColorType As WebColorType = WebColorType.LoadByGuid(provider, sideDesign.BorderColorGuid)
            If borderColorType IsNot Nothing Then
              sideDesign.BorderColorTypeId = borderColorType.WebColorTypeId
            End If
            sideDesign.Save()
          Next

          For Each backgroundImage As WebSiteThemeBackgroundImage In areaDesign.BackgroundImages
            ' Background images are attached to the saved area, with
            ' NodeType.WebPartDesignAreaDesign as the parent type.
            backgroundImage.ParentId = areaDesign.WebPartAreaDesignId
            backgroundImage.ParentType = NodeType.WebPartDesignAreaDesign
            backgroundImage.Save()
          Next
        Next

        ' The version warning takes priority over the problem warning. Either way the design is
        ' already saved and is returned.
        If webPartDesignVersionImported <> 1 Then
          importResult = Label.GetLabel("@DNWE_ImportedXWrongFormat", Label.GetLabel("@dnwe_webpartdesign"))
        ElseIf importSerializer.SerializationProblemExist = True Then
          importResult = Label.GetLabel("@DNWE_ObjectPartsNotImportedCorrectly")
        End If
        Return webPartDesignForImport
      Catch ex As Exception
        ' Cleanup deletes only the design, and only if it was built; web files and colour types
        ' saved earlier stay. The new Exception keeps the message but not the original exception
        ' type or stack trace.
        If webPartDesignForImport IsNot Nothing Then webPartDesignForImport.Delete()
        Throw New Exception(ex.Message)
      End Try
    End Function

    ''' <summary>
    ''' Accepts an area only if its webPartAreaType integer is a defined AreaType, that value is
    ''' marked with WebPartDesignAreaTypeAttribute, and no area of that type is already in the
    ''' target list. For example, a second Header element is refused once the first has been added.
    ''' Any parse or read error also gives False.
    ''' </summary>
    Private Shared Function CheckWebPartDesignAreaTypeToImport(ByRef importetWebPartAreaDesigns As GartaNiaObjectList(Of WebPartAreaDesign), ByVal webPartAreaDesignXmlString As String) As Boolean
      Try
        'We check if incoming type of webPartAreaDesign is correct and if it not exist already
        Dim areaTypeIncomming As WebPartAreaDesign.AreaType
        Dim doc As New Xml.XmlDocument
        doc.LoadXml(webPartAreaDesignXmlString)
        Dim element As System.Xml.XmlElement = doc.DocumentElement

        'Get type and check that it is an exiting type and an valid type for an webPartAreaDesign
        areaTypeIncomming = CType(SerializableObject.GetInteger(element, "webPartAreaType"), WebPartAreaDesign.AreaType)
        ' IsDefined runs first, so an arbitrary integer cast to the enum is rejected before the
        ' attribute lookup.
        If Not [Enum].IsDefined(GetType(WebPartAreaDesign.AreaType), areaTypeIncomming) Then Return False
        Dim enumValues As GartaNiaObjectList(Of WebPartAreaDesign.AreaType) = GetWebPartDesignAreaTypesFromEnum(False)
        If enumValues.Where(Function(enumValue) enumValue = areaTypeIncomming).Count = 0 Then Return False

        'Now check if this type already exist on the webpart design
        If importetWebPartAreaDesigns.Where(Function(area) area.WebPartAreaType = areaTypeIncomming).Count > 0 Then Return False

        Return True
      Catch ex As Exception
        Return False
      End Try
    End Function

    ''' <summary>
    ''' Reads the enum fields through reflection. With mandatory True it returns the values marked
    ''' with WebPartDesignMandatoryAttribute, otherwise those marked with
    ''' WebPartDesignAreaTypeAttribute. Order follows Enum.GetValues.
    ''' </summary>
    Private Shared Function GetWebPartDesignAreaTypesFromEnum(ByVal mandatory As Boolean) As GartaNiaObjectList(Of WebPartAreaDesign.AreaType)
      Dim enumValues As New GartaNiaObjectList(Of WebPartAreaDesign.AreaType)
      Dim enumType As Type = GetType(WebPartAreaDesign.AreaType)
      Dim values As Array = [Enum].GetValues(enumType)
      For Each val As WebPartAreaDesign.AreaType In values
        If mandatory Then
          If Attribute.GetCustomAttribute(enumType.GetField(val.ToString), GetType(WebPartDesignMandatoryAttribute)) IsNot Nothing Then enumValues.Add(val)
        Else
          If Attribute.GetCustomAttribute(enumType.GetField(val.ToString), GetType(WebPartDesignAreaTypeAttribute)) IsNot Nothing Then enumValues.Add(val)
        End If
      Next

      Return enumValues
    End Function

    ''' <summary>
    ''' Each added area comes from WebPartAreaDesign.GetWebPartAreaDesignObject and sets
    ''' SerializationProblemExist, so the caller reports the import as incomplete. Areas are only
    ''' added, never removed, so row areas present in the file stay even when their flag is off.
    ''' </summary>
    Private Shared Sub CheckImportedWebPartDesignIntegrity(ByRef provider As Provider, ByRef webPartDesign As WebPartDesign, ByRef importSerializer As WebSerializableObject)
      'webPartDesign contains now all the incomming webPartAreaDesign
      'We check that all mandatory webPartAreaDesigns is there
      'We add a WebPartDesign if/when we create a new webPartDesignArea
      For Each mandatoryAreaType As WebPartAreaDesign.AreaType In GetWebPartDesignAreaTypesFromEnum(True)
        If webPartDesign.WebPartAreaDesigns.Where(Function(item) item.WebPartAreaType = mandatoryAreaType).Count <= 0 Then
          'Add the missing webPartAreaDesign
          webPartDesign.WebPartAreaDesigns.Add(WebPartAreaDesign.GetWebPartAreaDesignObject(provider, NodeType.WebPartDesign, mandatoryAreaType))
          importSerializer.SerializationProblemExist = True
        End If
      Next

      'Now add first and lastrow if this options is used
      If webPartDesign.UseFirstLastRows Then
        ' First and last row areas are required only when UseFirstLastRows is set, since
        ' GetCssStyles writes their rules only then.
        If webPartDesign.WebPartAreaDesigns.Where(Function(item) item.WebPartAreaType = WebPartAreaDesign.AreaType.FirstRow).Count = 0 Then
          webPartDesign.WebPartAreaDesigns.Add(WebPartAreaDesign.GetWebPartAreaDesignObject(provider, NodeType.WebPartDesign, WebPartAreaDesign.AreaType.FirstRow))
          importSerializer.SerializationProblemExist = True
        End If
        If webPartDesign.WebPartAreaDesigns.Where(Function(item) item.WebPartAreaType = WebPartAreaDesign.AreaType.LastRow).Count = 0 Then
          webPartDesign.WebPartAreaDesigns.Add(WebPartAreaDesign.GetWebPartAreaDesignObject(provider, NodeType.WebPartDesign, WebPartAreaDesign.AreaType.LastRow))
          importSerializer.SerializationProblemExist = True
        End If
      End If

      If webPartDesign.UseOddEvenRows Then
        ' Odd and even row areas are required only when UseOddEvenRows is set; without it,
        ' GetCssStyles styles even rows with the odd-row rule.
        If webPartDesign.WebPartAreaDesigns.Where(Function(item) item.WebPartAreaType = WebPartAreaDesign.AreaType.OddRow).Count = 0 Then
          webPartDesign.WebPartAreaDesigns.Add(WebPartAreaDesign.GetWebPartAreaDesignObject(provider, NodeType.WebPartDesign, WebPartAreaDesign.AreaType.OddRow))
          importSerializer.SerializationProblemExist = True
        End If
        If webPartDesign.WebPartAreaDesigns.Where(Function(item) item.WebPartAreaType = WebPartAreaDesign.AreaType.EvenRow).Count = 0 Then
          webPartDesign.WebPartAreaDesigns.Add(WebPartAreaDesign.GetWebPartAreaDesignObject(provider, NodeType.WebPartDesign, WebPartAreaDesign.AreaType.EvenRow))
          importSerializer.SerializationProblemExist = True
        End If
      End If
    End Sub

    ''' <summary>
    ''' Returns the provider's result without storing it on the object, unlike the instance Save.
    ''' </summary>
    Public Shared Function Save(ByVal provider As Provider, ByVal WebPartDesign As WebPartDesign) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return provider.WebPartDesign.Save(WebPartDesign)
    End Function

    Public Sub Save()
      ' Stores the id the provider returns. ImportFromXml relies on this to have the new id before
      ' it saves the areas.
      WebPartDesignId = Provider.WebPartDesign.Save(Me)
    End Sub

    '*************************************************************************
    '* Class Methods
    '*************************************************************************

    Public Sub EnsureChildObjectsAreNotNothing()
      ' Builds any of the seven area types that is missing, each with its own children ensured,
      ' and adds it through the property setter, which appends it to WebPartAreaDesigns. Existing
      ' areas are left untouched.
      If DesignWebPart Is Nothing Then
        Dim designDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
        designDesign.WebPartAreaType = WebPartAreaDesign.AreaType.WebPart
        designDesign.EnsureChildObjectsAreNotNothing()
        DesignWebPart = designDesign
      End If
      If WebPartHeaderDesign Is Nothing Then
        Dim designDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
        designDesign.WebPartAreaType = WebPartAreaDesign.AreaType.Header
        designDesign.EnsureChildObjectsAreNotNothing()
        WebPartHeaderDesign = designDesign
      End If
      If WebPartContentDesign Is Nothing Then
        Dim designDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
        designDesign.WebPartAreaType = WebPartAreaDesign.AreaType.Content
        designDesign.EnsureChildObjectsAreNotNothing()
        WebPartContentDesign = designDesign
      End If
      If WebPartOddRowDesign Is Nothing Then
        Dim designDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
        designDesign.WebPartAreaType = WebPartAreaDesign.AreaType.OddRow
        designDesign.EnsureChildObjectsAreNotNothing()
        WebPartOddRowDesign = designDesign
      End If
      If WebPartEvenRowDesign Is Nothing Then
        Dim designDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
        designDesign.WebPartAreaType = WebPartAreaDesign.AreaType.EvenRow
        designDesign.EnsureChildObjectsAreNotNothing()
        WebPartEvenRowDesign = designDesign
      End If
      If WebPartFirstRowDesign Is Nothing Then
        Dim designDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
        designDesign.WebPartAreaType = WebPartAreaDesign.AreaType.FirstRow
        designDesign.EnsureChildObjectsAreNotNothing()
        WebPartFirstRowDesign = designDesign
      End If
      If WebPartLastRowDesign Is Nothing Then
        Dim designDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
        designDesign.WebPartAreaType = WebPartAreaDesign.AreaType.LastRow
        designDesign.EnsureChildObjectsAreNotNothing()
        WebPartLastRowDesign = designDesign
      End If

    End Sub

    Public Function GetCssStyles(ByVal appRoot As String, ByVal relativePath As String) As String
      ' Preview defaults, with isPreview True. The template puts the lower-case area type in place
      ' of $area$; for Header that gives div.design_wpheader_preview.
      Return GetCssStyles("div.design_wp$area$_preview", True, appRoot, relativePath)
    End Function

    Public Function GetCssStyles(ByVal webSite As WebSite, ByVal appRoot As String, ByVal relativePath As String) As String
      Return GetCssStyles("div.design_wp$area$_preview", True, webSite, appRoot, relativePath)
    End Function

    Public Function GetCssStyles(ByVal cssClassTemplate As String, ByVal isPreview As Boolean, ByVal appRoot As String, ByVal relativePath As String) As String
      ' Without a website the palette is not changed, so colours resolve against whatever
      ' StyleSheetColors already holds.
      Return GetCssStylesByWebPartDesignId(cssClassTemplate, isPreview, Nothing, appRoot, relativePath)
    End Function

    Public Function GetCssStyles(ByVal cssClassTemplate As String, ByVal isPreview As Boolean, ByVal webSite As WebSite, ByVal appRoot As String, ByVal relativePath As String) As String
      ' The site's style sheet colours become this design's palette before rendering, and they
      ' stay assigned afterwards.
      StyleSheetColors = webSite.StyleSheet.WebStyleSheetColors

      Return GetCssStylesByWebPartDesignId(cssClassTemplate, isPreview, Nothing, appRoot, relativePath)
    End Function

    Public Function GetCssStyles(ByVal cssClassTemplate As String, ByVal isPreview As Boolean, ByVal webSite As WebSite, ByVal webPartControl As SimulatedWebPart, ByVal appRoot As String, ByVal relativePath As String) As String
      StyleSheetColors = webSite.StyleSheet.WebStyleSheetColors

      ' Passing the simulated web part adds its margins to the WebPart area's rule when isPreview
      ' is False.
      Return GetCssStylesByWebPartDesignId(cssClassTemplate, isPreview, webPartControl, appRoot, relativePath)
    End Function

    Private Function GetCssStylesByWebPartDesignId(ByVal cssClassTemplate As String, ByVal isPreview As Boolean, ByVal webPartControl As SimulatedWebPart, ByVal appRoot As String, ByVal relativePath As String) As String
      ' Builds one CSS block per area, in list order. Each block starts with the template's
      ' selector for that area; colours come from StyleSheetColors.
      Dim s As New StringBuilder(String.Empty)

      For Each v As WebPartAreaDesign In WebPartAreaDesigns
        ' Without odd/even styling, the even-row selector is written first with a trailing comma
        ' and the odd-row rule follows, so both selectors share it. With the preview template the
        ' output is div.design_wpevenrow_preview, then div.design_wpoddrow_preview, then the
        ' block. The EvenRow area itself is skipped by the ElseIf below.
        If UseOddEvenRows = False Then
          If v.WebPartAreaType = WebPartAreaDesign.AreaType.OddRow Then
            s.AppendLine($"{cssClassTemplate.Replace("$area$", WebPartAreaDesign.AreaType.EvenRow.ToString.ToLower()) & ", "}")
          End If
        End If
        ' First and last rows get a rule only when UseFirstLastRows is set. The rule covers only
        ' the outer edge: the top side for FirstRow, the bottom side for LastRow.
        If v.WebPartAreaType = WebPartAreaDesign.AreaType.FirstRow OrElse v.WebPartAreaType = WebPartAreaDesign.AreaType.LastRow Then
          If UseFirstLastRows Then
            ' Each corner's vertical radius falls back to its horizontal one when it is 0. For
            ' example, HorizontalCorner 6 and VerticalCorner 0 on the top side give
            ' border-top-left-radius: 6px 6px. Corners are stored clockwise: top-left on the top
            ' side, top-right on the right, bottom-right on the bottom, bottom-left on the left.
            Dim topLeft As Integer = If(v.TopSideDesign.VerticalCorner = 0, v.TopSideDesign.HorizontalCorner, v.TopSideDesign.VerticalCorner)
            Dim topRight As Integer = If(v.RightSideDesign.VerticalCorner = 0, v.RightSideDesign.HorizontalCorner, v.RightSideDesign.VerticalCorner)
            Dim bottomRight As Integer = If(v.BottomSideDesign.VerticalCorner = 0, v.BottomSideDesign.HorizontalCorner, v.BottomSideDesign.VerticalCorner)
            Dim bottomLeft As Integer = If(v.LeftSideDesign.VerticalCorner = 0, v.LeftSideDesign.HorizontalCorner, v.LeftSideDesign.VerticalCorner)
            s.AppendLine(cssClassTemplate.Replace("$area$", v.WebPartAreaType.ToString().ToLower()))
            s.AppendLine("{")
            If v.WebPartAreaType = WebPartAreaDesign.AreaType.FirstRow Then
              s.AppendLine($"margin-top:{v.TopSideDesign.Margin}px;")
              s.AppendLine($"padding-top:{v.TopSideDesign.Padding}px;")
              s.AppendLine($"border-top:{v.TopSideDesign.BorderSize}px {v.TopSideDesign.BorderStyle.ToString()} {WebStyleSheetColor.GetColorValueByItsIdAndVariant(v.TopSideDesign.BorderColorTypeId, CType(v.TopSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)};")
              s.AppendLine($"border-top-left-radius: {v.TopSideDesign.HorizontalCorner}px {topLeft}px;")
              s.AppendLine($"border-top-right-radius: {v.RightSideDesign.HorizontalCorner}px {topRight}px;")
            End If
            If v.WebPartAreaType = WebPartAreaDesign.AreaType.LastRow Then
              s.AppendLine($"padding-bottom:{v.BottomSideDesign.Padding}px;")
              s.AppendLine($"margin-bottom:{v.BottomSideDesign.Margin}px;")
              s.AppendLine($"border-bottom:{v.BottomSideDesign.BorderSize}px {v.BottomSideDesign.BorderStyle.ToString()} {WebStyleSheetColor.GetColorValueByItsIdAndVariant(v.BottomSideDesign.BorderColorTypeId, CType(v.BottomSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)};")
              s.AppendLine($"border-bottom-right-radius: {v.BottomSideDesign.HorizontalCorner}px {bottomRight}px;")
              s.AppendLine($"border-bottom-left-radius: {v.LeftSideDesign.HorizontalCorner}px {bottomLeft}px;")
            End If
            s.AppendLine("}")
          End If
        ElseIf UseOddEvenRows OrElse v.WebPartAreaType <> WebPartAreaDesign.AreaType.EvenRow Then
          Dim marginTop As Integer = v.TopSideDesign.Margin
          Dim marginRight As Integer = v.RightSideDesign.Margin
          Dim marginBottom As Integer = v.BottomSideDesign.Margin
          Dim marginLeft As Integer = v.LeftSideDesign.Margin
          ' Outside preview, the WebPart area uses the template up to its first space, without
          ' replacing $area$; for a template "a b$area$" the selector is "a". Only this area adds
          ' the control's margins, summing the design's, the control's and its properties' values
          ' per side.
          If v.WebPartAreaType = WebPartAreaDesign.AreaType.WebPart AndAlso isPreview = False Then
            s.AppendLine(cssClassTemplate.Split(" "c)(0))

            If webPartControl IsNot Nothing Then
              marginTop = v.TopSideDesign.Margin + webPartControl.MarginTop + webPartControl.PropertiesMarginTop
              marginRight = v.RightSideDesign.Margin + webPartControl.MarginRight + webPartControl.PropertiesMarginRight
              marginBottom = v.BottomSideDesign.Margin + webPartControl.MarginBottom + webPartControl.PropertiesMarginBottom
              marginLeft = v.LeftSideDesign.Margin + webPartControl.MarginLeft + webPartControl.PropertiesMarginLeft
            End If
          Else
            s.AppendLine(cssClassTemplate.Replace("$area$", v.WebPartAreaType.ToString().ToLower()))
          End If
          s.AppendLine("{")
          ' The margin line is written only if some unclamped side is above 0; each side is then
          ' clamped at 0. For example, top 5, right 0, bottom -2, left 0 writes margin:5px 0px 0px
          ' 0px;. If all sides are at or below 0, nothing is written.
          If marginTop > 0 OrElse marginRight > 0 OrElse marginBottom > 0 OrElse marginLeft > 0 Then s.AppendLine($"margin:{Math.Max(0, marginTop)}px {Math.Max(0, marginRight)}px {Math.Max(0, marginBottom)}px {Math.Max(0, marginLeft)}px;")
          If v.TopSideDesign.Padding > 0 OrElse v.RightSideDesign.Padding > 0 OrElse v.BottomSideDesign.Padding > 0 OrElse v.LeftSideDesign.Padding > 0 Then s.AppendLine($"padding:{v.TopSideDesign.Padding}px {v.RightSideDesign.Padding}px {v.BottomSideDesign.Padding}px {v.LeftSideDesign.Padding}px;")
          ' Each border is written only when its size is above 0. Its colour is resolved from the
          ' palette by colour type id and variant.
          If v.TopSideDesign.BorderSize > 0 Then s.AppendLine($"border-top:{v.TopSideDesign.BorderSize}px {v.TopSideDesign.BorderStyle.ToString()} {WebStyleSheetColor.GetColorValueByItsIdAndVariant(v.TopSideDesign.BorderColorTypeId, CType(v.TopSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)};")
          If v.RightSideDesign.BorderSize > 0 Then s.AppendLine($"border-right:{v.RightSideDesign.BorderSize}px {v.RightSideDesign.BorderStyle.ToString()} {WebStyleSheetColor.GetColorValueByItsIdAndVariant(v.RightSideDesign.BorderColorTypeId, CType(v.RightSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)};")
          If v.BottomSideDesign.BorderSize > 0 Then s.AppendLine($"border-bottom:{v.BottomSideDesign.BorderSize}px {v.BottomSideDesign.BorderStyle.ToString()} {WebStyleSheetColor.GetColorValueByItsIdAndVariant(v.BottomSideDesign.BorderColorTypeId, CType(v.BottomSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)};")
          If v.LeftSideDesign.BorderSize > 0 Then s.AppendLine($"border-left:{v.LeftSideDesign.BorderSize}px {v.LeftSideDesign.BorderStyle.ToString()} {WebStyleSheetColor.GetColorValueByItsIdAndVariant(v.LeftSideDesign.BorderColorTypeId, CType(v.LeftSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)};")
          Dim topLeft As Integer = If(v.TopSideDesign.VerticalCorner = 0, v.TopSideDesign.HorizontalCorner, v.TopSideDesign.VerticalCorner)
          Dim topRight As Integer = If(v.RightSideDesign.VerticalCorner = 0, v.RightSideDesign.HorizontalCorner, v.RightSideDesign.VerticalCorner)
          Dim bottomRight As Integer = If(v.BottomSideDesign.VerticalCorner = 0, v.BottomSideDesign.HorizontalCorner, v.BottomSideDesign.VerticalCorner)
          Dim bottomLeft As Integer = If(v.LeftSideDesign.VerticalCorner = 0, v.LeftSideDesign.HorizontalCorner, v.LeftSideDesign.VerticalCorner)
          ' The shorthand lists the four horizontal radii, a slash, then the four vertical radii,
          ' with the same 0 fallback as above. It is written when any corner is above 0.
          If topLeft > 0 OrElse topRight > 0 OrElse bottomRight > 0 OrElse bottomLeft > 0 Then s.AppendLine($"border-radius:{v.TopSideDesign.HorizontalCorner}px {v.RightSideDesign.HorizontalCorner}px {v.BottomSideDesign.HorizontalCorner}px {v.LeftSideDesign.HorizontalCorner}px / {topLeft}px {topRight}px {bottomRight}px {bottomLeft}px;")
          If v.DropShadow Then
            ' "inset" is appended after the colour, a position CSS box-shadow accepts.
            Dim inset As String = If(v.ShadowInset, " inset", "")
            s.AppendLine($"box-shadow:{v.Horizontal}px {v.Vertical}px {v.Blur}px {v.Spread}px {WebStyleSheetColor.GetColorValueByItsIdAndVariant(v.ShadowColorTypeId, CType(v.ShadowColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)}{inset};")
          End If

          ' A background image whose WebSiteThemeBackgroundImageId is 0 counts as no image.
          Dim backgroundImage = v.GetBackgroundImageObject

          If v.UseGradientBackground Then
            ' A gradient is drawn only when there is no background image. The image height is
            ' max(1, MinHeight) plus top and bottom padding; MinHeight 30 with paddings 3 and 3
            ' gives height=36. The end colour is also the solid colour behind the repeated image,
            ' and the URL carries hex forms of both colours.
            If backgroundImage.WebSiteThemeBackgroundImageId = 0 Then
              Dim height = Math.Max(1, v.MinHeight)
              height += v.TopSideDesign.Padding + v.BottomSideDesign.Padding
              s.AppendLine($"background: {WebStyleSheetColor.GetColorValueByItsIdAndVariant(v.BackgroundEndColorTypeId, CType(v.BackgroundEndColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)} url('{relativePath}/Pages/GetVerticalGradientImage.aspx?height={height.ToString}&color1={WebStyleSheetColor.GetColorValueByItsIdAndVariantHex(v.BackgroundColorTypeId, CType(v.BackgroundColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)}&color2={WebStyleSheetColor.GetColorValueByItsIdAndVariantHex(v.BackgroundEndColorTypeId, CType(v.BackgroundEndColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)}') repeat-x top;")
            End If
          Else
            Dim bgColor As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(v.BackgroundColorTypeId, CType(v.BackgroundColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)
            ' A colour that resolves to transparent writes no background line.
            If bgColor <> "transparent" Then
              s.AppendLine($"background: {bgColor};")
            End If
          End If

          ' The image snippet comes after any colour line. With a gradient and an image, only the
          ' image snippet appears.
          If backgroundImage.WebSiteThemeBackgroundImageId > 0 Then
            s.AppendLine(WebSite.GetBackgroundCssSnippet({backgroundImage}, appRoot, relativePath))
          End If

          ' Height limits apply only to Header, OddRow and EvenRow, and each only when above 0.
          If {WebPartAreaDesign.AreaType.Header, WebPartAreaDesign.AreaType.OddRow, WebPartAreaDesign.AreaType.EvenRow}.Contains(v.WebPartAreaType) Then
            If v.MinHeight > 0 Then
              s.AppendLine($"min-height: {v.MinHeight}px;")
            End If
            If v.MaxHeight > 0 Then
              s.AppendLine($"max-height: {v.MaxHeight}px;")
            End If
          End If
          s.AppendLine("}")
        End If
      Next
      Return s.ToString
    End Function

    ''' <summary>
    ''' Writes a rule for one simulated web part by its id, for example #WebPart12. Each side's
    ''' margin is the control's value plus its properties' value, clamped at 0. Unlike the margin
    ''' line in the design rule, this is written even when every side is 0.
    ''' </summary>
    Public Shared Function GetMarginStyles(ByVal webPartControlItem As SimulatedWebPart) As String
      Dim s As New StringBuilder(String.Empty)

      s.AppendLine($"#WebPart{webPartControlItem.WebPartObject.WebPartId}")
      s.AppendLine("{")
      s.AppendLine($"margin:{Math.Max(0, webPartControlItem.MarginTop + webPartControlItem.PropertiesMarginTop)}px {Math.Max(0, webPartControlItem.MarginRight + webPartControlItem.PropertiesMarginRight)}px {Math.Max(0, webPartControlItem.MarginBottom + webPartControlItem.PropertiesMarginBottom)}px {Math.Max(0, webPartControlItem.MarginLeft + webPartControlItem.PropertiesMarginLeft)}px;")
      s.AppendLine("}")

      Return s.ToString
    End Function

    ''' <summary>
    ''' Copies the scalar settings, keeping the same ids, and builds new area and side objects
    ''' property by property.
    ''' </summary>
    Public Function Clone() As WebPartDesign
      Dim copy As WebPartDesign = WebPartDesign.Create(Provider)
      copy.WebPartDesignId = WebPartDesignId
      copy.UseOddEvenRows = UseOddEvenRows
      copy.UseFirstLastRows = UseFirstLastRows
      copy.WebStyleSheetId = WebStyleSheetId
      copy.Name = Name
      copy.WebSiteThemeId = WebSiteThemeId
      ' The areas are gathered in a local list and given to the copy at the end, so the copy's
      ' getter does not load the stored areas.
      Dim copyAreas As New GartaNiaObjectList(Of WebPartAreaDesign)

      For Each areaDesign As WebPartAreaDesign In WebPartAreaDesigns
        Dim designDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
        designDesign.BackgroundColor = areaDesign.BackgroundColor
        designDesign.BackgroundStartColor = areaDesign.BackgroundStartColor
        designDesign.BackgroundEndColor = areaDesign.BackgroundEndColor
        designDesign.BackgroungImagePath = areaDesign.BackgroungImagePath
        designDesign.WebPartAreaType = areaDesign.WebPartAreaType
        designDesign.WebPartAreaDesignId = areaDesign.WebPartAreaDesignId
        designDesign.ParentId = areaDesign.ParentId
        designDesign.ParentType = areaDesign.ParentType

        designDesign.Height = areaDesign.Height
        designDesign.MinHeight = areaDesign.MinHeight
        designDesign.MaxHeight = areaDesign.MaxHeight
        designDesign.UseVariableHeight = areaDesign.UseVariableHeight

        designDesign.UseGradientBackground = areaDesign.UseGradientBackground
        designDesign.DropShadow = areaDesign.DropShadow
        designDesign.ShadowColor = areaDesign.ShadowColor
        designDesign.Horizontal = areaDesign.Horizontal
        designDesign.Vertical = areaDesign.Vertical
        designDesign.Blur = areaDesign.Blur
        designDesign.Spread = areaDesign.Spread

        ' Each side is copied, keeping its own ids, into the new area's side list.
        For Each areaSideDesign As WebPartAreaSideDesign In areaDesign.WebPartAreaSideDesigns
          Dim designSideDesign As WebPartAreaSideDesign = WebPartAreaSideDesign.Create(Provider)
          designSideDesign.BorderColor = areaSideDesign.BorderColor
          designSideDesign.Padding = areaSideDesign.Padding
          designSideDesign.Margin = areaSideDesign.Margin
          designSideDesign.BorderSize = areaSideDesign.BorderSize
          designSideDesign.BorderStyle = areaSideDesign.BorderStyle
          designSideDesign.SideType = areaSideDesign.SideType

          designSideDesign.HorizontalCorner = areaSideDesign.HorizontalCorner
          designSideDesign.VerticalCorner = areaSideDesign.VerticalCorner
          designSideDesign.WebPartAreaSideDesignId = areaSideDesign.WebPartAreaSideDesignId
          designSideDesign.WebPartAreaDesignId = areaSideDesign.WebPartAreaDesignId
          designDesign.WebPartAreaSideDesigns.Add(designSideDesign)
        Next

        ' A repeated area type replaces the earlier copy at its position, so the copy holds at
        ' most one area per type. For example, areas Header, Content, Header give two copies, with
        ' the second Header in slot 0.
        Dim index As Integer = -1
        For n As Integer = 0 To copyAreas.Count - 1
          If copyAreas(n).WebPartAreaType = designDesign.WebPartAreaType Then
            index = n
            Exit For
          End If
        Next
        If index < 0 Then
          copyAreas.Add(designDesign)
        Else
          copyAreas(index) = designDesign
        End If
      Next

      copy._WebPartAreaDesigns = copyAreas
      Return copy
    End Function

    Public Shared Function CheckName(ByVal provider As Provider, webPartDesignId As Integer, ByVal name As String) As Boolean
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' Delegates to the provider, which decides what the result means.
      Return provider.WebPartDesign.CheckName(webPartDesignId, name)
    End Function

    Public Sub SetDefaultValues()
      ' Must run first: the lines below read the area properties, which return Nothing when an
      ' area is missing.
      EnsureChildObjectsAreNotNothing()

      ' With this False, GetCssStyles writes the odd-row rule for both odd and even rows. The
      ' even-row values set below only take effect once the flag is turned on.
      UseOddEvenRows = False

      ' The colour type is looked up by a fixed Guid. Each of the three areas below gets the same
      ' pattern: heights 30 to 500, background variants 0 and 1, 1px top and bottom borders with
      ' variants 2 and 3, and 3px padding on every side.
      Dim whiteId As Integer = WebColorType.LoadByGuid(Provider, New Guid("281007B8-A8C8-4675-A36F-3CE224B4344A")).WebColorTypeId

      WebPartOddRowDesign.MinHeight = 30
      WebPartOddRowDesign.MaxHeight = 500
      WebPartOddRowDesign.BackgroundColorTypeId = whiteId
      WebPartOddRowDesign.BackgroundColorVariant = 0
      WebPartOddRowDesign.BackgroundEndColorTypeId = whiteId
      WebPartOddRowDesign.BackgroundEndColorVariant = 1
      WebPartOddRowDesign.TopSideDesign.BorderSize = 1
      WebPartOddRowDesign.TopSideDesign.BorderColorTypeId = whiteId
      WebPartOddRowDesign.TopSideDesign.BorderColorVariant = 2
      WebPartOddRowDesign.TopSideDesign.Padding = 3
      WebPartOddRowDesign.BottomSideDesign.BorderSize = 1
      WebPartOddRowDesign.BottomSideDesign.BorderColorTypeId = whiteId
      WebPartOddRowDesign.BottomSideDesign.BorderColorVariant = 3
      WebPartOddRowDesign.BottomSideDesign.Padding = 3
      WebPartOddRowDesign.RightSideDesign.Padding = 3
      WebPartOddRowDesign.LeftSideDesign.Padding = 3

      ' Even rows take their own colour type, whiteGrayId, with the same pattern.
      Dim whiteGrayId As Integer = WebColorType.LoadByGuid(Provider, New Guid("3DEE6B2C-D756-45EA-9D51-9352BD0BF3A5")).WebColorTypeId

      WebPartEvenRowDesign.MinHeight = 30
      WebPartEvenRowDesign.MaxHeight = 500
      WebPartEvenRowDesign.BackgroundColorTypeId = whiteGrayId
      WebPartEvenRowDesign.BackgroundColorVariant = 0
      WebPartEvenRowDesign.BackgroundEndColorTypeId = whiteGrayId
      WebPartEvenRowDesign.BackgroundEndColorVariant = 1
      WebPartEvenRowDesign.TopSideDesign.BorderSize = 1
      WebPartEvenRowDesign.TopSideDesign.BorderColorTypeId = whiteGrayId
      WebPartEvenRowDesign.TopSideDesign.BorderColorVariant = 2
      WebPartEvenRowDesign.TopSideDesign.Padding = 3
      WebPartEvenRowDesign.BottomSideDesign.BorderSize = 1
      WebPartEvenRowDesign.BottomSideDesign.BorderColorTypeId = whiteGrayId
      WebPartEvenRowDesign.BottomSideDesign.BorderColorVariant = 3
      WebPartEvenRowDesign.BottomSideDesign.Padding = 3
      WebPartEvenRowDesign.RightSideDesign.Padding = 3
      WebPartEvenRowDesign.LeftSideDesign.Padding = 3

      ' The header takes grayId with the same pattern. The WebPart, Content, FirstRow and LastRow
      ' areas keep the values they were created with.
      Dim grayId As Integer = WebColorType.LoadByGuid(Provider, New Guid("68B2C92B-3DEE-47A7-8C87-BB533D791D83")).WebColorTypeId

      WebPartHeaderDesign.MinHeight = 30
      WebPartHeaderDesign.MaxHeight = 500
      WebPartHeaderDesign.BackgroundColorTypeId = grayId
      WebPartHeaderDesign.BackgroundColorVariant = 0
      WebPartHeaderDesign.BackgroundEndColorTypeId = grayId
      WebPartHeaderDesign.BackgroundEndColorVariant = 1
      WebPartHeaderDesign.TopSideDesign.BorderSize = 1
      WebPartHeaderDesign.TopSideDesign.BorderColorTypeId = grayId
      WebPartHeaderDesign.TopSideDesign.BorderColorVariant = 2
      WebPartHeaderDesign.TopSideDesign.Padding = 3
      WebPartHeaderDesign.BottomSideDesign.BorderSize = 1
      WebPartHeaderDesign.BottomSideDesign.BorderColorTypeId = grayId
      WebPartHeaderDesign.BottomSideDesign.BorderColorVariant = 3
      WebPartHeaderDesign.BottomSideDesign.Padding = 3
      WebPartHeaderDesign.RightSideDesign.Padding = 3
      WebPartHeaderDesign.LeftSideDesign.Padding = 3

    End Sub

  End Class
End Namespace
