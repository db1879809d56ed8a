' Stores user preference objects as UTF-8 XML files in the offline provider's storage folder, with
' one fixed file for each preference kind. Each path property joins OfflineProvider.OfflineStorage
' with a file-name constant, so every file follows that folder. LoadByUserIdNew and Save pick a
' file from the preference kind, then pass the text to the preference model's own XML parsing and
' serialising. The four recognition loaders parse the first child of the document root themselves.
' Application preferences get the separately stored offline application settings laid over them
' before they are returned, and several whole-user lookups throw instead of loading.
Imports System.IO
Imports System.Xml
Imports ModelUserPreferences = GartaNia.Fundamentals.Model.Preferences.UserPreferences
Imports NodeBase = GartaNia.Fundamentals.Model.Nodes.NodeBase
Imports FSF = GartaNia.Fundamentals.Functions

Namespace Model.Providers.Offline

Public Class UserPreferences : Inherits GartaNia.Fundamentals.Model.Providers.Preferences.UserPreferences

#Region "Defining Constants"
    ''' <summary>
    ''' The names are plain file names and only the path properties below give them a folder. Save
    ''' maps no preference type to usersettings.xml, which LoadByUserIdNew reads. The generic,
    ''' LorsaDex and BJ files are read only by their dedicated loaders.
    ''' </summary>
    Private Const RECOGNITION_SETTINGS_FILE_NAME As String = "recognitionsettings.xml"
    Private Const GENERIC_RECOGNITION_SETTINGS_FILE_NAME As String = "commonrecognitionsettings.xml"
    Private Const LORSADEX_RECOGNITION_SETTINGS_FILE_NAME As String = "hrrecognitionsettings.xml"
    Private Const BJ_RECOGNITION_SETTINGS_FILE_NAME As String = "bjrecognitionsettings.xml"
    Private Const USER_SETTINGS_FILE_NAME As String = "usersettings.xml"
    Private Const OFFLINE_APPLICATION_SETTINGS_FILE_NAME As String = "offline_applicationsettings.xml"
#End Region

#Region "defining private variables"
    Private ReadOnly Property UserSettingsFullFileName As String
        Get
            ' The folder is read from the provider on each access, so a changed storage folder
            ' takes effect for the next path built.
            Return Path.Combine(OfflineProvider.OfflineStorage.FullName, USER_SETTINGS_FILE_NAME)
        End Get
    End Property


    Private ReadOnly Property OfflineApplicationSettingsFullFileName As String
        Get
            Return Path.Combine(OfflineProvider.OfflineStorage.FullName, OFFLINE_APPLICATION_SETTINGS_FILE_NAME)
        End Get
    End Property

    Private ReadOnly Property RecognitionSettingsFullFileName As String
        Get
            Return Path.Combine(OfflineProvider.OfflineStorage.FullName, RECOGNITION_SETTINGS_FILE_NAME)
        End Get
    End Property
    Private ReadOnly Property GenericRecognitionSettingsFullFileName As String
        Get
            Return Path.Combine(OfflineProvider.OfflineStorage.FullName, GENERIC_RECOGNITION_SETTINGS_FILE_NAME)
        End Get
    End Property
    Private ReadOnly Property LorsaDexRecognitionPreferencesFullFileName As String
        Get
            Return Path.Combine(OfflineProvider.OfflineStorage.FullName, LORSADEX_RECOGNITION_SETTINGS_FILE_NAME)
        End Get
    End Property
    Private ReadOnly Property BJRecognitionPreferencesFullFileName As String
        Get
            Return Path.Combine(OfflineProvider.OfflineStorage.FullName, BJ_RECOGNITION_SETTINGS_FILE_NAME)
        End Get
    End Property

#End Region

#Region " Constructors "

    Public Sub New(ByVal Provider As Provider)
        MyBase.New(Provider)
    End Sub

#End Region

#Region " Properties "
    ''' <summary>
    ''' Casts the base Provider to the offline Provider type; a provider of any other type makes
    ''' CType throw InvalidCastException.
    ''' </summary>
    Private ReadOnly Property OfflineProvider() As Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property
#End Region

#Region " Address Book "

    ''' <summary>
    ''' Location history has no offline source here; every call throws.
    ''' </summary>
    Public Overrides Function LoadLocationHistory(ByVal IdList As String, ByVal nodeTypeList As String) As GartaNiaObjectList(Of NodeBase)
        Throw New NotImplementedException()
    End Function
#End Region

