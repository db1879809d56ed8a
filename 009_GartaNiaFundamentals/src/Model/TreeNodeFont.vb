' Holds the font and colour settings for drawing a tree node and converts them to and from XML
' attributes. ToXml writes each setting onto the element the base class returns, and FromXml reads
' the same attribute names back into a fresh instance. FromXmlString parses a text document and
' hands its element to FromXml. Colours travel as ARGB integers, and an all-zero colour is read
' back as no colour, so an unset colour survives a round trip.
Namespace Model

  Public Class TreeNodeFont
    Inherits GartaNiaObject

    ''' <summary>
    ''' With these defaults, nothing set means plain, undecorated 9-point Segoe UI text.
    ''' </summary>
    Public Property Bold As Boolean = False
    Public Property Italic As Boolean = False
    Public Property Underline As Boolean = False
    Public Property Strike As Boolean = False

    Public Property FontSize As Single = 9F
    Public Property FontFamily As String = "Segoe UI"

    ''' <summary>
    ''' Color.Empty means no colour was chosen; ToXml writes it as 0 and FromXml turns 0 back into
    ''' Empty.
    ''' </summary>
    Public Property FillColor As Drawing.Color = Drawing.Color.Empty

    Public Property TextColor As Drawing.Color = Drawing.Color.Empty

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub


    ''' <summary>
    ''' Creates a new instance of NodeFont
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <returns>New Instance of NodeFont</returns>
    Public Shared Shadows Function Create(ByVal provider As Provider) As TreeNodeFont
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New TreeNodeFont(provider)
    End Function


    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim aXmlElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(aXmlElement, "bold", Bold)
      SetAttribute(aXmlElement, "italic", Italic)
      SetAttribute(aXmlElement, "underline", Underline)
      SetAttribute(aXmlElement, "strike", Strike)

      SetAttribute(aXmlElement, "fontSize", FontSize)
      SetAttribute(aXmlElement, "fontFamily", FontFamily)

      ' Color.Empty gives 0 here, the same integer as fully transparent black.
      SetAttribute(aXmlElement, "textColor", TextColor.ToArgb)
      SetAttribute(aXmlElement, "fillColor", FillColor.ToArgb)

      Return aXmlElement
    End Function


    ''' <summary>
    ''' Generates a new instance of NodeFont based on an XmlElement
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <param name="currentElement">The xmlElement to serialize from</param>
    ''' <returns>Returns a new instance of NodeFont based on xmlData</returns>
    Public Shared Function FromXml(provider As Provider,
                                   currentElement As System.Xml.XmlElement) As TreeNodeFont

      ' The element must be named exactly TreeNodeFont; otherwise an ArgumentException reports
      ' both the expected and the found tag.
      If currentElement.Name <> GetType(TreeNodeFont).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(TreeNodeFont).Name, currentElement.Name))
      End If

      ' In the FontSize text, both '.' and ',' are replaced by the current culture's decimal
      ' separator before CSng parses it in that culture, so "9.5" and "9,5" both give 9.5.
      Dim aTreeNodeFont As New TreeNodeFont(provider) With {
        .Bold = SerializableObject.GetBoolean(currentElement, "bold"),
        .Italic = SerializableObject.GetBoolean(currentElement, "italic"),
        .Underline = SerializableObject.GetBoolean(currentElement, "underline"),
        .Strike = SerializableObject.GetBoolean(currentElement, "strike"),
        .FontSize = CSng(SerializableObject.GetString(currentElement, "fontSize").Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator).Replace(",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)),
        .FontFamily = SerializableObject.GetString(currentElement, "fontFamily")
      }

      aTreeNodeFont.TextColor = Drawing.Color.FromArgb(SerializableObject.GetInteger(currentElement, "textColor"))
      aTreeNodeFont.FillColor = Drawing.Color.FromArgb(SerializableObject.GetInteger(currentElement, "fillColor"))

      ' A stored 0 comes back from FromArgb as transparent black, which does not equal
      ' Color.Empty, so all-zero channels are mapped back to Empty to match what ToXml wrote for
      ' an unset colour.
      If aTreeNodeFont.TextColor.A = 0 And aTreeNodeFont.TextColor.R = 0 And aTreeNodeFont.TextColor.G = 0 And aTreeNodeFont.TextColor.B = 0 Then
        aTreeNodeFont.TextColor = Drawing.Color.Empty
      End If

      If aTreeNodeFont.FillColor.A = 0 And aTreeNodeFont.FillColor.R = 0 And aTreeNodeFont.FillColor.G = 0 And aTreeNodeFont.FillColor.B = 0 Then
        aTreeNodeFont.FillColor = Drawing.Color.Empty
      End If

      Return aTreeNodeFont

    End Function

    ''' <summary>
    ''' Generates a new instance of NodeFont based on a XmlString
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <param name="xmlString">The xmlString to serialize from</param>
    ''' <returns>Returns a new instance of NodeFont based on xmlData</returns>
    Public Shared Function FromXmlString(ByVal provider As Provider,
                                  ByVal xmlString As String) As TreeNodeFont
      Dim aXmlDoc As New Xml.XmlDocument
      ' With XmlResolver cleared, the document resolves no external resources while loading.
      aXmlDoc.XmlResolver = Nothing
      aXmlDoc.LoadXml(xmlString)
      ' Takes the first child element under a root named object, the wrapper the font element is
      ' expected to sit in.
      Dim aXmlElement As System.Xml.XmlElement = TryCast(aXmlDoc.SelectSingleNode("/object/*"), System.Xml.XmlElement)
      Return FromXml(provider, aXmlElement)
    End Function


    ''' <summary>
    ''' Does nothing; the instance holds only the values set on it.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub
  End Class
End Namespace
