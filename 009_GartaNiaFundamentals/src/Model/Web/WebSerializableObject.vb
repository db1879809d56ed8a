' Reads XML attributes through the base class readers and can swap a failed read for a fallback
' value. With SetDefaultValues False, most readers call the base method and let its exception
' escape. With SetDefaultValues True, they catch the exception, append its message to
' SerializationInfo, set SerializationProblemExist and return the type's default. No method here
' resets SerializationProblemExist to False, so after a batch of reads it tells whether any one of
' them failed.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace Model.Web

  ''' <summary>
  ''' Reads XML attributes and, when requested, falls back to default values on invalid input
  ''' </summary>  
  Public Class WebSerializableObject
    Inherits SerializableObject

    ''' <summary>
    ''' Matches exactly three or six hex digits, in any case, with no leading '#': "FFaa00" and
    ''' "abc" pass, while "#fff" and "12345" fail.
    ''' </summary>
    Public Shared ColorValueRegEx As Regex = new Regex("(^([0-9a-f]{6}|[0-9a-f]{3})$)", RegexOptions.IgnoreCase Or RegexOptions.Compiled  )

    Friend Sub New(ByVal useDefaultValues As Boolean)
      MyBase.New
      ' Replaces the StringBuilder created by the property initializer, so each new instance
      ' starts with an empty log and no problem flag.
      Me.SerializationInfo = New System.Text.StringBuilder
      Me.SerializationProblemExist = False
      Me.SetDefaultValues = useDefaultValues
    End Sub

    Public Property SerializationInfo As System.Text.StringBuilder = New StringBuilder

    Public Property SetDefaultValues As Boolean

    Public Property SerializationProblemExist As Boolean

    Public Function GetStringWithDefault(ByVal currentElement As XmlElement, ByVal attributeName As String) As String
      If SetDefaultValues = False Then
        Return GetString(currentElement, attributeName)
      End If
      Try
        Return GetString(currentElement, attributeName)
      Catch ex As Exception
        SerializationInfo.AppendLine(ex.Message)
        SerializationProblemExist = True
        Return ""
      End Try
    End Function

    Public Function GetIntegerWithDefault(ByVal currentElement As XmlElement, ByVal attributeName As String) As Integer
      If SetDefaultValues = False Then
        Return GetInteger(currentElement, attributeName)
      End If
      Try
        Return GetInteger(currentElement, attributeName)
      Catch ex As Exception
        SerializationInfo.AppendLine(ex.Message)
        SerializationProblemExist = True
        Return 0
      End Try
    End Function


    ''' <summary>
    ''' Catches failures whatever SetDefaultValues says, so it always returns 0 on a bad read and
    ''' logs the problem.
    ''' </summary>
    Public Function GetIntegerOrDefault(ByVal currentElement As XmlElement, ByVal attributeName As String) As Integer
      Try
        Return GetInteger(currentElement, attributeName)
      Catch ex As Exception
        SerializationInfo.AppendLine(ex.Message)
        SerializationProblemExist = True
        Return 0
      End Try
    End Function

    Public Function GetLongWithDefault(ByVal currentElement As XmlElement, ByVal attributeName As String) As Long
      If SetDefaultValues = False Then            
        Return GetLong(currentElement, attributeName)
      End If
      Try
        Return GetLong(currentElement, attributeName)
      Catch ex As Exception
        SerializationInfo.AppendLine(ex.Message)
        SerializationProblemExist = True
        Return 0
      End Try
    End Function

    Public Function GetBooleanWithDefault(ByVal currentElement As XmlElement, ByVal attributeName As String) As Boolean
      If SetDefaultValues = False Then            
        Return GetBoolean(currentElement, attributeName)
      End If
      Try
        Return GetBoolean(currentElement, attributeName)
      Catch ex As Exception
        SerializationInfo.AppendLine(ex.Message)
        SerializationProblemExist = True
        Return False
      End Try
    End Function


    Public Function GetDoubleWithDefault(ByVal currentElement As XmlElement, ByVal attributeName As String) As Double
      If SetDefaultValues = False Then            
        Return GetDouble(currentElement, attributeName)
      End If
      Try
        Return GetDouble(currentElement, attributeName)
      Catch ex As Exception
        SerializationInfo.AppendLine(ex.Message)
        SerializationProblemExist = True
        Return 0.0
      End Try
    End Function

    Public Function GetDateWithDefault(ByVal currentElement As XmlElement, ByVal attributeName As String) As Date
      If SetDefaultValues = False Then            
        Return GetDate(currentElement, attributeName)
      End If
      Try
        Return GetDate(currentElement, attributeName)
      Catch ex As Exception
        SerializationInfo.AppendLine(ex.Message)
        SerializationProblemExist = True
        ' Nothing for a Date is DateTime.MinValue.
        Return Nothing
      End Try
    End Function

    Public Function GetGuidWithDefault(ByVal currentElement As XmlElement, ByVal attributeName As String) As Guid
      If SetDefaultValues = False Then            
        Return GetGuid(currentElement, attributeName)
      End If
      Try
        Return GetGuid(currentElement, attributeName)
      Catch ex As Exception
        SerializationInfo.AppendLine(ex.Message)
        SerializationProblemExist = True
        ' Nothing for a Guid gives the default Guid value.
        Return Nothing
      End Try
    End Function

    Public Function GetColorWithDefault(ByVal currentElement As XmlElement, ByVal attributeName As String) As String
      Try
        Dim value As String = GetString(currentElement, attributeName)
        ' A value that reads fine but is not a valid colour becomes "000000" without touching
        ' SerializationProblemExist or SerializationInfo. With SetDefaultValues False, the value
        ' is returned unchecked.
        If SetDefaultValues = True AndAlso Not ColorValueRegEx.IsMatch(value) Then
          Return "000000"
        Else
          return value
        End If
      Catch ex As Exception
        If SetDefaultValues = False Then
          ' Rethrows the original exception, so with defaults off this behaves like a plain
          ' GetString.
          Throw
        End If
        SerializationInfo.AppendLine(ex.Message)
        SerializationProblemExist = True
        Return "000000"
      End Try
    End Function

    Public Function GetByteArrayWithDefault(ByVal currentElement As XmlElement, ByVal attributeName As String) As Byte()
      If SetDefaultValues = False Then            
        Return GetByteArray(currentElement, attributeName)
      End If
      Try
        Dim value() As Byte = GetByteArray(currentElement, attributeName)
        Return value
      Catch ex As Exception
        SerializationInfo.AppendLine(ex.Message)
        SerializationProblemExist = True
        ' Returns an array of length 0.
        Return New Byte(-1) {}
      End Try
    End Function


    Public Function GetEnumValueWithDefault(ByVal currentElement As XmlElement, ByVal attributeName As String, ByVal enumType As Type) As Integer
      If SetDefaultValues = False Then
        ' With defaults off, this reads through GetIntegerWithDefault, which then calls GetInteger
        ' directly. Any integer comes back with no enum check.
        Return GetIntegerWithDefault(currentElement, attributeName)
      End If
      Dim value As Integer = GetIntegerWithDefault(currentElement, attributeName)
      ' Enum.IsDefined needs an Integer to match the enum's underlying type, so enumType must be
      ' Integer-based. A failed read has already become 0 by this point.
      If System.Enum.IsDefined(enumType, value) Then
        Return value
      End If
      SerializationProblemExist = True
      ' Replaces an undefined value with the enum's smallest member, so 7 for {Created = 0,
      ' Processed = 1} returns 0 and sets the problem flag without logging a message.
      Return System.Enum.GetValues(enumType).Cast(Of Integer)().Min()
    End Function

  End Class

End Namespace
