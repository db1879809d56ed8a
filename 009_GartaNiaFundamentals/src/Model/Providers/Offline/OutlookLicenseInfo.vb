' Stores Outlook license info offline as a one-item list in OutlookLicenseInfo.xml, inside the
' provider's cache folder. Save replaces that file with the list and a sync time, and Load reads
' the list back and returns its first entry.
Imports System.IO

Namespace Model.Providers.Offline
    Public Class OutlookLicenseInfo
        Inherits Providers.OutlookLicenseInfo

        Private Const OFFLINE_FILE_NAME As String = "OutlookLicenseInfo.xml"
        Private Const ROOT_NODE_NAME = "OutlookLicenseInfo"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return Me.Provider
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Return Path.Combine(Me.OfflineProvider.CacheStorage.FullName, OFFLINE_FILE_NAME)
            End Get
        End Property

        ''' <summary>
        ''' The single object is wrapped in a list so that the same list format is written here and
        ''' parsed in LoadAll.
        ''' </summary>
        Public Overrides Sub Save(outlookLicenseInfo As Model.OutlookLicenseInfo)
            Dim objectList = New GartaNiaObjectList(Of Model.OutlookLicenseInfo)
            objectList.Add(outlookLicenseInfo)
            ' Current UTC time as an OLE Automation date, a Double counting days from 30 December
            ' 1899, passed along as the sync time.
            Dim syncedAtOADate = DateTime.UtcNow.ToOADate
            ProviderBaseClass.SaveOfflineFile(
              Me.OfflineStoragePath,
              objectList.ToXmlString(),
              syncedAtOADate)
        End Sub

        ''' <summary>
        ''' Returns Nothing when no offline copy exists.
        ''' </summary>
        Public Function LoadAll() As GartaNiaObjectList(Of Model.OutlookLicenseInfo)
            If Me.IsOfflineExists Then
                Dim xmlString = Me.LoadXmlString()
                Dim objectList As GartaNiaObjectList(Of Model.OutlookLicenseInfo)
                If Not String.IsNullOrEmpty(xmlString) Then
                    objectList = GartaNiaObjectList(Of Model.OutlookLicenseInfo).FromXmlString(Me.OfflineProvider.OutlookLicenseInfo, xmlString)
                End If
                Return objectList
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Returns Nothing when there is no offline file or the stored list is empty.
        ''' </summary>
        Public Overrides Function Load() As Model.OutlookLicenseInfo
            Dim objectList = Me.LoadAll
            If objectList IsNot Nothing Then
                Return objectList.FirstOrDefault
            Else
                Return Nothing
            End If
        End Function

    End Class
End Namespace
