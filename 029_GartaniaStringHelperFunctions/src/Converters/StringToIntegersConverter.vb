' Turns a delimited string of integers into an array or list, and builds ID-set helpers on top of
' that. An instance holds the input string and parsing options as properties. ConvertToArray
' splits on Delimiter, parses each piece and drops pieces equal to the ValueIfWrongString
' sentinel; when OnlyUniqueItems is set, it also keeps only the first copy of each value.
' ConvertToList wraps that array, and any step that yields nothing returns an empty collection or
' Nothing, as IsReturnEmptyResult chooses. The shared helpers each build a converter with default
' options, keep positive values only, then take a difference, a first match or a count.
Namespace Converters
    Public Class StringToIntegersConverter
        Private Const CLASS_NAME As String = "StringToIntegersConverter"

#Region "Methods"
#Region "Public Methods"
        ''' <summary>
        ''' Returns numbers from the given string and excludes from one string
        ''' </summary>
        ''' <param name="minuedIDsStr">
        ''' The string with the numbers to be reduced by those of subtrahendIDsStr
        ''' </param>
        ''' <param name="subtrahendIDsStr">
        ''' This is a string with numbers
        ''' </param>
        ''' <param name="delimiter">
        ''' All string numbers are separated by this delimiter
        ''' </param>
        Public Shared Function GetDifference(ByVal minuedIDsStr As String, ByVal subtrahendIDsStr As String, ByVal delimiter As String) As String
            ' Returns the positive minuend values that are absent from the subtrahend, joined with
            ' the same delimiter used to split them. Enumerable.Except yields each value once in
            ' first-seen order, so "5,3,5,7" minus "3" with "," gives "5,7".
            If String.IsNullOrWhiteSpace(minuedIDsStr) Then
                Return String.Empty
            End If

            Dim minuedIDsConverter As New StringToIntegersConverter(minuedIDsStr, delimiter)
            Dim minuedIDs_Int32Lst As List(Of Int32) = minuedIDsConverter.ConvertToList
            ' Zero and negative values are dropped here, so "0,-4" leaves nothing and the method
            ' returns an empty string.
            Dim minuedIDs As List(Of Int32) = minuedIDs_Int32Lst.Where(Function(id) id > 0).ToList
            If minuedIDs.Count = 0 Then
                Return String.Empty
            End If

            Dim subtrahendIDs As New List(Of Int32)
            ' A blank subtrahend leaves this list empty, and Except then returns every distinct
            ' positive minuend value.
            If Not String.IsNullOrWhiteSpace(subtrahendIDsStr) Then
                Dim subtrahendIDsConverter As New StringToIntegersConverter(subtrahendIDsStr, delimiter)
                Dim subtrahendIDs_Int32Lst As List(Of Int32) = subtrahendIDsConverter.ConvertToList
                subtrahendIDs = subtrahendIDs_Int32Lst.Where(Function(id) id > 0).ToList
            End If

            Dim differenceIDs As IEnumerable(Of Int32) = minuedIDs.Except(subtrahendIDs)
            GetDifference = String.Join(delimiter, differenceIDs)
        End Function

        ''' <summary>
        ''' Copies the ConvertToArray result into a new list. When the array is empty or Nothing,
        ''' IsReturnEmptyResult decides between an empty list and Nothing.
        ''' </summary>
        Public Function ConvertToList() As List(Of Int32)
            Dim result_Int32Arr() As Int32 = ConvertToArray()
            If result_Int32Arr Is Nothing OrElse result_Int32Arr.Length = 0 Then
                Return GetListResultIfSomeThingWrong()
            End If

            ConvertToList = New List(Of Int32)
            ConvertToList.AddRange(result_Int32Arr)
        End Function

        ''' <summary>
        ''' Needs StringToSplit to be set. The parameterless constructor leaves it Nothing, so
        ''' conversion takes the fallback until the property is assigned.
        ''' </summary>
        Public Function ConvertToArray() As Int32()
            If String.IsNullOrEmpty(StringToSplit) Then
                Return GetArrayResultIfSomeThingWrong()
            End If

            If Separator Is Nothing OrElse Separator.Length <> 1 Then
                Return GetArrayResultIfSomeThingWrong()
            End If

            ' StringSplitOptions.None keeps empty pieces, so "1,,2" yields "1", "" and "2". The
            ' empty piece becomes the sentinel below and is filtered out.
            Dim arrayOfStrings() As String = StringToSplit.Split(Separator, StringSplitOptions.None)
            '        arrayOfStrings("80", "38", "166", "p1", "180")
            If arrayOfStrings Is Nothing OrElse arrayOfStrings.Length = 0 Then
                Return GetArrayResultIfSomeThingWrong()
            End If

            ' Int32.TryParse uses the current culture and allows surrounding whitespace and a
            ' leading sign, so with delimiter "," the text "80, 38" still gives 80 and 38.
            Dim arrayOfInt32 As Int32() = Array.ConvertAll(Of String, Int32)(arrayOfStrings, AddressOf StringToInteger)
            '        arrayOfInt32(80, 38, 166, -1, 180)
            If arrayOfInt32 Is Nothing OrElse arrayOfInt32.Length = 0 Then
                Return GetArrayResultIfSomeThingWrong()
            End If

            '--Find ValueIfWrongString
            arrayOfInt32 = Array.FindAll(arrayOfInt32, AddressOf IsNotWrongNumber)
            '        arrayOfInt32(80, 38, 166, 180)
            If arrayOfInt32 Is Nothing OrElse arrayOfInt32.Length = 0 Then
                ' Reached when every piece failed to parse. Filtering removes values by equality,
                ' so a real number equal to ValueIfWrongString, such as "-1" under the default, is
                ' dropped too.
                Return GetArrayResultIfSomeThingWrong()
            End If

            '--Remove numbers which are the same
            If OnlyUniqueItems Then
                ' Keeps the first copy of each value in input order, so 4,2,4 becomes 4,2.
                arrayOfInt32 = RemoveRepetitiveItems(arrayOfInt32)
                If arrayOfInt32 Is Nothing OrElse arrayOfInt32.Length = 0 Then
                    Return GetArrayResultIfSomeThingWrong()
                End If
                '        arrayOfInt32(80, 38, 166, 180)
            End If

            Return arrayOfInt32
        End Function

        ''' <summary>
        ''' Rerturns string with IDs which exist in bIDsStr and missing in aIDsStr.
        ''' The returned IDs are joined to string using the delimiter.
        ''' </summary>
        ''' <param name="aIDsStr">A coma separated string containing IDs as number</param>
        ''' <param name="bIDsStr">A coma separated string containing IDs as number</param>
        ''' <param name="delimiter">The delimiter between IDs</param>
        Public Shared Function GetIdsMissingInFirst(ByVal aIDsStr As String, ByVal bIDsStr As String, ByVal delimiter As String) As String

            ' Both lists hold distinct positive values only: the helper filters positives, and the
            ' converter's default removes repeats.
            Dim aIDs As List(Of Int32) = ParsePositiveUniqueIds(aIDsStr, delimiter)
            Dim bIDs As List(Of Int32) = ParsePositiveUniqueIds(bIDsStr, delimiter)

            If bIDs.Count = 0 Then Return String.Empty

            If aIDs.Count = 0 Then Return String.Join(delimiter, bIDs)

            ' The hash set gives constant-time lookups. The filter keeps the B values absent from
            ' A, so A "1,2" and B "2,3,4" give "3,4".
            Dim aIDsHash As New HashSet(Of Int32)(aIDs)
            Dim bIDsInAIDs As IEnumerable(Of Int32) = bIDs.Where(Function(id) Not aIDsHash.Contains(id))

            Return String.Join(delimiter, bIDsInAIDs)
        End Function

        ''' <summary>
        ''' Returns the first value above zero in input order, or -1 when the text is blank or holds
        ''' no positive value; "-5,0,7,9" gives 7.
        ''' </summary>
        Public Shared Function GetFirstPositiveIdOrDefault(ByVal idsStr As String, ByVal delimiter As String) As Int32
            If String.IsNullOrWhiteSpace(idsStr) Then
                Return -1
            End If

            Dim post_Id_Int32Converter As New StringToIntegersConverter(idsStr, delimiter)
            Dim post_Id_Int32Lst As List(Of Int32) = post_Id_Int32Converter.ConvertToList
            If post_Id_Int32Lst Is Nothing OrElse post_Id_Int32Lst.Count = 0 Then
                Return -1
            Else
                For Each id As Int32 In post_Id_Int32Lst
                    If id > 0 Then Return id
                Next
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Counts distinct positive values, because the converter drops repeats by default, so
        ''' "4,4,0,9" gives 2.
        ''' </summary>
        Public Shared Function CountPositiveIds(ByVal idsStr As String, ByVal delimiter As String) As Int32
            If String.IsNullOrWhiteSpace(idsStr) Then
                Return 0
            End If

            Dim id_Int32Converter As New StringToIntegersConverter(idsStr, delimiter)
            Dim id_Int32Lst As List(Of Int32) = id_Int32Converter.ConvertToList
            If id_Int32Lst Is Nothing OrElse id_Int32Lst.Count = 0 Then
                Return 0
            Else
                Return id_Int32Lst.Where(Function(id) id > 0).Count
            End If
        End Function
#End Region ' "Public Methods"

#Region "Private Methods"
        ''' <summary>
        ''' Fallback for the list path: an empty list when IsReturnEmptyResult is True, otherwise
        ''' Nothing, which callers must then check for.
        ''' </summary>
        Private Function GetListResultIfSomeThingWrong() As List(Of Int32)
            If IsReturnEmptyResult Then
                Return (New List(Of Int32))
            Else
                Return Nothing
            End If
        End Function

        Private Function GetArrayResultIfSomeThingWrong() As Int32()
            If IsReturnEmptyResult Then
                Return (New Int32() {})
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Builds the unique sequence with List.Contains, which scans the list for each item, so
        ''' the cost grows with the square of the input length. It returns Nothing only for a
        ''' Nothing or empty input.
        ''' </summary>
        Private Function RemoveRepetitiveItems(ByVal arrInt As Int32()) As Int32()
            If arrInt Is Nothing Then Return Nothing

            Dim lst As New List(Of Int32)
            For Each Int As Int32 In arrInt
                If Not lst.Contains(Int) Then
                    lst.Add(Int)
                End If
            Next
            If lst.Count = 0 Then Return Nothing

            Dim result_Int32Arr() As Int32 = New Int32(lst.Count - 1) {}
            lst.CopyTo(result_Int32Arr)
            Return result_Int32Arr
        End Function

        ''' <summary>
        ''' Maps empty or unparseable pieces to ValueIfWrongString, so Array.ConvertAll produces one
        ''' number per piece and the bad ones can be removed afterwards by value.
        ''' </summary>
        Private Function StringToInteger(ByVal strValue As String) As Int32
            If String.IsNullOrEmpty(strValue) Then Return ValueIfWrongString
            Dim result As Int32
            If Int32.TryParse(strValue, result) Then
                Return result
            Else
                Return ValueIfWrongString
            End If
        End Function

        Private Function IsNotWrongNumber(ByVal strInt32 As Int32) As Boolean
            Return (strInt32 <> ValueIfWrongString)
        End Function

        ''' <summary>
        ''' Returns a list in every case, never Nothing: blank text or a conversion with no values
        ''' gives an empty list, and otherwise it gives the positive values.
        ''' </summary>
        Private Shared Function ParsePositiveUniqueIds(ByVal idsStr As String, ByVal delimiter As String) As List(Of Int32)
            If String.IsNullOrWhiteSpace(idsStr) Then
                Return New List(Of Int32)
            End If

            Dim idsConverter As New StringToIntegersConverter(idsStr, delimiter)
            Dim idsList As List(Of Int32) = idsConverter.ConvertToList
            If idsList Is Nothing OrElse idsList.Count = 0 Then
                Return New List(Of Int32)
            End If

            Return idsList.Where(Function(id) id > 0).ToList
        End Function
