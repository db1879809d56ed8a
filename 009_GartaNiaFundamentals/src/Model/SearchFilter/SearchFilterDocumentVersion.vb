' Filters documents by a version range kept in the inherited StartValue and EndValue strings.
' ToFilter fills in defaults for missing or zero bounds and converts both bounds with
' DocumentVersion.ConvertFromStringToInteger. It then hands them to
' SearchFilterItem.GetSearchString for the fielddata_documentversion field. ToUserFriendlyFilter
' shows the bounds as entered, and ToXml and FromXml persist them with filterPosition and
' removable.
Imports System.Xml

Namespace Model.SearchFilter


  Public Class SearchFilterDocumentVersion
    Inherits SearchFilterDouble

#Region "Constructors"


    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Model.Provider) As SearchFilterDocumentVersion
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")


      Return New SearchFilterDocumentVersion(provider)
    End Function

#End Region

#Region " Functions "

    Default Public Overrides ReadOnly Property [ToFilter](ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        Dim retVal As String = String.Empty

        ' No clause is produced unless at least one bound is non-empty.
        If (Not String.IsNullOrEmpty(Me.StartValue)) OrElse (Not String.IsNullOrEmpty(Me.EndValue)) Then
          Dim startvalue As String = Me.StartValue
          Dim endvalue As String = Me.EndValue

          ' Only an empty start or exactly "0" becomes "0.1"; a start of "0.0" is passed on
          ' unchanged.
          If String.IsNullOrEmpty(Me.StartValue) OrElse Me.StartValue = "0" Then
            startvalue = "0.1"
          End If
          ' An empty end, "0" or "0.0" becomes "999.999". StartValue "" with EndValue "2.0" gives
          ' the range "0.1" to "2.0", and StartValue "1.5" with EndValue "" gives "1.5" to
          ' "999.999".
          If String.IsNullOrEmpty(Me.EndValue) OrElse Me.EndValue = "0" OrElse Me.EndValue = "0.0" Then
            endvalue = "999.999"
          End If

          ' Both bounds are converted to integer form before GetSearchString builds the range
          ' text, which is then wrapped in parentheses.
          retVal = "(" + SearchFilterItem.GetSearchString(Model.DocumentVersion.ConvertFromStringToInteger(startvalue).ToString, Model.DocumentVersion.ConvertFromStringToInteger(endvalue).ToString, "fielddata_documentversion", Enums.Designer.BaseFieldType.DOCUMENTVERSION, False) + ")"
        End If

        Return retVal
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter() As List(Of FilterItem)
      Get
        ' Shows the raw values, so a defaulted bound appears empty here rather than as 0.1 or
        ' 999.999.
        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@document_documentversion"), Me.StartValue, Me.EndValue)
      End Get
    End Property

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      Me.SetAttribute(currentElement, "startValue", Me.StartValue)
      Me.SetAttribute(currentElement, "endValue", Me.EndValue)
      Me.SetAttribute(currentElement, "filterPosition", Me.FilterPosition)
      Me.SetAttribute(currentElement, "removable", Me.Removable)


      Return currentElement
    End Function

    Public Shared Function FromXml(ByVal provider As Model.Provider, ByVal currentElement As XmlElement) As SearchFilterDocumentVersion
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Dim retVal As New SearchFilterDocumentVersion(provider)

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = SerializableObject.GetBoolean(currentElement, "removable")
      End If

      ' Each bound is overwritten only when its attribute exists; otherwise it keeps the
      ' String.Empty initial value from SearchFilterDouble.
      If currentElement.Attributes("startValue") IsNot Nothing Then
        retVal.StartValue = SerializableObject.GetString(currentElement, "startValue")
      End If

      If currentElement.Attributes("endValue") IsNot Nothing Then
        retVal.EndValue = SerializableObject.GetString(currentElement, "endValue")
      End If

      Return retVal
    End Function

#End Region

  End Class
End Namespace
