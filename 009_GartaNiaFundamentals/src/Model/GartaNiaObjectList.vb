
Namespace Model

    ''' <summary>
    ''' List of GartaNia objects (or plain values) that writes itself to XML and reads itself back,
    ''' either through the provider of its item type or, for plain values and types with a Shared
    ''' FromXml(System.Xml.XmlElement), without one. Written from its callers in the model and providers.
    ''' Layout: one element (named by the caller, or "list") holding one child per item; objects
    ''' write their own element, plain values are written as &lt;TypeName&gt;value&lt;/TypeName&gt;.
    ''' </summary>
    Partial Public Class GartaNiaObjectList(Of T)
        Inherits List(Of T)

        Public Const DEFAULT_ELEMENT_NAME As String = "list"

#Region " Constructors "

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal collection As IEnumerable(Of T))
            MyBase.New(If(collection, New List(Of T)))
        End Sub

        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
        End Sub

#End Region

#Region " Serialization "

        ''' <summary>
        ''' Writes the items into a new element named name under parentElement and returns it.
        ''' </summary>
        Public Overridable Function ToXml(ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(name)
            parentElement.AppendChild(currentElement)
            For Each item As T In Me
                WriteItem(item, currentElement)
            Next
            Return currentElement
        End Function

        ''' <summary>The list written as the child element name of parentElement, as ToXml(parentElement, name).</summary>
        Public Function ToXmlElement(ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As System.Xml.XmlElement
            Return ToXml(parentElement, name)
        End Function

        ''' <summary>The list written as the child element name of parentElement with each item's own XML, as ToXml(parentElement, name).</summary>
        Public Function ToXml_Basic(ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As System.Xml.XmlElement
            Return ToXml(parentElement, name)
        End Function

        Public Overridable Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Return ToXml(parentElement, DEFAULT_ELEMENT_NAME)
        End Function

        Public Function ToXmlDocument() As System.Xml.XmlDocument
            Dim doc As New System.Xml.XmlDocument
            Dim element As System.Xml.XmlElement = doc.CreateElement(DEFAULT_ELEMENT_NAME)
            doc.AppendChild(element)
            For Each item As T In Me
                WriteItem(item, element)
            Next
            Return doc
        End Function

        Public Function ToXmlString() As String
            Return ToXmlDocument().OuterXml
        End Function

        Private Shared Sub WriteItem(ByVal item As T, ByVal parentElement As System.Xml.XmlElement)
            Dim obj As Object = item
            If obj Is Nothing Then Return
            If TypeOf obj Is SerializableObject Then
                DirectCast(obj, SerializableObject).ToXml(parentElement)
            ElseIf TypeOf obj Is Objects.IToXml Then
                DirectCast(obj, Objects.IToXml).ToXml(parentElement)
            Else
                Dim valueElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(ValueElementName())
                If TypeOf obj Is [Enum] Then
                    valueElement.InnerText = CLng(obj).ToString(Globalization.CultureInfo.InvariantCulture)
                ElseIf TypeOf obj Is Date Then
                    valueElement.InnerText = CDate(obj).ToString("o", Globalization.CultureInfo.InvariantCulture)
                ElseIf TypeOf obj Is IFormattable Then
                    valueElement.InnerText = DirectCast(obj, IFormattable).ToString(Nothing, Globalization.CultureInfo.InvariantCulture)
                Else
                    valueElement.InnerText = obj.ToString()
                End If
                parentElement.AppendChild(valueElement)
            End If
        End Sub

        Private Shared Function ValueElementName() As String
            Return GetType(T).Name.Replace("`", "").Replace("[]", "Array")
        End Function

        ''' <summary>
        ''' Reads one item from its element without a provider: plain values from the text, other
        ''' types through their Public Shared FromXml(System.Xml.XmlElement).
        ''' </summary>
        Private Shared Function ReadItem(ByVal element As System.Xml.XmlElement) As T
            Dim itemType As Type = GetType(T)
            If itemType Is GetType(String) Then
                Return CType(CObj(element.InnerText), T)
            ElseIf itemType.IsEnum Then
                Dim text As String = element.InnerText
                Dim number As Long
                If Long.TryParse(text, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, number) Then
                    Return CType(System.Enum.ToObject(itemType, number), T)
                End If
                Return CType(System.Enum.Parse(itemType, text, True), T)
            ElseIf itemType Is GetType(Date) Then
                Return CType(CObj(Date.Parse(element.InnerText, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.RoundtripKind)), T)
            ElseIf itemType Is GetType(Guid) Then
                Return CType(CObj(New Guid(element.InnerText)), T)
            ElseIf itemType.IsPrimitive OrElse itemType Is GetType(Decimal) Then
                Return CType(System.Convert.ChangeType(element.InnerText, itemType, Globalization.CultureInfo.InvariantCulture), T)
            End If
            Dim method As System.Reflection.MethodInfo = itemType.GetMethod("FromXml", System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.FlattenHierarchy, Nothing, New Type() {GetType(System.Xml.XmlElement)}, Nothing)
            If method Is Nothing Then
                Throw New NotSupportedException(String.Format("Type {0} cannot be read from XML without a provider", itemType.Name))
            End If
            Return CType(method.Invoke(Nothing, New Object() {element}), T)
        End Function

        ''' <summary>
        ''' Reads every child element of currentElement as one item, without a provider.
        ''' </summary>
        Public Shared Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNiaObjectList(Of T)
            Dim list As New GartaNiaObjectList(Of T)
            If currentElement Is Nothing Then Return list
            For Each child As System.Xml.XmlNode In currentElement.ChildNodes
                Dim element As System.Xml.XmlElement = TryCast(child, System.Xml.XmlElement)
                If element IsNot Nothing Then list.Add(ReadItem(element))
            Next
            Return list
        End Function

        ''' <summary>
        ''' Reads every child element of currentElement as one item through the provider's FromXml.
        ''' </summary>
        Public Shared Function FromXml(ByVal providerBase As Providers.ProviderBase(Of T), ByVal currentElement As System.Xml.XmlElement) As GartaNiaObjectList(Of T)
            Dim list As New GartaNiaObjectList(Of T)
            If currentElement Is Nothing Then Return list
            For Each child As System.Xml.XmlNode In currentElement.ChildNodes
                Dim element As System.Xml.XmlElement = TryCast(child, System.Xml.XmlElement)
                If element IsNot Nothing Then list.Add(providerBase.FromXml(element))
            Next
            Return list
        End Function

        ''' <summary>
        ''' Reads the child element called name of parentElement, as written by ToXml(parent, name).
        ''' Without such a child the result is Nothing, so the caller's list stays unloaded.
        ''' </summary>
        ''' <summary>The list ToXml_Basic wrote, read as FromXml(providerBase, parentElement, name) reads it.</summary>
        Public Shared Function FromXml_Basic(ByVal providerBase As Providers.ProviderBase(Of T), ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As GartaNiaObjectList(Of T)
            Return FromXml(providerBase, parentElement, name)
        End Function

        Public Shared Function FromXml(ByVal providerBase As Providers.ProviderBase(Of T), ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As GartaNiaObjectList(Of T)
            Dim element As System.Xml.XmlElement = FindChild(parentElement, name)
            If element Is Nothing Then Return Nothing
            Return FromXml(providerBase, element)
        End Function

        Public Shared Function FromXml(ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As GartaNiaObjectList(Of T)
            Dim element As System.Xml.XmlElement = FindChild(parentElement, name)
            If element Is Nothing Then Return Nothing
            Return FromXml(element)
        End Function

        Private Shared Function FindChild(ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As System.Xml.XmlElement
            If parentElement Is Nothing Then Return Nothing
            For Each child As System.Xml.XmlNode In parentElement.ChildNodes
                If TypeOf child Is System.Xml.XmlElement AndAlso child.Name = name Then Return DirectCast(child, System.Xml.XmlElement)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads the layout of ToXmlString (the document element holds the items). An empty text
        ''' gives an empty list.
        ''' </summary>
        Public Shared Function FromXmlString(ByVal xmlString As String) As GartaNiaObjectList(Of T)
            If String.IsNullOrEmpty(xmlString) Then Return New GartaNiaObjectList(Of T)
            Dim doc As New System.Xml.XmlDocument
            doc.LoadXml(xmlString)
            Return FromXml(doc.DocumentElement)
        End Function

        Public Shared Function FromXmlString(ByVal providerBase As Providers.ProviderBase(Of T), ByVal xmlString As String) As GartaNiaObjectList(Of T)
            If String.IsNullOrEmpty(xmlString) Then Return New GartaNiaObjectList(Of T)
            Dim doc As New System.Xml.XmlDocument
            doc.LoadXml(xmlString)
            Return FromXml(providerBase, doc.DocumentElement)
        End Function

        ''' <summary>
        ''' Reads a list of TItem from xmlString through providerBase (the form some callers use on
        ''' an empty list instance).
        ''' </summary>
        ''' <summary>
        ''' The list of TItem held in the child element name of parentElement, read through the
        ''' provider part; Nothing when there is no such child.
        ''' </summary>
        Public Shared Function FromXml(Of TItem)(ByVal providerBase As Providers.ProviderBase(Of TItem), ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As GartaNiaObjectList(Of TItem)
            Return GartaNiaObjectList(Of TItem).FromXml(providerBase, parentElement, name)
        End Function

        Public Shared Function FromXmlString(Of TItem)(ByVal providerBase As Providers.ProviderBase(Of TItem), ByVal xmlString As String) As GartaNiaObjectList(Of TItem)
            Return GartaNiaObjectList(Of TItem).FromXmlString(providerBase, xmlString)
        End Function

#End Region

#Region " Ids "

        ''' <summary>
        ''' True when an item has the id given. An item's id is its property named as its type
        ''' with "Id" after it (WebColorTypeId of a WebColorType), else its property Id.
        ''' </summary>
        Public Function ContainsId(ByVal id As Integer) As Boolean
            Dim idProperty As System.Reflection.PropertyInfo = Nothing
            For Each item As T In Me
                If item Is Nothing Then Continue For
                If idProperty Is Nothing OrElse Not idProperty.DeclaringType.IsInstanceOfType(item) Then idProperty = GetIdProperty(item.GetType())
                If idProperty Is Nothing Then Continue For
                Dim value As Object = idProperty.GetValue(item, Nothing)
                If value IsNot Nothing AndAlso System.Convert.ToInt32(value) = id Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' The ids of the items (as ContainsId finds them) joined by Functions.String.LIST_IDS_DELIMITER,
        ''' the form the stored procedures take id lists in; items without an id are left out.
        ''' </summary>
        Public Function GetIdsToString() As String
            Dim ids As New List(Of String)
            Dim idProperty As System.Reflection.PropertyInfo = Nothing
            For Each item As T In Me
                If item Is Nothing Then Continue For
                If idProperty Is Nothing OrElse Not idProperty.DeclaringType.IsInstanceOfType(item) Then idProperty = GetIdProperty(item.GetType())
                If idProperty Is Nothing Then Continue For
                Dim value As Object = idProperty.GetValue(item, Nothing)
                If value IsNot Nothing Then ids.Add(System.Convert.ToInt32(value).ToString(Globalization.CultureInfo.InvariantCulture))
            Next
            Return String.Join(Functions.String.LIST_IDS_DELIMITER, ids)
        End Function

        Private Shared Function GetIdProperty(ByVal itemType As Type) As System.Reflection.PropertyInfo
            Dim flags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.IgnoreCase
            Dim t As Type = itemType
            While t IsNot Nothing
                Dim p As System.Reflection.PropertyInfo = t.GetProperty(t.Name & "Id", flags)
                If p IsNot Nothing AndAlso p.GetIndexParameters().Length = 0 Then Return p
                t = t.BaseType
            End While
            Dim idProperty As System.Reflection.PropertyInfo = itemType.GetProperty("Id", flags)
            If idProperty IsNot Nothing AndAlso idProperty.GetIndexParameters().Length = 0 Then Return idProperty
            Return Nothing
        End Function

#End Region

#Region " Sorting "

        ''' <summary>
        ''' The sort setting the list was loaded with; kept for the callers that show the list.
        ''' </summary>
        Public Property SortingType As Setting.SettingDropDownItemNew

        ''' <summary>
        ''' Sorts the items by the value of their property propertyName (texts ignoring case, in
        ''' the current culture). Items without the property keep their relative order.
        ''' </summary>
        Public Overloads Sub Sort(ByVal propertyName As String, ByVal direction As System.ComponentModel.ListSortDirection)
            Dim keys As New List(Of KeyValuePair(Of String, Boolean)) From {New KeyValuePair(Of String, Boolean)(propertyName, direction = System.ComponentModel.ListSortDirection.Descending)}
            SortByKeys(keys, Globalization.CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Sorts the items by the explorer columns that take part in sorting (Sorting is Asc or
        ''' Desc), in the columns' SortOrder; each column sorts by the item property of the column's
        ''' name. Texts compare in the given culture (the current culture when empty), ignoring case
        ''' unless caseSensitive.
        ''' </summary>
        Public Overloads Sub Sort(ByVal columns As IEnumerable(Of Explorers.ExplorerColumnDescriptor), ByVal caseSensitive As Boolean, ByVal cultureName As String)
            If columns Is Nothing Then Return
            Dim keys As New List(Of KeyValuePair(Of String, Boolean))
            For Each column As Explorers.ExplorerColumnDescriptor In columns.Where(Function(c) c IsNot Nothing AndAlso c.Sorting <> Enums.SortMode.NotUse).OrderBy(Function(c) c.SortOrder)
                keys.Add(New KeyValuePair(Of String, Boolean)(column.Name, column.Sorting = Enums.SortMode.Desc))
            Next
            Dim culture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
            If Not String.IsNullOrEmpty(cultureName) Then culture = New Globalization.CultureInfo(cultureName)
            SortByKeys(keys, culture, caseSensitive)
        End Sub

        Private Sub SortByKeys(ByVal keys As List(Of KeyValuePair(Of String, Boolean)), ByVal culture As Globalization.CultureInfo, Optional ByVal caseSensitive As Boolean = False)
            If keys.Count = 0 OrElse Me.Count < 2 Then Return
            Dim options As Globalization.CompareOptions = If(caseSensitive, Globalization.CompareOptions.None, Globalization.CompareOptions.IgnoreCase)
            Dim indexed As New List(Of KeyValuePair(Of Integer, T))
            For i As Integer = 0 To Me.Count - 1
                indexed.Add(New KeyValuePair(Of Integer, T)(i, Me(i)))
            Next
            indexed.Sort(Function(a, b)
                             For Each key As KeyValuePair(Of String, Boolean) In keys
                                 Dim result As Integer = CompareValues(PropertyValue(a.Value, key.Key), PropertyValue(b.Value, key.Key), culture, options)
                                 If result <> 0 Then Return If(key.Value, -result, result)
                             Next
                             Return a.Key.CompareTo(b.Key)
                         End Function)
            Me.Clear()
            For Each item As KeyValuePair(Of Integer, T) In indexed
                Me.Add(item.Value)
            Next
        End Sub

        Private Shared Function PropertyValue(ByVal item As T, ByVal propertyName As String) As Object
            Dim obj As Object = item
            If obj Is Nothing OrElse String.IsNullOrEmpty(propertyName) Then Return Nothing
            Dim prop As System.Reflection.PropertyInfo = obj.GetType().GetProperty(propertyName, System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.IgnoreCase)
            If prop Is Nothing OrElse prop.GetIndexParameters().Length > 0 Then Return Nothing
            Return prop.GetValue(obj, Nothing)
        End Function

        Private Shared Function CompareValues(ByVal a As Object, ByVal b As Object, ByVal culture As Globalization.CultureInfo, ByVal options As Globalization.CompareOptions) As Integer
            If a Is Nothing AndAlso b Is Nothing Then Return 0
            If a Is Nothing Then Return -1
            If b Is Nothing Then Return 1
            If TypeOf a Is String OrElse TypeOf b Is String Then
                Return culture.CompareInfo.Compare(a.ToString(), b.ToString(), options)
            End If
            Dim comparable As IComparable = TryCast(a, IComparable)
            If comparable IsNot Nothing AndAlso a.GetType() Is b.GetType() Then Return comparable.CompareTo(b)
            Return culture.CompareInfo.Compare(a.ToString(), b.ToString(), options)
        End Function

#End Region

#Region " Comparison "

        ''' <summary>
        ''' Sorts the items of newValues against oldValues: items only in oldValues go to toBeDeleted,
        ''' items only in newValues to toBeInserted, and items in both whose XML differs to
        ''' toBeUpdated. Items are matched by IComparableItem.GetUniqueKey where they implement it,
        ''' else by Equals.
        ''' </summary>
        Public Shared Sub CompareLists(ByVal oldValues As IEnumerable(Of T), ByVal newValues As IEnumerable(Of T),
                                       ByVal toBeDeleted As GartaNiaObjectList(Of T), ByVal toBeInserted As GartaNiaObjectList(Of T),
                                       ByVal toBeUpdated As GartaNiaObjectList(Of T))
            Dim oldList As New List(Of T)(If(oldValues, New List(Of T)))
            Dim newList As New List(Of T)(If(newValues, New List(Of T)))
            For Each oldItem As T In oldList
                Dim match As Integer = IndexOfKey(newList, oldItem)
                If match < 0 Then
                    toBeDeleted?.Add(oldItem)
                ElseIf Not SameContent(oldItem, newList(match)) Then
                    toBeUpdated?.Add(newList(match))
                End If
            Next
            For Each newItem As T In newList
                If IndexOfKey(oldList, newItem) < 0 Then toBeInserted?.Add(newItem)
            Next
        End Sub

        Private Shared Function KeyOf(ByVal item As T) As Object
            Dim comparable As IComparableItem = TryCast(CObj(item), IComparableItem)
            If comparable IsNot Nothing Then Return comparable.GetUniqueKey
            Return item
        End Function

        Private Shared Function IndexOfKey(ByVal list As List(Of T), ByVal item As T) As Integer
            Dim key As Object = KeyOf(item)
            For i As Integer = 0 To list.Count - 1
                If Object.Equals(KeyOf(list(i)), key) Then Return i
            Next
            Return -1
        End Function

        Private Shared Function SameContent(ByVal a As T, ByVal b As T) As Boolean
            Dim sa As SerializableObject = TryCast(CObj(a), SerializableObject)
            Dim sb As SerializableObject = TryCast(CObj(b), SerializableObject)
            If sa IsNot Nothing AndAlso sb IsNot Nothing Then
                Return sa.ToXmlString() = sb.ToXmlString()
            End If
            Return Object.Equals(a, b)
        End Function

#End Region

    End Class

End Namespace
