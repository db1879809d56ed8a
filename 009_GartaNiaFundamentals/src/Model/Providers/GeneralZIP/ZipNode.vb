Namespace Model.Providers.GeneralZIP

    ''' <summary>
    ''' Sits in the Providers.GeneralZIP namespace, not Providers. Rebuilding from XML is its only
    ''' member.
    ''' </summary>
    Public MustInherit Class ZipNode
        Inherits ProviderBase(Of Model.GeneralZIP.ZipNode)

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Rebuilds a node from XML through the model's factory, passing this object's Provider
        ''' along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.GeneralZIP.ZipNode
            Return Model.GeneralZIP.ZipNode.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
