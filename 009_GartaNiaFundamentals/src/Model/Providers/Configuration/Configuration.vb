' Abstract provider for configuration records keyed by ConfigurationEnum. Subclasses implement
' typed lookup, saving, and listing in two forms, plus two String loaders for client configuration
' and an offline root path. The base reports the Configuration node type and parses XML through
' the model's shared FromXml.
Namespace Model.Providers.Configuration
    Public MustInherit Class Configuration
        Inherits ProviderBase(Of Model.Configuration.Configuration)

        Public MustOverride Function LoadByType(type As Model.Configuration.ConfigurationEnum) As Model.Configuration.Configuration
        Public MustOverride Function Save(configuration As Model.Configuration.Configuration) As Integer
        Public MustOverride Function LoadAll() As Model.GartaNiaObjectList(Of Model.Configuration.Configuration)
        Public MustOverride Function LoadAllWithoutCashe() As Model.GartaNiaObjectList(Of Model.Configuration.Configuration)
        ''' <summary>
        ''' Returns a plain String rather than a Configuration object, so any parsing of it is left
        ''' to the caller.
        ''' </summary>
        Public MustOverride Function LoadClientConfiguration() As String
        Public MustOverride Function LoadOfflineRootPath() As String

        Public Overrides ReadOnly Property NodeType As Enums.NodeType
            Get
                Return Enums.NodeType.Configuration
            End Get
        End Property

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Configuration.Configuration
            Return Model.Configuration.Configuration.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
