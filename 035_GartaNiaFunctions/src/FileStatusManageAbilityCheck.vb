' Decides whether items may be placed under a destination node by checking lock state. The
' single-node overload wraps its node in a one-item list and defers to the list overload.
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model


Public Class FileStatusManageAbilityCheck


#Region "Public methods"

  Public Shared Function CanManageDestination(ByVal destination As NodeBase, ByVal moved As NodeBase, ByVal provider As Provider) As Boolean
    Return CanManageDestination(destination, New GartaNiaObjectList(Of NodeBase)({moved}), provider)
  End Function

  Public Shared Function CanManageDestination(ByVal destination As NodeBase, ByVal moved As GartaNiaObjectList(Of NodeBase), ByVal provider As Provider) As Boolean

    ' A missing destination, or a missing or empty list, is refused outright.
    If destination Is Nothing OrElse moved Is Nothing OrElse moved.Count = 0 Then
      Return False
    End If


    Dim destinationIsLocked As Boolean
    Dim destinationParentIsLocked As Boolean

    ' For a shortcut, both flags are filled by reference from GetLockedState for the node's Parent
    ' and ParentNodeType rather than from its own properties.
    If Not destination.IsShortcut Then
      destinationIsLocked = destination.Locked
      destinationParentIsLocked = destination.ParentFileIsLocked
    Else
      GartaNiaObject.GetLockedState(provider, destination.Parent, destination.ParentNodeType, destinationIsLocked, destinationParentIsLocked)
    End If

    ' The result is True only when neither the destination nor its parent file is locked.
    Return Not destinationIsLocked AndAlso Not destinationParentIsLocked


  End Function

#End Region

End Class
