' Defines a family of mutable generic holder classes for two through nine values of independent
' types, each value exposed as a read/write property named by its position. Every class can render
' its values as one string through ToStringProp. That string comes either from a caller-supplied
' formatting delegate stored in ToStringFunc or from joining the non-Nothing values with "; " in
' position order. Only the two- and three-value classes override Equals, comparing position by
' position, and only the two-value class overrides ToString, returning just its second value. No
' state is shared between instances or classes, and values can be set in any order before
' formatting or comparing.
Namespace Fundamentals.PseudoTuples
    ''' <summary>
    ''' Holds a pair of values. The DebuggerDisplay attribute makes the debugger show both
    ''' properties, for example T1Prop-5; T2Prop-abc, instead of the type name.
    ''' </summary>
    <DebuggerDisplay("T1Prop-{T1Prop}; T2Prop-{T2Prop}")>
    Public Class PseudoTuple(Of T1, T2)

        ''' <summary>
        ''' Leaves both values at their type defaults: Nothing for reference types, 0 for numeric
        ''' types. A PseudoTuple(Of Integer, String) built this way therefore formats through
        ''' ToStringProp as "0".
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Assigns through the public properties, so values stored here and values set later are
        ''' held the same way. No argument is checked, and Nothing is accepted in either position.
        ''' </summary>
        Sub New(t1 As T1, t2 As T2)
            Me.T1Prop = t1
            Me.T2Prop = t2
        End Sub

        ''' <summary>
        ''' A mutable object assigned here is held by reference, so later changes to that object
        ''' show up in ToStringProp and Equals.
        ''' </summary>
        Private _T1Prop As T1
        Public Property T1Prop As T1
            Get
                Return _T1Prop
            End Get
            Set(value As T1)
                _T1Prop = value
            End Set
        End Property

        ''' <summary>
        ''' Second value; it is the only one ToString reads.
        ''' </summary>
        Private _T2Prop As T2
        Public Property T2Prop As T2
            Get
                Return _T2Prop
            End Get
            Set(value As T2)
                _T2Prop = value
            End Set
        End Property

        ''' <summary>
        ''' Optional per-instance formatter that receives this tuple. When set, it takes over
        ''' ToStringProp entirely. The constructors never set it, so it starts as Nothing.
        ''' </summary>
        Private _ToStringFunc As Func(Of PseudoTuple(Of T1, T2), String)
        ''' <summary>
        ''' Assigning Nothing here restores the built-in join on the next read of ToStringProp.
        ''' </summary>
        Public Property ToStringFunc As Func(Of PseudoTuple(Of T1, T2), String)
            Get
                Return _ToStringFunc
            End Get
            Set(value As Func(Of PseudoTuple(Of T1, T2), String))
                _ToStringFunc = value
            End Set
        End Property

        Private _ToStringProp As String
        ''' <summary>
        ''' Computed on every read with nothing cached, so it always reflects the current values and
        ''' the current ToStringFunc.
        ''' </summary>
        Public ReadOnly Property ToStringProp As String
            Get
                ' A non-Nothing delegate wins even when every value is Nothing, so the formatter
                ' must handle empty positions itself.
                If Not IsNothing(Me.ToStringFunc) Then
                    ' Whatever the delegate returns, including Nothing, is passed back unchanged.
                    ' Any exception it throws propagates to whoever reads the property.
                    Return Me.ToStringFunc.Invoke(Me)
                Else
                    ' Starting from an empty string means a tuple whose values are both Nothing
                    ' yields "" rather than Nothing.
                    Dim ToStringRsltTemp As String = String.Empty

                    ' IsNothing boxes the value, so for a non-nullable value type such as Integer
                    ' this check always passes and 0 is printed. Only reference types and Nullable
                    ' values without a value are skipped.
                    If Not IsNothing(Me.T1Prop) Then
                        ToStringRsltTemp = Me.T1Prop.ToString
                    End If

                    If Not IsNothing(Me.T2Prop) Then
                        ' The separator depends on the text accumulated so far, not on whether the
                        ' first value existed. T1Prop = Nothing with T2Prop = "b" gives "b". A
                        ' T1Prop whose ToString is "" also gives "b", with no leading "; ". T1Prop
                        ' = 3 with T2Prop = "b" gives "3; b".
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ' ToString is only called after the Nothing check, so a Nothing value
                        ' never throws here. An exception thrown by the value's own ToString still
                        ' propagates.
                        ToStringRsltTemp = ToStringRsltTemp & Me.T2Prop.ToString
                    End If

                    Return ToStringRsltTemp
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns only the second value's text and ignores both the first value and ToStringFunc.
        ''' For example, T1Prop = 1 with T2Prop = "x" gives "x". String concatenation or
        ''' interpolation of the whole object therefore shows only the second value; ToStringProp
        ''' gives the combined form.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Not IsNothing(Me.T2Prop) Then
                Return Me.T2Prop.ToString
            Else
                ' A missing second value yields an empty string rather than Nothing, so the result
                ' can be concatenated directly.
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Compares position by position. Two values at the same position count as equal when both
        ''' are Nothing, or when the receiver's value accepts the other through its own Equals, so
        ''' element overrides decide (two Strings compare by content).
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            ' TryCast yields Nothing for Nothing, for unrelated objects and for other closed
            ' generic types. A PseudoTuple(Of Long, String) therefore never equals a
            ' PseudoTuple(Of Integer, String), even when the numbers match, and each of these
            ' cases returns False.
            Dim objTemp As PseudoTuple(Of T1, T2) = TryCast(obj, PseudoTuple(Of T1, T2))
            If IsNothing(objTemp) Then
                Return False
            End If

            ' Exactly one side holding Nothing is an immediate mismatch. For example, (Nothing,
            ' "a") against ("x", "a") returns False without any Equals being called.
            If (Not IsNothing(objTemp.T1Prop) And (IsNothing(Me.T1Prop))) _
                Or (IsNothing(objTemp.T1Prop) And Not (IsNothing(Me.T1Prop))) Then
                Return False
            End If

            ' Running result. Once a position compares unequal it stays False. The
            ' Nothing-mismatch checks below still run, but they can only return False, which
            ' agrees with it.
            Dim ObjsEqualTrig As Boolean = True

            If ObjsEqualTrig Then
                ' When both sides are Nothing this block is skipped and the result stays True, so
                ' (Nothing, Nothing) equals (Nothing, Nothing).
                If Not IsNothing(objTemp.T1Prop) And Not IsNothing(Me.T1Prop) Then
                    ' For a value type the other value is boxed and the type's own Equals compares
                    ' by value, so 5 and 5 are equal regardless of boxing.
                    ObjsEqualTrig = Me.T1Prop.Equals(objTemp.T1Prop)
                End If
            End If

            ' Same mismatch rule for the second position. It may run after the first comparison
            ' has already failed, which changes nothing because it also yields False.
            If (Not IsNothing(objTemp.T2Prop) And (IsNothing(Me.T2Prop))) _
               Or (IsNothing(objTemp.T2Prop) And Not (IsNothing(Me.T2Prop))) Then
                Return False
            End If

            ' This guard skips the second element's Equals once the first position has already
            ' failed, so no element Equals runs after a mismatch.
            If ObjsEqualTrig Then
                If Not IsNothing(objTemp.T2Prop) And Not IsNothing(Me.T2Prop) Then
                    ' Example: (1, "x") against (1, "y"). The first step leaves True, String's
                    ' Equals then gives False, and that is what is returned.
                    ObjsEqualTrig = Me.T2Prop.Equals(objTemp.T2Prop)
                End If
            End If

            Return ObjsEqualTrig
        End Function

    End Class

    ''' <summary>
    ''' Three-value holder with the same formatting and position-wise equality as the pair class. It
    ''' has no ToString override, so ToString falls back to Object's output of the type name.
    ''' </summary>
    <DebuggerDisplay("T1Prop-{T1Prop}; T2Prop-{T2Prop}; T3Prop-{T3Prop}")>
    Public Class PseudoTuple(Of T1, T2, T3)

        ''' <summary>
        ''' Values start at their type defaults. A fresh PseudoTuple(Of String, Integer, String)
        ''' formats as "0" because only the Integer position is non-Nothing.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Each argument is stored as given, in position order, and Nothing is allowed in any
        ''' reference-type position.
        ''' </summary>
        Sub New(t1 As T1, t2 As T2, t3 As T3)
            Me.T1Prop = t1
            Me.T2Prop = t2
            Me.T3Prop = t3
        End Sub

        Private _T1Prop As T1
        Public Property T1Prop As T1
            Get
                Return _T1Prop
            End Get
            Set(value As T1)
                _T1Prop = value
            End Set
        End Property

        Private _T2Prop As T2
        Public Property T2Prop As T2
            Get
                Return _T2Prop
            End Get
            Set(value As T2)
                _T2Prop = value
            End Set
        End Property

        Private _T3Prop As T3
        Public Property T3Prop As T3
            Get
                Return _T3Prop
            End Get
            Set(value As T3)
                _T3Prop = value
            End Set
        End Property

        ''' <summary>
        ''' Per-instance formatter that receives this tuple. It replaces the default join
        ''' completely, so separators and ordering are entirely up to the delegate.
        ''' </summary>
        Private _ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3), String)
        Public Property ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3), String)
            Get
                Return _ToStringFunc
            End Get
            Set(value As Func(Of PseudoTuple(Of T1, T2, T3), String))
                _ToStringFunc = value
            End Set
        End Property

        Private _ToStringProp As String
        ''' <summary>
        ''' Rebuilt on each read from the current values; no result is stored between reads.
        ''' </summary>
        Public ReadOnly Property ToStringProp As String
            Get
                If Not IsNothing(Me.ToStringFunc) Then
                    Return Me.ToStringFunc.Invoke(Me)
                Else
                    ' Join example: ("a", Nothing, 7) gives "a; 7", and (Nothing, Nothing, 7)
                    ' gives "7", because a separator is only added when text already exists.
                    Dim ToStringRsltTemp As String = String.Empty

                    If Not IsNothing(Me.T1Prop) Then
                        ToStringRsltTemp = Me.T1Prop.ToString
                    End If

                    If Not IsNothing(Me.T2Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T2Prop.ToString
                    End If

                    ' A second value with empty text still leaves "a; " behind, so ("a", "", "c")
                    ' gives "a; ; c".
                    If Not IsNothing(Me.T3Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T3Prop.ToString
                    End If

                    Return ToStringRsltTemp
                End If
            End Get
        End Property

        ''' <summary>
        ''' Applies the pair version's rules, extended to a third position. Nothing matches only
        ''' Nothing, otherwise the receiver's element Equals decides, and the first unequal position
        ''' fixes the result at False.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            ' An instance of a different arity is a different type, so the cast fails and the
            ' result is False.
            Dim objTemp As PseudoTuple(Of T1, T2, T3) = TryCast(obj, PseudoTuple(Of T1, T2, T3))
            If IsNothing(objTemp) Then
                Return False
            End If

            If (Not IsNothing(objTemp.T1Prop) And (IsNothing(Me.T1Prop))) _
                Or (IsNothing(objTemp.T1Prop) And Not (IsNothing(Me.T1Prop))) Then
                Return False
            End If

            ' Example trace: ("a", 2, Nothing) against ("a", 3, Nothing). Position one keeps True
            ' and position two sets False. Position three passes the mismatch check and skips its
            ' Equals, so False is returned.
            Dim ObjsEqualTrig As Boolean = True

            If ObjsEqualTrig Then
                If Not IsNothing(objTemp.T1Prop) And Not IsNothing(Me.T1Prop) Then
                    ObjsEqualTrig = Me.T1Prop.Equals(objTemp.T1Prop)
                End If
            End If

            If (Not IsNothing(objTemp.T2Prop) And (IsNothing(Me.T2Prop))) _
               Or (IsNothing(objTemp.T2Prop) And Not (IsNothing(Me.T2Prop))) Then
                Return False
            End If

            If ObjsEqualTrig Then
                If Not IsNothing(objTemp.T2Prop) And Not IsNothing(Me.T2Prop) Then
                    ObjsEqualTrig = Me.T2Prop.Equals(objTemp.T2Prop)
                End If
            End If

            ' The third position's mismatch check runs even when the result is already False.
            ' Comparing against a tuple whose third value alone is Nothing therefore returns False
            ' here.
            If (Not IsNothing(objTemp.T3Prop) And (IsNothing(Me.T3Prop))) _
               Or (IsNothing(objTemp.T3Prop) And Not (IsNothing(Me.T3Prop))) Then
                Return False
            End If

            If ObjsEqualTrig Then
                If Not IsNothing(objTemp.T3Prop) And Not IsNothing(Me.T3Prop) Then
                    ObjsEqualTrig = Me.T3Prop.Equals(objTemp.T3Prop)
                End If
            End If

            Return ObjsEqualTrig
        End Function

    End Class

    ''' <summary>
    ''' Four-value holder offering only construction, per-position properties and the formatting
    ''' string. Without Equals or ToString overrides, Equals compares object references and ToString
    ''' yields the type name.
    ''' </summary>
    <DebuggerDisplay("T1Prop-{T1Prop}; T2Prop-{T2Prop}; T3Prop-{T3Prop}; T4Prop-{T4Prop}")>
    Public Class PseudoTuple(Of T1, T2, T3, T4)

        ''' <summary>
        ''' Fields keep their defaults until assigned. A new PseudoTuple(Of Integer, Integer,
        ''' Integer, Integer) formats as "0; 0; 0; 0".
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Stores the four values in order; none is validated.
        ''' </summary>
        Sub New(t1 As T1, t2 As T2, t3 As T3, t4 As T4)
            Me.T1Prop = t1
            Me.T2Prop = t2
            Me.T3Prop = t3
            Me.T4Prop = t4
        End Sub

        Private _T1Prop As T1
        Public Property T1Prop As T1
            Get
                Return _T1Prop
            End Get
            Set(value As T1)
                _T1Prop = value
            End Set
        End Property

        Private _T2Prop As T2
        Public Property T2Prop As T2
            Get
                Return _T2Prop
            End Get
            Set(value As T2)
                _T2Prop = value
            End Set
        End Property

        Private _T3Prop As T3
        Public Property T3Prop As T3
            Get
                Return _T3Prop
            End Get
            Set(value As T3)
                _T3Prop = value
            End Set
        End Property

        Private _T4Prop As T4
        Public Property T4Prop As T4
            Get
                Return _T4Prop
            End Get
            Set(value As T4)
                _T4Prop = value
            End Set
        End Property

        ''' <summary>
        ''' When set, this delegate alone produces ToStringProp. Leaving it Nothing selects the
        ''' built-in join.
        ''' </summary>
        Private _ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3, T4), String)
        Public Property ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3, T4), String)
            Get
                Return _ToStringFunc
            End Get
            Set(value As Func(Of PseudoTuple(Of T1, T2, T3, T4), String))
                _ToStringFunc = value
            End Set
        End Property

        Private _ToStringProp As String
        ''' <summary>
        ''' Evaluated afresh on every read, so changes to any value or to the formatter show up
        ''' immediately.
        ''' </summary>
        Public ReadOnly Property ToStringProp As String
            Get
                If Not IsNothing(Me.ToStringFunc) Then
                    Return Me.ToStringFunc.Invoke(Me)
                Else
                    ' Example: (Nothing, "b", Nothing, "d") yields "b; d". The first value adds
                    ' nothing, the third is skipped, and only one separator is inserted.
                    Dim ToStringRsltTemp As String = String.Empty

                    If Not IsNothing(Me.T1Prop) Then
                        ToStringRsltTemp = Me.T1Prop.ToString
                    End If

                    If Not IsNothing(Me.T2Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T2Prop.ToString
                    End If

                    If Not IsNothing(Me.T3Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T3Prop.ToString
                    End If

                    ' The last position follows the same rule, so the string ends with a separator
                    ' only when the last present value's own text is empty.
                    If Not IsNothing(Me.T4Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T4Prop.ToString
                    End If

                    Return ToStringRsltTemp
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Five-value holder. Like the four-value class it formats its values but has no value-based
    ''' equality, so two distinct instances with identical values are unequal under Equals.
    ''' </summary>
    <DebuggerDisplay("T1Prop-{T1Prop}; T2Prop-{T2Prop}; T3Prop-{T3Prop}; T4Prop-{T4Prop}; T5Prop-{T5Prop}")>
    Public Class PseudoTuple(Of T1, T2, T3, T4, T5)

        ''' <summary>
        ''' All five values start at their type defaults.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Stores the five values in order, without checks.
        ''' </summary>
        Sub New(t1 As T1, t2 As T2, t3 As T3, t4 As T4, t5 As T5)
            Me.T1Prop = t1
            Me.T2Prop = t2
            Me.T3Prop = t3
            Me.T4Prop = t4
            Me.T5Prop = t5
        End Sub

        Private _T1Prop As T1
        Public Property T1Prop As T1
            Get
                Return _T1Prop
            End Get
            Set(value As T1)
                _T1Prop = value
            End Set
        End Property

        Private _T2Prop As T2
        Public Property T2Prop As T2
            Get
                Return _T2Prop
            End Get
            Set(value As T2)
                _T2Prop = value
            End Set
        End Property

        Private _T3Prop As T3
        Public Property T3Prop As T3
            Get
                Return _T3Prop
            End Get
            Set(value As T3)
                _T3Prop = value
            End Set
        End Property

        Private _T4Prop As T4
        Public Property T4Prop As T4
            Get
                Return _T4Prop
            End Get
            Set(value As T4)
                _T4Prop = value
            End Set
        End Property

        Private _T5Prop As T5
        Public Property T5Prop As T5
            Get
                Return _T5Prop
            End Get
            Set(value As T5)
                _T5Prop = value
            End Set
        End Property

        ''' <summary>
        ''' Optional formatter invoked with this instance. Exceptions it throws reach the code
        ''' reading ToStringProp.
        ''' </summary>
        Private _ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5), String)
        Public Property ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5), String)
            Get
                Return _ToStringFunc
            End Get
            Set(value As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5), String))
                _ToStringFunc = value
            End Set
        End Property

        Private _ToStringProp As String
        ''' <summary>
        ''' Not cached: each read either walks the five values again or calls the formatter.
        ''' </summary>
        Public ReadOnly Property ToStringProp As String
            Get
                If Not IsNothing(Me.ToStringFunc) Then
                    Return Me.ToStringFunc.Invoke(Me)
                Else
                    ' Example: (1, Nothing, Nothing, Nothing, 5), with reference types in
                    ' positions two to four, yields "1; 5", since only non-Nothing values take
                    ' part.
                    Dim ToStringRsltTemp As String = String.Empty

                    If Not IsNothing(Me.T1Prop) Then
                        ToStringRsltTemp = Me.T1Prop.ToString
                    End If

                    If Not IsNothing(Me.T2Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T2Prop.ToString
                    End If

                    If Not IsNothing(Me.T3Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T3Prop.ToString
                    End If

                    If Not IsNothing(Me.T4Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T4Prop.ToString
                    End If

                    ' A fifth value whose ToString returns Nothing appends no visible text,
                    ' because VB's & operator treats a Nothing string as empty.
                    If Not IsNothing(Me.T5Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T5Prop.ToString
                    End If

                    Return ToStringRsltTemp
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Six-value holder with the same members as the five-value class: properties, constructors,
    ''' ToStringFunc and ToStringProp, and no Equals override.
    ''' </summary>
    <DebuggerDisplay("T1Prop-{T1Prop}; T2Prop-{T2Prop}; T3Prop-{T3Prop}; T4Prop-{T4Prop}; T5Prop-{T5Prop}; T6Prop-{T6Prop}")>
    Public Class PseudoTuple(Of T1, T2, T3, T4, T5, T6)

        ''' <summary>
        ''' Values start at their type defaults, so ToStringProp skips reference-type positions
        ''' until they are set.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Stores the six values in order. Nothing is accepted in any reference or nullable
        ''' position.
        ''' </summary>
        Sub New(t1 As T1, t2 As T2, t3 As T3, t4 As T4, t5 As T5, t6 As T6)
            Me.T1Prop = t1
            Me.T2Prop = t2
            Me.T3Prop = t3
            Me.T4Prop = t4
            Me.T5Prop = t5
            Me.T6Prop = t6
        End Sub

        Private _T1Prop As T1
        Public Property T1Prop As T1
            Get
                Return _T1Prop
            End Get
            Set(value As T1)
                _T1Prop = value
            End Set
        End Property

        Private _T2Prop As T2
        Public Property T2Prop As T2
            Get
                Return _T2Prop
            End Get
            Set(value As T2)
                _T2Prop = value
            End Set
        End Property

        Private _T3Prop As T3
        Public Property T3Prop As T3
            Get
                Return _T3Prop
            End Get
            Set(value As T3)
                _T3Prop = value
            End Set
        End Property

        Private _T4Prop As T4
        Public Property T4Prop As T4
            Get
                Return _T4Prop
            End Get
            Set(value As T4)
                _T4Prop = value
            End Set
        End Property

        Private _T5Prop As T5
        Public Property T5Prop As T5
            Get
                Return _T5Prop
            End Get
            Set(value As T5)
                _T5Prop = value
            End Set
        End Property

        Private _T6Prop As T6
        Public Property T6Prop As T6
            Get
                Return _T6Prop
            End Get
            Set(value As T6)
                _T6Prop = value
            End Set
        End Property

        ''' <summary>
        ''' Setting this back to Nothing restores the default join on the next read.
        ''' </summary>
        Private _ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5, T6), String)
        Public Property ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5, T6), String)
            Get
                Return _ToStringFunc
            End Get
            Set(value As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5, T6), String))
                _ToStringFunc = value
            End Set
        End Property

        Private _ToStringProp As String
        ''' <summary>
        ''' The getter keeps no state between calls.
        ''' </summary>
        Public ReadOnly Property ToStringProp As String
            Get
                If Not IsNothing(Me.ToStringFunc) Then
                    Return Me.ToStringFunc.Invoke(Me)
                Else
                    ' Example: ("a", "b", Nothing, Nothing, Nothing, "f") yields "a; b; f".
                    Dim ToStringRsltTemp As String = String.Empty

                    If Not IsNothing(Me.T1Prop) Then
                        ToStringRsltTemp = Me.T1Prop.ToString
                    End If

                    If Not IsNothing(Me.T2Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T2Prop.ToString
                    End If

                    If Not IsNothing(Me.T3Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T3Prop.ToString
                    End If

                    If Not IsNothing(Me.T4Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T4Prop.ToString
                    End If

                    If Not IsNothing(Me.T5Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T5Prop.ToString
                    End If

                    ' A Nullable(Of Integer) without a value in this last position boxes to
                    ' Nothing and is skipped, while a Nullable holding 0 prints "0".
                    If Not IsNothing(Me.T6Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T6Prop.ToString
                    End If

                    Return ToStringRsltTemp
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Seven-value holder. Formatting follows the same join rule, and Equals compares references
    ''' only.
    ''' </summary>
    <DebuggerDisplay("T1Prop-{T1Prop}; T2Prop-{T2Prop}; T3Prop-{T3Prop}; T4Prop-{T4Prop}; T5Prop-{T5Prop}; T6Prop-{T6Prop}; T7Prop-{T7Prop}")>
    Public Class PseudoTuple(Of T1, T2, T3, T4, T5, T6, T7)

        ''' <summary>
        ''' All seven values stay at their type defaults until assigned.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Stores the seven values in order.
        ''' </summary>
        Sub New(t1 As T1, t2 As T2, t3 As T3, t4 As T4, t5 As T5, t6 As T6, t7 As T7)
            Me.T1Prop = t1
            Me.T2Prop = t2
            Me.T3Prop = t3
            Me.T4Prop = t4
            Me.T5Prop = t5
            Me.T6Prop = t6
            Me.T7Prop = t7
        End Sub

        Private _T1Prop As T1
        Public Property T1Prop As T1
            Get
                Return _T1Prop
            End Get
            Set(value As T1)
                _T1Prop = value
            End Set
        End Property

        Private _T2Prop As T2
        Public Property T2Prop As T2
            Get
                Return _T2Prop
            End Get
            Set(value As T2)
                _T2Prop = value
            End Set
        End Property

        Private _T3Prop As T3
        Public Property T3Prop As T3
            Get
                Return _T3Prop
            End Get
            Set(value As T3)
                _T3Prop = value
            End Set
        End Property

        Private _T4Prop As T4
        Public Property T4Prop As T4
            Get
                Return _T4Prop
            End Get
            Set(value As T4)
                _T4Prop = value
            End Set
        End Property

        Private _T5Prop As T5
        Public Property T5Prop As T5
            Get
                Return _T5Prop
            End Get
            Set(value As T5)
                _T5Prop = value
            End Set
        End Property

        Private _T6Prop As T6
        Public Property T6Prop As T6
            Get
                Return _T6Prop
            End Get
            Set(value As T6)
                _T6Prop = value
            End Set
        End Property

        Private _T7Prop As T7
        Public Property T7Prop As T7
            Get
                Return _T7Prop
            End Get
            Set(value As T7)
                _T7Prop = value
            End Set
        End Property

        ''' <summary>
        ''' Per-instance formatter. When it is present, ToStringProp reads none of the seven values
        ''' itself; only the delegate does, if it chooses to.
        ''' </summary>
        Private _ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5, T6, T7), String)
        Public Property ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5, T6, T7), String)
            Get
                Return _ToStringFunc
            End Get
            Set(value As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5, T6, T7), String))
                _ToStringFunc = value
            End Set
        End Property

        Private _ToStringProp As String
        Public ReadOnly Property ToStringProp As String
            Get
                If Not IsNothing(Me.ToStringFunc) Then
                    Return Me.ToStringFunc.Invoke(Me)
                Else
                    ' Example with all seven positions as Integer 1 to 7: every value boxes to
                    ' non-Nothing, giving "1; 2; 3; 4; 5; 6; 7".
                    Dim ToStringRsltTemp As String = String.Empty

                    If Not IsNothing(Me.T1Prop) Then
                        ToStringRsltTemp = Me.T1Prop.ToString
                    End If

                    If Not IsNothing(Me.T2Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T2Prop.ToString
                    End If

                    If Not IsNothing(Me.T3Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T3Prop.ToString
                    End If

                    If Not IsNothing(Me.T4Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T4Prop.ToString
                    End If

                    If Not IsNothing(Me.T5Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T5Prop.ToString
                    End If

                    If Not IsNothing(Me.T6Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T6Prop.ToString
                    End If

                    ' The separator test looks at the text so far, so a run of leading values with
                    ' empty text never produces a leading "; ".
                    If Not IsNothing(Me.T7Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T7Prop.ToString
                    End If

                    Return ToStringRsltTemp
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Eight-value holder, built like the seven-value class with one more position.
    ''' </summary>
    <DebuggerDisplay("T1Prop-{T1Prop}; T2Prop-{T2Prop}; T3Prop-{T3Prop}; T4Prop-{T4Prop}; T5Prop-{T5Prop}; T6Prop-{T6Prop}; T7Prop-{T7Prop}; T8Prop-{T8Prop}")>
    Public Class PseudoTuple(Of T1, T2, T3, T4, T5, T6, T7, T8)

        ''' <summary>
        ''' All eight values stay at their type defaults until assigned.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Stores the eight values in order.
        ''' </summary>
        Sub New(t1 As T1, t2 As T2, t3 As T3, t4 As T4, t5 As T5, t6 As T6, t7 As T7, t8 As T8)
            Me.T1Prop = t1
            Me.T2Prop = t2
            Me.T3Prop = t3
            Me.T4Prop = t4
            Me.T5Prop = t5
            Me.T6Prop = t6
            Me.T7Prop = t7
            Me.T8Prop = t8
        End Sub

        Private _T1Prop As T1
        Public Property T1Prop As T1
            Get
                Return _T1Prop
            End Get
            Set(value As T1)
                _T1Prop = value
            End Set
        End Property

        Private _T2Prop As T2
        Public Property T2Prop As T2
            Get
                Return _T2Prop
            End Get
            Set(value As T2)
                _T2Prop = value
            End Set
        End Property

        Private _T3Prop As T3
        Public Property T3Prop As T3
            Get
                Return _T3Prop
            End Get
            Set(value As T3)
                _T3Prop = value
            End Set
        End Property

        Private _T4Prop As T4
        Public Property T4Prop As T4
            Get
                Return _T4Prop
            End Get
            Set(value As T4)
                _T4Prop = value
            End Set
        End Property

        Private _T5Prop As T5
        Public Property T5Prop As T5
            Get
                Return _T5Prop
            End Get
            Set(value As T5)
                _T5Prop = value
            End Set
        End Property

        Private _T6Prop As T6
        Public Property T6Prop As T6
            Get
                Return _T6Prop
            End Get
            Set(value As T6)
                _T6Prop = value
            End Set
        End Property

        Private _T7Prop As T7
        Public Property T7Prop As T7
            Get
                Return _T7Prop
            End Get
            Set(value As T7)
                _T7Prop = value
            End Set
        End Property

        Private _T8Prop As T8
        Public Property T8Prop As T8
            Get
                Return _T8Prop
            End Get
            Set(value As T8)
                _T8Prop = value
            End Set
        End Property

        ''' <summary>
        ''' When set, this formatter produces ToStringProp on its own; when Nothing, the default
        ''' join below is used.
        ''' </summary>
        Private _ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5, T6, T7, T8), String)
        Public Property ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5, T6, T7, T8), String)
            Get
                Return _ToStringFunc
            End Get
            Set(value As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5, T6, T7, T8), String))
                _ToStringFunc = value
            End Set
        End Property

        Private _ToStringProp As String
        Public ReadOnly Property ToStringProp As String
            Get
                If Not IsNothing(Me.ToStringFunc) Then
                    Return Me.ToStringFunc.Invoke(Me)
                Else
                    ' Example: eight String values that are all Nothing give "", and setting only
                    ' T8Prop = "z" gives "z".
                    Dim ToStringRsltTemp As String = String.Empty

                    If Not IsNothing(Me.T1Prop) Then
                        ToStringRsltTemp = Me.T1Prop.ToString
                    End If

                    If Not IsNothing(Me.T2Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T2Prop.ToString
                    End If

                    If Not IsNothing(Me.T3Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T3Prop.ToString
                    End If

                    If Not IsNothing(Me.T4Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T4Prop.ToString
                    End If

                    If Not IsNothing(Me.T5Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T5Prop.ToString
                    End If

                    If Not IsNothing(Me.T6Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T6Prop.ToString
                    End If

                    If Not IsNothing(Me.T7Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T7Prop.ToString
                    End If

                    ' The eighth value is checked last, so when present its text always ends the
                    ' joined string.
                    If Not IsNothing(Me.T8Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T8Prop.ToString
                    End If

                    Return ToStringRsltTemp
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Nine-value holder, the widest arity here, with the same join-based formatting and no value
    ''' equality.
    ''' </summary>
    <DebuggerDisplay("T1Prop-{T1Prop}; T2Prop-{T2Prop}; T3Prop-{T3Prop}; T4Prop-{T4Prop}; T5Prop-{T5Prop}; T6Prop-{T6Prop}; T7Prop-{T7Prop}; T8Prop-{T8Prop}; T9Prop-{T9Prop}")>
    Public Class PseudoTuple(Of T1, T2, T3, T4, T5, T6, T7, T8, T9)

        ''' <summary>
        ''' All nine values stay at their type defaults until assigned.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Stores the nine values in order. Each of the nine generic parameters can be a different
        ''' type.
        ''' </summary>
        Sub New(t1 As T1, t2 As T2, t3 As T3, t4 As T4, t5 As T5, t6 As T6, t7 As T7, t8 As T8, t9 As T9)
            Me.T1Prop = t1
            Me.T2Prop = t2
            Me.T3Prop = t3
            Me.T4Prop = t4
            Me.T5Prop = t5
            Me.T6Prop = t6
            Me.T7Prop = t7
            Me.T8Prop = t8
            Me.T9Prop = t9
        End Sub

        Private _T1Prop As T1
        Public Property T1Prop As T1
            Get
                Return _T1Prop
            End Get
            Set(value As T1)
                _T1Prop = value
            End Set
        End Property

        Private _T2Prop As T2
        Public Property T2Prop As T2
            Get
                Return _T2Prop
            End Get
            Set(value As T2)
                _T2Prop = value
            End Set
        End Property

        Private _T3Prop As T3
        Public Property T3Prop As T3
            Get
                Return _T3Prop
            End Get
            Set(value As T3)
                _T3Prop = value
            End Set
        End Property

        Private _T4Prop As T4
        Public Property T4Prop As T4
            Get
                Return _T4Prop
            End Get
            Set(value As T4)
                _T4Prop = value
            End Set
        End Property

        Private _T5Prop As T5
        Public Property T5Prop As T5
            Get
                Return _T5Prop
            End Get
            Set(value As T5)
                _T5Prop = value
            End Set
        End Property

        Private _T6Prop As T6
        Public Property T6Prop As T6
            Get
                Return _T6Prop
            End Get
            Set(value As T6)
                _T6Prop = value
            End Set
        End Property

        Private _T7Prop As T7
        Public Property T7Prop As T7
            Get
                Return _T7Prop
            End Get
            Set(value As T7)
                _T7Prop = value
            End Set
        End Property

        Private _T8Prop As T8
        Public Property T8Prop As T8
            Get
                Return _T8Prop
            End Get
            Set(value As T8)
                _T8Prop = value
            End Set
        End Property

        Private _T9Prop As T9
        Public Property T9Prop As T9
            Get
                Return _T9Prop
            End Get
            Set(value As T9)
                _T9Prop = value
            End Set
        End Property

        ''' <summary>
        ''' Optional formatter receiving this tuple; it overrides the built-in join whenever it is
        ''' not Nothing.
        ''' </summary>
        Private _ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5, T6, T7, T8, T9), String)
        Public Property ToStringFunc As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5, T6, T7, T8, T9), String)
            Get
                Return _ToStringFunc
            End Get
            Set(value As Func(Of PseudoTuple(Of T1, T2, T3, T4, T5, T6, T7, T8, T9), String))
                _ToStringFunc = value
            End Set
        End Property

        Private _ToStringProp As String
        Public ReadOnly Property ToStringProp As String
            Get
                If Not IsNothing(Me.ToStringFunc) Then
                    Return Me.ToStringFunc.Invoke(Me)
                Else
                    ' The default join produces at most nine value texts separated by at most
                    ' eight "; " separators.
                    Dim ToStringRsltTemp As String = String.Empty

                    If Not IsNothing(Me.T1Prop) Then
                        ToStringRsltTemp = Me.T1Prop.ToString
                    End If

                    If Not IsNothing(Me.T2Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T2Prop.ToString
                    End If

                    If Not IsNothing(Me.T3Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T3Prop.ToString
                    End If

                    If Not IsNothing(Me.T4Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T4Prop.ToString
                    End If

                    If Not IsNothing(Me.T5Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T5Prop.ToString
                    End If

                    If Not IsNothing(Me.T6Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T6Prop.ToString
                    End If

                    If Not IsNothing(Me.T7Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T7Prop.ToString
                    End If

                    If Not IsNothing(Me.T8Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T8Prop.ToString
                    End If

                    ' Example: with only T1Prop = "a" and T9Prop = "i" set, the result is "a; i".
                    If Not IsNothing(Me.T9Prop) Then
                        If Not String.IsNullOrEmpty(ToStringRsltTemp) Then
                            ToStringRsltTemp = ToStringRsltTemp & "; "
                        End If

                        ToStringRsltTemp = ToStringRsltTemp & Me.T9Prop.ToString
                    End If

                    Return ToStringRsltTemp
                End If
            End Get
        End Property

    End Class

End Namespace
