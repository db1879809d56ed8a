' Builds the top level of a settings tree. A folder holds child folders and sections, sections
' hold groups, and groups hold the leaf settings, all linked through the shared ISettingsHierarhy
' members. Counting, pruning and enum collection here call the same member on each child folder
' and section, so one call on a root covers the whole subtree. Both child lists stay Nothing until
' the first successful AddFolder or AddSection, and every method treats Nothing as an empty list.
' Search-result sections are the one kind of child kept even when they hold no settings.
Imports GartaNia.Fundamentals.Model.License

Namespace Model.Setting
  Public Class Folder : Inherits Item : Implements ISettingsHierarhy

    ''' <summary>
    ''' Fixed at construction and exposed read-only through EnumOfFolder; nothing in this class
    ''' changes it.
    ''' </summary>
    Private _EnumOfFolder As FolderEnum

#Region "Constructors"

    Friend Sub New(ByVal provider As Model.Provider, ByVal folderEnum As FolderEnum, ByVal label As String)
      MyBase.New(provider, label)

      _EnumOfFolder = folderEnum
    End Sub

#End Region '  Constructors

#Region "Properties"

    Public Property Folders As GartaNiaObjectList(Of Folder)
    Public Property Sections As GartaNiaObjectList(Of Section)

    Public ReadOnly Property EnumOfFolder As FolderEnum
      Get
        Return _EnumOfFolder
      End Get
    End Property

#End Region '  Properties

#Region "Methods"

    ''' <summary>
    ''' Returns False without adding when the folder is Nothing or its recursive CountOfSettings is
    ''' 0, so empty subtrees never enter Folders, and returns True after adding. A folder already in
    ''' the list raises an exception instead of returning False.
    ''' </summary>
    Public Function AddFolder(ByVal aFolder As Folder) As Boolean
      Dim result As Boolean

      If aFolder Is Nothing OrElse aFolder.CountOfSettings = 0 Then
        result = False
      Else
        If _Folders Is Nothing Then
          _Folders = New GartaNiaObjectList(Of Folder)
        End If

        If _Folders.Contains(aFolder) Then Throw New Exception("Error with adding folder . That folder already exists in collection Folders!")

        _Folders.Add(aFolder)
        result = True
      End If

      Return result
    End Function '  AddFolder

    Public Function AddSection(ByVal aSection As Section) As Boolean
      Dim result As Boolean

      ' Follows the same rule as AddFolder, except that a section whose EnumOfSection is
      ' GeneralFolder_SearchResult is accepted even with zero settings.
      If aSection Is Nothing OrElse (aSection.CountOfSettings = 0 AndAlso aSection.EnumOfSection <> SectionEnum.GeneralFolder_SearchResult) Then
        result = False
      Else
        If _Sections Is Nothing Then
          _Sections = New GartaNiaObjectList(Of Section)
        End If

        If _Sections.Contains(aSection) Then Throw New Exception("Error with adding section . That section already exists in collection Sections!")

        _Sections.Add(aSection)
        result = True
      End If

      Return result
    End Function '  AddSection

    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Sums the recursive counts of child folders and sections. Because a Setting counts as 1, the
    ''' total is the number of settings below this folder. Example: a subfolder holding 3 settings
    ''' plus a section with groups of 2 and 1 gives 6.
    ''' </summary>
    Public Function CountOfSettings() As Integer Implements ISettingsHierarhy.CountOfSettings
      Dim result As Integer

      If Folders IsNot Nothing Then
        For Each aFolder As Folder In Folders
          result += aFolder.CountOfSettings
        Next
      End If

      If Sections IsNot Nothing Then
        For Each aSection As Section In Sections
          result += aSection.CountOfSettings
        Next
      End If

      Return result
    End Function

    Public Function CountOfSettingsByActionOfSetting(license As License.License,
                                                     actionOfSetting As License.SettingLicenseDependence.ActionOfSetting) As Integer Implements ISettingsHierarhy.CountOfSettingsByActionOfSetting
      Dim result As Integer

      If Folders IsNot Nothing Then
        For Each aFolder As Folder In Folders
          result += aFolder.CountOfSettingsByActionOfSetting(license, actionOfSetting)
        Next
      End If

      If Sections IsNot Nothing Then
        For Each aSection As Section In Sections
          result += aSection.CountOfSettingsByActionOfSetting(license, actionOfSetting)
        Next
      End If

      Return result
    End Function

    Public Sub RemoveEmptySubitems() Implements ISettingsHierarhy.RemoveEmptySubitems
      If Folders IsNot Nothing AndAlso Folders.Count > 0 Then
        ' Walks backwards so that RemoveAt does not shift the indices still to be visited. Only
        ' direct children are removed, each judged by its recursive count.
        For index As Integer = Folders.Count - 1 To 0 Step -1
          Dim resultItem As Folder = Folders.Item(index)

          If resultItem Is Nothing OrElse resultItem.CountOfSettings = 0 Then
            Folders.RemoveAt(index)
          End If
        Next
      End If

      If Sections IsNot Nothing AndAlso Sections.Count > 0 Then
        For index As Integer = Sections.Count - 1 To 0 Step -1
          Dim resultItem As Section = Sections.Item(index)

          If resultItem Is Nothing OrElse (resultItem.CountOfSettings = 0 AndAlso resultItem.EnumOfSection <> SectionEnum.GeneralFolder_SearchResult) Then
            Sections.RemoveAt(index)
          End If
        Next
      End If
    End Sub

    Public Function GetListChildSettingEnums() As List(Of SettingEnum) Implements ISettingsHierarhy.GetListChildSettingEnums
      Dim result As New List(Of SettingEnum)

      If Folders IsNot Nothing Then
        For Each aFolder As Folder In Folders
          ' Merges the child lists in first-seen order and skips duplicates, so an enum found
          ' under two children appears once.
          Dim resultChild As List(Of SettingEnum) = aFolder.GetListChildSettingEnums
          If resultChild IsNot Nothing AndAlso resultChild.Count > 0 Then
            For Each item As SettingEnum In resultChild
              If Not result.Contains(item) Then result.Add(item)
            Next
          End If
        Next
      End If

      If Sections IsNot Nothing Then
        For Each aSection As Section In Sections
          Dim resultChild As List(Of SettingEnum) = aSection.GetListChildSettingEnums
          If resultChild IsNot Nothing AndAlso resultChild.Count > 0 Then
            For Each item As SettingEnum In resultChild
              If Not result.Contains(item) Then result.Add(item)
            Next
          End If
        Next
      End If

      Return result
    End Function

#End Region '  Methods

  End Class
End Namespace
