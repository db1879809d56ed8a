' Identifies an edited hot key item by the triple of action, node type and record id. The three
' values are read-only and set only by the constructor. Equality, both operators and ToString all
' use all three fields. UnknownKey is a shared sentinel of (Unknown, Unknown, -1).
' GetItemForNotMultipleAction builds keys that carry only an action and use the same placeholder
' node type and id.
Imports GartaNia.Fundamentals.Enums

Namespace Model.HotKeys
Partial Public Structure HotKeyEditedItemKey : Implements ICloneable
    ''' <summary>
    ''' Sentinel value; because this is a structure, each read of UnknownKey hands out a copy.
    ''' </summary>
    Private Shared _UnknownKey As New HotKeyEditedItemKey(HotKey.HotKeyAction.Unknown, NodeType.Unknown, -1)

    Public Sub New(action As HotKey.HotKeyAction, nodeType As NodeType, recordId As Integer)
        _Action = action
        _NodeType = nodeType
        _RecordId = recordId
    End Sub

    Public ReadOnly Property Action As HotKey.HotKeyAction

    Public ReadOnly Property NodeType As NodeType

    Public ReadOnly Property RecordId As Integer

#Disable Warning IDE1006 ' Naming Styles
    Public Shared ReadOnly Property UnknownKey As HotKeyEditedItemKey
        Get
            Return _UnknownKey
        End Get
    End Property
#Enable Warning IDE1006 ' Naming Styles

    ''' <summary>
    ''' Action X gives (X, Unknown, -1), and Unknown gives the sentinel; both branches therefore
    ''' produce the same field pattern.
    ''' </summary>
    Public Shared Function GetItemForNotMultipleAction(action As HotKey.HotKeyAction) As HotKeyEditedItemKey
        If action = HotKey.HotKeyAction.Unknown Then
            Return UnknownKey
        Else
            Return New HotKeyEditedItemKey(action, NodeType.Unknown, -1)
        End If
    End Function

    ''' <summary>
    ''' Rejects null and boxed values of any other type before unboxing.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        ElseIf TypeOf obj IsNot HotKeyEditedItemKey Then
            Return False
        End If

        Dim [Object] = CType(obj, HotKeyEditedItemKey)

        ' Return true if the fields match:
        Return (Action = [Object].Action) And (NodeType = [Object].NodeType) And (RecordId = [Object].RecordId)
    End Function

    ''' <summary>
    ''' Both operators go through Equals, so the right operand is boxed on each comparison.
    ''' </summary>
    Public Shared Operator =(hotKeyEditedItemKey1 As HotKeyEditedItemKey, hotKeyEditedItemKey2 As HotKeyEditedItemKey) As Boolean
        Return hotKeyEditedItemKey1.Equals(hotKeyEditedItemKey2)
    End Operator

    Public Shared Operator <>(hotKeyEditedItemKey1 As HotKeyEditedItemKey, hotKeyEditedItemKey2 As HotKeyEditedItemKey) As Boolean
        Return Not hotKeyEditedItemKey1.Equals(hotKeyEditedItemKey2)
    End Operator

    Public Overrides Function ToString() As String
        ' UnknownKey prints as "Unknown; Unknown; -1".
        Return Action.ToString() & "; " & NodeType.ToString() & "; " & RecordId.ToString()
    End Function

    ''' <summary>
    ''' Returns a boxed copy of the three fields.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function
End Structure
End Namespace
