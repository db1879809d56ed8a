' Declares what a concrete provider for Model.dtSearch.DtSearchLog must supply: saving a log,
' which returns an Integer, and loading one by record id and TableId. Reading from XML is
' delegated to the model type.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers
    Public MustInherit Class DtSearchLog
        Inherits ProviderBase(Of Model.dtSearch.DtSearchLog)

        Public MustOverride Function Save(dtSearchLog As Model.dtSearch.DtSearchLog) As Integer
        Public MustOverride Function LoadByObject(recordId As Integer, tableId As TableId) As Model.dtSearch.DtSearchLog


        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Hands the element and this provider to the model's shared FromXml, so parsing stays with
        ''' the model type.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.dtSearch.DtSearchLog
            Return Model.dtSearch.DtSearchLog.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
