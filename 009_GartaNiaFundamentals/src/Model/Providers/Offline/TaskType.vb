' Provides task types to the offline provider. CheckName, Delete, InUse and Save are forwarded to
' the shared online provider, or throw NotImplementedException when there is none. LoadAll reads
' taskType.xml from the provider's cache storage and falls back to the online LoadAll only when
' that file is missing. LoadById filters the loaded list by TaskTypeId, reloading everything on
' each call. The cache is cleared before the online Save and after the online Delete.
Imports System.Diagnostics.CodeAnalysis
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Supporting
Imports GartaNia.Fundamentals.Model.Providers.Offline
Imports GartaNia.Fundamentals.Interface

Namespace Model.Providers.Offline
    Public Class TaskType

        Inherits Model.Providers.TaskType

        ''' <summary>
        ''' Joined to the cache directory by OfflineStoragePath; each instance over the same
        ''' directory uses the same file.
        ''' </summary>
        Private Const OFFLINE_FILE_NAME As String = "taskType.xml"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' The cast throws InvalidCastException unless this object was built with the offline
        ''' provider.
        ''' </summary>
        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return DirectCast(Provider, Providers.Offline.Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Dim storagePath As String = IO.Path.Combine(OfflineProvider.CacheStorage.FullName, OFFLINE_FILE_NAME)
                Return storagePath
            End Get
        End Property

        Public Overrides Function CheckName(taskTypeId As Integer, name As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.TaskType.CheckName(taskTypeId, name)
            Else
                Throw New NotImplementedException($"Offline provider shouldn't call CheckName method for this object type")
            End If
        End Function

        Public Overrides Sub Delete(taskTypeId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.TaskType.Delete(taskTypeId)
                ' Cleared only once the online Delete has returned, so a throwing Delete leaves
                ' the cache unchanged.
                ClearCashe()
            Else
                Throw New NotImplementedException($"Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        Public Overrides Function InUse(taskTypeId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.TaskType.InUse(taskTypeId)
            Else
                Throw New NotImplementedException($"Offline provider shouldn't call InUse method for this object type")
            End If
        End Function

        Public Overrides Function Save(TaskType As Model.Notification.TaskType) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' Clearing happens first, so even a Save that throws empties the cache.
                ClearCashe()

                Return SharedOnlineProvider.TaskType.Save(TaskType)
            Else
                Throw New NotImplementedException($"Offline provider shouldn't call Save method for this object type")
            End If
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Notification.TaskType)
            ' An existing offline file wins. Empty file text gives Nothing without asking the
            ' online provider, because that branch is an ElseIf.
            If IsOfflineExists() Then
                Dim xmlString As String = LoadXmlString()

                If Not String.IsNullOrEmpty(xmlString) Then
                    Return GartaNiaObjectList(Of Model.Notification.TaskType).FromXmlString(OfflineProvider.TaskType, xmlString)
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                ' Used only when no offline file exists; with no online provider as well, LoadAll
                ' returns Nothing.
                Return SharedOnlineProvider.TaskType.LoadAll()
            End If
            Return Nothing
        End Function

        Public Overrides Function LoadById(taskTypeId As Integer) As Model.Notification.TaskType
            Dim list As GartaNiaObjectList(Of Model.Notification.TaskType) = LoadAll()
            If list IsNot Nothing Then
                ' The Integer count is converted to Boolean, so one or more matches pass, and
                ' First returns the earliest one.
                If list.Where(Function(t) t.TaskTypeId = taskTypeId).Count() Then
                    Return list.Where(Function(t) t.TaskTypeId = taskTypeId).First()
                End If
            End If
            Return Nothing
        End Function

    End Class

End Namespace
