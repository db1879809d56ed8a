' Abstract provider for Model.DtSearch.dtSearchHelper whose one operation, IndexPrioritize, takes
' the same record id and TableId pair as DtSearchLog.LoadByObject. FromXml defers to the model
' type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
    Public MustInherit Class dtSearchHelper
        Inherits ProviderBase(Of Model.DtSearch.dtSearchHelper)

        Public MustOverride Sub IndexPrioritize(recordId As Integer, tableId As TableId)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DtSearch.dtSearchHelper
            Return Model.DtSearch.dtSearchHelper.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
