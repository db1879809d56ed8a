Imports Microsoft.Data.SqlClient
Public Class Database

    ''' <summary>
    ''' Wraps one SqlDataReader so columns can be read as typed values with a fallback. The reader
    ''' must be set and positioned on a row by Read before any Get call. Every Get goes through
    ''' Database.General, so its rules for blanks and zeros apply here too.
    ''' </summary>
    Public Class GartaNiaDB

        Public Property SQLDataReader() As SqlDataReader

        ''' <summary>
        ''' Retrieves string from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldName">Name of the field to read the value</param>
        ''' <returns>A string</returns>
        ''' <remarks></remarks>
        Public Function GetString(FieldName As String) As String
            ' An unknown field name makes the reader throw IndexOutOfRangeException. Only NULL or
            ' blank values fall back to the default.
            Return Database.General.Null2Str(SQLDataReader.Item(FieldName), "")
        End Function

        ''' <summary>
        ''' Retrieves string from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldName">Name of the field to read the value</param>
        ''' <param name="NullValue">Value to return if null value is returned</param>
        ''' <returns>A string</returns>
        ''' <remarks></remarks>
        Public Function GetString(FieldName As String, NullValue As String) As String
            Return Database.General.Null2Str(SQLDataReader.Item(FieldName), NullValue)
        End Function

        ''' <summary>
        ''' Retrieves string from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldOrdinal">The zero based column ordinal</param>
        ''' <returns>A string</returns>
        ''' <remarks></remarks>
        Public Function GetString(FieldOrdinal As Integer) As String
            Return GetString(FieldOrdinal, "")
        End Function

        ''' <summary>
        ''' Retrieves string from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldOrdinal">The zero based column ordinal</param>
        ''' <param name="NullValue">Value to return if null value is returned</param>
        ''' <returns>A string</returns>
        ''' <remarks></remarks>
        Public Function GetString(FieldOrdinal As Integer, NullValue As String) As String
            Return Database.General.Null2Str(_SQLDataReader.Item(FieldOrdinal), NullValue)
        End Function

        ''' <summary>
        ''' Retrieves integer from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldName">Name of the field to read the value</param>
        ''' <returns>An integer</returns>
        ''' <remarks></remarks>
        Public Function GetInteger(FieldName As String) As Integer
            ' A stored 0 comes back as the default, which is 0 here, so it looks the same as NULL.
            Return Database.General.Null2Int(SQLDataReader.Item(FieldName), 0)
        End Function

        ''' <summary>
        ''' Retrieves integer from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldName">Name of the field to read the value</param>
        ''' <param name="NullValue">Value to return if null value is returned</param>
        ''' <returns>An integer</returns>
        ''' <remarks></remarks>
        Public Function GetInteger(FieldName As String, NullValue As Integer) As Integer
            ' With a NullValue other than 0, a stored 0 cannot be told apart from NULL:
            ' GetInteger(name, -1) returns -1 for both.
            Return Database.General.Null2Int(SQLDataReader.Item(FieldName), NullValue)
        End Function

        ''' <summary>
        ''' Retrieves integer from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldOrdinal">The zero based column ordinal</param>
        ''' <returns>An integer</returns>
        ''' <remarks></remarks>
        Public Function GetInteger(FieldOrdinal As Integer) As Integer
            Return GetInteger(FieldOrdinal, 0)
        End Function

        ''' <summary>
        ''' Retrieves integer from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldOrdinal">The zero based column ordinal</param>
        ''' <param name="NullValue">Value to return if null value is returned</param>
        ''' <returns>An integer</returns>
        ''' <remarks></remarks>
        Public Function GetInteger(FieldOrdinal As Integer, NullValue As Integer) As Integer
            Return Database.General.Null2Int(_SQLDataReader.Item(FieldOrdinal), NullValue)
        End Function

        ''' <summary>
        ''' Retrieves boolean from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldName">Name of the field to read the value</param>
        ''' <returns>A boolean</returns>
        ''' <remarks></remarks>
        Public Function GetBoolean(FieldName As String) As Boolean
            Return Database.General.Null2Bool(SQLDataReader.Item(FieldName), False)
        End Function

        ''' <summary>
        ''' Retrieves boolean from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldName">Name of the field to read the value</param>
        ''' <param name="NullValue">Value to return if null value is returned </param>
        ''' <returns>A boolean</returns>
        ''' <remarks></remarks>
        Public Function GetBoolean(FieldName As String, NullValue As Boolean) As Boolean
            ' Unlike the numeric getters, a stored False is returned as False and is not replaced
            ' by NullValue.
            Return Database.General.Null2Bool(SQLDataReader.Item(FieldName), NullValue)
        End Function

        ''' <summary>
        ''' Retrieves boolean from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldOrdinal">The zero based column ordinal</param>
        ''' <returns>A boolean</returns>
        ''' <remarks></remarks>
        Public Function GetBoolean(FieldOrdinal As Integer) As Boolean
            Return GetBoolean(FieldOrdinal, False)
        End Function

        ''' <summary>
        ''' Retrieves boolean from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldOrdinal">The zero based column ordinal</param>
        ''' <param name="NullValue">Value to return if null value is returned .</param>
        ''' <returns>A boolean</returns>
        ''' <remarks></remarks>
        Public Function GetBoolean(FieldOrdinal As Integer, NullValue As Boolean) As Boolean
            Return Database.General.Null2Bool(_SQLDataReader.Item(FieldOrdinal), NullValue)
        End Function

        ''' <summary>
        ''' Retrieves double from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldName">Name of the field to read the value</param>
        ''' <returns>A double</returns>
        ''' <remarks></remarks>
        Public Function GetDouble(FieldName As String) As Double
            Return Database.General.Null2Dbl(SQLDataReader.Item(FieldName), 0.0)
        End Function

        ''' <summary>
        ''' Retrieves double from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldName">Name of the field to read the value</param>
        ''' <param name="NullValue">Value to return if null value is returned </param>
        ''' <returns>A double</returns>
        ''' <remarks></remarks>
        Public Function GetDouble(FieldName As String, NullValue As Double) As Double
            ' A stored 0.0 also returns NullValue, as Null2Dbl treats a parsed zero like NULL.
            Return Database.General.Null2Dbl(SQLDataReader.Item(FieldName), NullValue)
        End Function

        ''' <summary>
        ''' Retrieves double from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldOrdinal">The zero based column ordinal</param>
        ''' <returns>A double</returns>
        ''' <remarks></remarks>
        Public Function GetDouble(FieldOrdinal As Integer) As Double
            Return GetDouble(FieldOrdinal, 0.0)
        End Function

        ''' <summary>
        ''' Retrieves double from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldOrdinal">The zero based column ordinal</param>
        ''' <param name="NullValue">Value to return if null value is returned .</param>
        ''' <returns>A double</returns>
        ''' <remarks></remarks>
        Public Function GetDouble(FieldOrdinal As Integer, NullValue As Double) As Double
            Return Database.General.Null2Dbl(_SQLDataReader.Item(FieldOrdinal), NullValue)
        End Function

        ''' <summary>
        ''' Retrieves long from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldName">Name of the field to read the value</param>
        ''' <returns>A long</returns>
        ''' <remarks></remarks>
        Public Function GetLong(FieldName As String) As Long
            Return Database.General.Null2Lng(SQLDataReader.Item(FieldName), 0)
        End Function

        ''' <summary>
        ''' Retrieves Long from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldName">Name of the field to read the value</param>
        ''' <param name="NullValue">Value to return if null value is returned </param>
        ''' <returns>A Long</returns>
        ''' <remarks></remarks>
        Public Function GetLong(FieldName As String, NullValue As Long) As Long
            ' A stored 0 also returns NullValue, as Null2Lng treats a parsed zero like NULL.
            Return Database.General.Null2Lng(SQLDataReader.Item(FieldName), NullValue)
        End Function

        ''' <summary>
        ''' Retrieves long from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldOrdinal">The zero based column ordinal</param>
        ''' <returns>A long</returns>
        ''' <remarks></remarks>
        Public Function GetLong(FieldOrdinal As Integer) As Long
            Return GetLong(FieldOrdinal, 0)
        End Function

        ''' <summary>
        ''' Retrieves long from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldOrdinal">The zero based column ordinal</param>
        ''' <param name="NullValue">Value to return if null value is returned .</param>
        ''' <returns>A long</returns>
        ''' <remarks></remarks>
        Public Function GetLong(FieldOrdinal As Integer, NullValue As Long) As Long
            Return Database.General.Null2Lng(_SQLDataReader.Item(FieldOrdinal), NullValue)
        End Function

        ''' <summary>
        ''' Retrieves a date from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldName">Name of the field to read the value</param>
        ''' <returns>A date</returns>
        ''' <remarks></remarks>
        Public Function GetDate(FieldName As String) As Date
            ' NULL, blank and unparsable values become Date.MinValue. No overload takes a
            ' different default.
            Return Database.General.Null2Date(SQLDataReader.Item(FieldName), Date.MinValue)
        End Function

        ''' <summary>
        ''' Retrieves a date from the SQLDataReader
        ''' </summary>
        ''' <param name="FieldOrdinal">The zero based column ordinal</param>
        ''' <returns>A date</returns>
        ''' <remarks></remarks>
        Public Function GetDate(FieldOrdinal As Integer) As Date
            Return Database.General.Null2Date(_SQLDataReader.Item(FieldOrdinal), Date.MinValue)
        End Function

        Public Function Read() As Boolean
            ' Returns False once the rows are used up, and reading a column after that throws.
            Return _SQLDataReader.Read()
        End Function

        Public Sub Close()
            _SQLDataReader.Close()
        End Sub

    End Class

    Public Class General

        ''' <summary>
        ''' Converts a database value to the corresponding boolean value
        ''' </summary>
        ''' <param name="value">DB Value to convert</param>
        ''' <param name="nullDefault">Default value to return if returned value is null </param>
        ''' <remarks></remarks>
        Public Shared Function Null2Bool(ByVal value As Object, Optional nullDefault As Boolean = False) As Boolean
            ' Nothing, DBNull and whitespace-only text all give nullDefault.
            If value Is Nothing OrElse System.Convert.IsDBNull(value) Then
                Null2Bool = nullDefault
                Exit Function
            End If

            Dim str = value.ToString().Trim()
            If String.IsNullOrEmpty(str) Then
                Null2Bool = nullDefault
                Exit Function
            End If

            Dim result As Boolean
            ' TryParse accepts only "True" or "False" in any case. Other values, such as an
            ' Integer 1, go to System.Convert.ToBoolean, which maps nonzero numbers to True. The text "1"
            ' makes System.Convert.ToBoolean throw, so it returns nullDefault.
            If Boolean.TryParse(str, result) Then
                Null2Bool = result
                Exit Function
            End If

            Try
                Null2Bool = System.Convert.ToBoolean(value)
            Catch
                Null2Bool = nullDefault
            End Try
        End Function

        ''' <summary>
        ''' Converts a database value to the corresponding double value
        ''' </summary>
        ''' <param name="value">DB Value to convert</param>
        ''' <param name="nullDefault">Default value to return if returned value is null </param>
        ''' <remarks></remarks>
        Public Shared Function Null2Dbl(ByVal value As Object, Optional nullDefault As Double = 0) As Double
            If value Is Nothing OrElse System.Convert.IsDBNull(value) Then
                Null2Dbl = nullDefault
                Exit Function
            End If

            Dim str = value.ToString().Trim()
            If String.IsNullOrEmpty(str) Then
                Null2Dbl = nullDefault
                Exit Function
            End If

            Dim result As Double
            ' Parsing uses the current culture, so the decimal and group separators depend on the
            ' machine's settings.
            If Double.TryParse(str, result) Then
                ' A parsed zero is treated like NULL: Null2Dbl("0", 5) returns 5. Callers that
                ' need a real zero must pass 0 as the default.
                If result = 0 Then
                    Null2Dbl = nullDefault
                    Exit Function
                Else
                    Null2Dbl = result
                    Exit Function
                End If
            End If

            ' Reached only for text that TryParse rejects. A zero produced here is not replaced,
            ' so a Boolean False gives 0, not nullDefault. Failures return nullDefault instead of
            ' throwing.
            Try
                Null2Dbl = System.Convert.ToDouble(value)
            Catch
                Null2Dbl = nullDefault
            End Try
        End Function

        ''' <summary>
        ''' Converts a database value to the corresponding date value
        ''' </summary>
        ''' <param name="value">DB Value to convert</param>
        ''' <param name="nullDefault">Default value to return if returned value is null </param>
        ''' <remarks></remarks>
        Public Shared Function Null2Date(ByVal value As Object, Optional nullDefault As Date = #12:00:00 AM#) As Date
            ' The default literal #12:00:00 AM# has no date part, so it equals Date.MinValue, the
            ' same value GetDate passes.
            If value Is Nothing OrElse System.Convert.IsDBNull(value) Then
                Null2Date = nullDefault
                Exit Function
            End If

            Dim str = value.ToString().Trim()
            If String.IsNullOrEmpty(str) Then
                Null2Date = nullDefault
                Exit Function
            End If

            Dim result As Date
            ' A DateTime value is turned into text with ToString and parsed back with the current
            ' culture. Fractional seconds do not survive this round trip.
            If Date.TryParse(str, result) Then
                Null2Date = result
                Exit Function
            End If

            Try
                Null2Date = System.Convert.ToDateTime(value)
            Catch
                Null2Date = nullDefault
            End Try
        End Function

        ''' <summary>
        ''' Converts a database value to the corresponding long value
        ''' </summary>
        ''' <param name="value">DB Value to convert</param>
        ''' <param name="nullDefault">Default value to return if returned value is null </param>
        ''' <remarks></remarks>
        Public Shared Function Null2Lng(ByVal value As Object, Optional nullDefault As Long = 0) As Long
            If value Is Nothing OrElse System.Convert.IsDBNull(value) Then
                Null2Lng = nullDefault
                Exit Function
            End If

            Dim str = value.ToString().Trim()
            If String.IsNullOrEmpty(str) Then
                Null2Lng = nullDefault
                Exit Function
            End If

            Dim result As Long
            If Long.TryParse(str, result) Then
                ' A parsed zero is treated like NULL: Null2Lng("0", 7) returns 7.
                If result = 0 Then
                    Null2Lng = nullDefault
                    Exit Function
                Else
                    Null2Lng = result
                    Exit Function
                End If
            End If

            ' Reached for text such as "2.6", which makes System.Convert.ToInt64 throw, or for non-string
            ' values such as a Double 2.6, which rounds to 3. Failures return nullDefault.
            Try
                Null2Lng = System.Convert.ToInt64(value)
            Catch
                Null2Lng = nullDefault
            End Try
        End Function

        ''' <summary>
        ''' Converts a database value to the corresponding integer value
        ''' </summary>
        ''' <param name="value">DB Value to convert</param>
        ''' <param name="nullDefault">Default value to return if returned value is null </param>
        ''' <remarks></remarks>
        Public Shared Function Null2Int(ByVal value As Object, Optional nullDefault As Integer = 0) As Integer
            If value Is Nothing OrElse System.Convert.IsDBNull(value) Then
                Null2Int = nullDefault
                Exit Function
            End If

            Dim str = value.ToString().Trim()
            If String.IsNullOrEmpty(str) Then
                Null2Int = nullDefault
                Exit Function
            End If

            Dim result As Integer
            ' Integer.TryParse rejects "3.7" and any number outside the Integer range. Such values
            ' fall through to System.Convert.ToInt32 below.
            If Integer.TryParse(str, result) Then
                ' A parsed zero is treated like NULL: Null2Int("0", -1) returns -1.
                If result = 0 Then
                    Null2Int = nullDefault
                    Exit Function
                Else
                    Null2Int = result
                    Exit Function
                End If
            End If

            Try
                ' A Double 3.7 rounds to 4 and 2.5 rounds to 2, because halves go to the even
                ' number. An Int64 of 3000000000 overflows, and the catch returns nullDefault. The
                ' text "3.7" throws a FormatException and also returns nullDefault.
                Null2Int = System.Convert.ToInt32(value)
            Catch
                Null2Int = nullDefault
            End Try
        End Function

        ''' <summary>
        ''' Converts a database value to the corresponding string value
        ''' </summary>
        ''' <param name="value">DB Value to convert</param>
        ''' <param name="nullDefault">Default value to return if returned value is null </param>
        ''' <remarks></remarks>
        Public Shared Function Null2Str(ByVal value As Object, Optional nullDefault As String = "") As String
            If value Is Nothing OrElse System.Convert.IsDBNull(value) Then
                Null2Str = nullDefault
                Exit Function
            End If

            ' The trimmed text is what gets returned, so "  abc " returns "abc".
            Dim str = value.ToString().Trim()
            If String.IsNullOrEmpty(str) Then
                Null2Str = nullDefault
                Exit Function
            End If

            Null2Str = str
        End Function

        ''' <summary>
        ''' The same functions as Null2Bool
        ''' </summary>
        ''' <param name="Value">Value to convert</param>
        ''' <param name="NullDefault">Default value to return if the value is null</param>
        ''' <returns></returns>
        Public Shared Function Empty2Bool(Value As String, Optional NullDefault As Boolean = False) As Boolean
            ' In VB, comparing Nothing with "" is True, so Nothing also returns NullDefault.
            ' Unlike Null2Bool, the text is not trimmed, and a value that cannot be converted
            ' throws InvalidCastException instead of returning the default.
            If Value = "" Then
                Empty2Bool = NullDefault
            Else
                Empty2Bool = CType(Value, Boolean)
            End If
        End Function

        ''' <summary>
        ''' The same function as Null2Int
        ''' </summary>
        ''' <param name="Value">Value to convert</param>
        ''' <param name="NullDefault">Default value to return if the value is null</param>
        ''' <returns></returns>
        Public Shared Function Empty2Int(Value As String, Optional NullDefault As Integer = 0) As Integer
            ' Unlike Null2Int, "0" returns 0 rather than NullDefault. Text that is not a number
            ' throws instead of falling back.
            If Value = "" Then
                Empty2Int = NullDefault
            Else
                Empty2Int = CType(Value, Integer)
            End If

        End Function

        ''' <summary>
        ''' The same function as Null2Lng
        ''' </summary>
        ''' <param name="Value">Value to convert</param>
        ''' <param name="NullDefault">Default value to return if the value is null</param>
        ''' <returns></returns>
        Public Shared Function Empty2Long(Value As String, Optional NullDefault As Integer = 0) As Long
            ' Only empty text or Nothing uses the default. Bad text makes System.Convert.ToInt64 throw a
            ' FormatException or an OverflowException.
            If Value = "" Then
                Empty2Long = NullDefault
            Else
                Empty2Long = System.Convert.ToInt64(Value)
            End If

        End Function

        ''' <summary>
        ''' The same function as Null2Date
        ''' </summary>
        ''' <param name="Value">Value to convert</param>
        ''' <param name="NullDefault">Default value to return if the value is null</param>
        ''' <returns></returns>
        Public Shared Function Empty2DateTime(Value As String, NullDefault As Date) As Date
            ' IsNullOrEmpty treats Nothing and "" alike, as the "" comparison does in the other
            ' Empty2 methods. There is no optional default, so the caller chooses the value used
            ' for an empty date.
            If String.IsNullOrEmpty(Value) Then
                Empty2DateTime = NullDefault
            Else
                Empty2DateTime = CType(Value, Date)
            End If
        End Function

        Public Shared Function Empty2Lng(Value As String, Optional NullDefault As Long = 0) As Long

            If Value = "" Then
                Empty2Lng = NullDefault
            Else
                ' Unconvertible or out-of-range text throws. "0" returns 0, not NullDefault.
                Empty2Lng = CType(Value, Long)
            End If
        End Function

        Public Shared Function Empty2Dbl(Value As String, Optional NullDefault As Double = 0.0) As Double

            If Value = "" Then
                Empty2Dbl = NullDefault
            Else
                ' Unconvertible text throws. "0" returns 0.0, not NullDefault.
                Empty2Dbl = CType(Value, Double)
            End If
        End Function

        Public Shared Function Empty2Str(Value As String, Optional NullDefault As String = "") As String

            If Value = "" Then
                Empty2Str = NullDefault
            Else
                ' Non-empty text is returned unchanged, including any surrounding whitespace.
                Empty2Str = Value.ToString()
            End If
        End Function

        ''' <summary>
        ''' The same as Empty2Dbl, except that it returns DBNull.Value if the value is null instead of a default value.
        ''' </summary>
        ''' <param name="Value">Value to convert</param>
        ''' <returns>A Double or DbNull.Value</returns>
        Public Shared Function Empty2DblOrDbNull(Value As String) As Object
            ' Returns either DBNull.Value or a boxed Double. "0" gives 0.0, not DBNull, and text
            ' that is not a number throws.
            If Value = "" Then
                Empty2DblOrDbNull = DBNull.Value
            Else
                Empty2DblOrDbNull = Empty2Dbl(Value)
            End If
        End Function

        ''' <summary>
        ''' The same as Empty2Int, except that it returns dBNull.Value if the value is null instead of a default value.
        ''' </summary>
        ''' <param name="Value">Value to convert</param>
        ''' <returns>An Integer or DbNull.Value</returns>
        Public Shared Function Empty2IntOrDbNull(Value As String) As Object
            ' Returns either DBNull.Value or a boxed Integer. "0" gives 0, not DBNull, and text
            ' that is not a number throws.
            If Value = "" Then
                Empty2IntOrDbNull = DBNull.Value
            Else
                Empty2IntOrDbNull = Empty2Int(Value)
            End If
        End Function

    End Class

    ''' <summary>
    ''' Base class for classes that read rows through a shared GartaNiaDB wrapper. A derived class
    ''' must implement GetOrdinal.
    ''' </summary>
    Public MustInherit Class StoredProcedureWrapperBase

        Protected GartaNiaDB As Database.GartaNiaDB

        Protected MustOverride Sub GetOrdinal()

        Public Sub New(SQLDataReader As SqlDataReader)
            ' The reader is stored before GetOrdinal is called, so an override can already use
            ' GartaNiaDB. The override runs inside this constructor, before the derived class's
            ' field initializers and constructor body run, so it must not rely on either.
            Me.GartaNiaDB = New Database.GartaNiaDB
            Me.GartaNiaDB.SQLDataReader = SQLDataReader
            GetOrdinal()
        End Sub

        Public Function Read() As Boolean
            ' Returns False once the rows are used up.
            Return Me.GartaNiaDB.SQLDataReader.Read
        End Function

        Public Sub Close()
            Me.GartaNiaDB.SQLDataReader.Close()
        End Sub

    End Class

End Class
