' Base class for objects that write themselves to XML and read their values back from it.
' ToXmlDocument and ToXmlDocumentForObjectAlteredCheck build a new document with an "object" root
' and pass it to the overridable ToXml or ToXmlForObjectAlteredCheck. By default these append only
' an element named after the runtime type; subclasses override them and write values with
' SetAttribute and AddSimpleElement. The shared Get functions parse those strings back, so each
' writer and reader pair must agree on format, for example booleans written as "1" or "0" and read
' by XmlConvert.ToBoolean. Arrays are stored as one element whose attributes are named Item0,
' Item1 and so on.
Imports System.Drawing
Imports System.Globalization
Imports System.Xml
Imports System.Xml.Serialization

Public Class SerializableObject

#Region "Serialization"

    ''' <summary>
    ''' Creates an element with the given name under parentElement and passes it to the one-argument
    ''' ToXml, which may be an override. The caller gets back the named wrapper, not the inner
    ''' element: for a subclass Foo that keeps the default, ToXml(parent, "Item") yields parent &gt;
    ''' Item &gt; Foo.
    ''' </summary>
    Public Overridable Function ToXml(ByVal parentElement As XmlElement, ByVal name As String) As XmlElement

        ' Creating through the parent's OwnerDocument keeps the node in the same document;
        ' AppendChild throws for a node from a different document.
        Dim element As XmlElement = parentElement.OwnerDocument.CreateElement(name)
        parentElement.AppendChild(element)

        ToXml(element)

        ' return the element
        Return element

    End Function

    ''' <summary>
    ''' Default serialization writes no values; it only appends an empty element named after the
    ''' runtime type. Backticks are stripped because they are not legal in XML names, so a generic
    ''' type named List`1 becomes List1. Overrides can add attributes or children to the element
    ''' this returns.
    ''' </summary>
    Public Overridable Function ToXml(ByVal parentElement As XmlElement) As XmlElement

        Dim element As XmlElement = parentElement.OwnerDocument.CreateElement(Me.GetType.Name.Replace("`", ""))
        parentElement.AppendChild(element)

        Return element

    End Function

    ''' <summary>
    ''' Serializes the object into a XmlDocument
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToXmlDocument() As XmlDocument

        ' Each call builds a fresh document whose root is always "object", so the default output
        ' is that root holding one type-named element.
        Dim doc As XmlDocument = New XmlDocument
        Dim element As XmlElement = doc.CreateElement("object")
        doc.AppendChild(element)

        ToXml(element)

        Return doc

    End Function

    Public Function ToXmlString() As String

        ' The document is rebuilt on every call, so the string reflects the object's state at that
        ' moment; nothing is cached.
        Return ToXmlDocument.OuterXml

    End Function
#End Region

#Region "Serialization Alter"

    ''' <summary>
    ''' Returns the xml string used to check whether the object was altered
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToXmlStringForObjectAlteredCheck() As String

        ' Rebuilt on each call, so a string kept earlier can be compared with a fresh one by plain
        ' string equality.
        Return ToXmlDocumentForObjectAlteredCheck.OuterXml

    End Function

    ''' <summary>
    ''' Serializes the object into a XmlDocument
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToXmlDocumentForObjectAlteredCheck() As XmlDocument

        Dim doc As XmlDocument = New XmlDocument
        Dim element As XmlElement = doc.CreateElement("object")
        doc.AppendChild(element)

        ' Same shape as ToXmlDocument, but the content comes from ToXmlForObjectAlteredCheck.
        ToXmlForObjectAlteredCheck(element)

        Return doc

    End Function

    ''' <summary>
    ''' By default the altered-check output is exactly the ToXml output; an override can write a
    ''' different set of values for the comparison without changing normal serialization.
    ''' </summary>
    Public Overridable Function ToXmlForObjectAlteredCheck(ByVal parentElement As XmlElement) As XmlElement
        Return ToXml(parentElement)
    End Function
#End Region

