' Wraps one Languages enum value as a model object and maps it to display text. The shared
' DisplayName gives an '@'-prefixed label key, which LabeledDisplayName resolves through
' Label.GetLabel, while DisplayNameEn gives a fixed English name. LoadAll builds a list of
' Language objects either from the current license or from
' LanguagesExtension.SupportedActiveLanguages. LanguagesCasheDict keeps a process-wide dictionary
' built once from the license-based LoadAll and returns that same dictionary on every later call.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Localization
  Partial Public Class Language
    Inherits GartaNiaObject

#Region "Private variables"
    ''' <summary>
    ''' The wrapped value, fixed at construction and exposed through cpb.
    ''' </summary>
    Private _Language As Languages
#End Region

#Region "Methods"
    Friend Sub New(provider As Provider, language As Languages)
      MyBase.New(provider)

      _Language = language
    End Sub
#End Region

#Region "Methods"
    Public Overrides Sub Reload()
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property cpb() As Languages
      Get
        Return _Language
      End Get
    End Property

    Public ReadOnly Property DisplayName() As String
      Get
        DisplayName = Model.Localization.Language.DisplayName(_Language)
      End Get
    End Property

    Public ReadOnly Property LabeledDisplayName() As String
      Get
        LabeledDisplayName = GartaNia.Fundamentals.Label.GetLabel(DisplayName)
      End Get
    End Property
#End Region

#Region "LoadAll"
    ''' <summary>
    ''' Never returns Nothing. A missing license, a license flagged with ErrorLanguages, or an empty
    ''' supported set all give an empty list.
    ''' </summary>
    Public Shared Function LoadAll(provider As Provider, Optional byLicense As Boolean = True) As GartaNiaObjectList(Of Language)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim languageList As New GartaNiaObjectList(Of Language)

      If byLicense Then
        Dim LicenseKeyType As License.License.TypeCorrectLicenseKey = License.License.TypeCorrectLicenseKey.Unknown
        Dim LicenseKeyFile As String = String.Empty
        Dim currentLicense As License.License = GartaNia.Fundamentals.Model.License.License.GetLicense(provider, LicenseKeyType, LicenseKeyFile)

        ' The bit test is true whenever LicenseKeyType has the ErrorLanguages flag, whatever other
        ' flags are set alongside it.
        If currentLicense Is Nothing OrElse (LicenseKeyType And License.License.TypeCorrectLicenseKey.ErrorLanguages) = License.License.TypeCorrectLicenseKey.ErrorLanguages Then
          Return languageList
        End If

        For Each languageItem As Languages In currentLicense.GetListOfEnumsLanguage()
          Dim languageObject As New Language(provider, languageItem)
          If languageObject IsNot Nothing Then
            languageList.Add(languageObject)
          End If
        Next
      Else
        ' Without the license check, every language in SupportedActiveLanguages is offered.
        Dim supportedLanguages As ObjectModel.ReadOnlyCollection(Of Languages) = LanguagesExtension.SupportedActiveLanguages
        If supportedLanguages IsNot Nothing AndAlso supportedLanguages.Count > 0 Then
          For Each languageItem As Languages In supportedLanguages
            Dim languageObject As New Language(provider, languageItem)
            If languageObject IsNot Nothing Then
              languageList.Add(languageObject)
            End If
          Next
        End If
      End If

      Return languageList
    End Function
#End Region

#Region "Constructor"
    Public Shared Function Create(provider As Provider, language As Languages) As Language
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return New Language(provider, language)
    End Function
#End Region

#Region "Properties"
    Public Shared ReadOnly Property DisplayName(language As Languages) As String
      Get
        Select Case language
          Case Languages.Danish
            DisplayName = "@Language_Danish"
          Case Languages.English
            DisplayName = "@Language_English"
          Case Languages.EnglishUS
            DisplayName = "@Language_EnglishUS"
          Case Languages.Swedish
            DisplayName = "@Language_Swedish"
          Case Languages.Norwegian
            DisplayName = "@Language_Norwegian"
          Case Languages.Finnish
            DisplayName = "@Language_Finnish"
          Case Languages.Polish
            DisplayName = "@Language_Polish"
          Case Languages.Czech
            DisplayName = "@Language_Czech"
          Case Languages.German
            DisplayName = "@Language_German"
          Case Languages.French
            DisplayName = "@Language_French"
          Case Languages.Hungarian
            DisplayName = "@Language_Hungarian"
          Case Languages.Slovakian
            DisplayName = "@Language_Slovakian"
          Case Languages.Dutch
            DisplayName = "@Language_Dutch"
          Case Languages.Russian
            DisplayName = "@Language_Russian"
          Case Languages.Faroese
            DisplayName = "@Language_Faroese"
          Case Languages.Latvia
            DisplayName = "@Language_Latvia"
          Case Languages.Slovenian
            DisplayName = "@Language_Slovenian"
          Case Languages.Estonian
            DisplayName = "@Language_Estonian"
          Case Languages.Lithuanian
            DisplayName = "@Language_Lithuanian"
          Case Languages.Ukrainian
            DisplayName = "@Language_Ukrainian"
          Case Else
            DisplayName = "@General_Language" & language.ToString
        End Select
      End Get
    End Property

    Public Shared ReadOnly Property DisplayNameEn(language As Languages) As String
      Get
        Select Case language
          Case Languages.Danish
            DisplayNameEn = "Danish"
          Case Languages.English
            DisplayNameEn = "English"
          Case Languages.EnglishUS
            DisplayNameEn = "EnglishUS"
          Case Languages.Swedish
            DisplayNameEn = "Swedish"
          Case Languages.Norwegian
            DisplayNameEn = "Norwegian"
          Case Languages.Finnish
            DisplayNameEn = "Finnish"
          Case Languages.Polish
            DisplayNameEn = "Polish"
          Case Languages.Czech
            DisplayNameEn = "Czech"
          Case Languages.German
            DisplayNameEn = "German"
          Case Languages.French
            DisplayNameEn = "French"
          Case Languages.Hungarian
            DisplayNameEn = "Hungarian"
          Case Languages.Slovakian
            DisplayNameEn = "Slovakian"
          Case Languages.Dutch
            DisplayNameEn = "Dutch"
          Case Languages.Russian
            DisplayNameEn = "Russian"
          Case Languages.Faroese
            DisplayNameEn = "Faroese"
          Case Languages.Latvia
            DisplayNameEn = "Latvia"
          Case Languages.Slovenian
            DisplayNameEn = "Slovenian"
          Case Languages.Estonian
            DisplayNameEn = "Estonian"
          Case Languages.Lithuanian
            DisplayNameEn = "Lithuanian"
          Case Languages.Ukrainian
            DisplayNameEn = "Ukrainian"
          Case Else
            DisplayNameEn = "@General_Language" & language.ToString
        End Select
      End Get
    End Property

    ''' <summary>
    ''' Built on first access with LoadAll(provider) and the default byLicense True. After that,
    ''' provider is only checked for Nothing and the cached dictionary is returned as is. If the
    ''' license yielded no languages at that moment, the cache stays empty for the life of the
    ''' process.
    ''' </summary>
    Public Shared ReadOnly Property LanguagesCasheDict(provider As Provider) As GartaNiaDictionary(Of Languages, Language)
      Get

        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If

        If _LanguagesCasheDict Is Nothing Then
          _LanguagesCasheDict = New GartaNiaDictionary(Of Languages, Language)

          Dim languageList As GartaNiaObjectList(Of Language) = LoadAll(provider)
          If languageList IsNot Nothing Then
            For Each languageItem As Language In languageList
              _LanguagesCasheDict.Add(languageItem.cpb, languageItem)
            Next
          End If
        End If

        Return _LanguagesCasheDict
      End Get
    End Property
    Private Shared _LanguagesCasheDict As GartaNiaDictionary(Of Languages, Language)
#End Region

#Region "ToString"
    ''' <summary>
    ''' Returns the text resolved by Label.GetLabel rather than the raw '@' key.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return LabeledDisplayName
    End Function
#End Region
  End Class
End Namespace
