' Decides which offline actions an item state allows and reduces a list of items to one shared
' offline state. Each typed GetResultState overload converts its list with ToOfflineObjectList and
' passes it to the IObjectWithOffline overload. That overload yields Undefined for an empty list,
' an attachment document when lockAttach is set, a linked document unless ignored, or items whose
' states differ.
Imports GartaNia.Fundamentals.Enums

Public Class Offline

  ''' <summary>
  ''' Marking is allowed only from NotSupported or Offline; every other state, Undefined included,
  ''' gives False.
  ''' </summary>
  Public Shared Function CanMarkOffline(offlineState As OfflineState) As Boolean
    Dim result As Boolean = False
    Select Case offlineState
      Case Fundamentals.Enums.OfflineState.NotSupported, Fundamentals.Enums.OfflineState.Offline
        result = True
    End Select

    Return result
  End Function

  ''' <summary>
  ''' Unmarking is allowed only from the three offline upload states.
  ''' </summary>
  Public Shared Function CanUnmarkOffline(offlineState As OfflineState) As Boolean
    Dim result As Boolean = False

    Select Case offlineState
      Case Fundamentals.Enums.OfflineState.OfflineUnuploadedSynced
        result = True
      Case Fundamentals.Enums.OfflineState.OfflineUnuploadedUnsynced
        result = True
      Case Fundamentals.Enums.OfflineState.OfflineUploaded
        result = True
    End Select

    Return result
  End Function

  ''' <summary>
  ''' A Nothing or empty list yields Undefined. Otherwise the converted list is evaluated with
  ''' the given attachment locking and linked document options.
  ''' </summary>
  Public Shared Function GetResultState(items As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem), Optional lockAttach As Boolean = True, Optional ignoreLinkedDocuments As Boolean = False) As OfflineState
    If items Is Nothing OrElse items.Count = 0 Then Return Fundamentals.Enums.OfflineState.Undefined

    Return GetResultState(items.ToOfflineObjectList, lockAttach, ignoreLinkedDocuments)
  End Function
  ''' <summary>
  ''' Folder, file and document lists always use lockAttach True and ignoreLinkedDocuments False.
  ''' </summary>
  Public Shared Function GetResultState(items As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.FileFolder)) As OfflineState
    If items Is Nothing OrElse items.Count = 0 Then Return Fundamentals.Enums.OfflineState.Undefined

    Return GetResultState(items.ToOfflineObjectList, True, False)
  End Function
  Public Shared Function GetResultState(items As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.File)) As OfflineState
    If items Is Nothing OrElse items.Count = 0 Then Return Fundamentals.Enums.OfflineState.Undefined
    Return GetResultState(items.ToOfflineObjectList, True, False)
  End Function
  Public Shared Function GetResultState(items As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Document)) As OfflineState
    If items Is Nothing OrElse items.Count = 0 Then Return Fundamentals.Enums.OfflineState.Undefined
    Return GetResultState(items.ToOfflineObjectList, True, False)
  End Function
  Public Shared Function GetResultState(items As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Interfaces.IObjectWithOffline), Optional lockAttach As Boolean = True, Optional ignoreLinkedDocuments As Boolean = False) As OfflineState
    If items Is Nothing OrElse items.Count = 0 Then Return Fundamentals.Enums.OfflineState.Undefined


    Dim first As Boolean = True
    Dim result As OfflineState
    For Each item In items

      ' A document whose parent is a document is an attachment, and one such item makes the whole
      ' result Undefined.
      If lockAttach AndAlso TypeOf item Is Fundamentals.Model.Document AndAlso DirectCast(item, Fundamentals.Model.Document).ParentType = Fundamentals.Enums.NodeType.Document Then
        'if mode offline -> attach files cannot be set offline
        Return Fundamentals.Enums.OfflineState.Undefined
      End If

      ' Linked documents likewise make the whole result Undefined unless ignoreLinkedDocuments is
      ' set.
      If Not ignoreLinkedDocuments AndAlso TypeOf item Is Fundamentals.Model.Document AndAlso CType(item, Fundamentals.Model.Document).IsLinkedDocument Then
        Return Fundamentals.Enums.OfflineState.Undefined
      End If

      Dim tmpEnum As Fundamentals.Enums.OfflineState = item.OfflineState
      'do not signal not syncables (online docs inside  an offline folders)
      If item.OfflineState = Fundamentals.Enums.OfflineState.OfflineUnuploadedSynced Then
        ' Example: items in OfflineUnuploadedSynced and OfflineUploaded both compare as
        ' OfflineUploaded, so the result is OfflineUploaded.
        tmpEnum = Fundamentals.Enums.OfflineState.OfflineUploaded
      End If

      If first Then
        first = False
        result = tmpEnum
      Else
        ' The first item sets the baseline, and the first differing state returns Undefined, for
        ' example Offline followed by OfflineUploaded.
        If result <> tmpEnum Then
          Return Fundamentals.Enums.OfflineState.Undefined
        End If
      End If
    Next

    ' Reached only when every item shares one state after the synced-to-uploaded mapping.
    Return result
  End Function




End Class