#Region " LoadByIdNew "
    'Loads settings 
    Public Overrides Function LoadByUserIdNew(ByVal userId As Integer, ByVal type As GartaNia.Fundamentals.Model.Preferences.UserPreferencesEnum) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Preferences.UserPreferences)
        ' The list holds at most one preference. It stays empty when the type has no file or the
        ' file does not exist.
        Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Preferences.UserPreferences)

        Dim filename As String
        ' RecognitionProperties maps to recognitionsettings.xml, ApplicationPreferences to
        ' usersettings.xml and OfflineApplicationPreferences to offline_applicationsettings.xml.
        ' Any other type leaves filename as Nothing, which the IsNullOrEmpty test below catches.
        If (type = Fundamentals.Model.Preferences.UserPreferencesEnum.RecognitionProperties) Then
            filename = RecognitionSettingsFullFileName
        ElseIf type = Fundamentals.Model.Preferences.UserPreferencesEnum.ApplicationPreferences Then
            filename = UserSettingsFullFileName
        ElseIf type = Fundamentals.Model.Preferences.UserPreferencesEnum.OfflineApplicationPreferences Then
            filename = OfflineApplicationSettingsFullFileName
        End If

        If Not String.IsNullOrEmpty(filename) Then
            If FSF.File.FileExists(filename) Then
                Dim data As String = System.IO.File.ReadAllText(filename, System.Text.Encoding.UTF8)
                ' Parsing goes through the provider's UserPreferences entry. The concrete type of
                ' the result can vary with the XML, and the TypeOf check below depends on that.
                Dim preference As GartaNia.Fundamentals.Model.Preferences.UserPreferences = Me.Provider.UserPreferences.FromXmlString(data)
                ' Only application preferences are merged. Loading ApplicationPreferences from
                ' usersettings.xml returns those settings, with each key that also appears in the
                ' offline settings replaced by the offline value.
                If TypeOf (preference) Is GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences Then
                    Dim applicationPreference As GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences = CType(preference, GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences)
                    Me.UpdateApplicationPreferences(applicationPreference)
                End If
                result.Add(preference)
            End If
        End If
        Return result

    End Function
#End Region

    'Saves settings 