#Region "Serialization basic value types "

    ''' <summary>
    ''' A separate overridable pair with the same default output as ToXml: a named wrapper holding a
    ''' type-named element. Overriding ToXml does not change what this pair writes, and the reverse
    ''' holds too.
    ''' </summary>
    Public Overridable Function ToXml_Basic(ByVal parentElement As XmlElement, ByVal name As String) As XmlElement

        Dim element As XmlElement = parentElement.OwnerDocument.CreateElement(name)
        parentElement.AppendChild(element)

        ToXml_Basic(element)

        ' return the element
        Return element

    End Function

    Public Overridable Function ToXml_Basic(ByVal parentElement As XmlElement) As XmlElement

        Dim element As XmlElement = parentElement.OwnerDocument.CreateElement(Me.GetType.Name.Replace("`", ""))
        parentElement.AppendChild(element)

        Return element

    End Function

#End Region


#Region "Deserialization value types"

    ''' <summary>
    ''' Returns the attribute's text, or an empty string when the attribute is missing, so this
    ''' never returns Nothing. The typed readers below go through this, so a missing attribute
    ''' reaches their parsers as an empty string.
    ''' </summary>
    Public Shared Function GetString(ByVal currentElement As XmlElement, ByVal attributeName As String) As String

        Dim attribute As XmlAttribute = TryCast(currentElement.Attributes.GetNamedItem(attributeName), XmlAttribute)
        If attribute IsNot Nothing Then
            Return attribute.Value
        Else
            Return ""
        End If

    End Function

    Public Shared Function GetInteger(ByVal currentElement As XmlElement, ByVal attributeName As String) As Integer

        ' Integer.Parse uses the current culture and throws FormatException on the empty string
        ' from a missing attribute; optional values need GetIntegerNullable.
        Return Integer.Parse(GetString(currentElement, attributeName))

    End Function

    Public Shared Function GetShort(ByVal currentElement As XmlElement, ByVal attributeName As String) As Short

        ' Short.Parse also throws OverflowException outside -32768 to 32767.
        Return Short.Parse(GetString(currentElement, attributeName))

    End Function

    ''' <summary>
    ''' Empty or missing text becomes Nothing, matching SetAttribute(Integer?) which writes an empty
    ''' string for Nothing; any other text must parse as an Integer.
    ''' </summary>
    Public Shared Function GetIntegerNullable(ByVal currentElement As XmlElement, ByVal attributeName As String) As Integer?

        Dim stringval As String = GetString(currentElement, attributeName)

        If String.IsNullOrEmpty(stringval) Then
            Return Nothing
        Else
            Return Integer.Parse(stringval)
        End If

    End Function

    Public Shared Function GetBooleanNullable(ByVal currentElement As XmlElement, ByVal attributeName As String) As Boolean?

        ' The attribute is looked up twice, once for the empty test and once for conversion.
        ' XmlConvert.ToBoolean accepts "true", "false", "1" and "0", so the "1" and "0" written by
        ' SetAttribute(Boolean?) read back as True and False.
        If String.IsNullOrEmpty((GetString(currentElement, attributeName))) Then
            Return Nothing
        Else
            Return XmlConvert.ToBoolean(GetString(currentElement, attributeName))
        End If

    End Function

    ''' <summary>
    ''' Empty or missing text becomes Nothing, matching SetAttribute(Double?) for Nothing; otherwise
    ''' the text is normalized before conversion.
    ''' </summary>
    Public Shared Function GetDoubleNullable(ByVal currentElement As XmlElement, ByVal attributeName As String) As Double?

        If String.IsNullOrEmpty((GetString(currentElement, attributeName))) Then
            Return Nothing
        Else
            Dim value As String = GetString(currentElement, attributeName)
            ' Both "." and "," are turned into the current culture's decimal separator, so text
            ' written under either convention converts with CDbl, which also uses the current
            ' culture. On a culture using ",", "3.5" becomes "3,5" and reads as 3.5.
            value = value.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            value = value.Replace(",", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)

            ' The normalized text is compared with the current culture's text of Double.MinValue
            ' and Double.MaxValue, and a match returns the constant itself instead of converting
            ' the string, so these extremes written by SetAttribute(Double) come back as the exact
            ' constants.
            If value = Double.MinValue.ToString Then
                Return Double.MinValue
            End If

            If value = Double.MaxValue.ToString Then
                Return Double.MaxValue
            End If

            Return CDbl(value)
        End If

    End Function

    Protected Shared Function GetLong(ByVal currentElement As XmlElement, ByVal attributeName As String) As Long

        Return Long.Parse(GetString(currentElement, attributeName))

    End Function

    Protected Shared Function GetBoolean(ByVal currentElement As XmlElement, ByVal attributeName As String) As Boolean

        Return XmlConvert.ToBoolean(GetString(currentElement, attributeName))

    End Function

    ''' <summary>
    ''' Non-nullable form of GetDoubleNullable with the same separator normalization and
    ''' extreme-value checks; an empty or missing attribute makes CDbl throw InvalidCastException.
    ''' </summary>
    Protected Shared Function GetDouble(ByVal currentElement As XmlElement, ByVal attributeName As String) As Double

        Dim value As String = GetString(currentElement, attributeName)

        value = value.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        value = value.Replace(",", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)

        If value = Double.MinValue.ToString Then
            Return Double.MinValue
        End If

        If value = Double.MaxValue.ToString Then
            Return Double.MaxValue
        End If

        Return CDbl(value)

    End Function

    ''' <summary>
    ''' Same normalization as GetDouble, with the Decimal extremes checked before CDec converts the
    ''' text in the current culture.
    ''' </summary>
    Protected Shared Function GetDecimal(ByVal currentElement As XmlElement, ByVal attributeName As String) As Decimal

        Dim value As String = GetString(currentElement, attributeName)

        value = value.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        value = value.Replace(",", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)

        If value = Decimal.MinValue.ToString Then
            Return Decimal.MinValue
        End If

        If value = Decimal.MaxValue.ToString Then
            Return Decimal.MaxValue
        End If

        Return CDec(value)

    End Function

    ''' <summary>
    ''' Normalizes the decimal separator like GetDouble but has no extreme-value check, so CSng
    ''' converts whatever text remains.
    ''' </summary>
    Protected Shared Function GetSingle(ByVal currentElement As XmlElement, ByVal attributeName As String) As Single

        Dim value As String = GetString(currentElement, attributeName)

        value = value.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        value = value.Replace(",", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)

        Return CSng(value)

    End Function

    Protected Shared Function GetByte(ByVal currentElement As XmlElement, ByVal attributeName As String) As Byte

        ' CByte throws OverflowException for values outside 0 to 255 and InvalidCastException for
        ' an empty string.
        Return CByte(GetString(currentElement, attributeName))

    End Function
    ''' <summary>
    ''' Tries a culture-aware Date.TryParse first; text that is not a date is read through GetDouble
    ''' as an OLE Automation date number. Either result goes through ToUniversalTime, which treats a
    ''' value of Unspecified kind as local time. Text ending in Z, as the "u" format writes, parses
    ''' as local time and converts back to UTC here.
    ''' </summary>
    Protected Shared Function GetDate(ByVal currentElement As XmlElement, ByVal attributeName As String) As Date

        Dim dateResult As Date = Date.MinValue
        Try
            If Date.TryParse(GetString(currentElement, attributeName), dateResult) Then
                Return dateResult.ToUniversalTime
            Else
                dateResult = Date.FromOADate(GetDouble(currentElement, attributeName))
                Return dateResult.ToUniversalTime
            End If
        Catch ex As Exception
            ' Any failure, including a missing attribute that GetDouble cannot convert, surfaces
            ' as InvalidCastException with the original error as the inner exception.
            Throw New InvalidCastException("Date was in incorrect format", ex)
        End Try

    End Function

    ''' <summary>
    ''' Empty or missing text returns Nothing before any parsing, pairing with SetAttribute(Date?)
    ''' writing no attribute for Nothing; other text follows the same two-step parse as GetDate.
    ''' </summary>
    Protected Shared Function GetDateNullable(ByVal currentElement As XmlElement, ByVal attributeName As String) As Date?

        Dim dateResult As Date = Date.MinValue
        Try
            Dim s As String = GetString(currentElement, attributeName)
            If String.IsNullOrEmpty(s) Then
                Return Nothing
            ElseIf Date.TryParse(s, dateResult) Then
                Return dateResult.ToUniversalTime
            Else
                Return Date.FromOADate(GetDouble(currentElement, attributeName)).ToUniversalTime
            End If
        Catch ex As Exception
            Throw New InvalidCastException("Nullable Date was in incorrect format", ex)
        End Try

    End Function

    ''' <summary>
    ''' GetString yields an empty string for a missing attribute, and Convert.FromBase64String turns
    ''' that into an empty array; invalid Base64 throws FormatException.
    ''' </summary>
    Protected Shared Function GetByteArray(ByVal currentElement As XmlElement, ByVal attributeName As String) As Byte()

        If GetString(currentElement, attributeName) IsNot Nothing Then
            Return System.Convert.FromBase64String(GetString(currentElement, attributeName))
        Else
            Return Nothing
        End If

    End Function

    'Memory optimized
    Protected Shared Function GetBigByteArray(ByVal currentElement As XmlElement, ByVal attributeName As String) As Byte()

        ' Unlike GetByteArray, this returns Nothing for a missing or empty attribute. It also
        ' detaches the attribute from currentElement and blanks its value before decoding, so the
        ' element stops holding the large Base64 text; the attribute is gone after one read and a
        ' second call for the same name returns Nothing.
        Dim attr = TryCast(currentElement.Attributes.GetNamedItem(attributeName), XmlAttribute)

        If attr Is Nothing Then
            Return Nothing
        End If

        Dim s = attr.Value

        currentElement.Attributes.Remove(attr)
        attr.Value = String.Empty
        attr = Nothing
        ' GC.Collect forces a full blocking collection, here and again after decoding, so each
        ' call pays for two collections.
        GC.Collect()

        If String.IsNullOrEmpty(s) Then
            Return Nothing
        End If

        Dim bytes = System.Convert.FromBase64String(s)
        s = String.Empty
        GC.Collect()

        Return bytes

    End Function


    Protected Shared Function GetGuid(ByVal currentElement As XmlElement, ByVal attributeName As String) As Guid

        ' The Guid constructor accepts the hyphenated form SetAttribute(Guid) writes; an empty or
        ' missing attribute throws FormatException.
        Return New Guid(GetString(currentElement, attributeName))
    End Function

