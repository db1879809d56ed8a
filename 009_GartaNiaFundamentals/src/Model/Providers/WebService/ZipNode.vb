Namespace Model.Providers.WebService
''' <summary>
''' Only adds typed access to the web service provider; every operation comes from the base class.
''' </summary>
Public Class ZipNode
    Inherits Model.Providers.GeneralZIP.ZipNode

    ''' <summary>
    ''' Creates a new instance.
    ''' </summary>
    ''' <param name="provider">The provider who provides access to the model.</param>
    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return DirectCast(Me.Provider, Provider)
        End Get
    End Property
End Class
End Namespace
