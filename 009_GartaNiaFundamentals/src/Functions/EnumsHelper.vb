' Wraps one enum type given at construction and converts between that enum's integer ids,
' delimited id strings and display labels. The type is matched by its simple name against four
' known enums, and the result is cached in _TypeOfEnumType on first use. Any other enum makes the
' label and validation methods throw NotImplementedException. Text flows through
' StringToIntegerList into a list, then IntegerListToNamesString labels each id via
' ConvertEnumItemToLabeledName, collapsing a list that covers every value to ALL_ITEMS_INDICATOR
' when asked. GetEnumIdByLabeledName does the reverse lookup, and CheckValidItemsIdsString
' validates a stored id string, with stricter rules for GeometryTypes.
Imports System.Text
Imports GartaNia.CommonEnums
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.Designer.Localization
Imports GartaNia.Fundamentals.Model.Designer.Activity
Namespace Functions
    Public Class EnumsHelper
        Public Sub New(enumType As Type)
            ' Null is rejected here so every later member can use EnumType without its own check.
            If enumType Is Nothing Then Throw New NullReferenceException("Functions.EnumsHelper: Argument enumType cannot be null")
            _EnumType = enumType
        End Sub
        Public ReadOnly Property TypeOfEnumType As TypeEnum
            Get
                ' Unknow means "not resolved yet"; because the Else branch throws, a successful
                ' get never leaves Unknow behind, so the name match runs only once per instance.
                If _TypeOfEnumType = TypeEnum.Unknow Then
                    ' Matching is by simple Name, not by Type, so an enum with the same name in
                    ' another namespace resolves to the same case.
                    Select Case EnumType.Name
                        Case GetType(LocalizationTypes).Name
                            _TypeOfEnumType = TypeEnum.LocalizationTypes
                        Case GetType(GeometryTypes).Name
                            _TypeOfEnumType = TypeEnum.GeometryTypes
                        Case GetType(ActivityType).Name
                            _TypeOfEnumType = TypeEnum.ActivityType
                        Case GetType(DocumentType).Name
                            _TypeOfEnumType = TypeEnum.DocumentType
                        Case Else
                            Throw New NotImplementedException($"Debug exception: Not implemented case for EnumType {EnumType.Name}")
                    End Select
                End If
                Return _TypeOfEnumType
            End Get
        End Property
        Private _TypeOfEnumType As TypeEnum = TypeEnum.Unknow
        Public Enum TypeEnum
            Unknow
            LocalizationTypes
            GeometryTypes
            ActivityType
            DocumentType
        End Enum

        ''' <summary>
        ''' Each known enum needs its own CType so the matching EnumValueToString overload is
        ''' chosen. An id that is not defined, e.g. 999, sets the flag and ends in the exception
        ''' below instead of returning an empty label.
        ''' </summary>
        Public Function ConvertEnumItemToLabeledName(item As Integer) As String
            Dim IsEnumDefined As Boolean = False
            Dim resString As String = String.Empty

            Select Case TypeOfEnumType
                Case TypeEnum.LocalizationTypes
                    If [Enum].IsDefined(EnumType, item) Then
                        resString = EnumValueToLabel.EnumValueToString(CType(item, LocalizationTypes))
                    Else
                        IsEnumDefined = True
                    End If
                Case TypeEnum.GeometryTypes
                    If [Enum].IsDefined(EnumType, item) Then
                        resString = EnumValueToLabel.EnumValueToString(CType(item, GeometryTypes))
                    Else
                        IsEnumDefined = True
                    End If
                Case TypeEnum.ActivityType
                    If [Enum].IsDefined(EnumType, item) Then
                        resString = EnumValueToLabel.EnumValueToString(CType(item, ActivityType))
                    Else
                        IsEnumDefined = True
                    End If
                Case TypeEnum.DocumentType
                    If [Enum].IsDefined(EnumType, item) Then
                        resString = EnumValueToLabel.EnumValueToString(CType(item, DocumentType))
                    Else
                        IsEnumDefined = True
                    End If
                Case Else
                    Throw New NotImplementedException($"Debug exception: Not implemented case ""{EnumType.Name}"" for ConvertEnumItemToString")
            End Select

            If IsEnumDefined Then Throw New NotImplementedException($"Debug exception: Item ""{item}"" not IsDefined in ConvertEnumItemToString")

            Return resString
        End Function

        ''' <summary>
        ''' Each character of valueDelimiter is a separator, because of ToCharArray. Parts that do
        ''' not parse are skipped silently, and duplicates keep their first position only, so
        ''' "3;1;x;3" with ";" gives [3, 1]. Null or blank input gives an empty list.
        ''' </summary>
        Public Function StringToIntegerList(value As String, valueDelimiter As String) As List(Of Integer)
            Dim resultList As List(Of Integer) = New List(Of Integer)

            If value Is Nothing OrElse String.IsNullOrEmpty(value.Trim) Then
                Return resultList
            End If
            Dim parts As String() = value.Split(valueDelimiter.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
            If parts Is Nothing OrElse parts.Length = 0 Then
                Return resultList
            End If
            Dim itemId As Integer
            For Each part In parts
                If Not String.IsNullOrEmpty(part) AndAlso Integer.TryParse(part, itemId) AndAlso Not resultList.Contains(itemId) Then
                    resultList.Add(itemId)
                End If
            Next
            Return resultList
        End Function
        ''' <summary>
        ''' Duplicates and order are kept as given. Each item gets a trailing delimiter, then the
        ''' last one is cut by its length, so [1, 2] with ";" goes from "1;2;" to "1;2".
        ''' </summary>
        Public Function IntegerListToString(intList As List(Of Integer), valueDelimiter As String) As String
            If intList Is Nothing OrElse intList.Count = 0 Then Return String.Empty
            Dim result As StringBuilder = New StringBuilder()
            For Each item In intList
                result.Append(item.ToString + valueDelimiter)
            Next
            If result.Length > 0 Then result.Length -= valueDelimiter.Length
            Return result.ToString
        End Function

        'NamesString is the string of EnumNames separated by Delimeter
        Public Function IntegerListToNamesString(value As List(Of Integer), namesDelimiter As String, forAllItemsReturnCommonExpression As Boolean) As String
            ' An empty delimiter falls back to "; ".
            If String.IsNullOrEmpty(namesDelimiter) Then namesDelimiter = "; "

            If value Is Nothing OrElse value.Count = 0 Then Return String.Empty
            Dim resultString As String = String.Empty

            ' The Select lists all four known types; for any other type the TypeOfEnumType getter
            ' has already thrown.
            If forAllItemsReturnCommonExpression Then
                Select Case TypeOfEnumType
                    Case TypeEnum.LocalizationTypes, TypeEnum.GeometryTypes, TypeEnum.ActivityType, TypeEnum.DocumentType
                        ' The check ignores extra ids, so any list that holds every defined value
                        ' returns the sentinel instead of names.
                        If IsIntegerListContaineAllValues(value) Then
                            Return ALL_ITEMS_INDICATOR
                        End If
                End Select
            End If

            For Each item As Integer In value

                ' Undefined ids are skipped here, so the call below never reaches its "not
                ' IsDefined" exception.
                If [Enum].IsDefined(EnumType, item) Then
                    Dim name As String = ConvertEnumItemToLabeledName(item)
                    resultString = resultString & name & namesDelimiter
                End If
            Next
            ' TrimEnd removes the whole trailing run of any delimiter characters, so "A; B; " with
            ' "; " becomes "A; B".
            If Not String.IsNullOrEmpty(resultString) Then resultString = resultString.TrimEnd(namesDelimiter.ToCharArray)

            Return resultString
        End Function

        'ItemsString is the string of EnumItems separated by Delimeters (LocalizationTypeID, ActivityTypeID, etc....) for example "1;2;3;4;"
        'Names string is the string of EnumNames separated by Delimeter
        Public Function IntegerItemsStringToNamesString(itemsString As String, itemsDelimiter As String, namesDelimiter As String, forAllItemsReturnCommonExpression As Boolean) As String
            ' Both delimiters get defaults here; the parsing and labeling rules of
            ' StringToIntegerList and IntegerListToNamesString then apply unchanged.
            If String.IsNullOrEmpty(itemsDelimiter) Then itemsDelimiter = ";"
            If String.IsNullOrEmpty(namesDelimiter) Then namesDelimiter = "; "

            If String.IsNullOrEmpty(itemsString) Then Return String.Empty
            Dim itemsList As List(Of Integer) = StringToIntegerList(itemsString, itemsDelimiter)
            If itemsList Is Nothing OrElse itemsList.Count = 0 Then Return String.Empty
            Dim resultString As String = String.Empty
            Return IntegerListToNamesString(itemsList, namesDelimiter, forAllItemsReturnCommonExpression)
        End Function
        ''' <summary>
        ''' Ids come in Enum.GetValues order, sorted by value, so values 1, 2 and 4 give "1;2;4".
        ''' Each value must convert to Integer.
        ''' </summary>
        Public Function GetAllItemsIdsString(itemsDelimiter As String) As String
            If String.IsNullOrEmpty(itemsDelimiter) Then itemsDelimiter = ";"
            Dim resultString As String = String.Empty
            For Each value As Integer In [Enum].GetValues(EnumType)
                resultString = resultString & value.ToString & itemsDelimiter
            Next
            If Not String.IsNullOrEmpty(resultString) Then resultString = resultString.TrimEnd(itemsDelimiter.ToCharArray)
            Return resultString
        End Function

        ''' <summary>
        ''' Labels every enum value in turn and returns the first whose label equals itemName.
        ''' Nothing is returned when no label matches, and an unknown enum type throws through the
        ''' label call.
        ''' </summary>
        Public Function GetEnumIdByLabeledName(itemName As String) As Integer?
            For Each value As Integer In [Enum].GetValues(EnumType)
                Dim name As String = ConvertEnumItemToLabeledName(value)
                If Not String.IsNullOrEmpty(name) AndAlso name = itemName Then
                    Return value
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' True only when every defined value is present in the list; a null or empty list is False
        ''' even for an enum with no values.
        ''' </summary>
        Public Function IsIntegerListContaineAllValues(value As List(Of Integer)) As Boolean
            If value Is Nothing OrElse value.Count = 0 Then Return False
            For Each item As Integer In [Enum].GetValues(EnumType)
                If Not value.Contains(item) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Unlike StringToIntegerList, a single part that does not parse rejects the whole string.
        ''' Ids are not checked against the enum. Null or blank input is valid except for
        ''' GeometryTypes, so "2;x" is False and "" is True for any other enum.
        ''' </summary>
        Public Function CheckValidItemsIdsString(itemsString As String, itemsDelimiter As String) As Boolean
            Dim canBeNull As Boolean = True
            Select Case TypeOfEnumType
                Case TypeEnum.GeometryTypes
                    canBeNull = False
            End Select

            If canBeNull And (itemsString Is Nothing OrElse String.IsNullOrEmpty(itemsString.Trim)) Then Return True
            If itemsString Is Nothing Then Return False

            Dim parts As String() = itemsString.Split(itemsDelimiter.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
            If parts Is Nothing OrElse parts.Length = 0 Then
                ' A string made only of delimiters, such as ";;", is valid exactly when empty
                ' input is allowed.
                Return canBeNull
            End If
            Dim tmpList As List(Of Integer) = New List(Of Integer)
            Dim itemId As Integer
            For Each part In parts
                If String.IsNullOrEmpty(part) Then Return False
                If Not Integer.TryParse(part, itemId) Then Return False
                tmpList.Add(itemId)
            Next
            If Not canBeNull AndAlso tmpList.Count = 0 Then Return False
            Select Case TypeOfEnumType
                Case TypeEnum.GeometryTypes
                    ' For GeometryTypes the parsed ids must include Polygon's value; other ids are
                    ' accepted alongside it.
                    If Not tmpList.Contains(Localization.GeometryTypes.Polygon) Then Return False
            End Select
            Return True
        End Function

        Private ReadOnly Property EnumType As Type
            Get
                Return _EnumType
            End Get
        End Property
        Private _EnumType As Type
        ''' <summary>
        ''' Sentinel returned by IntegerListToNamesString when the list covers every value; callers
        ''' compare against this constant rather than parsing it.
        ''' </summary>
        Public Const ALL_ITEMS_INDICATOR As String = "2,718281828 All items of current enum 3,1415926535"
    End Class


End Namespace
