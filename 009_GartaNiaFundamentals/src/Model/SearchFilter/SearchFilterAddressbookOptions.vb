' Holds no search value of its own. Clear does nothing, ToFilter returns an empty string and
' ToUserFriendlyFilter returns Nothing, so only the position and removable flag are carried
' through XML round trips. Create and FromXml produce instances, and both reject a null provider.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model

Namespace Model.SearchFilter


  Public NotInheritable Class SearchFilterAddressbookOptions

    Inherits SearchFilterItem

#Region "Lifecycle"

    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The constructor is Friend, so code outside this assembly must use this factory or FromXml.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As SearchFilterAddressbookOptions

      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim returnObject As New SearchFilterAddressbookOptions(provider)

      Return returnObject

    End Function


#End Region

#Region "Properties"

    ''' <summary>
    ''' There is no state beyond position and removable flag, so Clear leaves everything as is.
    ''' </summary>
    Public Overrides Sub Clear()
      'nothing here
    End Sub

    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get
        Return String.Empty
      End Get
    End Property


    Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get
        Return Nothing
      End Get
    End Property

#End Region

#Region "Serialization"

    ''' <summary>
    ''' Only position and removable flag are written; the filter has no text attribute.
    ''' </summary>
    Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim element As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(element, "filterPosition", Me.FilterPosition)
      SetAttribute(element, "removable", Me.Removable)

      Return element
    End Function


    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterAddressbookOptions
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim returnObject As New SearchFilterAddressbookOptions(provider)

      ' Each attribute is applied only when present; a missing one keeps the constructor's value.
      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        returnObject.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        returnObject.Removable = SerializableObject.GetBoolean(currentElement, "removable")
      End If

      Return returnObject
    End Function


#End Region

  End Class

End Namespace
