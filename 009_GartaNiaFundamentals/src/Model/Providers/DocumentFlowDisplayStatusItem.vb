Option Strict On

Namespace Model.Providers

    ''' <summary>
    ''' Declares no data methods. Besides construction, it only rebuilds records from XML.
    ''' </summary>
    Public MustInherit Class DocumentFlowDisplayStatusItem
        Inherits ProviderBase(Of Model.DocumentFlowDisplayStatusItem)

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
        ''' Passes Provider so the rebuilt record is bound to this provider.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentFlowDisplayStatusItem
            Return Model.DocumentFlowDisplayStatusItem.FromXml(Provider, currentElement)
        End Function

#End Region

#Region "Methods"


#End Region

    End Class

End Namespace