#End Region


#Region "Deserialization  SimpleValue"

    ''' <summary>
    ''' These readers take an element's text instead of an attribute; InnerText joins the text of
    ''' all descendants, so they expect a leaf element such as AddSimpleElement creates.
    ''' </summary>
    Protected Shared Function GetString(ByVal currentElement As XmlElement) As String

        Return currentElement.InnerText

    End Function

    Protected Shared Function GetInteger(ByVal currentElement As XmlElement) As Integer

        Return Integer.Parse(GetString(currentElement))

    End Function

    Protected Shared Function GetLong(ByVal currentElement As XmlElement) As Long

        Return Long.Parse(GetString(currentElement))

    End Function

    Protected Shared Function GetBoolean(ByVal currentElement As XmlElement) As Boolean

        Return XmlConvert.ToBoolean(GetString(currentElement))

    End Function

    ''' <summary>
    ''' Unlike the attribute-based GetDouble, no separator normalization happens, so the text must
    ''' be read under a culture with the same decimal separator as the one that wrote it.
    ''' </summary>
    Protected Shared Function GetDouble(ByVal currentElement As XmlElement) As Double

        Return CDbl(GetString(currentElement))

    End Function

    ''' <summary>
    ''' Same parse order and UTC conversion as the attribute-based GetDate, with failures wrapped in
    ''' InvalidCastException.
    ''' </summary>
    Protected Shared Function GetDate(ByVal currentElement As XmlElement) As Date

        Dim dateResult As Date = Date.MinValue
        Try
            If Date.TryParse(GetString(currentElement), dateResult) Then
                Return dateResult.ToUniversalTime
            Else
                dateResult = Date.FromOADate(GetDouble(currentElement))
                Return dateResult.ToUniversalTime
            End If
        Catch ex As Exception
            Throw New InvalidCastException("Date was in incorrect format", ex)
        End Try

    End Function

    Protected Shared Function GetByteArray(ByVal currentElement As XmlElement) As Byte()

        If GetString(currentElement) IsNot Nothing Then
            Return System.Convert.FromBase64String(GetString(currentElement))
        Else
            Return Nothing
        End If

    End Function

