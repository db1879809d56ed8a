Imports GartaNia.Fundamentals.Enums


Namespace Model.Providers.Offline
    Public Class MailListType
        Inherits GartaNia.Fundamentals.Model.Providers.MailList.MailListType

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath() As String
            Get
                Return System.IO.Path.Combine(Me.OfflineProvider.CacheStorage.FullName, "mailListType.xml")
            End Get
        End Property

        Public Overrides Function CheckName(mailListTypeId As Integer, name As String) As Boolean
            Throw New NotImplementedException("LoadWithMailList")
        End Function

        Public Overrides Sub Delete(mailListTypeId As Integer)
            Throw New NotImplementedException("LoadWithMailList")
        End Sub

        Public Overrides Function InUse(mailListTypeId As Integer) As Boolean
            Throw New NotImplementedException("LoadWithMailList")
        End Function

        Public Overrides Function LoadAll(Optional checkPermission As Model.MailList.MailListType.CheckPermission = Model.MailList.MailListType.CheckPermission.No, Optional skipOffline As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.MailListType)
            ' When the cache file exists, checkPermission and skipOffline are ignored; they only
            ' reach the online LoadAll. An empty cache file returns Nothing without trying online.
            If Me.IsOfflineExists() Then
                Dim xmlString = Me.LoadXmlString()
                If Not String.IsNullOrEmpty(xmlString) Then
                    ' Parsing passes SharedOfflineProvider.MailListType as the provider argument,
                    ' where the other offline classes pass their own OfflineProvider.
                    Return GartaNiaObjectList(Of Model.MailList.MailListType).FromXmlString(Me.SharedOfflineProvider.MailListType, xmlString)
                End If
            Else
                If Not Me.SharedOnlineProvider Is Nothing Then
                    Return Me.SharedOnlineProvider.MailListType.LoadAll(checkPermission, skipOffline)
                End If
            End If

            Return Nothing
        End Function

        Public Overrides Function AnyExists(checkPermission As Model.MailList.MailListType.CheckPermission) As Boolean
            Throw New NotImplementedException("AnyExists")
        End Function


        ''' <summary>
        ''' Throws even though LoadAll works; to find a type by id offline, filter the LoadAll
        ''' result instead.
        ''' </summary>
        Public Overrides Function LoadById(mailListTypeId As Integer) As Model.MailList.MailListType
            Throw New NotImplementedException("LoadWithMailList")
        End Function

        Public Overrides Function Save(mailListType As Model.MailList.MailListType) As Integer
            Throw New NotImplementedException("LoadWithMailList")
        End Function

    End Class
End Namespace
