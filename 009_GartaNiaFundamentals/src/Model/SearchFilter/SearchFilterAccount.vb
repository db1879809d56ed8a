' Represents an account search filter item that contributes an empty filter string. Its
' user-friendly form is a single entry labelled with the account picker label and an empty value.
' Its XML form adds filterPosition and removable attributes to the element the base class writes.
' FromXml reads each attribute back only when it is present. Clear has no state to reset.
Imports System.Xml

Namespace Model.SearchFilter
Public Class SearchFilterAccount : Inherits SearchFilterItem
#Region " Friend Constructors "
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
#End Region
#Region " Public Constructors "
    Public Shared Shadows Function Create(ByVal provider As Provider) As SearchFilterAccount
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New SearchFilterAccount(provider)
    End Function
#End Region
#Region " Public Properties "
    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
        Get
            Dim result As String = String.Empty
            Dim fieldCode As String = String.Empty
            Return result
        End Get
    End Property
    Public Overrides ReadOnly Property ToUserFriendlyFilter() As System.Collections.Generic.List(Of FilterItem)
        Get
            Dim result As String = String.Empty

            ' The value passed is empty, so only the label carries meaning in the friendly list.
            Return FilterItem.CreateArrayFromItem(GartaNia.Fundamentals.Label.GetLabel("@SKI_AccountPicker"), result, String.Empty)
        End Get
    End Property
#End Region
#Region " Public Methods "
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        ' The base class creates and appends the element; this method only adds its two
        ' attributes, whose names must match FromXml.
        Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "filterPosition", FilterPosition)
        SetAttribute(currentElement, "removable", Removable)

        Return currentElement
    End Function
    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As SearchFilterAccount
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Dim result As New SearchFilterAccount(provider)

        ' Checks for each attribute before reading it, so a missing one leaves the constructor's
        ' default in place.
        If currentElement.Attributes("filterPosition") IsNot Nothing Then
            result.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
        End If

        If currentElement.Attributes("removable") IsNot Nothing Then
            result.Removable = SerializableObject.GetBoolean(currentElement, "removable")
        End If

        Return result
    End Function
    Public Overrides Sub Clear()

    End Sub
#End Region
End Class
End Namespace
