' Abstract provider for PDF output tabs. Subclasses implement save, delete, lookup, listing, name
' checks and sort-order persistence. This base reports the ComposePdfOutputTab node type and
' parses XML through the model's shared FromXml using the construction-time Provider.
Namespace Model.Providers
    Public MustInherit Class ComposePdfOutputTab
        Inherits ProviderBase(Of Model.ComposePdfOutputTab)

        Public MustOverride Function Save(composePdfOutputTab As Model.ComposePdfOutputTab) As Integer
        Public MustOverride Sub Delete(composePdfOutputTabId As Integer)
        Public MustOverride Function LoadById(composePdfOutputTabId As Integer) As Model.ComposePdfOutputTab
        Public MustOverride Function LoadAll() As Model.GartaNiaObjectList(Of Model.ComposePdfOutputTab)
        Public MustOverride Function CheckName(composePdfOutputTabId As Integer, name As String) As Boolean
        ''' <summary>
        ''' There are two SaveSorting overloads: this one takes a single tab id with its sorting
        ''' value, and the next takes a whole list, so callers reordering many tabs can pass them in
        ''' one call.
        ''' </summary>
        Public MustOverride Sub SaveSorting(composePdfOutputTabId As Integer, sorting As Integer)
        Public MustOverride Sub SaveSorting(list As Model.GartaNiaObjectList(Of Model.ComposePdfOutputTab))

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.ComposePdfOutputTab
            Return Model.ComposePdfOutputTab.FromXml(Provider, currentElement)
        End Function

        Public Overrides ReadOnly Property NodeType As Enums.NodeType
            Get
                Return Enums.NodeType.ComposePdfOutputTab
            End Get

        End Property
    End Class
End Namespace
