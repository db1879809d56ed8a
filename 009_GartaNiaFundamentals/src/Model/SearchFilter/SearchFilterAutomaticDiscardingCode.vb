' Builds a search filter that matches items whose automatic discarding code id is any one of a
' chosen list, renders it as query text and as a labelled user-facing item, and saves and restores
' it as XML. Instances come from Create or FromXml, and both reject a missing provider. The
' private list is the state every member shares. ToFilter, ToUserFriendlyFilter, ToXml and Clear
' read the field directly, so a list set to Nothing through the property setter counts as absent
' for them and is not recreated.
Imports System.Xml

Namespace Model.SearchFilter
Public Class SearchFilterAutomaticDiscardingCode
    Inherits SearchFilterItem

    ''' <summary>
    ''' Friend, so callers outside the assembly go through Create or FromXml, which check the
    ''' provider first.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As SearchFilterAutomaticDiscardingCode
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New SearchFilterAutomaticDiscardingCode(provider)
    End Function

    ''' <summary>
    ''' Starts as an empty list; the setter accepts Nothing, and only the property getter swaps
    ''' Nothing for a new empty list.
    ''' </summary>
    Private _AutomaticDiscardingCodeList As GartaNiaObjectList(Of AutomaticDiscardingCode) = New GartaNiaObjectList(Of AutomaticDiscardingCode)
    Public Property AutomaticDiscardingCodeList() As GartaNiaObjectList(Of AutomaticDiscardingCode)
        Get
            If _AutomaticDiscardingCodeList Is Nothing Then
                _AutomaticDiscardingCodeList = New GartaNiaObjectList(Of AutomaticDiscardingCode)
            End If
            Return _AutomaticDiscardingCodeList
        End Get
        Set(ByVal value As GartaNiaObjectList(Of AutomaticDiscardingCode))
            _AutomaticDiscardingCodeList = value
        End Set
    End Property

#Region " Filter "
    Public Overrides ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String
        Get

            Dim ls_Filter As String = String.Empty

            Dim ls_Item As String = String.Empty

            ' With no list the result stays empty, and an empty list returns empty at once, so a
            ' bare "()" is never produced.
            If _AutomaticDiscardingCodeList IsNot Nothing Then

                If _AutomaticDiscardingCodeList.Count = 0 Then
                    Return String.Empty
                End If

                For Each AutomaticDiscardingCode As AutomaticDiscardingCode In _AutomaticDiscardingCodeList

                    ' Each code becomes a range whose two ends are the same id, which is an exact
                    ' match; id 5 gives (fielddata_automaticdiscardingcodeid contains (5~~5)), the
                    ' same text that FilterAutomaticDiscardingCodeId, Contains and Range in
                    ' SearchFilterConstants would build.
                    ls_Item = "(fielddata_automaticdiscardingcodeid contains (" & AutomaticDiscardingCode.AutomaticDiscardingCodeId & "~~" & AutomaticDiscardingCode.AutomaticDiscardingCodeId & "))"
                    ls_Filter &= ls_Item & " or "

                Next

                ' Trim removes any of the characters ' ', 'o' and 'r' from both ends, not the
                ' substring; it works because every item starts with '(' and ends with ')', so ids
                ' 5 and 7 end up as ((... (5~~5)) or (... (7~~7))).
                ls_Filter = ls_Filter.Trim(" or ".ToCharArray)
                ls_Filter = "(" & ls_Filter & ")"

            End If

            Return ls_Filter
        End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter() As List(Of FilterItem)
        Get
            Dim out As String = String.Empty

            If Me._AutomaticDiscardingCodeList IsNot Nothing Then

                ' An empty list gives Nothing, but a Nothing list still yields an item with empty
                ' text; names keep a trailing separator, so A and B give "A; B; ".
                If Me._AutomaticDiscardingCodeList.Count = 0 Then
                    Return Nothing
                End If

                For Each _AutomaticDiscardingCode As AutomaticDiscardingCode In _AutomaticDiscardingCodeList
                    out &= _AutomaticDiscardingCode.Name & "; "
                Next

            End If

            Return FilterItem.CreateArrayFromItem(Label.GetLabel("@General_DiscardingCode", New String() {}), out, String.Empty)

        End Get
    End Property
#End Region

#Region " Serialization "
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "filterPosition", Me.FilterPosition)
        SetAttribute(currentElement, "removable", Me.Removable)

        If Me._AutomaticDiscardingCodeList IsNot Nothing Then
            ' Written as the child automaticDiscardingCodeList, the same name FromXml reads back
            ' through provider.AutomaticDiscardingCode.
            Me._AutomaticDiscardingCodeList.ToXml(currentElement, "automaticDiscardingCodeList")
        End If

        Return currentElement
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterAutomaticDiscardingCode
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Dim searchFilterAutomaticDiscardingCode As SearchFilterAutomaticDiscardingCode
        searchFilterAutomaticDiscardingCode = New SearchFilterAutomaticDiscardingCode(provider)

        With searchFilterAutomaticDiscardingCode

            ' A missing filterPosition or removable attribute leaves whatever value the
            ' constructor gave.
            If currentElement.Attributes.Item("filterPosition") IsNot Nothing Then
                .FilterPosition = GetInteger(currentElement, "filterPosition")
            End If

            If currentElement.Attributes.Item("removable") IsNot Nothing Then
                .Removable = GetBoolean(currentElement, "removable")
            End If

            ._AutomaticDiscardingCodeList = GartaNiaObjectList(Of AutomaticDiscardingCode).FromXml(provider.AutomaticDiscardingCode, currentElement, "automaticDiscardingCodeList")

        End With

        Return searchFilterAutomaticDiscardingCode
    End Function
#End Region

#Region "Fundamentals"

    Public Overrides Sub Clear()
        If _AutomaticDiscardingCodeList IsNot Nothing Then
            ' Empties the existing list in place, so any other holder of the same list instance
            ' sees it cleared too.
            _AutomaticDiscardingCodeList.Clear()
        End If

    End Sub
#End Region

End Class
End Namespace
