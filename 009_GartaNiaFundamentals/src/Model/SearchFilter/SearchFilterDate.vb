' Represents a date range filter backed by a CustomTimePeriod, which holds the real state.
' StartDate and EndDate hand out UTC values and store local fixed dates, pinning values near the
' period's extremes to the extremes themselves. ToXml stores the whole period as one string
' attribute. FromXml reads that attribute back, falls back to legacy startDate, endDate,
' startCheck and endCheck attributes, or otherwise clears the period. Create and ChangeDates keep
' the start no later than the end, and since ToFilter yields empty text here, the prefixed
' ToUserFriendlyFilter returns Nothing unless a subclass overrides ToFilter.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.AddressBook

Namespace Model.SearchFilter
Public Class SearchFilterDate
    Inherits SearchFilterItem

    Friend Sub New(ByVal provider As Model.Provider)
        MyBase.New(provider)
        Me._CustomTimePeriod = New CustomTimePeriod(provider)
    End Sub

    ''' <summary>
    ''' The given period is used as is and may be Nothing. The date getters then fall back to the
    ''' period's minimum and maximum, but the setters, StartCheck, EndCheck, ToXml and Clear all
    ''' read it without a check.
    ''' </summary>
    Friend Sub New(ByVal provider As Model.Provider, ByVal customTimePeriod As Model.CustomTimePeriod)
        MyBase.New(provider)
        Me._CustomTimePeriod = customTimePeriod
    End Sub

    Protected _CustomTimePeriod As CustomTimePeriod
    Public ReadOnly Property CustomTimePeriod() As CustomTimePeriod
        Get
            Return _CustomTimePeriod
        End Get
    End Property

    ''' <summary>
    ''' Reads DateFrom converted to UTC. Writing clears the from-shift and marks the constant
    ''' Unknown, so the period keeps a fixed start instead of a relative one.
    ''' </summary>
    Public Property StartDate() As Date
        Get
            If Me.CustomTimePeriod Is Nothing Then
                Return CustomTimePeriod.DateMinValue
            Else
                Return Me.CustomTimePeriod.DateFrom.ToUniversalTime
            End If

        End Get
        Set(ByVal value As Date)

            Me.CustomTimePeriod.ShiftFrom = 0
            Me.CustomTimePeriod.TimePeriodConstantFrom = CustomTimePeriod.TimePeriodConstant.Unknown

            ' Anything earlier than DateMinValue or up to 24 hours after it is stored as
            ' DateMinValue itself, so a minimum moved by a time-zone conversion still reads as the
            ' open start; assigning Date.MinValue always lands here.
            If value <= CustomTimePeriod.DateMinValue.AddHours(24) Then
                Me.CustomTimePeriod.FixedDateFrom = CustomTimePeriod.DateMinValue
            Else
                ' Other values are stored as local time, the counterpart of the ToUniversalTime in
                ' the getter.
                Me.CustomTimePeriod.FixedDateFrom = value.ToLocalTime
            End If
        End Set
    End Property

    Public Property EndDate() As Date
        Get
            If Me.CustomTimePeriod Is Nothing Then
                Return CustomTimePeriod.DateMaxValue
            Else
                Return Me.CustomTimePeriod.DateTo.ToUniversalTime
            End If

        End Get
        Set(ByVal value As Date)

            Me.CustomTimePeriod.ShiftTo = 0
            Me.CustomTimePeriod.TimePeriodConstantTo = CustomTimePeriod.TimePeriodConstant.Unknown

            ' Only values within 24 hours either side of DateMaxValue are pinned to it; a value
            ' beyond that window is still converted and stored.
            If CustomTimePeriod.DateMaxValue.AddHours(-24) <= value AndAlso value <= CustomTimePeriod.DateMaxValue.AddHours(24) Then
                Me.CustomTimePeriod.FixedDateTo = CustomTimePeriod.DateMaxValue
            Else
                Me.CustomTimePeriod.FixedDateTo = value.ToLocalTime
            End If

        End Set
    End Property

    ''' <summary>
    ''' Unlike StartDate, this gives DateFrom without UTC conversion; ToUserFriendlyFilter uses
    ''' these local values for its display text.
    ''' </summary>
    Public ReadOnly Property SimpleStartDate() As Date
        Get
            If Me.CustomTimePeriod Is Nothing Then
                Return CustomTimePeriod.DateMinValue
            Else
                Return Me.CustomTimePeriod.DateFrom
            End If

        End Get
    End Property

    Public ReadOnly Property SimpleEndDate() As Date
        Get
            If Me.CustomTimePeriod Is Nothing Then
                Return CustomTimePeriod.DateMaxValue
            Else
                Return Me.CustomTimePeriod.DateTo
            End If

        End Get
    End Property

    ''' <summary>
    ''' Reports the period's FromSelected flag, just as EndCheck reports ToSelected.
    ''' </summary>
    Public ReadOnly Property StartCheck() As Boolean
        Get
            Return Me.CustomTimePeriod.FromSelected
        End Get
    End Property

    Public ReadOnly Property EndCheck() As Boolean
        Get
            Return Me.CustomTimePeriod.ToSelected
        End Get
    End Property

