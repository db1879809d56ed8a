Namespace Fundamentals.Enums
    ''' <summary>
    ''' Operator of one condition row. Equals is 0, the operator a stored event condition writes
    ''' with the text "=". Equals ("=") and Equal (a word), and NotEqual ("&lt;&gt;") and NotEquals,
    ''' are separate members. The other names the condition rows use for the same operator (Less
    ''' for LessThen, In for InList, IsBlank for IsEmpty, ...) are other names of the same value.
    ''' The rest are numbered in order of first use.
    ''' </summary>
    Public Enum Operations
        [Equals] = 0
        Contains = 1
        NotContains = 2
        StartsWith = 3
        NotStartsWith = 4
        EndsWith = 5
        NotEndsWith = 6
        InList = 7
        [In] = InList
        LessThen = 8
        Less = LessThen
        LessThenOrEqual = 9
        LessEqual = LessThenOrEqual
        MoreThen = 10
        Great = MoreThen
        MoreThenOrEqual = 11
        GreatEqual = MoreThenOrEqual
        NotEqual = 12
        ContainsEach = 13
        PickerContainAll = ContainsEach
        DoesNotContainAny = 14
        PickerNOTContainAny = DoesNotContainAny
        Equal = 15
        NotEquals = 16
        IsEmpty = 17
        IsBlank = IsEmpty
        NotInList = 18
        NotIn = NotInList
        PickerEqual = 19
        NotPickerEqual = 20
    End Enum
End Namespace
