Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.Web

    ''' <summary>
    ''' WebService Provider for WebProcess.
    ''' </summary>
    Public Class WebProcess
        Inherits Model.Providers.Web.WebProcess

#Region " Constructors "

        ''' <summary>
        ''' Constructor.
        ''' </summary>
        ''' <param name="provider">The WebService Provider.</param>
        Public Sub New(provider As Provider)
            ' The provider is stored by the base class and cast back by WebServiceProvider. None
            ' of the methods below uses that provider.
            MyBase.New(provider)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The constructor only accepts this provider type, so the cast holds while the base keeps
        ''' the instance it was given. Any other type raises InvalidCastException.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Saves a WebProcess.
        ''' </summary>
        ''' <param name="webProcess">The WebProcess to save.</param>
        ''' <returns>The id of the WebProcess that has been saved.</returns>
        Public Overrides Function Save(webProcess As Model.Web.WebProcess) As Integer

            Throw New System.NotImplementedException("Save")

        End Function

        ''' <summary>
        ''' Deletes a WebProcess by id.
        ''' </summary>
        ''' <param name="webProcessId">The WebProcess id.</param>
        Public Overrides Sub Delete(webProcessId As Integer)

            Throw New System.NotImplementedException("Delete")

        End Sub

        ''' <summary>
        ''' Loads WebProcess by id.
        ''' </summary>
        ''' <param name="webProcessId">The WebProcess id.</param>
        ''' <returns>A WebProcess.</returns>
        Public Overrides Function LoadById(webProcessId As Integer) As Model.Web.WebProcess

            Throw New System.NotImplementedException("LoadById")

        End Function

        ''' <summary>
        ''' Delete obsolete WebProcesses. Obsolete in this context means that the web process class is no longer used.
        ''' </summary>
        Public Overrides Sub DeleteObsoleteWebProcesses()

            Throw New System.NotImplementedException("DeleteObsoleteWebProcesses")

        End Sub


#End Region

    End Class

End Namespace
