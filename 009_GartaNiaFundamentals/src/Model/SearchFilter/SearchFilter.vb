' Wraps an ordered list of SearchFilterItem objects and renders it three ways. ToString joins each
' enabled non-map item's ToFilter output with " and ". ToRawFilter joins their RawFilter values
' with spaces. GeometryQuery returns the first map item's filter on its own. Noise words and the
' phonetic flag are Shared, so SetNoiseLists on any instance changes what every SearchFilter
' passes to its items. Shared helpers scan a dictionary of items for the highest filter position
' or for meta-form fields, and the item list round-trips through XML under the name
' "SearchFilter".
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.dtSearch
Imports System.Xml
Imports System.Text
Namespace Model.SearchFilter
Public Class SearchFilter : Inherits GartaNia.Fundamentals.Model.GartaNiaObject
#Region " Private Fields "
    Private _SearchFilterItems As GartaNiaObjectList(Of SearchFilterItem)
    Private _NoiseLists As GartaNiaObjectList(Of DtSearchNoiseList)
    ''' <summary>
    ''' Shared by all instances and replaced whenever SetNoiseLists runs. Nothing makes
    ''' RemoveNoiseWordsFromString return its input unchanged.
    ''' </summary>
    Public Shared NoiseWords As List(Of String)
#End Region
#Region " Constructors "
    Public Shared Shadows Function Create(ByVal provider As Provider, ByVal searchFilterItems As GartaNiaObjectList(Of SearchFilterItem)) As SearchFilter
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New SearchFilter(provider, searchFilterItems)
    End Function
