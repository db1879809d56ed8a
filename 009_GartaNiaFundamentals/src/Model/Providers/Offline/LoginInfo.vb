' Stores the login details in LoginInfo.xml inside the offline cache folder, with no online
' provider involved in either direction. Save writes a one-item list, and LoadLastUsed reads the
' first item back through LoadAll.
Namespace Model.Providers.Offline
    Public Class LoginInfo
        Inherits GartaNia.Fundamentals.Model.Providers.LoginInfo

        Private Const OFFLINE_FILE_NAME As String = "LoginInfo.xml"
        Private Const ROOT_NODE_NAME As String = "LoginInfo"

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
                Return System.IO.Path.Combine(Me.OfflineProvider.CacheStorage.FullName, OFFLINE_FILE_NAME)
            End Get
        End Property

        Public Overrides Sub Save(loginInfo As Model.LoginInfo)
            ' Wrapping the single record in a list lets the ToXmlString/FromXmlString format serve
            ' both directions; the written content holds only this record, so earlier logins are
            ' not kept in it.
            Dim collection As New GartaNiaObjectList(Of Model.LoginInfo)
            collection.Add(loginInfo)
            ' The timestamp is an OLE Automation date, a count of days held as a Double, taken in
            ' UTC.
            Dim updateDate As Double = DateTime.UtcNow.ToOADate
            ProviderBaseClass.SaveOfflineFile(Me.OfflineStoragePath, collection.ToXmlString, updateDate)
        End Sub

        Public Function LoadAll() As GartaNiaObjectList(Of Model.LoginInfo)
            ' Returns Nothing when the file is missing or reads as empty.
            If Me.IsOfflineExists() Then
                Dim xmlString = Me.LoadXmlString()
                Dim collection As GartaNiaObjectList(Of Model.LoginInfo) = Nothing
                If Not String.IsNullOrEmpty(xmlString) Then
                    collection = GartaNiaObjectList(Of Model.LoginInfo).FromXmlString(Me.OfflineProvider.LoginInfo, xmlString)
                End If
                Return collection
            End If
            Return Nothing
        End Function

        Public Overrides Function LoadLastUsed() As Model.LoginInfo
            Dim collection = Me.LoadAll
            If collection IsNot Nothing Then
                Return collection.FirstOrDefault
            End If
            Return Nothing
        End Function

    End Class
End Namespace
