' Defines a filter item that adds no clause to the search query and no entry to the user-facing
' summary. Its only state is the position and removable flags inherited from SearchFilterItem.
' ToXml writes those two flags as attributes on the element the base class creates, and FromXml
' reads them back under the same attribute names, so the two methods must change together.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.HierachyItems

Namespace Model.SearchFilter

    Public NotInheritable Class SearchFilterOUOptions
        Inherits SearchFilterItem

#Region "Constructors"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Public factory. The constructor is Friend, so code outside the assembly gets instances
        ''' only from here or from FromXml. Throws ArgumentNullException when provider is Nothing.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As SearchFilterOUOptions
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return New SearchFilterOUOptions(provider)

        End Function

#End Region

#Region "SearchFilterItem Members"

        ''' <summary>
        ''' Returns an empty string whatever the arguments are, so this item never narrows a
        ''' composed query.
        ''' </summary>
        Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
            Get
                'standard return value
                Return String.Empty
            End Get
        End Property

        Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
            Get
                ' Returns Nothing rather than an empty list, so any code that combines the
                ' summaries of several filters must allow for a missing list.
                Return Nothing
            End Get
        End Property

#End Region


        ''' <summary>Resets all internal variables to their default value.</summary>
        Public Overrides Sub Clear()

        End Sub

#Region "Serialization"

        ''' <summary>
        ''' Persists only the position and the removable flag, because the class holds no other
        ''' state.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim filterElement = MyBase.ToXml(parentElement)
            SetAttribute(filterElement, "filterPosition", FilterPosition)
            SetAttribute(filterElement, "removable", Removable)
            Return filterElement

        End Function

        ''' <summary>
        ''' Both attributes are optional. When one is absent, the property keeps the value the
        ''' constructor left. Only provider is checked, so a Nothing currentElement raises
        ''' NullReferenceException at the first attribute lookup.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterOUOptions
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

            Dim filter As New SearchFilterOUOptions(provider)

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