#Region "Filter"

    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
        Get
            Return String.Empty
        End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter() As List(Of FilterItem)
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns an item with both dates in the current culture's short date pattern ("d") only when
    ''' ToFilter(False, Nothing) gives text. This class's ToFilter never does, so callers get
    ''' Nothing unless a subclass supplies the query text.
    ''' </summary>
    Protected Overloads ReadOnly Property ToUserFriendlyFilter(ByVal prefix As String) As List(Of FilterItem)
        Get

            '?? We don't need quotes
            If Not String.IsNullOrEmpty(Me.ToFilter(False, Nothing)) Then
                Return FilterItem.CreateArrayFromItem(prefix, Me.SimpleStartDate.ToString("d"), Me.SimpleEndDate.ToString("d"))
            End If

            Return Nothing
        End Get
    End Property
#End Region

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

        ' The period is written as a single string attribute, which both FromXml overloads pass to
        ' CustomTimePeriod.FromXmlString.
        SetAttribute(currentElement, "customTimePeriod", Me.CustomTimePeriod.ToXmlString)
        SetAttribute(currentElement, "filterPosition", Me.FilterPosition)
        SetAttribute(currentElement, "removable", Me.Removable)

        Return currentElement
    End Function

    ''' <summary>
    ''' Creates its own element named by name under parentElement without calling MyBase.ToXml, so
    ''' only these three attributes are written; the name-based FromXml overload looks the element
    ''' up by the same name.
    ''' </summary>
    Public Overloads Sub ToXml(ByVal parentElement As System.Xml.XmlElement, ByVal name As String)

        Dim currentElement As XmlElement
        currentElement = parentElement.OwnerDocument.CreateElement(name)

        SetAttribute(currentElement, "customTimePeriod", Me.CustomTimePeriod.ToXmlString)
        SetAttribute(currentElement, "filterPosition", Me.FilterPosition)
        SetAttribute(currentElement, "removable", Me.Removable)
        parentElement.AppendChild(currentElement)


    End Sub


    ''' <summary>
    ''' Scans only the direct children of parentElement and returns the first element whose name
    ''' equals name; with no children or no match it returns Nothing. This overload does not check
    ''' the provider.
    ''' </summary>
    Public Overloads Shared Function FromXml(ByVal provider As Model.Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As SearchFilterDate

        If parentElement.HasChildNodes Then
            For Each node As XmlNode In parentElement.ChildNodes
                If node.Name = name Then

                    Dim currentElement As XmlElement = TryCast(node, XmlElement)
                    If Not currentElement Is Nothing Then
                        Dim searchFilterDate As New SearchFilterDate(provider)

                        With searchFilterDate

                            If currentElement.Attributes.Item("filterPosition") IsNot Nothing Then
                                .FilterPosition = GetInteger(currentElement, "filterPosition")
                            End If
                            If currentElement.Attributes.Item("removable") IsNot Nothing Then
                                .Removable = GetBoolean(currentElement, "removable")
                            End If

                            If currentElement.Attributes.Item("customTimePeriod") IsNot Nothing Then
                                ' The parsed period replaces the one the constructor created.
                                ._CustomTimePeriod = Model.CustomTimePeriod.FromXmlString(provider, GetString(currentElement, "customTimePeriod"))
                            Else

                                ' Old way to handle custom time period
                                If currentElement.Attributes.Item("startDate") IsNot Nothing AndAlso
                                   currentElement.Attributes.Item("endDate") IsNot Nothing AndAlso
                                   currentElement.Attributes.Item("startCheck") IsNot Nothing AndAlso
                                   currentElement.Attributes.Item("endCheck") IsNot Nothing Then

                                    ' Any failure while reading the dates is swallowed, and a date
                                    ' set before the failure is kept. An empty startDate becomes
                                    ' Date.MinValue and an empty endDate the open maximum.
                                    Try
                                        ' startCheck and endCheck only have to be present, because
                                        ' their values are never read. Both dates go through the
                                        ' setters, so Date.MinValue and DateMaxValue are pinned to
                                        ' the period's own extremes and other dates become fixed
                                        ' local dates.
                                        If Not String.IsNullOrEmpty(GetString(currentElement, "startDate")) Then
                                            .StartDate = GetDate(currentElement, "startDate")
                                        Else
                                            .StartDate = Date.MinValue
                                        End If

                                        If Not String.IsNullOrEmpty(GetString(currentElement, "endDate")) Then
                                            .EndDate = GetDate(currentElement, "endDate")
                                        Else
                                            .EndDate = Model.CustomTimePeriod.DateMaxValue
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        ' Applied after the dates, so whatever
                                        ' SetTimePeriodConstant sets takes effect over the Unknown
                                        ' constants the setters left; any exception while reading
                                        ' or applying dateInterval falls back to -1.
                                        ._CustomTimePeriod.SetTimePeriodConstant(GetInteger(currentElement, "dateInterval"))
                                    Catch ex As Exception
                                        ._CustomTimePeriod.SetTimePeriodConstant(-1)
                                    End Try

                                Else
                                    ' We customTimePeriod object is already initialized @ New, so just clear and return !!!!!
                                    ._CustomTimePeriod.Clear()

                                End If
                            End If

                        End With

                        Return searchFilterDate
                    End If

                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the given element itself rather than searching its children, and unlike the name-based
    ''' overload it rejects a missing provider.
    ''' </summary>
    Public Overloads Shared Function FromXml(ByVal provider As Model.Provider, ByVal currentElement As System.Xml.XmlElement) As SearchFilterDate

        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Dim searchFilterDate As New SearchFilterDate(provider)

        With searchFilterDate
            If currentElement.Attributes.Item("filterPosition") IsNot Nothing Then
                .FilterPosition = GetInteger(currentElement, "filterPosition")
            End If
            If currentElement.Attributes.Item("removable") IsNot Nothing Then
                .Removable = GetBoolean(currentElement, "removable")
            End If

            If currentElement.Attributes.Item("customTimePeriod") IsNot Nothing Then
                ._CustomTimePeriod = Model.CustomTimePeriod.FromXmlString(provider, GetString(currentElement, "customTimePeriod"))
            Else

                ' Old way to handle custom time period
                If currentElement.Attributes.Item("startDate") IsNot Nothing AndAlso
                currentElement.Attributes.Item("endDate") IsNot Nothing AndAlso
                currentElement.Attributes.Item("startCheck") IsNot Nothing AndAlso
                currentElement.Attributes.Item("endCheck") IsNot Nothing Then

                    ' The same legacy handling as in the name-based overload, and the two copies
                    ' must be changed together to stay in step.
                    Try
                        If Not String.IsNullOrEmpty(GetString(currentElement, "startDate")) Then
                            .StartDate = GetDate(currentElement, "startDate")
                        Else
                            .StartDate = Date.MinValue
                        End If

                        If Not String.IsNullOrEmpty(GetString(currentElement, "endDate")) Then
                            .EndDate = GetDate(currentElement, "endDate")
                        Else
                            .EndDate = Model.CustomTimePeriod.DateMaxValue
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ._CustomTimePeriod.SetTimePeriodConstant(GetInteger(currentElement, "dateInterval"))
                    Catch ex As Exception
                        ._CustomTimePeriod.SetTimePeriodConstant(-1)
                    End Try

                Else

                    ' We customTimePeriod object is already initialized @ New, so just clear and return !!!!!
                    ._CustomTimePeriod.Clear()

                End If
            End If

        End With

        Return searchFilterDate

    End Function

#Region "Fundamnetals"
    ''' <summary>
    ''' Clears the period, then writes its cleared DateFrom and DateTo back through the setters,
    ''' which also zero both shifts, set both constants to Unknown and apply the pinning to the
    ''' extremes.
    ''' </summary>
    Public Overrides Sub Clear()
        Me.CustomTimePeriod.Clear()
        Me.StartDate = Me.CustomTimePeriod.DateFrom
        Me.EndDate = Me.CustomTimePeriod.DateTo
    End Sub

    ''' <summary>
    ''' Uses the given period directly and swaps reversed bounds; when a swap happens, both ends
    ''' become fixed dates through the setters.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Model.Provider,
                                  ByVal customTimePeriod As CustomTimePeriod) As SearchFilterDate
        Dim searchFilterDate = New SearchFilterDate(provider, customTimePeriod)
        ChangeDates(searchFilterDate)
        Return searchFilterDate
    End Function

    Public Overrides Sub Reload()
        ' We intentionally don't call Reload form SerachFilterItem ( since time shifts should remain ) !!!!!
    End Sub

#End Region

#Region " Utility "
    ' If the first SearchFilterDate is after the second one
    ' They are swapped
    Public Shared Sub ChangeDates(ByRef searchFilterDate As SearchFilterDate)
        ' Compares the UTC StartDate and EndDate and writes them back only when the start is
        ' later, so the later start becomes the end. Equal or ordered dates leave the period,
        ' shifts included, untouched, and Nothing is ignored.
        If searchFilterDate Is Nothing Then Exit Sub

        With searchFilterDate

            Dim d1 = .StartDate
            Dim d2 = .EndDate

            If d1 > d2 Then
                Dim tmp = d1
                d1 = d2
                d2 = tmp

                .StartDate = d1
                .EndDate = d2

            End If
        End With
    End Sub

    Public Shared Sub ChangeDates(ByRef dateFrom As Date, ByRef dateTo As Date)
        ' Swaps the caller's two variables through ByRef only when dateFrom is later; equal dates
        ' stay as they are.
        If dateFrom > dateTo Then
            Dim tmp = dateFrom
            dateFrom = dateTo
            dateTo = tmp
        End If
        Exit Sub
    End Sub
#End Region

End Class

End Namespace
