' Abstract provider for Model.FileStatusTracking that only requires loading the tracking list for
' a file id. FromXml passes each element with this provider to the model's parser.
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
    Public MustInherit Class FileStatusTracking
        Inherits ProviderBase(Of Model.FileStatusTracking)

        Public MustOverride Function LoadByFileId(fileId As Integer) As GartaNiaObjectList(Of Model.FileStatusTracking)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.FileStatusTracking
            Return Model.FileStatusTracking.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
