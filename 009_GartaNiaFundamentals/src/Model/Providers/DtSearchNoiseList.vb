' Defines the abstract contract for dtSearch noise lists: Save, LoadAll and per-table operations
' keyed by the TableId enum. Implementations supply the data access. FromXml builds model objects
' from XML using this provider's Provider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers

    ''' <summary>
    ''' Contract for noise lists. LoadByTableId returns a single list rather than a collection.
    ''' </summary>
    Public MustInherit Class DtSearchNoiseList
        Inherits ProviderBase(Of Model.dtSearch.DtSearchNoiseList)

        Public MustOverride Function Save(noiseList As Model.dtSearch.DtSearchNoiseList) As Integer
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.dtSearch.DtSearchNoiseList)
        Public MustOverride Function LoadByTableId(tableId As TableId) As Model.dtSearch.DtSearchNoiseList
        ''' <summary>
        ''' ClearChangedFlag and ReindexByTableId both act on the single table chosen by TableId.
        ''' ClearChangedFlag reports an Integer result, while ReindexByTableId returns nothing.
        ''' </summary>
        Public MustOverride Function ClearChangedFlag(tableId As TableId) As Integer
        Public MustOverride Sub ReindexByTableId(tableId As TableId)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.dtSearch.DtSearchNoiseList
            Return Model.dtSearch.DtSearchNoiseList.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
