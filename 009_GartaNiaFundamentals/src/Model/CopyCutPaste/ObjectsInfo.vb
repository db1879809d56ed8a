' ObjectsInfo pairs a node type with an item count and a copy/move flag, and GetObjectsInfoByType
' finds the entry for one type in a list.
Namespace Model.CopyCutPaste
  Public Class ObjectsInfo
    Inherits GartaNiaObject

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Property Type As Enums.NodeType = 0
    Public Property ItemsCount As Integer = 0
    Public Property IsAllowedToCopyMove As Boolean = False

    Public Overrides Sub Reload()
      'Nothing to do
    End Sub

    Public Shared Function GetObjectsInfoByType(ByRef objectsInfoList As GartaNiaObjectList(Of ObjectsInfo), ByVal type As Enums.NodeType) As ObjectsInfo
      ' Returns the first entry whose Type matches, or Nothing when none does. Later entries with
      ' the same type are ignored.
      Dim objectsList = objectsInfoList.Where(Function(ObjectsInfo) ObjectsInfo.Type = type)
      If objectsList.Count > 0 Then
        GetObjectsInfoByType = objectsList(0)
      Else
        GetObjectsInfoByType = Nothing
      End If
    End Function

  End Class
End Namespace
