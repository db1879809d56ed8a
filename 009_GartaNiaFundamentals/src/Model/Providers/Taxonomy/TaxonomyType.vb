' Abstract contract for taxonomy types: save, delete, load those attached to a table and record,
' and save such a list with log details. Subclasses implement storage, and the base maps XML
' elements to TaxonomyType objects.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.HierachyItems.Taxonomy

Namespace Model.Providers.Taxonomy
  Public MustInherit Class TaxonomyType
    Inherits ProviderBase(Of HierachyItems.Taxonomy.TaxonomyType)

    Public MustOverride Sub Save(ByVal taxonomyType As HierachyItems.Taxonomy.TaxonomyType)
    Public MustOverride Sub Delete(ByVal taxonomyTypeId As Integer)
    Public MustOverride Function LoadByParent(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of HierachyItems.Taxonomy.TaxonomyType)
    ''' <summary>
    ''' Besides the owning table and record, each call carries a log entry id, a log entry data id
    ''' and a LogEntry.ActionType, so callers need the log context at hand along with the list.
    ''' </summary>
    Public MustOverride Sub SaveList(ByVal taxonomyTypeList As GartaNiaObjectList(Of HierachyItems.Taxonomy.TaxonomyType), ByVal tableId As Enums.TableId, ByVal recordId As Integer, ByVal logEntryId As Integer, ByVal logEntryDataId As Integer, ByVal logActionType As GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Overrides Function FromXml(ByVal currentElement As XmlElement) _
            As HierachyItems.Taxonomy.TaxonomyType
      Return HierachyItems.Taxonomy.TaxonomyType.FromXml(Provider, currentElement)
    End Function
  End Class
End Namespace
