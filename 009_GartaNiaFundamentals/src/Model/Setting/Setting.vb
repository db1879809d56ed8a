' Is the leaf of the settings tree: each instance stands for one setting enum, exposed as cpg, and
' counts as one setting in every hierarchy query. Its Value property resolves the setting's
' current value from a shared cache, then the provider, then a default, in that order. The shared
' helpers reach provider.Setting to load, clear and save values and to check a user's language.
Namespace Model.Setting
  Public Class Setting : Inherits Item : Implements ISettingsHierarhy

    Private _Setting As SettingEnum

#Region "Constructors"

    Friend Sub New(ByVal provider As Model.Provider, ByVal setting As SettingEnum, ByVal label As String)
      MyBase.New(provider, label)

      _Setting = setting
    End Sub

#End Region '  Constructors

#Region "Properties"

    ''' <summary>
    ''' Changing cpg also changes which value Value returns and which enum the hierarchy methods
    ''' report.
    ''' </summary>
    Public Property cpg As SettingEnum
      Get
        Return _Setting
      End Get
      Set(value As SettingEnum)
        _Setting = value
      End Set
    End Property

    Public ReadOnly Property Value As Value
      Get
        Dim resultValue As Value = Nothing

        ' Looks in the shared cache first. On a miss, it loads through the provider unless the
        ' setting is obsolete and caches what it finds. A default from GetDefaultValue is returned
        ' but never cached, so later reads check the cache and load again.
        If Value.AllValueStringsNew.ContainsKey(_Setting) Then
          resultValue = Value.AllValueStringsNew(_Setting)
        End If

        If resultValue Is Nothing Then
          If Not Values.IsSettingObsolete(_Setting) Then
            resultValue = LoadBySettingId(Provider, _Setting)
          End If

          If resultValue IsNot Nothing Then
            Value.AddValueStringNew(_Setting, resultValue)
          End If
        End If

        If resultValue Is Nothing Then
          resultValue = Value.GetDefaultValue(Provider, _Setting, True)
        End If

        Return resultValue
      End Get
    End Property

#End Region '  Properties

#Region "Methods"

    Public Overrides Sub Reload()

    End Sub

    Public Shared Function LoadBySettingId(ByVal provider As Model.Provider, ByVal settingId As SettingEnum) As Value
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return provider.Setting.LoadById(settingId)
    End Function

    Public Function CountOfSettings() As Integer Implements ISettingsHierarhy.CountOfSettings
      Return 1
    End Function

    Public Function CountOfSettingsByActionOfSetting(license As License.License,
                                                     actionOfSetting As License.SettingLicenseDependence.ActionOfSetting) As Integer Implements ISettingsHierarhy.CountOfSettingsByActionOfSetting
      Dim result As Integer

      Dim allowedAction As License.SettingLicenseDependence.ActionOfSetting = Values.GetAllowedAction(license, Me.cpg)

      ' Every requested flag must be allowed. With actionOfSetting 3 and allowed 1, 3 And 1 is 1,
      ' not 3, so the result is 0; with allowed 7 the result is 1. An actionOfSetting of 0 always
      ' yields 1.
      If (actionOfSetting And allowedAction) = actionOfSetting Then
        result = 1
      Else
        result = 0
      End If

      Return result
    End Function

    Public Sub RemoveEmptySubitems() Implements ISettingsHierarhy.RemoveEmptySubitems
      ' do nothing
    End Sub

    Public Function GetListChildSettingEnums() As List(Of SettingEnum) Implements ISettingsHierarhy.GetListChildSettingEnums
      Return New List(Of SettingEnum) From {Me.cpg}
    End Function

    Public Shared Sub ClearSetting(ByVal provider As Model.Provider)
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      provider.Setting.ClearSetting()
    End Sub

    Public Shared Function CheckUserLanguage(ByVal provider As Model.Provider, userId As Integer) As String
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return provider.Setting.CheckUserLanguage(userId)
    End Function

    Public Shared Sub SaveAdminSettingValue(ByVal provider As Model.Provider, settingId As SettingEnum, newValue As String)
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      ' A Nothing value is stored as an empty string. When no stored value exists, the default
      ' value is updated at admin level and saved instead.
      If newValue Is Nothing Then
        newValue = String.Empty
      End If

      Dim aValue As Value = LoadBySettingId(provider, settingId)

      If aValue Is Nothing Then
        aValue = Value.GetDefaultValue(provider, settingId, True)
      End If

      If aValue IsNot Nothing Then
        aValue.SetValueString(TypeSetting.AdminSetting) = newValue
        aValue.Save()
      End If
    End Sub

    Public Function DebugGetValue(ByRef settingInfo As String) As Value

    End Function

#End Region '  Methods

  End Class
End Namespace