#Region "Save"
    ''' <summary>
    ''' The type tests run in order and the first match wins. The OfflineApplicationUserPreferences
    ''' class test comes last, so such an object whose Type is one of the four recognition kinds is
    ''' written to that recognition file. When no file matches, the method returns 0.
    ''' </summary>
    Public Overrides Function Save(preference As GartaNia.Fundamentals.Model.Preferences.UserPreferences) As Integer
        Dim filename As String
        If (preference.Type = Fundamentals.Model.Preferences.UserPreferencesEnum.RecognitionProperties) Then
            filename = RecognitionSettingsFullFileName
        ElseIf preference.Type = Fundamentals.Model.Preferences.UserPreferencesEnum.GenericRecognitionPreferences Then
            filename = GenericRecognitionSettingsFullFileName
        ElseIf preference.Type = Fundamentals.Model.Preferences.UserPreferencesEnum.LorsaDexRecognitionPreferences Then
            filename = LorsaDexRecognitionPreferencesFullFileName
        ElseIf preference.Type = Fundamentals.Model.Preferences.UserPreferencesEnum.BJRecognitionPreferences Then
            filename = BJRecognitionPreferencesFullFileName
        ElseIf TypeOf (preference) Is GartaNia.Fundamentals.Model.Preferences.OfflineApplicationUserPreferences Then
            filename = OfflineApplicationSettingsFullFileName
        End If

        If String.IsNullOrEmpty(filename) Then
            Return 0
        Else

            ' Creates an empty file first. If creating it fails, the exception is passed on to the
            ' caller and nothing is written.
            If Not FSF.File.FileExists(filename) Then
                Dim fileStream As FileStream = Nothing
                Try
                    fileStream = System.IO.File.Create(filename)
                Finally
                    If Not fileStream Is Nothing Then
                        fileStream.Close()
                    End If

                End Try
            End If
            ' WriteAllText replaces the whole file content with the preference's serialized XML in
            ' UTF-8.
            If (FSF.File.FileExists(filename)) Then
                System.IO.File.WriteAllText(filename, preference.ToXmlString(), System.Text.Encoding.UTF8)
            End If
        End If
    End Function
#End Region

    ''' <summary>
    ''' Expects a root element whose first child is the serialized preference element, built by
    ''' ModelUserPreferences.FromXml and cast to RecognitionPreferences. A missing file returns
    ''' Nothing. A first child that is a comment or text node, or a file holding another preference
    ''' kind, makes the DirectCast throw InvalidCastException.
    ''' </summary>
    Public Overrides Function LoadRecognitionPreferences() As Fundamentals.Model.Preferences.RecognitionPreferences
        If FSF.File.FileExists(RecognitionSettingsFullFileName) Then
            Dim data As String = System.IO.File.ReadAllText(RecognitionSettingsFullFileName, System.Text.Encoding.UTF8)
            Dim doc As New XmlDocument()
            ' With no resolver the document does not fetch external resources, such as DTDs, that
            ' the file may reference.
            doc.XmlResolver = Nothing
            doc.LoadXml(data)
            Return DirectCast(ModelUserPreferences.FromXml(OfflineProvider, DirectCast(doc.DocumentElement.FirstChild, XmlElement)), Fundamentals.Model.Preferences.RecognitionPreferences)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same layout and rules as LoadRecognitionPreferences, read from commonrecognitionsettings.xml
    ''' and cast to GenericRecognitionPreferences.
    ''' </summary>
    Public Overrides Function LoadGenericRecognitionPreferences() As Fundamentals.Model.Preferences.GenericRecognitionPreferences
        If FSF.File.FileExists(GenericRecognitionSettingsFullFileName) Then
            Dim data As String = System.IO.File.ReadAllText(GenericRecognitionSettingsFullFileName, System.Text.Encoding.UTF8)
            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            doc.LoadXml(data)
            Return DirectCast(ModelUserPreferences.FromXml(OfflineProvider, DirectCast(doc.DocumentElement.FirstChild, XmlElement)), Fundamentals.Model.Preferences.GenericRecognitionPreferences)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same file layout and rules as LoadRecognitionPreferences, read from the LorsaDex recognition
    ''' file.
    ''' </summary>
    Public Overrides Function LoadLorsaDexRecognitionPreferences() As Fundamentals.Model.Preferences.LorsaDexRecognitionPreferences
        If FSF.File.FileExists(LorsaDexRecognitionPreferencesFullFileName) Then
            Dim data As String = System.IO.File.ReadAllText(LorsaDexRecognitionPreferencesFullFileName, System.Text.Encoding.UTF8)
            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            doc.LoadXml(data)
            Return DirectCast(ModelUserPreferences.FromXml(OfflineProvider, DirectCast(doc.DocumentElement.FirstChild, XmlElement)), Fundamentals.Model.Preferences.LorsaDexRecognitionPreferences)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same layout and rules as LoadRecognitionPreferences, read from bjrecognitionsettings.xml and
    ''' cast to BJRecognitionPreferences.
    ''' </summary>
    Public Overrides Function LoadBJRecognitionPreferences() As Fundamentals.Model.Preferences.BJRecognitionPreferences
        If FSF.File.FileExists(BJRecognitionPreferencesFullFileName) Then
            Dim data As String = System.IO.File.ReadAllText(BJRecognitionPreferencesFullFileName, System.Text.Encoding.UTF8)
            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            doc.LoadXml(data)
            Return DirectCast(ModelUserPreferences.FromXml(OfflineProvider, DirectCast(doc.DocumentElement.FirstChild, XmlElement)), Fundamentals.Model.Preferences.BJRecognitionPreferences)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' This lookup and GetAllApplicationPreferences below are not supported offline, and every call
    ''' throws NotImplementedException.
    ''' </summary>
    Public Overrides Function LoadAllByUserId(userId As Integer) As GartaNiaDictionary(Of GartaNia.Fundamentals.Model.Preferences.UserPreferencesEnum, GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Preferences.UserPreferences))
        Throw New NotImplementedException("LoadAllByUserId  is not implemented in Model.Providers.Offline.UserPreferences")
    End Function


    Public Overrides Function GetAllApplicationPreferences() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Preferences.UserPreferences)
        Throw New NotImplementedException("GetAllApplicationPreferences  is not implemented in Model.Providers.Offline.UserPreferences")
    End Function

    ''' <summary>
    ''' Copies every key of the offline user settings into the given preferences, replacing existing
    ''' values and adding missing keys, and creates the dictionary when it is Nothing. For example,
    ''' settings {A=1, B=2} merged with offline {B=5, C=7} become {A=1, B=5, C=7}. A Nothing
    ''' argument or a Nothing offline result leaves everything unchanged.
    ''' </summary>
    Private Sub UpdateApplicationPreferences(ByRef applicationPreferences As GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences)
        If Not applicationPreferences Is Nothing Then
            ' The offline settings are loaded for the provider's current UserId, not for the
            ' userId that was passed to LoadByUserIdNew.
            Dim offlineApplicationPreferences As GartaNia.Fundamentals.Model.Preferences.OfflineApplicationUserPreferences = Fundamentals.Model.Preferences.OfflineApplicationUserPreferences.LoadByUserIdNew(Provider, Provider.UserId)
            If Not offlineApplicationPreferences Is Nothing Then
                If applicationPreferences.UserSettings Is Nothing Then
                    applicationPreferences.UserSettings = New GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Fundamentals.Model.Setting.SettingEnum, Fundamentals.Model.Setting.Value)
                End If
                For Each settingEnum In offlineApplicationPreferences.UserSettings.Keys
                    Dim value As Fundamentals.Model.Setting.Value = offlineApplicationPreferences.UserSettings(settingEnum)
                    If applicationPreferences.UserSettings.ContainsKey(settingEnum) Then
                        applicationPreferences.UserSettings.Item(settingEnum) = value
                    Else
                        applicationPreferences.UserSettings.Add(settingEnum, value)
                    End If

                Next
            End If
        End If
    End Sub
End Class
End Namespace
