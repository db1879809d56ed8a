' Provider for archive documents that only converts XML: FromXml passes the element and this
' instance's Provider to the model type's FromXml.
Imports GartaNia.Fundamentals.Model.Archiving
Imports System.Xml

Namespace Model.Providers.Archiving

    ''' <summary>
    ''' Not MustInherit and declares no abstract members. Only FromXml is supplied.
    ''' </summary>
    Public Class ArchiveDocument
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Archiving.ArchiveDocument)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Whatever the model's FromXml returns is passed back unchanged.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Archiving.ArchiveDocument
            Return GartaNia.Fundamentals.Model.Archiving.ArchiveDocument.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
