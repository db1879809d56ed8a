Namespace Model.Providers

    ''' <summary>
    ''' Not MustInherit and adds no abstract members, so it can be created directly. Its only task
    ''' here is rebuilding check-in parameters from XML.
    ''' </summary>
    Public Class CheckInParameters
        Inherits ProviderBase(Of Model.DocumentProcess.CheckInParameters)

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
        ''' Passes Provider so rebuilt parameters are bound to this provider.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentProcess.CheckInParameters
            Return Model.DocumentProcess.CheckInParameters.FromXml(Provider, currentElement)
        End Function

#End Region

    End Class

End Namespace
