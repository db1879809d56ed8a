Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports System.IO

Namespace Model.Providers.Offline

    ''' <summary>
    ''' Provider for links between views and statuses. It reads nothing from viewStatus.xml. Every
    ''' call is forwarded to the shared online provider and throws NotImplementedException when
    ''' there is none.
    ''' </summary>
    Public Class ViewStatus
        Inherits Providers.ViewStatus


        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Get current provider
        ''' </summary>
        ''' <value>The provider.</value>
        Private ReadOnly Property OfflineProvider() As Offline.Provider
            Get
                ' Throws InvalidCastException if the provider given to the constructor is not an
                ' Offline.Provider.
                Return CType(Provider, Offline.Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath() As String
            Get
                Return Path.Combine(OfflineProvider.CacheStorage.FullName, "viewStatus.xml")
            End Get
        End Property

        ''' <summary>
        ''' Delete existing ViewStatus
        ''' </summary>
        ''' <param name="viewId">The View Id.</param>
        ''' <param name="documentStatusId">The file status id.</param>
        Public Overrides Sub Delete(ByVal viewId As Integer, ByVal documentStatusId As Integer)
            ' Unlike the other offline providers, the writes in this class do not call ClearCashe
            ' after the online call.
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.ViewStatus.Delete(viewId, documentStatusId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Save a ViewStatus
        ''' </summary>
        ''' <param name="viewId"> The View Id.</param>
        ''' <param name="documentStatusId">The file status id.</param>
        Public Overrides Sub Save(ByVal viewId As Integer, ByVal documentStatusId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.ViewStatus.Save(viewId, documentStatusId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Save the list of ViewStatus by View
        ''' </summary>
        ''' <param name="viewId">The Id Associated VieW.</param>
        ''' <param name="viewStatusList">The list ViewStatus.</param>
        Public Overrides Sub SaveListByView(ByVal viewId As Integer, ByVal viewStatusList As GartaNiaObjectList(Of Model.ViewStatus))
            If SharedOnlineProvider IsNot Nothing Then
                ' The list for the view is handed to the online provider in a single call.
                SharedOnlineProvider.ViewStatus.SaveListByView(viewId, viewStatusList)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SaveListByView method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Loads the specified view.
        ''' </summary>
        ''' <param name="view">The view.</param>
        ''' <returns></returns>
        Public Overrides Function LoadByView(ByVal view As Model.View) As GartaNiaObjectList(Of Model.ViewStatus)
            ' Even reading needs the online provider, so without one this throws rather than
            ' returning Nothing.
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.ViewStatus.LoadByView(view)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadByView method for this object type")
            End If
        End Function
    End Class

End Namespace
