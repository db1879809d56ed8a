Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Model.Providers

    ''' <summary>
    ''' Abstract, but declares no data methods. LoadAllForDocumentDataMove on the version provider
    ''' returns this model type.
    ''' </summary>
    Public MustInherit Class DocumentVersionForDocumentDataMove
        Inherits ProviderBase(Of Model.DocumentVersionForDocumentDataMove)

#Region "Contructor and Singleton"

        ''' <summary>
        ''' Base constructor of data provider.
        ''' </summary>
        ''' <param name="provider">Defines data provider.</param>
        ''' <remarks>
        ''' Has to be called by inherited child class.
        ''' </remarks>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Passes Provider so records rebuilt from XML are tied to this provider.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentVersionForDocumentDataMove
            Return Model.DocumentVersionForDocumentDataMove.FromXml(Provider, currentElement)
        End Function

#End Region

    End Class

End Namespace
