' Filters by file number using the free text inherited from SearchFilterText. ToFilter wraps
' non-empty Text in a fielddata_filenumber contains clause, and ToUserFriendlyFilter pairs a
' localized file-number label with the text. toXml and FromXml persist the position, the removable
' flag and the text.
Imports GartaNia.Fundamentals.Model
Imports System.Collections.Generic
Imports System.Xml

Namespace Model.SearchFilter
Public Class SearchFilterFileNumber
  Inherits SearchFilterText

  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub

	#Region " Construction "

  Public Overloads Shared Function Create(ByVal provider As Provider) As SearchFilterFileNumber

    If provider Is Nothing Then
      Throw New ArgumentNullException("provider")
    End If

    Dim searchFilter As New SearchFilterFileNumber(provider)
    Return searchFilter

  End Function

  #End Region

	Public Overrides ReadOnly Property ToUserFriendlyFilter() As List(Of FilterItem)
    Get
      ' The label is looked up with Provider, and the text is shown exactly as entered, with no
      ' value in the third slot.
      Return FilterItem.CreateArrayFromItem(Label.GetLabel("@File_FileNumber", Provider), Me.Text, String.Empty)
    End Get
	End Property

  #Region " XML persistence "
  ''' <summary>
  ''' Writes the node of this object to the parent element.
  ''' </summary>
  ''' <param name="parentElement">The parent xml element</param>
  ''' <returns>The node as XML-element</returns>
  ''' <remarks></remarks>
  Public Overrides Function toXml(ByVal parentElement As XmlElement) As XmlElement
    Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

    setAttribute(currentElement, "filterPosition", FilterPosition)
    setAttribute(currentElement, "removable", Removable)
    ' Text is written as an attribute so that FromXml can restore it with getString.
    setAttribute(currentElement, "text", Text)

    Return currentElement

  End Function

  ''' <summary>
  ''' Text goes into the clause unchanged, with no noise-word handling. For Text "A-17" the result
  ''' is "(fielddata_filenumber contains (A-17))", and null or empty Text yields String.Empty.
  ''' </summary>
  Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
    Get

      Dim searchString As String = String.Empty

      If Not String.IsNullOrEmpty(Text) Then
        searchstring = "(fielddata_filenumber contains (" & Text & "))"
      End If

      Return searchstring

    End Get
  End Property

  Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As SearchFilterFileNumber

    If provider Is Nothing Then
      Throw New argumentNullException("provider")
    End If

    Dim item As New SearchFilterFileNumber(provider)

    If currentElement.Attributes("filterPosition") IsNot Nothing Then item.FilterPosition = getInteger(currentElement, "filterPosition")
    If currentElement.Attributes("removable") IsNot Nothing Then item.Removable = getBoolean(currentElement, "removable")
    ' Unlike filterPosition and removable, text is read without first checking that the attribute
    ' exists.
    item.Text = getString(currentElement, "text")

    Return item

  End Function
  #End Region

End Class
End Namespace
