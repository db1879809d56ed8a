' Holds the leaf settings of the tree in a single lazily created list and answers the
' ISettingsHierarhy queries directly from it. Settings arrive either one by one through
' AddSetting, which rejects duplicates with an exception, or in bulk through ReFillSettingsByList,
' which replaces the whole list and can cap its length. Sections count, prune and collect enums
' through these methods.
Namespace Model.Setting
  Public Class Group : Inherits Item : Implements ISettingsHierarhy

#Region "Constructors"

    Friend Sub New(ByVal provider As Model.Provider, ByVal label As String)
      MyBase.New(provider, label)
    End Sub

#End Region '  Constructors

#Region "Properties"

    Public Property Settings As GartaNiaObjectList(Of Setting)

#End Region '  Properties

#Region "Methods"

    Public Sub AddSetting(ByVal aSetting As Setting)
      If _Settings Is Nothing Then
        _Settings = New GartaNiaObjectList(Of Setting)
      End If

      ' The duplicate message shows the setting's cpg value as an integer.
      If _Settings.Contains(aSetting) Then Throw New Exception($"Error with adding setting {System.Convert.ToString(CInt(aSetting.cpg))}. That setting already exists in collection Settings!")

      _Settings.Add(aSetting)
    End Sub

    ''' <summary>
    ''' Always clears the current list first, then copies the items that are not Nothing and not
    ''' already present. When onlyFirstItemsCount is above 0, it stops once that many have been
    ''' added: 5 distinct items with a cap of 3 keep the first 3. A cap of 0 or below keeps all
    ''' items.
    ''' </summary>
    Public Function ReFillSettingsByList(ByVal settingsList As GartaNiaObjectList(Of Setting), onlyFirstItemsCount As Integer) As Boolean
      Dim result As Boolean = False

      Try
        If _Settings Is Nothing Then
          _Settings = New GartaNiaObjectList(Of Setting)
        End If

        _Settings.Clear()

        ' Set before copying so that a Nothing list still counts as success. The Catch resets it
        ' to False after logging, and the list may then hold only part of the items.
        result = True ' empty Settings is success

        If settingsList IsNot Nothing Then
          Dim count As Integer = 0
          For Each settingItem As Setting In settingsList
            If settingItem IsNot Nothing AndAlso Not _Settings.Contains(settingItem) Then
              _Settings.Add(settingItem)

              count += 1
              If onlyFirstItemsCount > 0 AndAlso count >= onlyFirstItemsCount Then
                Exit For
              End If
            End If
          Next
        End If
      Catch ex As Exception
        Dim exDebug As New Exception("XJQ Say: there is debug exception in method ReFillSettingsByList", ex)

        Log.LogException.ThrowDebugExceptionFromClient(Provider, exDebug, True)
        result = False
      End Try

      Return result
    End Function

    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Each Setting counts as exactly one, so the count is the list length.
    ''' </summary>
    Public Function CountOfSettings() As Integer Implements ISettingsHierarhy.CountOfSettings
      Dim result As Integer

      If Settings Is Nothing Then
        result = 0
      Else
        result = Settings.Count
      End If

      Return result
    End Function

    Public Function CountOfSettingsByActionOfSetting(license As License.License,
                                                     actionOfSetting As License.SettingLicenseDependence.ActionOfSetting) As Integer Implements ISettingsHierarhy.CountOfSettingsByActionOfSetting
      Dim result As Integer = 0

      If Settings IsNot Nothing Then
        For Each aSetting As Setting In Settings
          result += aSetting.CountOfSettingsByActionOfSetting(license, actionOfSetting)
        Next
      End If

      Return result
    End Function

    Public Sub RemoveEmptySubitems() Implements ISettingsHierarhy.RemoveEmptySubitems
      ' do nothing
    End Sub

    Public Function GetListChildSettingEnums() As List(Of SettingEnum) Implements ISettingsHierarhy.GetListChildSettingEnums
      Dim result As New List(Of SettingEnum)

      If Settings IsNot Nothing Then
        For Each aSetting As Setting In Settings
          ' Drops duplicates by cpg and keeps the order in which values are first seen.
          If Not result.Contains(aSetting.cpg) Then result.Add(aSetting.cpg)
        Next
      End If

      Return result
    End Function

#End Region '  Methods

  End Class
End Namespace
