' Defines a filter item that carries no search condition. ToFilter yields an empty string,
' ToUserFriendlyFilter yields Nothing, and IsEmpty reports False. Only the position and removable
' flags persist: ToXml writes them as attributes and FromXml reads the same names back, so both
' must change together.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.SearchFilter
    Public Class SearchFilterSearchLocation
        Inherits SearchFilterItem

#Region "Constructors"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Public factory. The constructor is Friend, so outside callers create instances here or
        ''' through FromXml. A Nothing provider raises ArgumentNullException.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As SearchFilterSearchLocation
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return New SearchFilterSearchLocation(provider)

        End Function

#End Region

#Region "SearchFilterItem Members"

        ''' <summary>
        ''' Returns an empty string for any arguments, so this item never narrows the query.
        ''' </summary>
        Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
            Get
                'standard return value
                Return String.Empty
            End Get
        End Property

        Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
            Get
                ' Nothing, not an empty list, so code merging summaries must handle a missing
                ' list.
                Return Nothing
            End Get
        End Property

#End Region

        ''' <summary>Resets all internal variables to their default value.</summary>
        Public Overrides Sub Clear()
        End Sub

        ''' <summary>
        ''' Reports the filter as not empty regardless of its state, which is the opposite of
        ''' SearchFilterText's IsEmpty when its text is unset.
        ''' </summary>
        Protected Function IsEmpty() As Boolean
            Return False
        End Function

#Region "Serialization"

        ''' <summary>
        ''' Only the two flags are written, because the class has no other state.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim filterElement = MyBase.ToXml(parentElement)
            SetAttribute(filterElement, "filterPosition", FilterPosition)
            SetAttribute(filterElement, "removable", Removable)

            Return filterElement
        End Function

        ''' <summary>
        ''' Each attribute is optional, and an absent one leaves the constructor's value in place.
        ''' Only provider is checked, so a Nothing currentElement throws at the first attribute
        ''' lookup.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterSearchLocation
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

            Dim filter As New SearchFilterSearchLocation(provider)

            If currentElement.Attributes("filterPosition") IsNot Nothing Then
                filter.FilterPosition = GetInteger(currentElement, "filterPosition")

            End If
            If currentElement.Attributes("removable") IsNot Nothing Then
                filter.Removable = GetBoolean(currentElement, "removable")

            End If

            Return filter

        End Function

#End Region

    End Class
End Namespace
