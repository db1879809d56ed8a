' Declares the storage contract for user preferences: loading them per user, saving one, reading
' the recognition preference sets and application-wide preferences, and turning location history
' into nodes. The class only keeps the provider and converts XML into UserPreferences objects;
' every query belongs to a concrete provider.
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Preferences

    Public MustInherit Class UserPreferences
        Inherits ProviderBase(Of Model.Preferences.UserPreferences)

        ''' <summary>
        ''' Loads a user's preferences of the given type; LoadAllByUserId returns all types at once,
        ''' grouped in a dictionary keyed by UserPreferencesEnum.
        ''' </summary>
        Public MustOverride Function LoadByUserIdNew(userId As Integer, type As UserPreferencesEnum) As GartaNiaObjectList(Of Model.Preferences.UserPreferences)

        Public MustOverride Function Save(preference As Model.Preferences.UserPreferences) As Integer


        Public MustOverride Function LoadRecognitionPreferences() As Model.Preferences.RecognitionPreferences
        Public MustOverride Function LoadGenericRecognitionPreferences() As Model.Preferences.GenericRecognitionPreferences
        Public MustOverride Function LoadLorsaDexRecognitionPreferences() As Model.Preferences.LorsaDexRecognitionPreferences
        Public MustOverride Function LoadBJRecognitionPreferences() As Model.Preferences.BJRecognitionPreferences

        ''' <summary>
        ''' Ids and node types arrive as two strings rather than lists, and the result is a list of
        ''' NodeBase objects.
        ''' </summary>
        Public MustOverride Function LoadLocationHistory(ByVal IdList As String, ByVal nodeTypeList As String) As GartaNiaObjectList(Of Model.Nodes.NodeBase)


        Public MustOverride Function LoadAllByUserId(ByVal userId As Integer) As GartaNiaDictionary(Of UserPreferencesEnum, GartaNiaObjectList(Of Model.Preferences.UserPreferences))
        Public MustOverride Function GetAllApplicationPreferences() As GartaNiaObjectList(Of Model.Preferences.UserPreferences)


        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Preferences.UserPreferences
            Return Model.Preferences.UserPreferences.FromXml(Provider, currentElement)
        End Function

    End Class
End Namespace
