' Keeps a text value through XML round trips without using it in a search: ToFilter returns an
' empty string and ToUserFriendlyFilter returns Nothing, whatever the text holds. Create and
' FromXml build instances, and both reject a null provider.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model
Namespace Model.SearchFilter


  Public Class SearchFilterAddressbookCountry

    Inherits SearchFilterText

#Region "Life Cycle"

    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
    End Sub


    ''' <summary>
    ''' The constructor is Friend, so code outside this assembly must obtain instances here or
    ''' through FromXml.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As SearchFilterAddressbookCountry

      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim returnObject As New SearchFilterAddressbookCountry(provider)

      Return returnObject

    End Function

#End Region

#Region "Properties"


    ''' <summary>
    ''' Returns an empty string regardless of Text, so this filter contributes no clause.
    ''' </summary>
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
    ''' Adds text, position and removable flag to the element built by the base ToXml. FromXml reads
    ''' these same attribute names back.
    ''' </summary>
    Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim element As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(element, "text", Text)
      SetAttribute(element, "filterPosition", Me.FilterPosition)
      SetAttribute(element, "removable", Removable)

      Return element
    End Function


    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterAddressbookCountry
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim returnObject As New SearchFilterAddressbookCountry(provider)

      ' Position and removable flag are set only when their attributes exist; otherwise the
      ' constructor's values stay. Text is read unconditionally.
      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        returnObject.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        returnObject.Removable = SerializableObject.GetBoolean(currentElement, "removable")
      End If

      returnObject.Text = SerializableObject.GetString(currentElement, "text")

      Return returnObject
    End Function


#End Region

  End Class

End Namespace
