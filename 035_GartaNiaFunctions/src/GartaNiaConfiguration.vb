' Reads one settings section from an exe configuration file on disk and turns it into a dictionary
' of setting names to Boolean values. The constructor passes the file path down a chain of
' lookups: open the file, find the applicationSettings section group, find the named section, then
' parse its setting elements. Each level returns Nothing when its part is missing or empty, so
' Settings can be Nothing rather than an empty dictionary.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Configuration
Imports System.IO


Public Class GartaNiaConfiguration
	Private Const SECTION_GROUP_NAME As String = "applicationSettings"
	Private Const SECTION_NAME As String = "GartaNia.Registry.Installer.My.MySettings"
	Public Property Settings As Dictionary(Of String, Boolean)

	Public Sub New(configFileName As String)
		Settings = GetConfigSettings(configFileName)
	End Sub

	Private Function GetConfigSettings(configFileName As String) As Dictionary(Of String, Boolean)
		' A null or empty path, or one naming no existing file, gives Nothing without opening any
		' configuration.
		If String.IsNullOrEmpty(configFileName) OrElse IO.File.Exists(configFileName) = False Then Return Nothing

		Dim configFileMap As New ExeConfigurationFileMap() With {.ExeConfigFilename = configFileName}
		Dim configuration As Configuration = ConfigurationManager.OpenMappedExeConfiguration(configFileMap, ConfigurationUserLevel.None)

		Return GetConfigSettings(configuration)
	End Function

	''' <summary>
	''' Public so a caller can pass a Configuration that is already open; only the group whose key
	''' equals SECTION_GROUP_NAME is read.
	''' </summary>
	Public Function GetConfigSettings(configuration As Configuration) As Dictionary(Of String, Boolean)
		Dim sectionGroups As ConfigurationSectionGroupCollection = configuration.SectionGroups
		If sectionGroups Is Nothing OrElse sectionGroups.Count = 0 Then Return Nothing

		For Each key As String In sectionGroups.Keys
			Dim sectionGroup As ConfigurationSectionGroup = sectionGroups(key)
			If key = SECTION_GROUP_NAME Then
				Return GetSectionGroupSettings(sectionGroup)
			End If
		Next

		Return Nothing
	End Function

	Private Shared Function GetSectionGroupSettings(sectionGroup As ConfigurationSectionGroup) As Dictionary(Of String, Boolean)
		Dim sections As ConfigurationSectionCollection = sectionGroup.Sections
		If sections Is Nothing OrElse sections.Count = 0 Then Return Nothing

		For Each key As String In sections.Keys
			If key = SECTION_NAME Then
				Dim section As ClientSettingsSection = TryCast(sections(key), ClientSettingsSection)
				' A matching section that is not a ClientSettingsSection, or has no settings,
				' gives Nothing right away.
				If section Is Nothing OrElse section.Settings.Count = 0 Then
					Return Nothing
				Else
					Return GetSectionSettigns(section)
				End If
			End If
		Next

		Return Nothing
	End Function

	Private Shared Function GetSectionSettigns(section As ClientSettingsSection) As Dictionary(Of String, Boolean)
		If section Is Nothing OrElse section.Settings.Count = 0 Then Return Nothing

		Dim result As New Dictionary(Of String, Boolean)
		For Each configElement As SettingElement In section.Settings
			Dim name As String = configElement.Name
			If Not String.IsNullOrEmpty(name) AndAlso result.ContainsKey(name) = False Then	' Account for the possibility of multiple settings with the same name
				Dim value As Boolean
				' Values that Boolean.TryParse rejects, such as "1" or "yes", are skipped without
				' error; "True" and "false" are accepted.
				If Boolean.TryParse(configElement.Value.ValueXml.InnerText, value) Then result.Add(name, value)
			End If
		Next
		' This can be an empty dictionary if no value parsed, unlike the Nothing returned at
		' earlier levels.
		Return result
	End Function
End Class