#End Region

#Region "Serialization basic value types "

    ''' <summary>
    ''' XmlAttributeCollection.Append replaces an existing attribute of the same name, so setting a
    ''' name twice keeps only the last value. Every other SetAttribute overload formats its value
    ''' and ends here.
    ''' </summary>
    Protected Sub SetAttribute(ByVal currentElement As XmlElement, ByVal attributeName As String, ByVal attributeValue As String)
        Dim attribute As XmlAttribute = currentElement.OwnerDocument.CreateAttribute(attributeName)
        currentElement.Attributes.Append(attribute)
        attribute.Value = attributeValue
    End Sub

    Protected Sub SetAttribute(ByVal currentElement As XmlElement, ByVal attributeName As String, ByVal attributeValue As Integer)
        SetAttribute(currentElement, attributeName, attributeValue.ToString)
    End Sub

    ''' <summary>
    ''' Nothing is written as an empty attribute, which GetDoubleNullable turns back into Nothing.
    ''' </summary>
    Protected Sub SetAttribute(ByVal currentElement As XmlElement, ByVal attributeName As String, ByVal attributeValue As Double?)
        If attributeValue Is Nothing Then
            SetAttribute(currentElement, attributeName, "")
        Else
            SetAttribute(currentElement, attributeName, attributeValue.ToString)
        End If
    End Sub

    Protected Sub SetAttribute(ByVal currentElement As XmlElement, ByVal attributeName As String, ByVal attributeValue As Integer?)
        If attributeValue Is Nothing Then
            SetAttribute(currentElement, attributeName, "")
        Else
            SetAttribute(currentElement, attributeName, attributeValue.ToString)
        End If
    End Sub

    Protected Sub SetAttribute(ByVal currentElement As XmlElement, ByVal attributeName As String, ByVal attributeValue As Double)
        ' Double.ToString follows the current culture, so 3.5 may be written as "3,5"; the
        ' attribute-based double readers accept either separator.
        SetAttribute(currentElement, attributeName, attributeValue.ToString)
    End Sub

    Protected Sub SetAttribute(ByVal currentElement As XmlElement, ByVal attributeName As String, ByVal attributeValue As Date)
        ' The "u" pattern writes the value as it is with a trailing Z and no time-zone conversion;
        ' GetDate parses it and returns it through ToUniversalTime.
        SetAttribute(currentElement, attributeName, attributeValue.ToString("u"))
    End Sub

    Protected Sub SetAttribute(ByVal currentElement As XmlElement, ByVal attributeName As String, ByVal attributeValue As Date?)
        ' For Nothing no attribute is written at all, which GetDateNullable reads as Nothing.
        If attributeValue IsNot Nothing Then
            SetAttribute(currentElement, attributeName, attributeValue.Value.ToString("u"))
        End If
    End Sub

    Protected Sub SetAttribute(ByVal currentElement As XmlElement, ByVal attributeName As String, ByVal attributeValue As Boolean)
        ' CInt(True) is -1 in Visual Basic, so Math.Abs turns True into "1" and False into "0",
        ' forms XmlConvert.ToBoolean reads back.
        SetAttribute(currentElement, attributeName, Math.Abs(CInt(attributeValue)).ToString)
    End Sub

    Protected Sub SetAttribute(ByVal currentElement As XmlElement, ByVal attributeName As String, ByVal attributeValue As Boolean?)
        ' Nothing writes no attribute, so GetBooleanNullable returns Nothing.
        If attributeValue IsNot Nothing Then
            SetAttribute(currentElement, attributeName, Math.Abs(CInt(attributeValue.Value)).ToString)
        End If
    End Sub

    Protected Sub SetAttribute(ByVal currentElement As XmlElement, ByVal attributeName As String, ByVal attributeValue() As Byte)
        SetAttribute(currentElement, attributeName, If(attributeValue Is Nothing, Nothing, System.Convert.ToBase64String(attributeValue)))
    End Sub

    Protected Sub SetAttribute(ByVal currentElement As XmlElement, ByVal attributeName As String, ByVal attributeValue As Guid)
        ' Guid.ToString gives the hyphenated 32-digit form that GetGuid parses.
        SetAttribute(currentElement, attributeName, attributeValue.ToString)
    End Sub

    ''' <summary>
    ''' Stores a value as the text of a new child element rather than an attribute; the one-argument
    ''' Get functions read it back from that child.
    ''' </summary>
    Protected Sub AddSimpleElement(ByVal currentElement As XmlElement, ByVal elementName As String, ByVal elementValue As String)
        Dim element As XmlElement = currentElement.OwnerDocument.CreateElement(elementName)
        element.InnerText = elementValue
        currentElement.AppendChild(element)
    End Sub

    Protected Sub AddSimpleElement(ByVal currentElement As XmlElement, ByVal elementName As String, ByVal elementValue As Integer)
        AddSimpleElement(currentElement, elementName, elementValue.ToString)
    End Sub

    Protected Sub AddSimpleElement(ByVal currentElement As XmlElement, ByVal elementName As String, ByVal elementValue As Double)
        ' Current-culture formatting, read back by the element GetDouble that does not normalize
        ' separators, so writer and reader need the same culture.
        AddSimpleElement(currentElement, elementName, elementValue.ToString)
    End Sub

    Protected Sub AddSimpleElement(ByVal currentElement As XmlElement, ByVal elementName As String, ByVal elementValue As Date)
        AddSimpleElement(currentElement, elementName, elementValue.ToString("u"))
    End Sub

    Protected Sub AddSimpleElement(ByVal currentElement As XmlElement, ByVal elementName As String, ByVal elementValue As Boolean)
        AddSimpleElement(currentElement, elementName, Math.Abs(CInt(elementValue)).ToString)
    End Sub

    Protected Sub AddSimpleElement(ByVal currentElement As XmlElement, ByVal elementName As String, ByVal elementValue() As Byte)
        AddSimpleElement(currentElement, elementName, If(elementValue Is Nothing, Nothing, System.Convert.ToBase64String(elementValue)))
    End Sub

