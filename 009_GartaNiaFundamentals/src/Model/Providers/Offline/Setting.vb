' Reads offline settings from a settings.xml file in the provider's offline storage folder and
' finds single settings by scanning the whole list. LoadById gets the list through the provider's
' Setting object, not by reading the file itself. Deleting and saving are not supported offline.
' Clearing is a no-op, and the user language lookup yields Nothing.
Imports System.Xml

Namespace Model.Providers.Offline
    Public Class Setting
        Inherits Providers.Setting.Value

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        ''' <summary>
        ''' Provider specific property, used to avoid casting or using overrides variables everywhere
        ''' </summary>
        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' The path is rebuilt on every access from the provider's OfflineStorage folder, so it
        ''' follows any change to that folder.
        ''' </summary>
        Private ReadOnly Property SettingsFileName As String
            Get
                Return System.IO.Path.Combine(OfflineProvider.OfflineStorage.FullName, "settings.xml")
            End Get
        End Property

        Public Overrides Function GetValueStringsNew() As GartaNiaObjectList(Of Model.Setting.Value)
            ' A missing file yields Nothing rather than an empty list, so callers must check for
            ' Nothing before iterating.
            If Functions.File.FileExists(SettingsFileName) Then
                'read xml from file
                Dim contents As String = System.IO.File.ReadAllText(SettingsFileName, System.Text.Encoding.UTF8)
                Return GartaNiaObjectList(Of Model.Setting.Value).FromXmlString(OfflineProvider.Setting, contents)
            Else
                Return Nothing
            End If
        End Function

        Public Overrides Function LoadById(settingId As Model.Setting.SettingEnum) As Model.Setting.Value
            'Load all settings, and select the one with the settingId
            Dim settings As GartaNiaObjectList(Of Model.Setting.Value) = Provider.Setting.GetValueStringsNew

            ' Both a missing file and an empty list give Nothing, the same result as an unknown
            ' settingId.
            If settings Is Nothing OrElse settings.Count = 0 Then
                Return Nothing
            End If

            ' This is a linear scan where the first entry with the matching SettingEnum wins.
            ' Later duplicates are never returned.
            For Each s In settings
                If s.Setting = settingId Then
                    Return s
                End If
            Next

            Return Nothing
        End Function

        Public Overrides Sub DeleteById(settingId As Model.Setting.SettingEnum)
            Throw New NotImplementedException()
        End Sub

        Public Overrides Function Save(Setting As Model.Setting.Value) As Integer
            Throw New NotImplementedException()
        End Function

        Public Overrides Sub ClearSetting()
            'No need to cache settings in offline mode
            Return
        End Sub

        ''' <summary>
        ''' Offline there is no per-user language lookup, so any userId gives Nothing.
        ''' </summary>
        Public Overrides Function CheckUserLanguage(userId As Integer) As String
            Return Nothing
        End Function
    End Class
End Namespace
