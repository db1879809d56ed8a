Module MyExtensionMethods


    ''' <summary>
    ''' String.IsNullOrEmpty: Nothing or "" is True; whitespace is False.
    ''' </summary>
    Public Function IsNullOrEmpty(ByVal s As String) As Boolean
        Return String.IsNullOrEmpty(s)
    End Function


    Public Function IsNotNullOrEmpty(ByVal s As String) As Boolean
        Return Not String.IsNullOrEmpty(s)
    End Function

    ''' <summary>
    ''' Checks if a string is empty or just whitespace
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    Public Function IsNullOrWhiteSpaceExt(ByVal value As String) As Boolean

        ' Nothing counts as blank. Otherwise the value is blank when trimming leaves nothing, so "
        ' \t" gives True.
        If (value Is Nothing) Then
            Return True
        End If

        Return String.IsNullOrEmpty(value.Trim)
    End Function

    ''' <summary>
    ''' Convert.ToInt32 returns 0 for Nothing, parses strings and throws OverflowException outside
    ''' the Int32 range.
    ''' </summary>
    Public Function ToInt32(ByVal o As Object) As Int32
        Return Convert.ToInt32(o)
    End Function

    ''' <summary>
    ''' Throws OverflowException for values below 0 or above 255.
    ''' </summary>
    Public Function ToByte(ByVal o As Object) As Byte
        Return Convert.ToByte(o)
    End Function

    Public Function ToInt64(ByVal o As Object) As Int64
        Return Convert.ToInt64(o)
    End Function

    Public Function ToBoolean(ByVal o As Object) As Boolean
        Return Convert.ToBoolean(o)
    End Function

    ''' <summary>
    ''' Shortifies a string, allowing optional ellipsis 
    ''' </summary>
    ''' <param name="_What">String to shortify</param>
    ''' <param name="_Length">Length to be (or is returned)</param>
    ''' <param name="_Ellipsis">Ellipsis to append if _What is shortened. 
    ''' Note that _Ellipsis's length is deducted from final length.</param>
    ''' <returns></returns>
    Public Function Shortify(_What As String, _Length As Int32, Optional _Ellipsis As String = "") As String
        ' _What must not be Nothing, and _Length must be at least the ellipsis length, or
        ' Substring throws. For example, Shortify("abcdefgh", 5, "...") gives "ab...".
        If _What.Length <= _Length Then Return _What
        If String.IsNullOrEmpty(_Ellipsis) Then Return _What.Substring(0, _Length)
        Return _What.Substring(0, _Length - _Ellipsis.Length) & _Ellipsis
    End Function

End Module
