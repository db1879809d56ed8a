' Abstract provider for digital post log entries. Subclasses implement a Save that returns an
' Integer, and XML parsing goes through the model's shared FromXml with this Provider.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers

    Public MustInherit Class DigitalPostLog
        Inherits ProviderBase(Of Model.DigitalPost.Log)

        Public MustOverride Function Save(log As Model.DigitalPost.Log) As Integer

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DigitalPost.Log
            Return Model.DigitalPost.Log.FromXml(Provider, currentElement)
        End Function

    End Class

End Namespace