#End Region
#Region " Public Properties "
    Public Property SearchFilterItems() As GartaNiaObjectList(Of SearchFilterItem)
        Get
            Return _SearchFilterItems
        End Get
        Set(ByVal Value As GartaNiaObjectList(Of SearchFilterItem))
            _SearchFilterItems = Value
        End Set
    End Property
    Private Property StoredNoiseLists() As GartaNiaObjectList(Of DtSearchNoiseList)
        Get
            Return _NoiseLists
        End Get
        Set(ByVal Value As GartaNiaObjectList(Of DtSearchNoiseList))
            _NoiseLists = Value
        End Set
    End Property
    ''' <summary>
    ''' Shared flag passed as the first argument to each item's ToFilter in ToString.
    ''' </summary>
    Public Shared Property SearchPhonetic() As Boolean
#End Region
#Region " Public Methods "
    Private Function NoiseStringToWords(ByVal noiseString As String) As List(Of String)
        If Not String.IsNullOrEmpty(noiseString) Then
            Dim result As List(Of String) = New List(Of String)
            ' Only CRLF pairs become spaces; a lone line feed stays inside a word. For example, "a
            ' b<CRLF>c" yields a, b and c, because the empty pieces from doubled spaces are
            ' dropped. Nothing or empty input returns Nothing.
            noiseString = noiseString.Replace(ControlChars.CrLf, " ")
            Dim words() As String = noiseString.Split(" "c)
            If words IsNot Nothing Then
                Dim word As String
                For Each word In words
                    If Not String.IsNullOrEmpty(word) Then
                        result.Add(word)
                    End If
                Next
                Return result
            End If
        End If
        Return Nothing
    End Function
    Public Sub SetNoiseLists(ByVal noiseLists As GartaNiaObjectList(Of DtSearchNoiseList))
        If noiseLists IsNot Nothing Then
            ' The shared list is rebuilt from scratch, keeping each word's case as stored; passing
            ' Nothing clears it.
            NoiseWords = New List(Of String)
            Dim noiseList As DtSearchNoiseList
            For Each noiseList In noiseLists
                Dim words As List(Of String) = NoiseStringToWords(noiseList.NoiseList)
                If words IsNot Nothing Then NoiseWords.AddRange(words)
            Next
        Else
            NoiseWords = Nothing
        End If

    End Sub
    Private Shared Function IsWordBoolConnector(ByVal word As String) As Boolean
        If Not String.IsNullOrEmpty(word) Then
            word = word.ToLower
            word = word.Trim
            ' The comparison ignores case and surrounding spaces, so " AND" also counts as a
            ' connector.
            Return word.Equals("and") OrElse word.Equals("or") OrElse word.Equals("not")
        End If
        Return False
    End Function
    Public Shared Function RemoveNoiseWordsFromString(ByVal inputString As String, ByVal noiseWords As List(Of String)) As String
        If noiseWords Is Nothing Then Return inputString
        ' inputString must not be Nothing. Only the lower-cased word is looked up, so noise
        ' entries must be lower case to match. Connectors survive even when listed.
        Dim words() As String = inputString.Split(" "c)
        Dim result As StringBuilder = New StringBuilder
        Dim word As String
        For Each word In words
            If Not (noiseWords.Contains(word.ToLower)) OrElse IsWordBoolConnector(word) Then
                ' Each kept word is followed by a space, so the result ends with one. For example,
                ' "The cat AND dog" with {"the","and"} gives "cat AND dog ".
                result.Append(word)
                result.Append(" ")
            End If
        Next
        Return result.ToString()
    End Function
    Public Overrides Sub Reload()
        '  No database stored information about the SearchFilter object
    End Sub
    Public Shared Function GetLastFilterPosition(ByVal searchFilterItems As GartaNiaDictionary(Of SearchFilterItem, Boolean)) As Integer
        ' Returns 0 for Nothing or an empty dictionary, and also when every position is 0 or
        ' below.
        Dim fltrPos As Integer = 0

        If searchFilterItems IsNot Nothing Then
            For Each item As KeyValuePair(Of SearchFilterItem, Boolean) In searchFilterItems
                If item.Key.FilterPosition > fltrPos Then
                    fltrPos = item.Key.FilterPosition
                End If
            Next
        End If

        Return fltrPos
    End Function
    Public Shared Function GetFilterFields(ByVal searchFilterItems As GartaNiaDictionary(Of SearchFilterItem, Boolean)) As List(Of String)
        Dim result As New List(Of String)
        If searchFilterItems IsNot Nothing Then
            Dim item As KeyValuePair(Of SearchFilterItem, Boolean)

            For Each item In searchFilterItems

                ' Only meta-form items contribute names. A field used by several items appears
                ' once per item.
                If TypeOf (item.Key) Is SearchFilterMetaForms Then
                    Dim metaFormsFilter As SearchFilterMetaForms = CType(item.Key, SearchFilterMetaForms)

                    If metaFormsFilter.FieldDictionary IsNot Nothing AndAlso metaFormsFilter.FieldDictionary.Count > 0 Then
                        For Each filterField In metaFormsFilter.FieldDictionary
                            result.Add(filterField.Key.Name)
                        Next
                    End If
                End If
            Next
        End If
        Return result
    End Function
    Public Shared Function GetFilterMetaForms(ByVal searchFilterItems As GartaNiaDictionary(Of SearchFilterItem, Boolean), ByVal fieldName As String) As SearchFilterMetaForms
        If searchFilterItems IsNot Nothing Then
            Dim item As KeyValuePair(Of SearchFilterItem, Boolean)

            For Each item In searchFilterItems
                If TypeOf (item.Key) Is SearchFilterMetaForms Then
                    Dim metaFormsFilter As SearchFilterMetaForms = CType(item.Key, SearchFilterMetaForms)
                    If metaFormsFilter.FieldDictionary IsNot Nothing AndAlso metaFormsFilter.FieldDictionary.Count > 0 Then
                        For Each filterField In metaFormsFilter.FieldDictionary
                            ' Names are matched case-insensitively, and the first item holding the
                            ' field wins. fieldName must not be Nothing.
                            If filterField.Key.Name.ToLower.Equals(fieldName.ToLower) Then
                                Return CType(item.Key, SearchFilterMetaForms)
                            End If
                        Next
                    End If
                End If
            Next
        End If

        Return Nothing
    End Function

    Public Function ToRawFilter() As String
        Dim result As String = String.Empty

        If _SearchFilterItems IsNot Nothing Then
            Dim index As Integer

            For index = 0 To _SearchFilterItems.Count - 1
                ' Only include SearchFilterItems that are Enabled.
                If _SearchFilterItems(index).Enabled AndAlso Not TypeOf _SearchFilterItems.Item(index) Is SearchFilterMap Then
                    result = result & _SearchFilterItems(index).RawFilter & " "
                End If
            Next
            ' The list of items is kept in order, and the trailing space from the last item is
            ' trimmed away.
            result = result.Trim
        End If

        Return result
    End Function
    Public Overrides Function ToString() As String
        Dim result As String = String.Empty

        If _SearchFilterItems IsNot Nothing Then
            Dim index As Integer

            For index = 0 To _SearchFilterItems.Count - 1
                ' Only include SearchFilterItems that are Enabled.
                If _SearchFilterItems(index).Enabled AndAlso Not TypeOf _SearchFilterItems.Item(index) Is SearchFilterMap Then
                    result = result & _SearchFilterItems(index).ToFilter(SearchPhonetic, NoiseWords)

                    ' " and " is skipped after the last index, while result is still empty, or
                    ' when result already ends in the word "and". The leading space makes a result
                    ' of just "and" count too. An item that returns an empty filter therefore adds
                    ' no second connector.
                    If index <> _SearchFilterItems.Count - 1 AndAlso result.Length > 0 AndAlso Not (" " & result.Trim).EndsWith(" and") Then
                        result = result & " and "
                    End If
                End If
            Next
            result = result.Trim
            ' Removes the " and " left when the items after the last rendered one are disabled or
            ' maps. For example, "x and " from item A with a disabled item B becomes "x".
            If result.EndsWith(" and") Then result = result.Substring(0, result.Length - 4).Trim
        End If
        Return result
    End Function


    Public Function GeometryQuery() As String
        If _SearchFilterItems IsNot Nothing Then
            Dim index As Integer

            For index = 0 To _SearchFilterItems.Count - 1
                If TypeOf (_SearchFilterItems.Item(index)) Is SearchFilterMap Then
                    ' Only the first map item is used, with phonetic search off and no noise
                    ' words.
                    Return _SearchFilterItems(index).ToFilter(False, Nothing)
                End If
            Next
        End If

        Return String.Empty
    End Function

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        If _SearchFilterItems IsNot Nothing Then
            ' The items are written under the parent, and the parent itself is returned rather
            ' than a new child. Nothing is written when the list is Nothing.
            _SearchFilterItems.ToXml(parentElement, GetType(SearchFilter).Name)
        End If

        Return parentElement
    End Function
    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As SearchFilter
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' Reads the list back under the same type-name element that ToXml writes.
        Return New SearchFilter(provider) With {._SearchFilterItems = GartaNiaObjectList(Of SearchFilterItem).FromXml(provider.SearchFilterItem, currentElement, GetType(SearchFilter).Name)}
    End Function
#End Region
#Region " Friend Methods "
    Friend Sub New(ByVal provider As Provider, ByVal searchFilterItems As GartaNiaObjectList(Of SearchFilterItem))
        MyBase.New(provider)

        ' Stores the list as given, which may be Nothing; every renderer then returns an empty
        ' string.
        Me._SearchFilterItems = searchFilterItems
    End Sub
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)

        ' Starts with an empty list, so FromXml's initializer replaces a real object, not Nothing.
        Me._SearchFilterItems = New GartaNiaObjectList(Of SearchFilterItem)()
    End Sub
#End Region
End Class
End Namespace
