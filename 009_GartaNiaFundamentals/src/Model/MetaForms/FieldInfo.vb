' Holds a field id together with its display name as a simple pair whose properties stay settable
' after construction.
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.MetaForms

  ''' <summary>
  ''' Class holding Id and Displayname
  ''' </summary>
  Public Class FieldInfo

    Public Sub New(fieldId As Integer, displayName As String)
      Me.FieldId = fieldId
      Me.DisplayName = displayName
    End Sub

    Public Property FieldId As Integer

    Public Property DisplayName As String

    ''' <summary>
    ''' Returns only the name, so anything that formats the object as text shows the name and not
    ''' the id.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return Me.DisplayName
    End Function
  End Class

End Namespace
