' Declares the abstract provider that saves log merge records and parses them from XML through the
' model.
Namespace Model.Providers.Log
Public MustInherit Class LogMerge
    Inherits ProviderBase(Of Model.Log.LogMerge)

    Public MustOverride Function Save(ByVal logMerge As GartaNia.Fundamentals.Model.Log.LogMerge) As Integer

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Parsing lives in the model's shared FromXml, which receives the Provider reference.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Log.LogMerge
        Return Model.Log.LogMerge.FromXml(Provider, currentElement)
    End Function
End Class
End Namespace
