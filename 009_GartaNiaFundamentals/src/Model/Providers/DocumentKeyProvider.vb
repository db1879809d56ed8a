Namespace Model.Providers

    ''' <summary>
    ''' Base class for <see cref="DocumentKey"/> data providers.
    ''' </summary>
    Public Class DocumentKey
        Inherits ProviderBase(Of Model.DocumentKey)

#Region "Contructor and Singleton"

        ''' <summary>
        ''' Base constructor of data provider.
        ''' </summary>
        ''' <param name="provider">Defines data provider.</param>
        ''' <remarks>
        ''' Has to be called by inherited child class.
        ''' </remarks>
        Public Sub New(provider As Provider)
            ' Not MustInherit and adds no abstract members, so it can be created directly with a
            ' Provider.
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Passes Provider so the rebuilt key record belongs to this provider.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentKey
            Return Model.DocumentKey.FromXml(Provider, currentElement)
        End Function

#End Region

    End Class

End Namespace
