Imports System.Text

Imports SigningEnums
Imports SigningModel


Public Class SigningLogEntry

  Public Property Type As SigningEnums.ActivityType
  Public Property Value As String
  Public Property Details As String
  Public Property ActionDate As Date?
  Public ReadOnly Property ActionDate_Local As Date?
    Get
      ' DateTime.ToLocalTime treats a value of Unspecified kind as UTC.
      If ActionDate.HasValue Then Return ActionDate.Value.ToLocalTime Else Return Nothing
    End Get
  End Property
  Public Property LabeledText As String

  ''' <summary>
  ''' LabeledText is not set here; a null entity gives Nothing.
  ''' </summary>
  Friend Shared Function ConvertLogEntityToModelLogEntry(ByVal logEntity As ActivityEntity) As SigningLogEntry
    If logEntity Is Nothing Then Return Nothing
    Return New SigningLogEntry With {
      .Type = logEntity.Type,
      .Value = logEntity.Value,
      .Details = logEntity.Details,
      .ActionDate = logEntity.ActionDate
    }
  End Function

  ''' <summary>
  ''' Compares two SigningLogEntry objects.
  ''' Custom comparison of 2 SigningLogEntry objects, which checks, if object is not nothing, has ActionDate property set and if its of "6 - Closed" type.
  ''' This procedure relates to signer workflow definition and its visual interpretation.
  ''' </summary>
  ''' <param name="x">First SigningLogEntry object.</param>
  ''' <param name="y">Second SigningLogEntry object.</param>
  ''' <returns>0 if both objects are nothing. -1 if first object is nothing, second object is not nothing. 1 if first object is not nothing, second object is nothing and if "6 - Closed" type is found in one of objects.</returns>
  Public Shared Function CompareSigningLogEntry(ByVal x As SigningLogEntry, ByVal y As SigningLogEntry) As Integer
    ' Matches Comparison(Of SigningLogEntry), so it can be passed to List.Sort. The ascending
    ' order is null entries first, then undated entries, then dated ones.
    If x Is Nothing Then
      If y Is Nothing Then
        ' If x is null and y is null, they're equal.
        Return 0
      Else
        ' If x is null and y is not null, y is greater.
        Return -1
      End If
    ElseIf y Is Nothing Then
      ' If x is not null and y is null, x is greater.
      Return 1
    ElseIf x.ActionDate.HasValue And y.ActionDate.HasValue Then
      ' If "6 - Closed" entry is in one of objects, it is assumed that this object is greater (its ower time is greater),
      ' because they're on the same time, but is displayed as second last (before "7 - Completed").
      If x.Type = ActivityType.Closed And y.Type <> ActivityType.Closed Then
        Return 1
      ElseIf y.Type = ActivityType.Closed And x.Type <> ActivityType.Closed Then
        Return -1
      End If
      ' Otherwise the entries are ordered by ActionDate ascending.
      Return x.ActionDate.Value.CompareTo(y.ActionDate.Value)
    ElseIf x.ActionDate.HasValue And Not y.ActionDate.HasValue Then
      ' If ActionDate is in x and not in y, x is considered as greater.
      Return 1
    ElseIf Not x.ActionDate.HasValue And y.ActionDate.HasValue Then
      ' If ActionDate is in y and not in x, y is considered as greater.
      Return -1
    ElseIf Not x.ActionDate.HasValue And Not y.ActionDate.HasValue Then
      Return 0
    End If
  End Function

  ''' <summary>
  ''' The prefix is prepended to every line. Exceptions are swallowed and the partial text is
  ''' returned.
  ''' </summary>
  Public Function DebugGetString(ByVal prefix As String) As String
    Dim v As New StringBuilder

    Try

      v.AppendLine(prefix & $"ActivityType: {Type.ToString}({CInt(Type).ToString})")
      If Not String.IsNullOrEmpty(Value) Then v.AppendLine(prefix & $"Value: {Value}") Else v.AppendLine(prefix & "Value: is null")
      If Not String.IsNullOrEmpty(Details) Then v.AppendLine(prefix & $"Details: {Details}") Else v.AppendLine(prefix & "Details: is null")
      ' This prints the stored ActionDate, not ActionDate_Local.
      If ActionDate.HasValue Then v.AppendLine(prefix & $"ActionDate: {ActionDate.ToString}") Else v.AppendLine(prefix & "ActionDate: is null")

    Catch generalEx As Exception

    End Try

    Return v.ToString
  End Function

End Class
