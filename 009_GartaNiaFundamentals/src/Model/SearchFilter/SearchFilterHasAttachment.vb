' Filters by attachment status using a pipe-separated list of values in ArchivingActionString,
' plus a separate integer ArchivingAction that is shown to the user. ToFilter turns each non-empty
' value into a fielddata_hasattachment clause joined with "or", and ToUserFriendlyFilter shows the
' integer under a localized label. toXml and FromXml persist both values plus the position and the
' removable flag.
Imports System.Xml
Imports GartaNia.Fundamentals.Model
Imports System.Collections.Generic

Namespace Model.SearchFilter
Public Class SearchFilterHasAttachment
  Inherits SearchFilterItem

  ''' <summary>
  ''' Only this integer feeds the user-friendly text; the query is built only from
  ''' _ArchivingActionString.
  ''' </summary>
  Private _ArchivingAction As Integer
  Private _ArchivingActionString As String

  Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)

  End Sub

  #Region " Construction "

  Public Overloads Shared Function Create(ByVal provider As Provider) As SearchFilterHasAttachment

    If provider Is Nothing Then
      Throw New ArgumentNullException("provider")
    End If

    Dim searchFilter As New SearchFilterHasAttachment(provider)
    Return searchFilter

  End Function

  #End Region

  #Region " Public properties "
  Public Property ArchivingAction() As Integer
    Get
      Return _ArchivingAction
    End Get
    Set(ByVal Value As Integer)
      _ArchivingAction = Value
    End Set
  End Property

  Public Property ArchivingActionString() As String
    Get
      Return _ArchivingActionString
    End Get
    Set(ByVal Value As String)
      _ArchivingActionString = Value
    End Set
  End Property

  Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
    Get

      ' Null or empty text, which is what Clear produces, means no condition.
      If String.IsNullOrEmpty(ArchivingActionString) Then
        Return String.Empty
      End If

      Dim statusString As String = String.Empty
      Dim fullString As String = String.Empty

      ' Segments are used as written, and empty ones from doubled or trailing pipes are skipped.
      ' For "2|5|" the result is "((fielddata_hasattachment contains (2~~2)) or
      ' (fielddata_hasattachment contains (5~~5)))".
      For Each item As String In ArchivingActionString.Split("|"c)

        If Not String.IsNullOrEmpty(item) Then
          fullString = "(fielddata_hasattachment contains (" & item & "~~" & item & "))"
          statusString = statusString & fullString & " or "
        End If

      Next

      ' Trimming space, o and r characters from both ends drops the final " or ". Each clause
      ' starts with "(" and ends with ")", so the clause text is untouched.
      statusString = statusString.Trim(" or ".ToCharArray())
      statusString = "(" & statusString & ")"

      Return statusString

    End Get
  End Property

  Public Overrides ReadOnly Property ToUserFriendlyFilter() As System.Collections.Generic.List(Of FilterItem)
    Get
      ' Shows the integer as text, so after Clear the value reads "-1".
      Return FilterItem.CreateArrayFromItem(Label.GetLabel("@Property_HasAttachment"), Me.ArchivingAction.ToString, String.Empty)
    End Get
  End Property

  #End Region

  #Region " XML persistence "
  ''' <summary>
  ''' Writes the node of this object to the parent element.
  ''' </summary>
  ''' <param name="parentElement">The parent xml element</param>
  ''' <returns>The node as XML-element</returns>
  ''' <remarks></remarks>
  Public Overrides Function toXml(ByVal parentElement As XmlElement) As XmlElement

    Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
    setAttribute(currentElement, "archivingaction", Me.ArchivingAction)
    setAttribute(currentElement, "archivingActionString", ArchivingActionString)
		setAttribute(currentElement, "removable", Me.Removable)
		setAttribute(currentElement, "filterPosition", Me.FilterPosition)

    Return currentElement

  End Function

  Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As SearchFilterHasAttachment

    If provider Is Nothing Then
      Throw New argumentNullException("provider")
    End If

    Dim item As New SearchFilterHasAttachment(provider)

    ' ArchivingAction is read from the lowercase attribute archivingaction when present. toXml
    ' writes archivingaction, archivingActionString, removable and filterPosition.
    If currentElement.Attributes("archivingaction") IsNot Nothing Then item.ArchivingAction = getInteger(currentElement, "archivingaction")
    If currentElement.Attributes("removable") IsNot Nothing Then item.Removable = getBoolean(currentElement, "removable")
    If currentElement.Attributes("filterPosition") IsNot Nothing Then item.FilterPosition = getInteger(currentElement, "filterPosition")
    ' Each attribute is optional. A missing one leaves its property at the default, which is 0 for
    ' ArchivingAction and Nothing for the string.
    If currentElement.Attributes("archivingActionString") IsNot Nothing Then item.ArchivingActionString = getString(currentElement, "archivingActionString")

    Return item

  End Function

  #End Region

  Public Overrides Sub Clear()
    ' Sets ArchivingAction to -1 and empties the string, so ToFilter returns String.Empty.
    Me.ArchivingAction = -1
    Me.ArchivingActionString = String.Empty
  End Sub

End Class
End Namespace
