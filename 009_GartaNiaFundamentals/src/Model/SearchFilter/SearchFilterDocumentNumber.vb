' Filters documents by document number, using the free text held in the inherited Text property.
' ToFilter wraps a non-empty Text in a contains clause, and ToUserFriendlyFilter labels it for
' display. ToXml and FromXml persist Text, filterPosition and removable as attributes.
Imports System.Text
Imports System.Xml

Namespace Model.SearchFilter


  Public Class SearchFilterDocumentNumber
    Inherits SearchFilterText

#Region "Constructors"


    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Model.Provider) As SearchFilterDocumentNumber
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")


      Return New SearchFilterDocumentNumber(provider)
    End Function

#End Region

#Region " Functions "

    Public Overrides ReadOnly Property ToUserFriendlyFilter() As List(Of FilterItem)
      Get
        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@Document_Number"), Me.Text, String.Empty)
      End Get
    End Property

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      Me.SetAttribute(currentElement, "filterPosition", Me.FilterPosition)
      Me.SetAttribute(currentElement, "removable", Me.Removable)

      ' Written under the attribute name text, which is the name FromXml reads back.
      Me.SetAttribute(currentElement, "text", Me.Text)

      Return currentElement
    End Function

    Default Public Overrides ReadOnly Property [ToFilter](ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        Dim retVal As String = String.Empty

        ' Null or empty Text means no condition, so callers get String.Empty.
        If (Not String.IsNullOrEmpty(Me.Text)) Then
          ' Text is inserted verbatim, so "INV-7" gives "(fielddata_documentnumber contains
          ' (INV-7))".
          retVal = "(fielddata_documentnumber contains (" + Me.Text + "))"
        End If

        Return retVal
      End Get
    End Property

    Public Shared Function FromXml(ByVal provider As Model.Provider, ByVal currentElement As XmlElement) As SearchFilterDocumentNumber
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Dim retVal As New SearchFilterDocumentNumber(provider)

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = SerializableObject.GetBoolean(currentElement, "removable")
      End If

      ' Unlike filterPosition and removable, text is read without first checking that the
      ' attribute exists.
      retVal.Text = SerializableObject.GetString(currentElement, "text")

      Return retVal
    End Function

#End Region

  End Class
End Namespace
