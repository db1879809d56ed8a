' Abstract provider for Model.DocumentDirection that leaves only LoadAll and Save to
' implementations. The constructor forwards the Provider to ProviderBase.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Namespace Model.Providers
    Public MustInherit Class DocumentDirection
        Inherits ProviderBase(Of Model.DocumentDirection)

#Region "Public Methods"
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.DocumentDirection)
        Public MustOverride Sub Save(ByVal documentDirection As Model.DocumentDirection)
#End Region

#Region "Constructor"
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

        ''' <summary>
        ''' Parsing is delegated to the shared Model.DocumentDirection.FromXml, using the provider
        ''' held by the base.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.DocumentDirection
            Return Model.DocumentDirection.FromXml(Provider, currentElement)
        End Function

    End Class
End Namespace
