' Filters documents by status, matching any of the selected DocumentStatus entries. ToFilter turns
' each entry's DocumentStatusId into a contains clause and joins them with or.
' ToUserFriendlyFilter lists the statuses' Status text. ToXml and FromXml persist the selection as
' documentStatusList alongside filterPosition and removable, resolving entries through the
' provider's DocumentStatus source. Clear empties the list without replacing it.
Imports System.Xml

Namespace Model.SearchFilter


  Public Class SearchFilterDocumentStatus
    Inherits SearchFilterItem


#Region " Properties "

    ''' <summary>
    ''' Unlike the format and type filters, this field starts as Nothing. It is created only by the
    ''' property getter, the setter or FromXml.
    ''' </summary>
    Private _DocumentStatusList As GartaNiaObjectList(Of Model.DocumentStatus)

    Public Property [DocumentStatusList]() As GartaNiaObjectList(Of Model.DocumentStatus)
      Get
        If Me._DocumentStatusList Is Nothing Then
          Me._DocumentStatusList = New GartaNiaObjectList(Of Model.DocumentStatus)()
        End If

        Return Me._DocumentStatusList
      End Get
      Set(ByVal value As GartaNiaObjectList(Of Model.DocumentStatus))
        Me._DocumentStatusList = value
      End Set
    End Property


#End Region

#Region "Constructors"

    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Model.Provider) As SearchFilterDocumentStatus
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")


      Return New SearchFilterDocumentStatus(provider)
    End Function


#End Region

#Region " Functions "

    Default Public Overrides ReadOnly Property [ToFilter](ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        Dim retVal As String = String.Empty

        Dim fieldString As String = String.Empty
        Dim filterString As String = String.Empty

        ' While the list is Nothing the filter returns String.Empty, and an empty list also
        ' returns String.Empty early.
        If Me._DocumentStatusList IsNot Nothing Then
          If Me._DocumentStatusList.Count = 0 Then Return String.Empty

          For Each entry As Model.DocumentStatus In Me._DocumentStatusList
            ' The id appears on both sides of "~~", so id 4 gives "(fielddata_status contains
            ' (4~~4))".
            filterString = "(fielddata_status contains (" + CStr(entry.DocumentStatusId) + "~~" + CStr(entry.DocumentStatusId) + "))"
            retVal &= filterString + " or "
          Next

          ' Only the trailing " or " is removed, because trimming the characters space, o and r
          ' stops at the closing ")" of the last clause. Ids 4 and 7 give "((fielddata_status
          ' contains (4~~4)) or (fielddata_status contains (7~~7)))".
          retVal = retVal.Trim(" or ".ToCharArray)
          retVal = "(" + retVal + ")"
        End If

        Return retVal
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter() As List(Of FilterItem)
      Get
        Dim displayString As String = String.Empty
        If Me._DocumentStatusList IsNot Nothing Then
          ' An empty list yields Nothing, but a Nothing list still yields a labelled item whose
          ' display string is empty.
          If Me._DocumentStatusList.Count = 0 Then Return Nothing
          For Each entry As Model.DocumentStatus In Me._DocumentStatusList
            displayString &= entry.Status & "; "
          Next
        End If
        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@Document_Status"), displayString, String.Empty)
      End Get
    End Property

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      Me.SetAttribute(currentElement, "filterPosition", Me.FilterPosition)
      Me.SetAttribute(currentElement, "removable", Me.Removable)

      ' When the list was never created, no documentStatusList element is written at all.
      If Me._DocumentStatusList IsNot Nothing Then
        Me._DocumentStatusList.ToXml(currentElement, "documentStatusList")
      End If

      Return currentElement
    End Function

    Public Shared Function FromXml(ByVal provider As Model.Provider, ByVal currentElement As XmlElement) As SearchFilterDocumentStatus
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")


      Dim retVal As New SearchFilterDocumentStatus(provider)

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = SerializableObject.GetBoolean(currentElement, "removable")
      End If

      ' The field is always assigned from the element, replacing the Nothing initial value with
      ' whatever the list's FromXml returns.
      retVal._DocumentStatusList = GartaNiaObjectList(Of Model.DocumentStatus).FromXml(provider.DocumentStatus, currentElement, "documentStatusList")

      Return retVal
    End Function


#End Region

#Region " Functions "

    Public Overrides Sub Clear()
      If Me._DocumentStatusList IsNot Nothing Then
        Me._DocumentStatusList.Clear()
      End If
    End Sub
#End Region

  End Class
End Namespace
