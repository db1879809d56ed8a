' Builds a search clause from a pipe-separated list of values, with one clause per value on
' fielddata_haswebpage and the clauses joined with OR. It also saves and restores its settings as
' XML attributes. FromXml builds an instance with the same constructor as Create and copies over
' only the attributes that exist, so missing ones keep their defaults. Clear empties the value
' string, which makes ToFilter return an empty string.
Imports System.Xml

Namespace Model.SearchFilter
Public Class SearchFilterHasWebPage
    Inherits SearchFilterText

#Region "Constructor and factory method"

    Friend Sub New(provider As Model.Provider)

        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Throws ArgumentNullException for a null provider before it reaches the base constructor.
    ''' </summary>
    Public Shared Function Create(provider As Model.Provider) As SearchFilterHasWebPage

        If provider Is Nothing Then

            Throw New ArgumentNullException("provider")

        End If

        Return New SearchFilterHasWebPage(provider)
    End Function

#End Region


#Region "Public properties"

    Public Property YesNoActionFilter As Integer


    ''' <summary>
    ''' Holds the values as one string separated by pipes. ToFilter emits one OR-joined clause for
    ''' each non-empty segment.
    ''' </summary>
    Public Property YesNoActionFilterString As String
    ''' <summary>
    ''' Returns filter to be added to search query
    ''' </summary>
    Default Public Overrides ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String
        Get

            ' A null or empty value string gives no clause at all, which is the state Clear leaves
            ' behind.
            If String.IsNullOrEmpty(YesNoActionFilterString) Then

                Return String.Empty

            End If
            Dim filter As String = String.Empty
            Dim aFilter As String = String.Empty
            ' Each non-empty segment X becomes (fielddata_haswebpage contains (X~~X)) followed by
            ' " or ". Empty segments from doubled or trailing pipes are skipped.
            For Each aYesNoActionFilterString As String In YesNoActionFilterString.Split("|"c)

                If Not String.IsNullOrEmpty(aYesNoActionFilterString) Then

                    aFilter = "(fielddata_haswebpage contains (" + aYesNoActionFilterString + "~~" + aYesNoActionFilterString + "))"
                    filter += aFilter + " or "

                End If

            Next

            ' Trim removes any run of the characters space, o and r from both ends. This strips
            ' the final " or " and stops at the closing parenthesis of the last clause.
            filter = filter.Trim(" or ".ToCharArray)
            ' Wraps the whole OR chain as one group. For "1|0" the result is
            ' ((fielddata_haswebpage contains (1~~1)) or (fielddata_haswebpage contains (0~~0))).
            filter = "(" + filter + ")"

            ToFilter = filter
        End Get
    End Property
    ''' <summary>
    ''' Gets a user friendly item to show
    ''' </summary>
    Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
        Get

            Return FilterItem.CreateArrayFromItem(Label.GetLabel("@General_HasWebPage", Provider), Text, String.Empty)
        End Get
    End Property


    ''' <summary>
    ''' Adds the value string, the removable flag and the position to the element built by the base
    ''' class.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

        ToXml = MyBase.ToXml(parentElement)

        SetAttribute(ToXml, "yesNoActionFilterString", YesNoActionFilterString)
        SetAttribute(ToXml, "removable", Removable)
        SetAttribute(ToXml, "filterPosition", FilterPosition)

    End Function

    Public Shared Function FromXml(provider As Model.Provider, currentElement As XmlElement) As SearchFilterHasWebPage

        If provider Is Nothing Then

            Throw New ArgumentNullException("provider")

        End If

        ' Each attribute is copied only when the element carries it, so absent ones keep the
        ' values the constructor gives.
        FromXml = New SearchFilterHasWebPage(provider)

        If currentElement.Attributes("yesNoActionFilter") IsNot Nothing Then

            FromXml.YesNoActionFilter = GetInteger(currentElement, "yesNoActionFilter")

        End If

        If currentElement.Attributes("removable") IsNot Nothing Then

            FromXml.Removable = GetBoolean(currentElement, "removable")

        End If

        If currentElement.Attributes("filterPosition") IsNot Nothing Then

            FromXml.FilterPosition = GetInteger(currentElement, "filterPosition")

        End If

        If currentElement.Attributes("yesNoActionFilterString") IsNot Nothing Then

            FromXml.YesNoActionFilterString = GetString(currentElement, "yesNoActionFilterString")

        End If

    End Function

    Public Overrides Sub Clear()

        YesNoActionFilter = -1
        YesNoActionFilterString = String.Empty

    End Sub

#End Region

End Class
End Namespace
