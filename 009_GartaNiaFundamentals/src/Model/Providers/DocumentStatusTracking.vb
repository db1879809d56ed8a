' Abstract provider for document status tracking entries; its only storage member returns the
' entries for one document id, and XML mapping goes through Model.DocumentStatusTracking.FromXml
' with the inherited Provider value.
Option Strict On

Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers

    Public MustInherit Class DocumentStatusTracking
        Inherits ProviderBase(Of Model.DocumentStatusTracking)

#Region "Constructor"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentStatusTracking
            Return Model.DocumentStatusTracking.FromXml(Provider, currentElement)
        End Function

#End Region

#Region "Methods"

        Public MustOverride Function LoadByDocumentId(documentId As Integer) As GartaNiaObjectList(Of Model.DocumentStatusTracking)

#End Region

    End Class

End Namespace
