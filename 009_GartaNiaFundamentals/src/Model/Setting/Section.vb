' Sits between folders and groups in the settings tree. It owns a lazily created list of groups
' and answers counts, pruning and enum collection by summing or merging what each group reports.
' Search-result sections are special: AddGroup accepts empty groups into them, matching the way
' folders keep empty search-result sections. OnlyFirstItemsCount and SearchText are stored here
' for callers, and no method in this class reads them. The shared GetSettingBySettingEnum searches
' the groups of any section for one setting.
Namespace Model.Setting
  Public Class Section : Inherits Item : Implements ISettingsHierarhy

    Private _EnumOfSection As SectionEnum

#Region "Constructors"

    Friend Sub New(ByVal provider As Model.Provider, ByVal sectionEnum As SectionEnum, ByVal label As String)
      MyBase.New(provider, label)

      _EnumOfSection = sectionEnum
    End Sub

#End Region '  Constructors

#Region "Properties"

    Public Property Groups As GartaNiaObjectList(Of Group)

    Public ReadOnly Property EnumOfSection As SectionEnum
      Get
        Return _EnumOfSection
      End Get
    End Property

    Public Property OnlyFirstItemsCount As Integer = 0 ' 0 - show all items (without any limits) , >0 show only first items with defined count (with limits)
    Public Property SearchText As String = String.Empty

#End Region '  Properties

#Region "Methods"

    Public Function AddGroup(ByVal aGroup As Group) As Boolean
      Dim result As Boolean

      ' The search-result exception depends on this section's own EnumOfSection, not on the
      ' group's; any other section refuses a group with no settings. The method returns True only
      ' after adding, and a group already present throws.
      If aGroup Is Nothing OrElse (aGroup.CountOfSettings = 0 AndAlso EnumOfSection <> SectionEnum.GeneralFolder_SearchResult) Then
        result = False
      Else
        If _Groups Is Nothing Then
          _Groups = New GartaNiaObjectList(Of Group)
        End If

        If _Groups.Contains(aGroup) Then Throw New Exception("Error with adding Group . That group already exists in collection Groups!")

        _Groups.Add(aGroup)
        result = True
      End If

      Return result
    End Function

    ''' <summary>
    ''' Example: groups with 2, 0 and 3 settings give 5.
    ''' </summary>
    Public Function CountOfSettings() As Integer Implements ISettingsHierarhy.CountOfSettings
      Dim result As Integer

      If Groups Is Nothing Then
        result = 0
      Else
        Dim count As Integer = 0

        For Each aGroup As Group In Groups
          count += aGroup.CountOfSettings
        Next

        result = count
      End If

      Return result
    End Function

    Public Function CountOfSettingsByActionOfSetting(license As License.License,
                                                     actionOfSetting As License.SettingLicenseDependence.ActionOfSetting) As Integer Implements ISettingsHierarhy.CountOfSettingsByActionOfSetting
      Dim result As Integer

      If Groups Is Nothing Then
        result = 0
      Else
        Dim count As Integer = 0

        For Each aGroup As Group In Groups
          count += aGroup.CountOfSettingsByActionOfSetting(license, actionOfSetting)
        Next

        result = count
      End If

      Return result
    End Function

    Public Sub RemoveEmptySubitems() Implements ISettingsHierarhy.RemoveEmptySubitems
      ' There is no search-result exception here: an empty group is removed whatever this
      ' section's kind. The loop walks backwards so that RemoveAt keeps the remaining indices
      ' valid.
      If Groups Is Nothing OrElse Groups.Count = 0 Then Exit Sub

      For index As Integer = Groups.Count - 1 To 0 Step -1
        Dim resultItem As Group = Groups.Item(index)

        If resultItem Is Nothing OrElse resultItem.CountOfSettings = 0 Then
          Groups.RemoveAt(index)
        End If
      Next
    End Sub

    Public Function GetListChildSettingEnums() As List(Of SettingEnum) Implements ISettingsHierarhy.GetListChildSettingEnums
      Dim result As New List(Of SettingEnum)

      If Groups IsNot Nothing Then
        For Each aGroup In Groups
          Dim resultChild As List(Of SettingEnum) = aGroup.GetListChildSettingEnums
          If resultChild IsNot Nothing AndAlso resultChild.Count > 0 Then
            For Each item As SettingEnum In resultChild
              If Not result.Contains(item) Then result.Add(item)
            Next
          End If
        Next
      End If

      Return result
    End Function

    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Returns the first setting whose cpg equals the given enum, scanning groups and then their
    ''' settings in list order. It returns Nothing when the section is Nothing, has no groups, or
    ''' holds no matching setting.
    ''' </summary>
    Public Shared Function GetSettingBySettingEnum(ByVal section As Section, ByVal setting As SettingEnum) As Setting
      If section Is Nothing OrElse section.Groups Is Nothing OrElse section.Groups.Count = 0 Then
        Return Nothing
      End If

      For Each aGroupItem As Group In section.Groups
        If aGroupItem.Settings Is Nothing OrElse aGroupItem.Settings.Count = 0 Then
          Continue For
        End If
        For Each aSettingItem As Setting In aGroupItem.Settings
          If aSettingItem.cpg = setting Then
            Return aSettingItem
          End If
        Next
      Next

      Return Nothing
    End Function

#End Region '  Methods

  End Class
End Namespace
