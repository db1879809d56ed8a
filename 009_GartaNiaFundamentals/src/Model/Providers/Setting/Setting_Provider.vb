' Abstract providers for settings: Value handles individual setting values keyed by SettingEnum,
' and SettingLog reads log entries for settings. Both forward XML conversion to their model's
' FromXml with Provider and leave storage to derived classes.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.Providers.Setting

#Region "Value"

   Partial Public MustInherit Class Value
      Inherits ProviderBase(Of Model.Setting.Value)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Setting.Value
         Return Model.Setting.Value.FromXml(Provider, currentElement)
      End Function

      '============================
      '  Object
      '============================
      Public MustOverride Function GetValueStringsNew() As GartaNiaObjectList(Of Model.Setting.Value)

      ''' <summary>
      ''' LoadById and DeleteById take the SettingEnum value rather than an Integer, while Save
      ''' returns an Integer.
      ''' </summary>
      Public MustOverride Function LoadById(ByVal settingId As Model.Setting.SettingEnum) As Model.Setting.Value

      Public MustOverride Sub DeleteById(ByVal settingId As Model.Setting.SettingEnum)

      Public MustOverride Function Save(ByVal value As Model.Setting.Value) As Integer

      Public MustOverride Sub ClearSetting()

      ''' <summary>
      ''' Returns a String for a user id, unlike the other members, which return Value objects or
      ''' nothing.
      ''' </summary>
      Public MustOverride Function CheckUserLanguage(ByVal userId As Integer) As String

   End Class

#End Region

#Region "SettingLog"

   ''' <summary>
   ''' Log provider with two list loaders: one keyed by a SettingEnum and one by an id list passed
   ''' as a single string.
   ''' </summary>
   Public MustInherit Class SettingLog
      Inherits ProviderBase(Of Model.Setting.SettingLog)

      ''' <summary>
      ''' initializes a new instance of the SettingLogProviderBase-class
      ''' </summary>
      ''' <param name="provider">Provider</param>
      ''' <remarks></remarks>
      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Setting.SettingLog
         Return Model.Setting.SettingLog.FromXml(Provider, currentElement)
      End Function

      ''' <summary>
      ''' loads settinglog by id
      ''' </summary>
      ''' <param name="settingId">settingid</param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public MustOverride Function LoadBySettingId(ByVal settingId As Model.Setting.SettingEnum) As GartaNiaObjectList(Of Model.Setting.SettingLog)


      ''' <summary>
      ''' load setting logs ffrom a comma-separated idlist
      ''' </summary>
      ''' <param name="idList">comma-separated list of ids</param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public MustOverride Function LoadListFromIdList(ByVal idList As String) As GartaNiaObjectList(Of Model.Setting.SettingLog)

   End Class

#End Region

End Namespace
