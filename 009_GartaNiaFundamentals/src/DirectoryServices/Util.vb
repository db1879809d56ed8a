Imports System.Text
Namespace DirectoryServices
Public Class Util

    ''' <summary>
    ''' Returns a path if neccessary with LDap Provider and
    ''' with special characters escaped
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function LDAPProvider(Path As String) As String

        Path = NoProvider(Path)

        Dim CHARS() As Char = "/".ToCharArray

        Path = EscapeSpecialCharacters(Path, CHARS)

        Path = "LDAP://" & Path

        Return Path

    End Function


    Private Shared Function EscapeSpecialCharacters(Path As String, ByRef A() As Char) As String

        Dim ch As Char

        For Each ch In A

            Dim x As Integer = 0
            While x < Path.Length
                ' After Insert, the slash moves to x + 1. The next pass then sees the new
                ' backslash before it, so each slash is escaped only once, and an existing "\/" is
                ' left as it is.
                If Path.Substring(x, 1) = ch.ToString Then
                    ' At x = 0, Math.Max compares the character with itself, so a leading "/" is
                    ' escaped.
                    If Path.Substring(Math.Max((x - 1), 0), 1) <> "\" Then
                        Path = Path.Insert(x, "\")
                    End If
                End If
                x += 1
            End While

        Next

        Return Path

    End Function


    ''' <summary>
    ''' Removes the provider strig from a path
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function NoProvider(Path As String) As String

        If Path.StartsWith("LDAP://") Then Path = Path.Remove(0, 7)
        If Path.StartsWith("WinNT://") Then Path = Path.Remove(0, 8)

        Return Path

    End Function

    ''' <summary>
    ''' Adds the WinNT provider to the string if neccessary and converts
    ''' backslashes to sideslashes
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function WinNTProvider(Path As String) As String

        If Not Path.StartsWith("WinNT://") Then
            Path = "WinNT://" & Path
        End If

        Return Path.Replace("\", "/")

    End Function

    ''' <summary>
    ''' NoProvider function with: \ instead / specified NT Style path
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function NetBiosName(Path As String) As String

        Return NoProvider(Path).Replace("/", "\")

    End Function

    ''' <summary>
    ''' Converts Binaray SID to a STRING SID
    ''' Use: With thisOC.Properties("objectSid")
    '''      ssid2sid(CType(.Item(0), Byte()))
    '''      End With
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function ByteSid2StringSid(sArray() As Byte) As String
        Dim stringBuilder As StringBuilder = New StringBuilder()

        ' Writes two uppercase hex digits per byte with no separators, not the "S-1-..." form. For
        ' example, {1, 5} gives "0105", and an empty array gives "".
        For i = 0 To sArray.Length - 1
            stringBuilder.Append(sArray(i).ToString("X2"))
        Next

        Return stringBuilder.ToString()
    End Function


End Class
End Namespace
