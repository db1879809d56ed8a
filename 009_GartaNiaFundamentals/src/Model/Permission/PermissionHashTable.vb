' Holds a user's permissions as a dictionary from function to Boolean and answers single, any-of
' and all-of permission checks. It also round-trips itself through nested Key/Value XML elements
' and can list its entries as text for debugging.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Imports System.Text

Namespace Model.Permission
  Public Class PermissionHashTable
    Inherits GartaNiaDictionary(Of Enums.Function, Boolean)

#Region "Variables"
    ''' <summary>
    ''' Defaults to 0. Only the value -1 makes HasPermission read the stored Boolean instead of
    ''' checking key presence.
    ''' </summary>
    Protected UserId As Integer
#End Region

    Public Sub New()

    End Sub

    ''' <summary>
    ''' When UserId is -1, the stored Boolean decides. For any other value, a key that is merely
    ''' present counts as granted, so an entry stored as False still returns True.
    ''' </summary>
    Public Function HasPermission(F As Enums.Function) As Boolean
      If UserId = -1 Then
        Return MyBase.Item(F)
      Else
        Return MyBase.ContainsKey(F)
      End If
    End Function
    ''' <summary>
    ''' Returns False for a Nothing or empty list and for an empty table. Otherwise it returns True
    ''' at the first function found as a key; stored values are ignored.
    ''' </summary>
    Public Function HasAtLeastOnePermission(listRequiredFunctions As IEnumerable(Of Enums.Function)) As Boolean
      If listRequiredFunctions Is Nothing OrElse
         listRequiredFunctions.Count() = 0 OrElse
         Me.Count = 0 Then
        Return False
      Else
        For Each currentFunction As Enums.Function In listRequiredFunctions
          If Me.ContainsKey(currentFunction) Then
            Return True
          End If
        Next

        Return False
      End If
    End Function

    ''' <summary>
    ''' An empty list returns False, not True. One function missing as a key gives False, and stored
    ''' Booleans are not consulted.
    ''' </summary>
    Public Function HasAllPermissions(listRequiredFunctions As IEnumerable(Of Enums.Function)) As Boolean
      If listRequiredFunctions Is Nothing OrElse
         listRequiredFunctions.Count() = 0 OrElse
         Me.Count = 0 Then
        Return False
      Else
        For Each currentFunction As Enums.Function In listRequiredFunctions
          If Me.ContainsKey(currentFunction) = False Then
            Return False
          End If
        Next

        Return True
      End If
    End Function

    ''' <summary>
    ''' Writes each entry as a PermissionHashTableItem holding Key, the function's integer value,
    ''' and Value, the Boolean as text, which is what FromXml parses.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement("PermissionHashTable")
      parentElement.AppendChild(currentElement)

      For Each item As KeyValuePair(Of Enums.Function, Boolean) In Me
        Dim itemXml = currentElement.OwnerDocument.CreateElement("PermissionHashTableItem")
        Dim keyXml = itemXml.OwnerDocument.CreateElement("Key")
        keyXml.InnerText = CInt(item.Key).ToString
        Dim valueXml = itemXml.OwnerDocument.CreateElement("Value")
        valueXml.InnerText = item.Value.ToString
        itemXml.AppendChild(keyXml)
        itemXml.AppendChild(valueXml)
        currentElement.AppendChild(itemXml)
      Next

      Return currentElement

    End Function

    ''' <summary>
    ''' Returns an empty table when currentElement is Nothing. CBool reads back the Boolean text
    ''' that ToXml wrote.
    ''' </summary>
    Public Shared Function FromXml(currentElement As XmlElement,
                                   Optional name As String = "dictionary") As PermissionHashTable
      Dim _return As New PermissionHashTable
      If Not currentElement Is Nothing Then
        ' The .// path matches only items below currentElement.
        For Each item As XmlNode In currentElement.SelectNodes(".//PermissionHashTableItem")
          _return.Add(CType(CInt(item.SelectSingleNode("Key").InnerText), Enums.Function), CBool(item.SelectSingleNode("Value").InnerText))
        Next
      End If
      Return _return
    End Function

    ''' <summary>
    ''' Gives back a string of all the keys and the associated value
    ''' </summary>
    Public Function DebugString() As String
      ' An empty table gives an empty string; otherwise each line reads like "SomeFunction -
      ' True".
      If Count = 0 Then
        Return String.Empty
      Else
        Dim sb As New StringBuilder()

        For Each Item As Enums.Function In Me.Keys
          sb.AppendLine(String.Format("{0} - {1}", Item.ToString, Me(Item).ToString))
        Next
        Return sb.ToString
      End If
    End Function
  End Class
End Namespace
