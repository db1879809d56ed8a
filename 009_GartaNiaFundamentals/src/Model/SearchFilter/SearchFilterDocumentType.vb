' Filters documents by document type, matching any of the selected DocumentType entries. ToFilter
' emits one contains clause per DocumentTypeId, joined with or and wrapped in parentheses.
' ToUserFriendlyFilter joins the types' names for display. ToXml and FromXml persist the selection
' under documentTypeList along with filterPosition and removable, resolving entries through the
' provider's DocumentType source. Clear empties the existing list in place.
Imports System.Xml

Namespace Model.SearchFilter


  Public Class SearchFilterDocumentType
    Inherits SearchFilterItem


#Region " Properties "

    ''' <summary>
    ''' Starts as an empty list, so a new filter has no selection and ToFilter returns String.Empty.
    ''' </summary>
    Private _DocumentTypeList As New GartaNiaObjectList(Of DocumentType)

    Public Property [DocumentTypeList]() As GartaNiaObjectList(Of Model.DocumentType)
      Get
        If Me._DocumentTypeList Is Nothing Then
          Me._DocumentTypeList = New GartaNiaObjectList(Of Model.DocumentType)()
        End If

        Return Me._DocumentTypeList
      End Get
      Set(ByVal value As GartaNiaObjectList(Of Model.DocumentType))
        Me._DocumentTypeList = value
      End Set
    End Property


#End Region

#Region "Constructors"

    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
    End Sub
    Public Shared Function Create(ByVal provider As Model.Provider) As SearchFilterDocumentType
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")


      Return New SearchFilterDocumentType(provider)
    End Function


#End Region

#Region " Functions "

    Default Public Overrides ReadOnly Property [ToFilter](ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        Dim retVal As String = String.Empty

        Dim filterString As String = String.Empty

        If Me._DocumentTypeList IsNot Nothing Then
          If Me._DocumentTypeList.Count = 0 Then Return String.Empty

          ' With ids 2 and 5, the loop builds "(fielddata_documenttype contains (2~~2)) or
          ' (fielddata_documenttype contains (5~~5)) or ".
          For Each entry As Model.DocumentType In Me._DocumentTypeList
            filterString = "(fielddata_documenttype contains (" + CStr(entry.DocumentTypeId) + "~~" + CStr(entry.DocumentTypeId) + "))"

            retVal &= filterString + " or "
          Next

          ' Trimming the characters space, o and r from both ends removes just the trailing " or
          ' ", since each clause is bounded by parentheses. The outer parentheses keep the
          ' or-group together when it is combined with other filters.
          retVal = retVal.Trim(" or ".ToCharArray)
          retVal = "(" + retVal + ")"
        End If

        Return retVal
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter() As List(Of FilterItem)
      Get
        Dim displayString As String = String.Empty
        If Me._DocumentTypeList IsNot Nothing Then
          ' An empty selection gives Nothing, while a Nothing list falls through to an item with
          ' an empty display string.
          If Me._DocumentTypeList.Count = 0 Then Return Nothing
          For Each entry As Model.DocumentType In Me._DocumentTypeList
            ' Names are separated and terminated by "; ", for example "Invoice; Offer; ".
            displayString &= entry.Name & "; "
          Next
        End If

        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@Document_DocumentType"), displayString, String.Empty)
      End Get
    End Property


    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      Me.SetAttribute(currentElement, "filterPosition", Me.FilterPosition)
      Me.SetAttribute(currentElement, "removable", Me.Removable)

      If Me._DocumentTypeList IsNot Nothing Then
        Me._DocumentTypeList.ToXml(currentElement, "documentTypeList")
      End If

      Return currentElement
    End Function

    Public Shared Function FromXml(ByVal provider As Model.Provider, ByVal currentElement As XmlElement) As SearchFilterDocumentType
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Dim retVal As New SearchFilterDocumentType(provider)


      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = SerializableObject.GetBoolean(currentElement, "removable")
      End If

      ' The whole list is replaced by what the list's FromXml returns for documentTypeList,
      ' whether or not that element is present.
      retVal._DocumentTypeList = GartaNiaObjectList(Of DocumentType).FromXml(provider.DocumentType, currentElement, "documentTypeList")
      Return retVal
    End Function

#End Region

#Region " Functions "

    Public Overrides Sub Clear()
      ' Clearing in place keeps the same list instance that callers may already hold through
      ' DocumentTypeList.
      If Me._DocumentTypeList IsNot Nothing Then
        Me._DocumentTypeList.Clear()
      End If
    End Sub
#End Region

  End Class
End Namespace
