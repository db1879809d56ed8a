' Carries a free-text value and turns it into three forms: a "fielddata_cpr contains" query
' clause, a labelled item for display, and XML attributes for persistence. Create and FromXml are
' the two ways to get an instance, and both reject a null provider. FromXml reads back the text,
' filterPosition and removable attributes that ToXml writes.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model
Namespace Model.SearchFilter


  Public Class SearchFilterAddressBookCPR

    Inherits SearchFilterText

#Region "Life Cycle"

    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
    End Sub


    ''' <summary>
    ''' The constructor is Friend, so code outside this assembly must come through this factory or
    ''' FromXml.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As SearchFilterAddressBookCPR

      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim returnObject As New SearchFilterAddressBookCPR(provider)

      Return returnObject

    End Function

#End Region

#Region "Properties"

    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get
        ' An empty filter contributes no clause to the query.
        If IsEmpty() Then
          Return String.Empty
        End If

        ' Hyphens are removed and surrounding spaces trimmed, so a Text of " 123-456 " yields
        ' "(fielddata_cpr contains 123456)".
        Return "(fielddata_cpr contains " + Me.Text.Replace("-", "").Trim + ")"
      End Get
    End Property

    Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get
        ' The label is looked up through this filter's own provider.
        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@DNWE_CPR", Me.Provider), Me.Text, String.Empty)
      End Get
    End Property


#End Region

#Region "Serialization"

    Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim element As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(element, "text", Me.Text)
      SetAttribute(element, "filterPosition", Me.FilterPosition)
      SetAttribute(element, "removable", Removable)

      Return element
    End Function


    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterAddressBookCPR
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim returnObject As New SearchFilterAddressBookCPR(provider)

      ' Position and removable flag are assigned only when their attributes exist; otherwise the
      ' constructor's values stay. Text is read in every case.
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