#End Region ' "Private Methods"
#End Region ' "Methods"

#Region "Propertyes"
#Region "Public Property"
        Private _StringToSplit As String
        Public Property StringToSplit() As String
            Get
                Return _StringToSplit
            End Get
            Set(ByVal value As String)
                _StringToSplit = value
            End Set
        End Property

        Private Const DEFAULT_DELIMITER As String = " "
        Private _Delimiter As String = DEFAULT_DELIMITER
        Public Property Delimiter() As String
            Get
                Return _Delimiter
            End Get
            Set(ByVal value As String)
                _Delimiter = value
            End Set
        End Property

        ''' <summary>
        ''' Wraps Delimiter in a one-element array so that String.Split splits on the whole string
        ''' rather than on its single characters.
        ''' </summary>
        Private ReadOnly Property Separator() As String()
            Get
                Return New String() {Delimiter}
            End Get
        End Property

        ''' <summary>
        ''' Sentinel that StringToInteger returns for bad pieces and ConvertToArray later filters
        ''' out. Changing it changes which real value is also removed.
        ''' </summary>
        Public Const DEFAULT_VALUE_IF_WRONG_STRING As Integer = -1
        Private _ValueIfWrongString As Int32 = DEFAULT_VALUE_IF_WRONG_STRING
        Public Property ValueIfWrongString() As Int32
            Get
                Return _ValueIfWrongString
            End Get
            Set(ByVal value As Int32)
                _ValueIfWrongString = value
            End Set
        End Property

        ''' <summary>
        ''' True makes every failed conversion return an empty array or list instead of Nothing.
        ''' </summary>
        Private _IsReturnEmptyResult As Boolean = True
        Public Property IsReturnEmptyResult() As Boolean
            Get
                Return _IsReturnEmptyResult
            End Get
            Set(ByVal value As Boolean)
                _IsReturnEmptyResult = value
            End Set
        End Property

        ''' <summary>
        ''' True makes ConvertToArray drop repeated values, keeping the first copy of each.
        ''' </summary>
        Private _OnlyUniqueItems As Boolean = True
        Public Property OnlyUniqueItems() As Boolean
            Get
                Return _OnlyUniqueItems
            End Get
            Set(ByVal value As Boolean)
                _OnlyUniqueItems = value
            End Set
        End Property
#End Region ' "Public Property"
#End Region ' "Propertyes"

#Region "Constructors"
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The optional parameters repeat the property defaults, so New(text) behaves like the
        ''' parameterless constructor followed by setting StringToSplit.
        ''' </summary>
        Public Sub New(ByVal stringToSplit As String, Optional ByVal delimiter As String = DEFAULT_DELIMITER,
                Optional ByVal valueIfWrongString As Integer = DEFAULT_VALUE_IF_WRONG_STRING,
                Optional ByVal isReturnEmptyResult As Boolean = True, Optional ByVal onlyUniqueItems As Boolean = True)
            Me.StringToSplit = stringToSplit
            Me.Delimiter = delimiter
            Me.ValueIfWrongString = valueIfWrongString
            Me.IsReturnEmptyResult = isReturnEmptyResult
            Me.OnlyUniqueItems = onlyUniqueItems
        End Sub
#End Region ' "Constructors"
    End Class ' Public Class StringToIntegersConverter
End Namespace
