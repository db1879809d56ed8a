' A generic dictionary that writes its entries to XML and rebuilds them from XML strings, choosing
' the layout at run time by inspecting the key and value types. ToXml writes all keys into one
' element and all values into another, while ToXmlNew writes one element per pair with TKey and
' TValue attributes. The FromXmlStringNew overloads read only the per-pair layout back, using
' provider objects to turn object keys and values into instances. ToXmlDocument, ToXmlString and
' ToXmlStringNew wrap the two writers under a "dictionary" root element. Sort and Insert reorder
' entries by clearing the dictionary and re-adding pairs from a reordered list.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Xml

Namespace Model

    Partial Public Class GartaNiaDictionary(Of TKey, TValue)
        Inherits Dictionary(Of TKey, TValue)

        ''' <summary>
        ''' Filled only by the constructor, and only when the key type's name is SettingEnum. For
        ''' every other key type the property returns the initial value.
        ''' </summary>
        Private _DebugGuidAndTimeCreate As String = String.Empty

        Public Sub New()
            ' Compares the simple type name only, so a type named SettingEnum in any namespace
            ' triggers the stamp.
            If GetType(TKey).Name = "SettingEnum" Then
                DebugGuidAndTimeCreateSet()
            End If
        End Sub

        ''' <summary>
        ''' Writes &lt;{TKey}Dictionary&gt; holding a &lt;{TKey}Keys&gt; list followed by a
        ''' &lt;{TValue}Values&gt; list, and returns that outer element. Keys and values are written
        ''' as two separate lists, each enumerated in its own loop. For example, a Dictionary(Of
        ''' String, Integer) holding "a" -&gt; 1 gives
        ''' &lt;StringDictionary&gt;&lt;StringKeys&gt;&lt;StringKey&gt;a&lt;/StringKey&gt;&lt;/StringKeys&gt;&lt;Int32Values&gt;&lt;Int32Value&gt;1&lt;/Int32Value&gt;&lt;/Int32Values&gt;&lt;/StringDictionary&gt;.
        ''' </summary>
        Public Overridable Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            'Create outer element for dictionary object
            Dim currentElement As XmlElement
            currentElement = parentElement.OwnerDocument.CreateElement(GetType(TKey).Name & "Dictionary")
            ' The outer element is attached to the parent before it is filled, so the parent
            ' already holds it while the children are added.
            parentElement.AppendChild(currentElement)

            'Create inner element for dictionary Keys
            Dim currentKeysElement As XmlElement
            currentKeysElement = currentElement.OwnerDocument.CreateElement(GetType(TKey).Name & "Keys")
            currentElement.AppendChild(currentKeysElement)

            'Check if keys are GartaNiaObjects
            If GetType(GartaNiaObject).IsAssignableFrom(GetType(TKey)) Then
                ' The GartaNiaObject test comes first, so a key type that is both a GartaNiaObject
                ' and an IToXml is written by GartaNiaObject.ToXml. Each object appends its own
                ' element under the Keys element.
                For Each Key As Object In Keys
                    Dim gartaNiaKeyObject As GartaNiaObject = TryCast(Key, GartaNiaObject)
                    If gartaNiaKeyObject IsNot Nothing Then
                        gartaNiaKeyObject.ToXml(currentKeysElement)
                    End If
                Next
            ElseIf GetType(Objects.IToXml).IsAssignableFrom(GetType(TKey)) Then
                For Each Key As Object In Keys
                    Dim KeyObject As Objects.IToXml = TryCast(Key, Objects.IToXml)
                    If KeyObject IsNot Nothing Then
                        KeyObject.ToXml(currentKeysElement)
                    End If
                Next
            ElseIf GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String)) Then
                For Each Key As TKey In Keys
                    Dim valueElement As XmlElement
                    valueElement = currentKeysElement.OwnerDocument.CreateElement(GetType(TKey).Name & "Key")
                    ' Value types and strings are written with ToString, so enums appear as member
                    ' names and numbers follow the current culture's formatting.
                    valueElement.InnerText = Key.ToString()
                    currentKeysElement.AppendChild(valueElement)
                Next
            End If

            'Create inner element for dictionary Values
            Dim currentValuesElement As XmlElement
            currentValuesElement = currentElement.OwnerDocument.CreateElement(GetType(TValue).Name & "Values")
            currentElement.AppendChild(currentValuesElement)

            'Check if values are GartaNiaObjects
            If GetType(GartaNiaObject).IsAssignableFrom(GetType(TValue)) Then
                ' Values that are Nothing fail the TryCast test and are skipped, so the Values
                ' list can hold fewer elements than the Keys list.
                For Each Value As Object In Values
                    Dim gartaNiaValueObject As GartaNiaObject = TryCast(Value, GartaNiaObject)
                    If gartaNiaValueObject IsNot Nothing Then
                        gartaNiaValueObject.ToXml(currentValuesElement)
                    End If
                Next
            ElseIf GetType(Objects.IToXml).IsAssignableFrom(GetType(TValue)) Then
                For Each Value As Object In Values
                    Dim ValueObject As Objects.IToXml = TryCast(Value, Objects.IToXml)
                    If ValueObject IsNot Nothing Then
                        ValueObject.ToXml(currentValuesElement)
                    End If
                Next
            ElseIf GetType(TValue).IsValueType OrElse GetType(TValue).Equals(GetType(String)) Then
                For Each Value As TValue In Values
                    Dim valueElement As XmlElement
                    valueElement = currentValuesElement.OwnerDocument.CreateElement(GetType(TValue).Name & "Value")
                    valueElement.InnerText = Value.ToString()
                    currentValuesElement.AppendChild(valueElement)
                Next
            End If

            Return currentElement
        End Function

        ''' <summary>
        ''' Writes one element per pair directly under parentElement and returns parentElement
        ''' itself rather than a new wrapper. The branches are tested in order and the first match
        ''' wins. A key/value type combination that matches no branch writes nothing. Enum and
        ''' Integer keys are written as their integer value, so an enum member whose value is 3
        ''' gives TKey="3" rather than its name.
        ''' </summary>
        Public Overridable Function ToXmlNew(ByVal parentElement As XmlElement) As XmlElement
            'If TKey From GartaNiaObject And TValue is Value Type
            If GetType(GartaNiaObject).IsAssignableFrom(GetType(TKey)) AndAlso GetType(TValue).IsValueType Then
                For Each keyValue In Me
                    Dim doNoteKeyObject As GartaNiaObject = TryCast(keyValue.Key, GartaNiaObject)
                    If doNoteKeyObject IsNot Nothing Then
                        ' The element returned by the key object's own ToXml carries the pair, and
                        ' the value is added to it as a TValue attribute.
                        Dim xElement As XmlElement = doNoteKeyObject.ToXml(parentElement)
                        Dim TValueString As String = ""

                        If TypeOf keyValue.Value Is Integer Then
                            ' The Integer result is converted implicitly to String. Other value
                            ' types go through ToString.
                            TValueString = CInt(CObj(keyValue.Value))
                        Else
                            TValueString = keyValue.Value.ToString()
                        End If


                        xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TValue")).Value = TValueString

                    End If
                Next
            ElseIf GetType(GartaNiaObject).IsAssignableFrom(GetType(TValue)) AndAlso (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) Then
                'If TValue is From GartaNiaObject And TKey is Value Type or String
                For Each keyValue In Me
                    ' Here the value object writes the element and the key becomes its TKey
                    ' attribute.
                    Dim doNoteValueObject As GartaNiaObject = TryCast(keyValue.Value, GartaNiaObject)
                    If doNoteValueObject IsNot Nothing Then
                        Dim xElement As XmlElement = doNoteValueObject.ToXml(parentElement)
                        Dim TKeyString As String = ""

                        ' Enums are boxed and converted with CInt, so the numeric value is stored.
                        ' FromXmlStringNew parses this numeric text back into the enum.
                        If TypeOf keyValue.Key Is Integer OrElse TypeOf keyValue.Key Is [Enum] Then
                            TKeyString = CInt(CObj(keyValue.Key))
                        Else
                            TKeyString = keyValue.Key.ToString()
                        End If

                        xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TKey")).Value = TKeyString
                    End If
                Next
            ElseIf GetType(GartaNiaObject).IsAssignableFrom(GetType(TKey)) AndAlso GetType(GartaNiaObject).IsAssignableFrom(GetType(TValue)) Then
                'If TKey is From GartaNiaObject  And TValue is From GartaNiaObject
                For Each keyValue In Me
                    Dim doNoteKeyObject As GartaNiaObject = TryCast(keyValue.Key, GartaNiaObject)
                    If doNoteKeyObject IsNot Nothing Then
                        ' The element is named after the key type with backticks removed, so a
                        ' generic name such as List`1 becomes List1. Both the key and the value
                        ' are stored as complete XML strings inside attributes.
                        Dim xElement As XmlElement = parentElement.OwnerDocument.CreateElement(GetType(TKey).Name.Replace("`", ""))
                        parentElement.AppendChild(xElement)
                        'Create inner element for dictionary Keys
                        xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TKey")).Value = doNoteKeyObject.ToXmlString
                        'Create inner element for dictionary Values
                        Dim TValueString As String = ""
                        Dim doNoteValueObject As GartaNiaObject = TryCast(keyValue.Value, GartaNiaObject)
                        ' A value that is not a GartaNiaObject is written as an empty TValue, which
                        ' the reader turns back into Nothing.
                        If doNoteValueObject IsNot Nothing Then
                            TValueString = doNoteValueObject.ToXmlString
                        End If

                        xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TValue")).Value = TValueString
                    End If
                Next
            ElseIf (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso (GetType(TValue).IsValueType OrElse GetType(TValue).Equals(GetType(String))) Then
                'If TKey is Value Type or String And TValue is Value Type or String
                For Each keyValue In Me

                    ' For a Dictionary(Of String, Integer) holding "a" -> 5, this produces <String
                    ' TKey="a" TValue="5"/>.
                    Dim xElement As XmlElement = parentElement.OwnerDocument.CreateElement(GetType(TKey).Name.Replace("`", ""))
                    parentElement.AppendChild(xElement)
                    'Create inner element for dictionary Keys
                    Dim TKeyString As String = ""
                    If TypeOf keyValue.Key Is Integer OrElse TypeOf keyValue.Key Is [Enum] Then
                        TKeyString = CInt(CObj(keyValue.Key))
                    Else
                        TKeyString = keyValue.Key.ToString()
                    End If
                    xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TKey")).Value = TKeyString
                    'Create inner element for dictionary Values
                    Dim TValueString As String = ""
                    If TypeOf keyValue.Value Is Integer Then
                        TValueString = CInt(CObj(keyValue.Value))
                    Else
                        TValueString = keyValue.Value.ToString()
                    End If

                    xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TValue")).Value = TValueString
                Next
            ElseIf (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso GetType(TValue).Equals(GetType(GartaNiaObjectList(Of String))) Then
                'If TKey is From Value Type And TValue is GartaNiaObjectList Of String
                For Each keyValue In Me

                    ' Each list is written as its own XML string in the TValue attribute.
                    ' XmlDocument escapes that markup as attribute text, and the reader parses it
                    ' back with GartaNiaObjectList(Of String).FromXmlString.
                    Dim xElement As XmlElement = parentElement.OwnerDocument.CreateElement(GetType(TKey).Name.Replace("`", ""))
                    parentElement.AppendChild(xElement)
                    'Create inner element for dictionary Keys
                    Dim TKeyString As String = ""
                    If TypeOf keyValue.Key Is Integer OrElse TypeOf keyValue.Key Is [Enum] Then
                        TKeyString = CInt(CObj(keyValue.Key))
                    Else
                        TKeyString = keyValue.Key.ToString()
                    End If
                    xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TKey")).Value = TKeyString
                    'Create inner element for dictionary Values
                    Dim TValueString As String = CType(CObj(keyValue.Value), GartaNiaObjectList(Of String)).ToXmlString
                    xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TValue")).Value = TValueString
                Next
            ElseIf (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso GetType(TValue).Equals(GetType(Byte())) Then
                'If TKey is From Value Type And TValue is Byte()
                For Each keyValue In Me

                    Dim xElement As XmlElement = parentElement.OwnerDocument.CreateElement(GetType(TKey).Name.Replace("`", ""))
                    parentElement.AppendChild(xElement)
                    'Create inner element for dictionary Keys
                    Dim TKeyString As String = ""
                    If TypeOf keyValue.Key Is Integer OrElse TypeOf keyValue.Key Is [Enum] Then
                        TKeyString = CInt(CObj(keyValue.Key))
                    Else
                        TKeyString = keyValue.Key.ToString()
                    End If
                    xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TKey")).Value = TKeyString
                    'Create inner element for dictionary Values
                    Dim TValueString As String = String.Empty
                    ' A Nothing array is written as an empty TValue, which FromXmlStringNew turns
                    ' back into Nothing. For example, bytes 1, 2, 3 are written as "AQID".
                    Dim bytes As Byte() = CType(CObj(keyValue.Value), Byte())
                    If bytes IsNot Nothing Then
                        TValueString = System.Convert.ToBase64String(bytes)
                    End If

                    xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TValue")).Value = TValueString
                Next
            ElseIf (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso GetType(TValue).Equals(GetType(GartaNiaObjectList(Of UserPreferences))) Then
                'If TKey is From Value Type And TValue is GartaNiaObjectList Of UserPreferences
                For Each keyValue In Me

                    ' Same layout as the string-list branch. Reading this layout back needs the
                    ' FromXmlStringNew overload that takes a Provider.
                    Dim xElement As XmlElement = parentElement.OwnerDocument.CreateElement(GetType(TKey).Name.Replace("`", ""))
                    parentElement.AppendChild(xElement)
                    'Create inner element for dictionary Keys
                    Dim TKeyString As String = ""
                    If TypeOf keyValue.Key Is Integer OrElse TypeOf keyValue.Key Is [Enum] Then
                        TKeyString = CInt(CObj(keyValue.Key))
                    Else
                        TKeyString = keyValue.Key.ToString()
                    End If
                    xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TKey")).Value = TKeyString
                    'Create inner element for dictionary Values
                    Dim TValueString As String = CType(CObj(keyValue.Value), GartaNiaObjectList(Of UserPreferences)).ToXmlString
                    xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TValue")).Value = TValueString
                Next
            ElseIf (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso GetType(TValue).Equals(GetType(GartaNiaObjectList(Of CustomSendTo))) Then
                'If TKey is From Value Type And TValue is GartaNiaObjectList Of CustomSendTo
                For Each keyValue In Me
                    Dim xElement As XmlElement = parentElement.OwnerDocument.CreateElement(GetType(TKey).Name.Replace("`", ""))
                    parentElement.AppendChild(xElement)
                    'Create inner element for dictionary Keys
                    Dim TKeyString As String = ""
                    If TypeOf keyValue.Key Is Integer OrElse TypeOf keyValue.Key Is [Enum] Then
                        TKeyString = CInt(CObj(keyValue.Key))
                    Else
                        TKeyString = keyValue.Key.ToString()
                    End If
                    xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TKey")).Value = TKeyString
                    'Create inner element for dictionary Values
                    Dim TValueString As String = CType(CObj(keyValue.Value), GartaNiaObjectList(Of CustomSendTo)).ToXmlString
                    xElement.Attributes.Append(xElement.OwnerDocument.CreateAttribute("TValue")).Value = TValueString
                Next
            End If
            ' Callers receive the same element they passed in, now holding the pair elements.
            Return parentElement
        End Function

        ''' <summary>
        ''' Wraps the ToXml output in an extra element with the given name.
        ''' </summary>
        Public Overridable Sub ToXml(ByVal parentElement As XmlElement,
                                     ByVal name As String)
            Dim currentElement = parentElement.OwnerDocument.CreateElement(name)
            parentElement.AppendChild(currentElement)

            ToXml(currentElement)
        End Sub

        ''' <summary>
        ''' Reads the layout that ToXmlNew writes for its first three cases: object key with
        ''' value-type value, plain key with object value, and object key with object value. Each
        ''' child of the document element is one pair, and every child node is cast to XmlElement,
        ''' so the root must contain only element children. Other type combinations return an empty
        ''' collection. Add throws on a duplicate key, as in every loop below.
        ''' </summary>
        Public Shared Function FromXmlStringNew(ByVal keyProviderBase As ProviderBase(Of TKey), ByVal valueProviderBase As ProviderBase(Of TValue), ByVal xmlString As String) As GartaNiaDictionary(Of TKey, TValue)
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(xmlString)

            Dim element As XmlElement = xmlDoc.DocumentElement

            'Instantiate consructor of collection
            Dim collection As New GartaNiaDictionary(Of TKey, TValue)

            'If TKey is From GartaNiaObject  And TValue is Value Type
            If GetType(GartaNiaObject).IsAssignableFrom(GetType(TKey)) AndAlso GetType(TValue).IsValueType Then
                For Each key As XmlElement In element.ChildNodes
                    ' Only children whose name matches the key provider's runtime type name,
                    ' compared case-insensitively, are read. All other children are skipped.
                    If keyProviderBase.GetType().Name.ToLower = key.Name.ToLower Then
                        collection.Add(keyProviderBase.FromXml(key), CType(CObj(key.Attributes("TValue").Value), TValue))
                    End If
                Next
            ElseIf GetType(GartaNiaObject).IsAssignableFrom(GetType(TValue)) AndAlso (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) Then
                'If TValue is From GartaNiaObject And TKey is Value Type or String
                For Each key As XmlElement In element.ChildNodes
                    ' The TKey attribute text is converted to TKey through Object, and the value
                    ' object is rebuilt from the whole child element.
                    collection.Add(CType(CObj(key.Attributes("TKey").Value), TKey), valueProviderBase.FromXml(key))
                Next
            ElseIf GetType(GartaNiaObject).IsAssignableFrom(GetType(TKey)) AndAlso GetType(GartaNiaObject).IsAssignableFrom(GetType(TValue)) Then
                'If TKey is From GartaNiaObject  And TValue is From GartaNiaObject
                For Each key As XmlElement In element.ChildNodes
                    If keyProviderBase.GetType().Name.ToLower = key.Name.ToLower Then
                        ' In this layout the key and the value are each a complete XML string held
                        ' in an attribute. Both are parsed again by their providers.
                        Dim TKeyString As String = key.Attributes("TKey").Value
                        If Not String.IsNullOrEmpty(TKeyString) Then
                            Dim tKey0 As TKey = Nothing
                            Try
                                ' If the provider throws, the exception is swallowed and tKey0
                                ' stays Nothing, so the whole pair is dropped.
                                tKey0 = keyProviderBase.FromXmlString(TKeyString)
                            Catch
                            End Try
                            If tKey0 IsNot Nothing Then
                                Dim ValueString As String = key.Attributes("TValue").Value
                                Dim tValue0 As TValue = Nothing
                                If Not String.IsNullOrEmpty(ValueString) Then
                                    Try
                                        ' An unparsable value is also swallowed, and the pair is
                                        ' still added with a Nothing value. This matches the empty
                                        ' TValue that ToXmlNew writes when a value is missing.
                                        tValue0 = valueProviderBase.FromXmlString(ValueString)
                                    Catch
                                    End Try
                                End If

                                collection.Add(tKey0, tValue0)
                            End If
                        End If
                    End If
                Next
            End If

            Return collection
        End Function
        ''' <summary>
        ''' Handles only the case of an object value with a value-type or String key. Every other
        ''' combination returns an empty collection. Children without a TKey attribute are skipped.
        ''' </summary>
        Public Shared Function FromXmlStringNew(ByVal valueProviderBase As ProviderBase(Of TValue), ByVal xmlString As String) As GartaNiaDictionary(Of TKey, TValue)
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(xmlString)

            Dim element As XmlElement = xmlDoc.DocumentElement

            'Instantiate consructor of collection
            Dim collection As New GartaNiaDictionary(Of TKey, TValue)

            If GetType(GartaNiaObject).IsAssignableFrom(GetType(TValue)) AndAlso (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) Then
                For Each key As XmlElement In element.ChildNodes
                    If key.HasAttribute("TKey") Then
                        Dim TKeyObj As TKey
                        Dim TKeyString As String = key.Attributes("TKey").Value
                        If GetType(TKey).IsEnum Then
                            ' Enum keys are expected as integer text, which is what ToXmlNew
                            ' writes. For example, TKey="2" gives the member whose value is 2
                            ' through Enum.ToObject. Non-numeric text makes Int32.Parse throw a
                            ' FormatException.
                            TKeyObj = System.Enum.ToObject(GetType(TKey), Int32.Parse(TKeyString))
                        Else
                            ' Non-enum keys are assigned through Object, so the attribute string
                            ' is converted implicitly to TKey.
                            TKeyObj = CObj(TKeyString)
                        End If
                        collection.Add(TKeyObj, valueProviderBase.FromXml(key))
                    End If
                Next
            End If

            Return collection
        End Function
        ''' <summary>
        ''' Handles only key/value pairs of plain values or strings, GartaNiaObjectList(Of String)
        ''' values and Byte() values. Any other combination returns an empty collection.
        ''' </summary>
        Public Shared Function FromXmlStringNew(ByVal xmlString As String) As GartaNiaDictionary(Of TKey, TValue)
            ' The branch order mirrors the matching ToXmlNew cases, so a value type or String
            ' value is tested before the two specific reference types.
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(xmlString)

            Dim element As XmlElement = xmlDoc.DocumentElement

            'Instantiate consructor of collection
            Dim collection As New GartaNiaDictionary(Of TKey, TValue)

            If (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso (GetType(TValue).IsValueType OrElse GetType(TValue).Equals(GetType(String))) Then
                'If TKey is Value Type or String And TValue is Value Type or String
                For Each key As XmlElement In element.ChildNodes
                    If key.HasAttribute("TKey") Then
                        ' Both attribute strings are converted to TKey and TValue through Object.
                        collection.Add(CType(CObj(key.Attributes("TKey").Value), TKey), CType(CObj(key.Attributes("TValue").Value), TValue))
                    End If
                Next
            ElseIf (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso GetType(TValue).Equals(GetType(GartaNiaObjectList(Of String))) Then
                'If TKey is From Value Type And TValue is GartaNiaObjectList Of String
                For Each key As XmlElement In element.ChildNodes
                    If key.HasAttribute("TKey") Then
                        Dim TKeyObj As TKey = CType(CObj(key.Attributes("TKey").Value), TKey)
                        Dim TValueObj As GartaNiaObjectList(Of String) = GartaNiaObjectList(Of String).FromXmlString(key.Attributes("TValue").Value)
                        collection.Add(TKeyObj, CType(CObj(TValueObj), TValue))
                    End If
                Next
            ElseIf (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso GetType(TValue).Equals(GetType(Byte())) Then
                'If TKey is From Value Type And TValue is Byte() 
                For Each key As XmlElement In element.ChildNodes
                    ' Reset on every child, so a pair with an empty TValue gets Nothing instead of
                    ' the previous pair's bytes.
                    Dim TValueObj As Byte() = Nothing
                    If key.HasAttribute("TKey") Then
                        Dim TKeyObj As TKey = CType(CObj(key.Attributes("TKey").Value), TKey)
                        Dim TValueString As String = key.Attributes("TValue").Value
                        If Not String.IsNullOrEmpty(TValueString) Then
                            ' Malformed Base64 text makes FromBase64String throw a
                            ' FormatException, which leaves this method.
                            TValueObj = System.Convert.FromBase64String(TValueString)
                        End If
                        collection.Add(TKeyObj, CType(CObj(TValueObj), TValue))
                    End If
                Next
            End If

            Return collection
        End Function

        ''' <summary>
        ''' Dispatches on the key and value types. Plain values, string lists and byte arrays go to
        ''' the overload without a provider. The UserPreferences and CustomSendTo lists are parsed
        ''' here with the matching provider. Any other combination returns Nothing rather than an
        ''' empty collection. When provider is Nothing, those two list cases return an empty
        ''' collection without parsing anything.
        ''' </summary>
        Public Shared Function FromXmlStringNew(ByVal xmlString As String, ByVal provider As Provider) As GartaNiaDictionary(Of TKey, TValue)
            If (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso (GetType(TValue).IsValueType OrElse GetType(TValue).Equals(GetType(String))) Then
                'If TKey is Value Type or String And TValue is Value Type or String
                Return GartaNiaDictionary(Of TKey, TValue).FromXmlStringNew(xmlString)
            ElseIf (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso GetType(TValue).Equals(GetType(GartaNiaObjectList(Of String))) Then
                'If TKey is From Value Type And TValue is GartaNiaObjectList Of String
                Return GartaNiaDictionary(Of TKey, TValue).FromXmlStringNew(xmlString)
            ElseIf (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso GetType(TValue).Equals(GetType(Byte())) Then
                Return GartaNiaDictionary(Of TKey, TValue).FromXmlStringNew(xmlString)
            ElseIf (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso GetType(TValue).Equals(GetType(GartaNiaObjectList(Of UserPreferences))) Then
                'If TKey is From Value Type And TValue is GartaNiaObjectList Of UserPreferences
                Dim collection As New GartaNiaDictionary(Of TKey, TValue)
                If provider IsNot Nothing Then
                    Dim xmlDoc As New XmlDocument
                    xmlDoc.LoadXml(xmlString)

                    Dim element As XmlElement = xmlDoc.DocumentElement

                    For Each key As XmlElement In element.ChildNodes
                        If key.HasAttribute("TKey") Then
                            ' Enum.Parse accepts both member names and numeric text, so the
                            ' integer keys written by ToXmlNew parse here. Non-enum keys are
                            ' converted through Object.
                            Dim TKeyObj As TKey = If(GetType(TKey).IsEnum, CType(System.Enum.Parse(GetType(TKey), key.Attributes("TKey").Value), TKey), CType(CObj(key.Attributes("TKey").Value), TKey))
                            Dim TValueString As String = key.Attributes("TValue").Value
                            ' Each list is rebuilt from its nested XML string with the provider's
                            ' UserPreferences member, cast to ProviderBase(Of UserPreferences).
                            Dim TValueObj As GartaNiaObjectList(Of UserPreferences) = GartaNiaObjectList(Of UserPreferences).FromXmlString(CType(provider.UserPreferences, ProviderBase(Of UserPreferences)), TValueString)
                            collection.Add(TKeyObj, CType(CObj(TValueObj), TValue))
                        End If
                    Next
                End If
                Return collection
            ElseIf (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso GetType(TValue).Equals(GetType(GartaNiaObjectList(Of CustomSendTo))) Then
                'If TKey is From Value Type And TValue is GartaNiaObjectList Of CustomSendTo
                Dim collection As New GartaNiaDictionary(Of TKey, TValue)
                If provider IsNot Nothing Then
                    Dim xmlDoc As New XmlDocument
                    xmlDoc.LoadXml(xmlString)

                    Dim element As XmlElement = xmlDoc.DocumentElement

                    For Each key As XmlElement In element.ChildNodes
                        If key.HasAttribute("TKey") Then
                            ' Unlike the UserPreferences branch, the key always goes through
                            ' Enum.Parse, so this branch expects an enum TKey. Any other key type
                            ' makes Enum.Parse throw.
                            Dim TKeyObj As TKey = CType(System.Enum.Parse(GetType(TKey), key.Attributes("TKey").Value), TKey)
                            Dim TValueString As String = key.Attributes("TValue").Value
                            Dim TValueObj As GartaNiaObjectList(Of CustomSendTo) = GartaNiaObjectList(Of CustomSendTo).FromXmlString(CType(provider.CustomSendTo, ProviderBase(Of CustomSendTo)), TValueString)
                            collection.Add(TKeyObj, CType(CObj(TValueObj), TValue))
                        End If
                    Next
                End If
                Return collection
            Else
                Return Nothing
            End If

        End Function

        Public Shared Function FromXml(ByVal keyProviderBase As ProviderBase(Of TKey),
                                        ByVal currentElement As XmlElement) As GartaNiaDictionary(Of TKey, TValue)
            Dim collection As New GartaNiaDictionary(Of TKey, TValue)
            Return Nothing
        End Function
        Public Shared Function FromXml(ByVal currentElement As XmlElement,
                                      Optional ByVal name As String = "dictionary") As GartaNiaDictionary(Of TKey, TValue)
            Dim collection As GartaNiaDictionary(Of TKey, TValue)
            Return collection
        End Function

        ''' <summary>
        ''' Creates and attaches an empty named child and returns it. No dictionary entries are
        ''' written.
        ''' </summary>
        Public Overridable Function ToXmlElement(ByVal parentElement As XmlElement,
                                                 ByVal name As String) _
                                             As XmlElement
            Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement(name)
            parentElement.AppendChild(currentElement)

            Return currentElement
        End Function

        ''' <summary>
        ''' The function name doubles as the local document variable. The result is
        ''' &lt;dictionary&gt; wrapping the ToXml output, for example
        ''' &lt;dictionary&gt;&lt;StringDictionary&gt;...&lt;/StringDictionary&gt;&lt;/dictionary&gt;.
        ''' </summary>
        Public Function ToXmlDocument() As System.Xml.XmlDocument
            Dim AuthorsElement As System.Xml.XmlElement
            ToXmlDocument = New System.Xml.XmlDocument
            AuthorsElement = ToXmlDocument.CreateElement("dictionary")
            ToXmlDocument.AppendChild(AuthorsElement)
            ToXml(AuthorsElement)
            Return ToXmlDocument
        End Function

        Public Function ToXmlString() As String
            Return ToXmlDocument.OuterXml
        End Function
        ''' <summary>
        ''' Pair elements sit directly under the "dictionary" root. This is the shape the
        ''' FromXmlStringNew overloads read, since they iterate the root's children.
        ''' </summary>
        Public Function ToXmlStringNew() As String
            Dim AuthorsElement As System.Xml.XmlElement
            Dim xmlDoc As New System.Xml.XmlDocument
            AuthorsElement = xmlDoc.CreateElement("dictionary")
            xmlDoc.AppendChild(AuthorsElement)
            ToXmlNew(AuthorsElement)
            Return xmlDoc.OuterXml
        End Function

        ''' <summary>
        ''' Orders fields by label after lowering both labels, so the comparison ignores case. Equal
        ''' lowered labels return 0.
        ''' </summary>
        Private Shared Function CompareFields(ByVal x As Field, ByVal y As Field) As Integer
            If x.Label.ToLower() > y.Label.ToLower() Then
                Return 1
            ElseIf x.Label.ToLower() = y.Label.ToLower() Then
                Return 0
            Else
                Return -1
            End If
        End Function
        ''' <summary>
        ''' Orders parts by Order ascending. Ties are broken by DisplayName, ignoring case.
        ''' </summary>
        Private Shared Function CompareParts(ByVal x As Part.Part, ByVal y As Part.Part) As Integer
            If x.Order > y.Order Then
                Return 1
            ElseIf x.Order < y.Order Then
                Return -1
            Else
                Return String.Compare(x.DisplayName, y.DisplayName, True)
            End If
        End Function
        ''' <summary>
        ''' Same rule as CompareParts, using UserName as the tie-breaker.
        ''' </summary>
        Private Shared Function CompareUsers(ByVal x As Users.User, ByVal y As Users.User) As Integer
            If x.Order > y.Order Then
                Return 1
            ElseIf x.Order < y.Order Then
                Return -1
            Else
                Return String.Compare(x.UserName, y.UserName, True)
            End If
        End Function
        ''' <summary>
        ''' Handles only Field and Part values. Any other TValue throws.
        ''' </summary>
        Private Shared Function Compare(ByVal x As TValue, ByVal y As TValue) As Integer
            If GetType(TValue).Equals(GetType(Field)) Then
                Return CompareFields(TryCast(x, Field), TryCast(y, Field))
            ElseIf GetType(TValue).Equals(GetType(Part.Part)) Then
                Return CompareParts(TryCast(x, Part.Part), TryCast(y, Part.Part))
            Else
                Throw New Exception("Compare method should be implemented")
            End If
        End Function
        ''' <summary>
        ''' This is the overload that Sort's list.Sort(AddressOf Compare) binds to, because its
        ''' parameters match Comparison(Of KeyValuePair). Unlike the TValue overload, it also
        ''' accepts User values.
        ''' </summary>
        Private Shared Function Compare(ByVal x As KeyValuePair(Of TKey, TValue), ByVal y As KeyValuePair(Of TKey, TValue)) As Integer
            If GetType(TValue).Equals(GetType(Field)) Then
                Return CompareFields(TryCast(x.Value, Field), TryCast(y.Value, Field))
            ElseIf GetType(TValue).Equals(GetType(Part.Part)) Then
                Return CompareParts(TryCast(x.Value, Part.Part), TryCast(y.Value, Part.Part))
            ElseIf GetType(TValue).Equals(GetType(Users.User)) Then
                Return CompareUsers(TryCast(x.Value, Users.User), TryCast(y.Value, Users.User))
            Else
                Throw New Exception("Compare method should be implemented")
            End If
        End Function
        ''' <summary>
        ''' Sorts the fields by Label, then refills the same dictionary in that order keyed by each
        ''' field's Name. Two fields with the same Name make Add throw.
        ''' </summary>
        Private Sub SortDictionary(ByRef customFields As GartaNiaDictionary(Of String, Field))
            Dim sortedCustomFields As New List(Of Field)

            For Each customField In customFields.Values
                sortedCustomFields.Add(customField)
            Next

            sortedCustomFields.Sort(AddressOf CompareFields)

            customFields.Clear()

            For Each customField In sortedCustomFields
                customFields.Add(customField.Name, customField)
            Next
        End Sub

        ''' <summary>
        ''' For String keys with Field values, the entries are re-keyed by Field.Name and ordered by
        ''' Label. For String keys with Part or User values, the pairs keep their keys and are
        ''' ordered by Compare. Any other type combination throws before anything is changed.
        ''' </summary>
        Public Sub Sort()
            'If type of collection is SortedDictionay.
            If GetType(TKey).Equals(GetType(String)) AndAlso GetType(TValue).Equals(GetType(Field)) Then
                Dim sortedCollection As New GartaNiaDictionary(Of String, Field)
                For Each keyValue As Object In Values
                    ' The original keys are discarded here, and each field's Name becomes its key
                    ' in the rebuilt dictionary.
                    sortedCollection.Add(CType(keyValue, Field).Name, CType(keyValue, Field))
                Next
                SortDictionary(sortedCollection)
                ' Clear runs only after sorting has finished, so an exception from a duplicate
                ' Name leaves the dictionary unchanged.
                Clear()
                For Each keyValue As Field In sortedCollection.Values
                    ' TKey and TValue are known to be String and Field only at run time, so ToKey
                    ' and ToValue convert through Object.
                    MyBase.Add(ToKey(keyValue.Name), ToValue(keyValue))
                Next
            ElseIf (GetType(TKey).Equals(GetType(String)) AndAlso GetType(TValue).Equals(GetType(Part.Part)) OrElse
                    GetType(TKey).Equals(GetType(String)) AndAlso GetType(TValue).Equals(GetType(Users.User))) Then
                Dim list As List(Of KeyValuePair(Of TKey, TValue))
                list = New List(Of KeyValuePair(Of TKey, TValue))()
                For Each keyValuePair In Me
                    list.Add(keyValuePair)
                Next
                ' Sorting is done on a copied list before Clear, so a Compare exception leaves the
                ' entries intact.
                list.Sort(AddressOf Compare)
                Clear()
                For Each keyValuePair In list
                    MyBase.Add(keyValuePair.Key, keyValuePair.Value)
                Next
            Else
                Throw New Exception("Sorting method should be implemented")
            End If

        End Sub
        ''' <summary>
        ''' Returns the argument through an implicit conversion from Object to TKey.
        ''' </summary>
        Private Function ToKey(ByVal key As Object) As TKey
            Return key
        End Function
        Private Function ToValue(ByVal value As Object) As TValue
            Return value
        End Function

        ''' <summary>
        ''' Puts the new pair at position index in enumeration order by rebuilding the whole
        ''' dictionary. For example, with entries a, b, c, Insert(1, "x", v) gives a, x, b, c. If
        ''' the key is already present, nothing happens and the stored value is not replaced.
        ''' </summary>
        Public Sub Insert(ByVal index As Integer, ByVal key As TKey, ByVal value As TValue)
            If Not MyBase.ContainsKey(key) Then
                Dim list As New List(Of KeyValuePair(Of TKey, TValue))
                For Each keyPair In Me
                    list.Add(keyPair)
                Next
                ' index must be between 0 and Count, or List.Insert throws. That happens before
                ' Clear, so the dictionary stays unchanged.
                list.Insert(index, New KeyValuePair(Of TKey, TValue)(key, value))
                Clear()
                For Each keyPair In list
                    MyBase.Add(keyPair.Key, keyPair.Value)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Copies Source into Destination, and does nothing if either argument is Nothing. Keys
        ''' missing from Destination are always added. Existing keys are replaced only when
        ''' overwriteIfConflicts is True. For example, Source {a:1, b:2} merged into Destination
        ''' {a:9} gives {a:9, b:2} when the flag is False, and {a:1, b:2} when it is True.
        ''' </summary>
        Public Shared Sub MergeDictionary(ByVal Source As Dictionary(Of TKey, TValue), ByVal Destination As Dictionary(Of TKey, TValue), ByVal overwriteIfConflicts As Boolean)
            If Source IsNot Nothing AndAlso Destination IsNot Nothing Then
                For Each keyPair As KeyValuePair(Of TKey, TValue) In Source
                    If Destination.ContainsKey(keyPair.Key) AndAlso overwriteIfConflicts Then
                        ' Remove followed by Add replaces the stored value for a key that is
                        ' already present.
                        Destination.Remove(keyPair.Key)
                        Destination.Add(keyPair.Key, keyPair.Value)
                    ElseIf Not Destination.ContainsKey(keyPair.Key) Then
                        Destination.Add(keyPair.Key, keyPair.Value)
                    End If
                Next
            End If
        End Sub

        Private Sub DebugGuidAndTimeCreateSet()
            Dim guidString As String = Guid.NewGuid.ToString()
            ' Formats the creation time in local time, so the stamp reads "<guid> -
            ' yyyyMMdd-HHmmss".
            Dim time As String = DateTime.Now.ToString("yyyyMMdd-HHmmss")

            _DebugGuidAndTimeCreate = String.Format("{0} - {1}", guidString, time)
        End Sub

        Public ReadOnly Property DebugGuidAndTimeCreate As String
            Get
                Return _DebugGuidAndTimeCreate
            End Get
        End Property
    End Class
End Namespace
