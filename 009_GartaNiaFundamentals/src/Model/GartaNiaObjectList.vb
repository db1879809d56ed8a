Imports System.Reflection
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model

    ''' <summary>
    ''' List of GartaNia objects (or plain values) that writes itself to XML and reads itself back,
    ''' either through the provider of its item type or, for plain values and types with a Shared
    ''' FromXml(XmlElement), without one. Written from its callers in the model and providers.
    ''' Layout: one element (named by the caller, or "list") holding one child per item; objects
    ''' write their own element, plain values are written as &lt;TypeName&gt;value&lt;/TypeName&gt;.
    ''' </summary>
    Public Class GartaNiaObjectList(Of T)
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
        Public Overridable Function ToXml(ByVal parentElement As XmlElement, ByVal name As String) As XmlElement
            Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement(name)
            parentElement.AppendChild(currentElement)
            For Each item As T In Me
                WriteItem(item, currentElement)
            Next
            Return currentElement
        End Function

        Public Overridable Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Return ToXml(parentElement, DEFAULT_ELEMENT_NAME)
        End Function

        Public Function ToXmlDocument() As XmlDocument
            Dim doc As New XmlDocument
            Dim element As XmlElement = doc.CreateElement(DEFAULT_ELEMENT_NAME)
            doc.AppendChild(element)
            For Each item As T In Me
                WriteItem(item, element)
            Next
            Return doc
        End Function

        Public Function ToXmlString() As String
            Return ToXmlDocument().OuterXml
        End Function

        Private Shared Sub WriteItem(ByVal item As T, ByVal parentElement As XmlElement)
            Dim obj As Object = item
            If obj Is Nothing Then Return
            If TypeOf obj Is SerializableObject Then
                DirectCast(obj, SerializableObject).ToXml(parentElement)
            ElseIf TypeOf obj Is Objects.IToXml Then
                DirectCast(obj, Objects.IToXml).ToXml(parentElement)
            Else
                Dim valueElement As XmlElement = parentElement.OwnerDocument.CreateElement(ValueElementName())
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
        ''' types through their Public Shared FromXml(XmlElement).
        ''' </summary>
        Private Shared Function ReadItem(ByVal element As XmlElement) As T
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
                Return CType(Convert.ChangeType(element.InnerText, itemType, Globalization.CultureInfo.InvariantCulture), T)
            End If
            Dim method As MethodInfo = itemType.GetMethod("FromXml", BindingFlags.Public Or BindingFlags.Static Or BindingFlags.FlattenHierarchy, Nothing, New Type() {GetType(XmlElement)}, Nothing)
            If method Is Nothing Then
                Throw New NotSupportedException(String.Format("Type {0} cannot be read from XML without a provider", itemType.Name))
            End If
            Return CType(method.Invoke(Nothing, New Object() {element}), T)
        End Function

        ''' <summary>
        ''' Reads every child element of currentElement as one item, without a provider.
        ''' </summary>
        Public Shared Function FromXml(ByVal currentElement As XmlElement) As GartaNiaObjectList(Of T)
            Dim list As New GartaNiaObjectList(Of T)
            If currentElement Is Nothing Then Return list
            For Each child As XmlNode In currentElement.ChildNodes
                Dim element As XmlElement = TryCast(child, XmlElement)
                If element IsNot Nothing Then list.Add(ReadItem(element))
            Next
            Return list
        End Function

        ''' <summary>
        ''' Reads every child element of currentElement as one item through the provider's FromXml.
        ''' </summary>
        Public Shared Function FromXml(ByVal providerBase As ProviderBase(Of T), ByVal currentElement As XmlElement) As GartaNiaObjectList(Of T)
            Dim list As New GartaNiaObjectList(Of T)
            If currentElement Is Nothing Then Return list
            For Each child As XmlNode In currentElement.ChildNodes
                Dim element As XmlElement = TryCast(child, XmlElement)
                If element IsNot Nothing Then list.Add(providerBase.FromXml(element))
            Next
            Return list
        End Function

        ''' <summary>
        ''' Reads the child element called name of parentElement, as written by ToXml(parent, name).
        ''' Without such a child the result is Nothing, so the caller's list stays unloaded.
        ''' </summary>
        Public Shared Function FromXml(ByVal providerBase As ProviderBase(Of T), ByVal parentElement As XmlElement, ByVal name As String) As GartaNiaObjectList(Of T)
            Dim element As XmlElement = FindChild(parentElement, name)
            If element Is Nothing Then Return Nothing
            Return FromXml(providerBase, element)
        End Function

        Public Shared Function FromXml(ByVal parentElement As XmlElement, ByVal name As String) As GartaNiaObjectList(Of T)
            Dim element As XmlElement = FindChild(parentElement, name)
            If element Is Nothing Then Return Nothing
            Return FromXml(element)
        End Function

        Private Shared Function FindChild(ByVal parentElement As XmlElement, ByVal name As String) As XmlElement
            If parentElement Is Nothing Then Return Nothing
            For Each child As XmlNode In parentElement.ChildNodes
                If TypeOf child Is XmlElement AndAlso child.Name = name Then Return DirectCast(child, XmlElement)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads the layout of ToXmlString (the document element holds the items). An empty text
        ''' gives an empty list.
        ''' </summary>
        Public Shared Function FromXmlString(ByVal xmlString As String) As GartaNiaObjectList(Of T)
            If String.IsNullOrEmpty(xmlString) Then Return New GartaNiaObjectList(Of T)
            Dim doc As New XmlDocument
            doc.LoadXml(xmlString)
            Return FromXml(doc.DocumentElement)
        End Function

        Public Shared Function FromXmlString(ByVal providerBase As ProviderBase(Of T), ByVal xmlString As String) As GartaNiaObjectList(Of T)
            If String.IsNullOrEmpty(xmlString) Then Return New GartaNiaObjectList(Of T)
            Dim doc As New XmlDocument
            doc.LoadXml(xmlString)
            Return FromXml(providerBase, doc.DocumentElement)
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
