' Abstract contract for taxonomy items held in a parent-child hierarchy. It covers loading by
' parent, id, alias, selection on a record, all or by search; saving, deleting and importing from
' an XML string; and checking or deleting dependencies. Three Save overloads are grouped as
' journaling saves, and Visual Basic tells them apart by their parameter lists. The base adds only
' the constructor and XML parsing through HierachyItems.Taxonomy.Item.FromXml.
Imports System.Xml

Namespace Model.Providers.Taxonomy
  Public MustInherit Class Item
    Inherits ProviderBase(Of HierachyItems.Taxonomy.Item)
    Public MustOverride Function LoadSelection(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)
    Public MustOverride Function LoadByParentId(ByVal itemId As Integer, ByVal type As HierachyItems.Taxonomy.Item.ItemLoadType) As GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)
    Public MustOverride Function LoadById(ByVal ItemId As Integer) As HierachyItems.Taxonomy.Item
    ''' <summary>
    ''' Alias is a reserved word in Visual Basic, so the parameter name is bracketed.
    ''' </summary>
    Public MustOverride Function LoadByAlias(ByVal [alias] As String) As HierachyItems.Taxonomy.Item
    Public MustOverride Function InUse(ByVal itemId As Integer) As Boolean
    Public MustOverride Function Search(ByVal searchText As String) As GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)

#Region " Journaling Save methods "
    ''' <summary>
    ''' This overload and the third both take recordId and tableId and differ only in the first
    ''' parameter: an Item object here, an Integer journal item id there.
    ''' </summary>
    Public MustOverride Sub Save(ByVal item As HierachyItems.Taxonomy.Item, ByVal recordId As Integer, ByVal tableId As Enums.TableId)
    ''' <summary>
    ''' The only Save overload that returns a value; it takes the item's fields one by one instead
    ''' of an Item object.
    ''' </summary>
    Public MustOverride Function Save(ByVal id As Integer, ByVal parentId As Integer, ByVal sAlias As String, ByVal displayName As String, ByVal description As String, ByVal selectionAllowed As Boolean, ByVal synchronizeSource As Integer, ByVal synchronizeIdentifier As String) As Integer
    Public MustOverride Sub Save(ByVal journalItemId As Integer, ByVal recordId As Integer, ByVal tableId As Enums.TableId)
#End Region

    Public MustOverride Sub Delete(ByVal id As Integer)
    Public MustOverride Sub RemoveItemSelection(ByVal itemId As Integer, ByVal tableId As Enums.TableId, ByVal recordId As Integer)
    Public MustOverride Function ImportFromXMLFile(ByVal XMLString As String) As GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)
    Public MustOverride Sub DeleteList(ByVal itemList As GartaNiaObjectList(Of HierachyItems.Taxonomy.Item))
    ''' <summary>
    ''' Returns an Integer, whereas DeleteDependence returns a Boolean, so their results are read
    ''' differently.
    ''' </summary>
    Public MustOverride Function CheckDependence(ByVal itemId As Integer) As Integer
    Public MustOverride Function CheckName(ByVal Id As Integer, ByVal Name As String, ByVal [alias] As String, ByVal ParentId As Integer) As Boolean
    Public MustOverride Function DeleteDependence(ByVal itemId As Integer) As Boolean

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Overrides Function FromXml(ByVal currentElement As XmlElement) _
            As HierachyItems.Taxonomy.Item
      Return HierachyItems.Taxonomy.Item.FromXml(Provider, currentElement)
    End Function
  End Class
End Namespace
