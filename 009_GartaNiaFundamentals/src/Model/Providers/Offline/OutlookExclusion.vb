' Offline variant of the Outlook exclusion list, kept as outlookexclusion.xml in the offline
' provider's cache folder and read from there, with the shared online provider as a fallback.
Imports System.IO

Namespace Model.Providers.Offline
    Public Class OutlookExclusion
        Inherits Model.Providers.OutlookExclusion

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property OfflineProvider() As Provider
            Get
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Return Path.Combine(Me.OfflineProvider.CacheStorage.FullName, "outlookexclusion.xml")
            End Get
        End Property

        ''' <summary>
        ''' Prefers the cached file and asks the shared online provider only when no offline copy
        ''' exists. An existing but empty file returns Nothing without falling back online.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Outlook.OutlookExclusion)
            If Me.IsOfflineExists() Then
                Dim tmpXmlString As String = Me.LoadXmlString()

                If Not String.IsNullOrEmpty(tmpXmlString) Then
                    Return GartaNiaObjectList(Of Outlook.OutlookExclusion).FromXmlString(Me.OfflineProvider.OutlookExclusion, tmpXmlString)
                End If
            ElseIf Me.SharedOnlineProvider IsNot Nothing Then
                Return Me.SharedOnlineProvider.OutlookExclusion.LoadAll()
            End If
            Return Nothing
        End Function

    End Class
End Namespace
