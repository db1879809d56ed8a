Namespace Fundamentals.Enums
    ''' <summary>
    ''' Operator of one condition row. Equals is 0, the operator a stored event condition writes
    ''' with the text "=". Equals ("=") and Equal (a word), and NotEqual ("&lt;&gt;") and NotEquals,
    ''' are separate members. The other names the condition rows use for the same operator (Less
    ''' for LessThen, In for InList, IsBlank for IsEmpty, ...) are other names of the same value.
    ''' The rest are numbered in order of first use.
    ''' Within one value the names stand in the order that makes ToString (under Mono) give the main name,
    ''' the one without the "another name of" remark; adding members can change that, so check it again.
    ''' </summary>
    Public Enum Operations
        [Equals] = 0
        Contains = 1
        NotContains = 2
        StartsWith = 3
        NotStartsWith = 4
        EndsWith = 5
        NotEndsWith = 6
        [In] = 7 ' another name of InList
        InList = 7
        Less = 8 ' another name of LessThen
        LessThen = 8
        LessEqual = 9 ' another name of LessThenOrEqual
        LessThenOrEqual = 9
        Great = 10 ' another name of MoreThen
        MoreThen = 10
        GreatEqual = 11 ' another name of MoreThenOrEqual
        MoreThenOrEqual = 11
        NotEqual = 12
        ContainsEach = 13
        PickerContainAll = 13 ' another name of ContainsEach
        DoesNotContainAny = 14
        PickerNOTContainAny = 14 ' another name of DoesNotContainAny
        Equal = 15
        NotEquals = 16
        IsEmpty = 17
        IsBlank = 17 ' another name of IsEmpty
        NotInList = 18
        NotIn = 18 ' another name of NotInList
        PickerEqual = 19
        NotPickerEqual = 20
    End Enum
End Namespace