#End Region

#Region "Array"

    ''' <summary>
    ''' Scans only the direct children, stopping at the first whose qualified Name matches. The loop
    ''' casts every child to XmlElement, so a text or comment child throws InvalidCastException.
    ''' </summary>
    Protected Shared Function ElementHasChildNode(ByVal currentElement As XmlElement, ByVal nodename As String) As Boolean

        Dim childNodeExists As Boolean = False
        If currentElement.ChildNodes IsNot Nothing AndAlso currentElement.ChildNodes.Count > 0 Then
            For Each element As XmlElement In currentElement.ChildNodes
                If element.Name = nodename Then
                    childNodeExists = True
                    Exit For
                End If
            Next
        End If
        Return childNodeExists

    End Function

    Protected Sub SaveArrayToXml(ByRef xmlElement As XmlElement, ByVal elementName As String, ByVal array As Array)

        ' A Nothing array writes nothing. Otherwise one element named elementName gets an
        ' attribute per item, Item0 to Item(Length-1); value types and strings use ToString, while
        ' Nothing and other reference types are stored as an empty string. For {"a", Nothing, 3}
        ' this writes Item0="a", Item1="" and Item2="3".
        If array IsNot Nothing Then
            Dim arrayElement As XmlElement = xmlElement.OwnerDocument.CreateElement(elementName)
            xmlElement.AppendChild(arrayElement)

            For i = 0 To array.Length - 1
                Dim value = array.GetValue(i)
                Dim valueString As String = String.Empty
                If value IsNot Nothing AndAlso (value.GetType.IsValueType OrElse value.GetType.Equals(GetType(String))) Then
                    valueString = value.ToString
                End If
                SetAttribute(arrayElement, "Item" & i.ToString, valueString)
            Next
        End If

    End Sub

    Protected Shared Function GetStringArrayFromXml(ByVal xmlElement As XmlElement, ByVal elementName As String) As String()

        Dim resultList As List(Of String) = New List(Of String)

        ' The string indexer returns the first child element with that name, or Nothing, in which
        ' case an empty array comes back, the same as for a saved empty array.
        Dim arrayElement As XmlElement = xmlElement(elementName)
        If arrayElement IsNot Nothing AndAlso arrayElement.HasAttributes Then
            ' Items are read by name from Item0 to the attribute count minus one, so the element
            ' must carry only these attributes, numbered from zero; with three attributes it reads
            ' Item0, Item1 and Item2, and a missing ItemN reads as an empty string.
            For i = 0 To arrayElement.Attributes.Count - 1
                resultList.Add(GetString(arrayElement, "Item" & i.ToString))
            Next
        End If

        Return resultList.ToArray()

    End Function

    Protected Shared Function GetIntegerArrayFromXml(ByVal xmlElement As XmlElement, ByVal elementName As String) As Integer()

        Dim resultList As List(Of Integer) = New List(Of Integer)

        Dim arrayElement As XmlElement = xmlElement(elementName)
        If arrayElement IsNot Nothing AndAlso arrayElement.HasAttributes Then
            For i = 0 To arrayElement.Attributes.Count - 1
                ' Each item goes through Integer.Parse, so an empty item, such as one saved from a
                ' Nothing entry, throws FormatException.
                resultList.Add(GetInteger(arrayElement, "Item" & i.ToString))
            Next
        End If

        Return resultList.ToArray()

    End Function

#End Region

End Class
