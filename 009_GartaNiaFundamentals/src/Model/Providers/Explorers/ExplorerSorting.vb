' Abstract provider for Model.Explorers.ExplorerSorting. Implementations save a sorting, returning
' an Integer, delete one by id, and load one by record id and NodeType.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Explorers

Namespace Model.Providers.Explorers
    Public MustInherit Class ExplorerSorting
        Inherits ProviderBase(Of Model.Explorers.ExplorerSorting)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public MustOverride Function Save(explorerSorting As Model.Explorers.ExplorerSorting) As Integer
        Public MustOverride Sub Delete(id As Integer)
        Public MustOverride Function Load(recordId As Integer, nodeType As NodeType) As Model.Explorers.ExplorerSorting

        ''' <summary>
        ''' Parsing stays in the model type; this override only supplies the provider.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Explorers.ExplorerSorting
            Return Model.Explorers.ExplorerSorting.FromXml(Me.Provider, currentElement)
        End Function

    End Class
End Namespace
