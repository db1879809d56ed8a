' Abstract provider for checks whose subclasses answer two Boolean probes, one named for a web
' service and one for a speed index; XML is parsed by the model's shared FromXml with this
' instance's Provider.
Namespace Model.Providers.Check
    Public MustInherit Class Check
        Inherits ProviderBase(Of Model.Check.Check)

        Public MustOverride Function CheckWebService() As Boolean
        Public MustOverride Function CheckSpeedIndexIsStarted() As Boolean
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Check.Check
            Return Model.Check.Check.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
