' Provides search-result wrappers that carry a title and, optionally, the object the hit refers
' to, plus a list that rebuilds results from XML. The title is an attribute on the result element.
' A linked item is written as a child element. It is read back only into an item object assigned
' before FromXml runs. SearchResultList picks the concrete result type from each child's element
' name and recognises only SearchResultJournalItem.
Imports System.Xml
Namespace Objects.SearchResult


''' <summary>
''' base class for objects returned as search results
''' </summary>
Public MustInherit Class SearchResult
    Inherits ObjectBase

    Private _Title As String
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            _Title = Value
        End Set
    End Property

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        _Title = GetAttributeValue(currentElement, "title")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "title", _Title)
        Return currentElement
    End Function
End Class

Public MustInherit Class SearchResultLinked(Of T)
    Inherits SearchResult

    Private _Item As T
    Public Property Item() As T
        Get
            Return _Item
        End Get
        Set(ByVal Value As T)
            _Item = Value
        End Set
    End Property

    Protected Sub New()
        MyBase.New()
        ' T has no generic constraint, so the ObjectBase requirement is checked at run time, and
        ' any other T fails on construction.
        If Not GetType(ObjectBase).IsAssignableFrom(GetType(T)) Then
            Throw New Exception("The generic type T must derive from Fundamentals.Objects.ObjectBase in class that derives from " & _
                "SearcResult(Of T).")
        End If
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        ' FromXml fills an existing item rather than creating one. With Item unset, only the title
        ' is read.
        Dim itemFromXml As ObjectBase = TryCast(_Item, ObjectBase)
        If itemFromXml Is Nothing Then
            Exit Sub
        End If
        ' The item must be the first child, and its element name must equal the item's runtime
        ' type name, for example JournalItem. Otherwise the item is left untouched without error.
        If currentElement.ChildNodes.Count = 0 OrElse currentElement.ChildNodes.Item(0).Name <> itemFromXml.GetType.Name Then
            Exit Sub
        End If
        itemFromXml.FromXml(CType(currentElement.ChildNodes.Item(0), XmlElement))
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
        Dim itemToXml As ObjectBase = TryCast(_Item, ObjectBase)
        If Not itemToXml Is Nothing Then
            itemToXml.ToXml(currentElement)
        End If
        Return currentElement
    End Function
End Class

Public Class SearchResultJournalItem
    Inherits SearchResultLinked(Of JournalItem)
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As XmlElement)
        Me.New()
        ' Without this assignment, the journal item element inside currentElement would be skipped
        ' by FromXml.
        Item = New JournalItem() 'set object that will collect values from XML
        FromXml(currentElement)
    End Sub
End Class

Public Class SearchResultList
    Inherits BindingListBase(Of SearchResult)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As XmlElement)
        Me.New()
        FromXml(currentElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        ' The loop casts every child node to XmlElement, so the element must hold only element
        ' children. An unknown element name throws NotImplementedException.
        For Each childElement As XmlElement In currentElement.ChildNodes
            If childElement.Name = GetType(SearchResultJournalItem).Name Then
                Dim sri As New SearchResultJournalItem()
                sri.Item = New JournalItem() 'set object that will collect values from XML
                sri.FromXml(childElement)
                Add(sri)
            Else
                Throw New NotImplementedException(String.Format("Please edit the FromXml method in SearchResultList to " & _
                "include this type {0}", childElement.Name))
            End If
        Next

    End Sub
End Class
End Namespace
