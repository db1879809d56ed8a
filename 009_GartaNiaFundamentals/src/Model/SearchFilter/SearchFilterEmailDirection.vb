' Filters mail by direction using two independent flags, Sent and Received. ToFilter maps the four
' flag combinations to one fielddata_emaildirection clause or to an empty string, and Clear resets
' both flags. toXml and FromXml round-trip the flags as sent and received attributes alongside
' filterPosition and removable.
Imports System.Xml
Imports GartaNia.Fundamentals.Model
Imports System.Collections.Generic

Namespace Model.SearchFilter
Public Class SearchFilterEmailDirection
  Inherits SearchFilterItem

#Region " Private members "

#End Region

  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub

	#Region " Construction "

  Public Overloads Shared Function Create(ByVal provider As Provider) As SearchFilterEmailDirection

    If provider Is Nothing Then
      Throw New ArgumentNullException("provider")
    End If

    Dim searchFilter As New SearchFilterEmailDirection(provider)
    Return searchFilter

  End Function


  #End Region

  #Region " Public methods "
	Public Overrides Sub Clear()
    ' With both flags false, ToFilter returns String.Empty, so a cleared filter adds no condition.
    Sent = False
    Received = False
	End Sub
	#End Region

	#Region " Public properties "

  Public Property Sent() As Boolean
  Public Property Received() As Boolean

  ''' <summary>
  ''' Neither skipXFilter nor noiseWords is consulted. Each branch puts two numbers joined by ~~
  ''' inside the contains clause: both flags give 1~~9, Sent alone gives 9~~9, Received alone gives
  ''' 1~~1, and neither flag gives an empty string.
  ''' </summary>
  Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
    Get

      Dim strResult As String = String.Empty

      If Sent AndAlso Received Then
        strResult = "((fielddata_emaildirection contains (" & CInt(1).ToString & "~~" & CInt(9).ToString & ")))" 'searchstring for emails with incoming email or with outgoing attachment
      ElseIf Sent AndAlso Not Received Then
        strResult = "((fielddata_emaildirection contains (" & CInt(9).ToString & "~~" & CInt(9).ToString & ")))" 'searchstring for emails with outgoing email
      ElseIf Not Sent And Received Then
        strResult = "((fielddata_emaildirection contains (" & CInt(1).ToString & "~~" & CInt(1).ToString & ")))" 'searchstring for emails with incoming email
      Else
        strResult = String.Empty
      End If

      Return strResult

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

    ' The position and the removable flag are written before the direction flags. FromXml reads
    ' each one only when its attribute exists.
    setAttribute(currentElement, "filterPosition", FilterPosition)
    setAttribute(currentElement, "removable", Removable)
    setAttribute(CurrentElement, "sent", Sent)
    setAttribute(CurrentElement, "received", Received)

    Return currentElement

  End Function

  Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As SearchFilterEmailDirection

    If provider Is Nothing Then
      Throw New argumentNullException("provider")
    End If

    Dim item As New SearchFilterEmailDirection(provider)

    If currentElement.Attributes("filterPosition") IsNot Nothing Then item.FilterPosition = getInteger(currentElement, "filterPosition")
    If currentElement.Attributes("removable") IsNot Nothing Then item.Removable = getBoolean(currentElement, "removable")
    ' A missing sent or received attribute leaves that flag at its default, False.
    If currentElement.Attributes("sent") IsNot Nothing Then item.Sent = getBoolean(currentElement, "sent")
    If currentElement.Attributes("received") IsNot Nothing Then item.Received = getBoolean(currentElement, "received")
    Return item

  End Function
  #End Region

	Public Overrides ReadOnly Property ToUserFriendlyFilter() As System.Collections.Generic.List(Of FilterItem)
    Get
      ' Returns Nothing rather than a list, so callers get no user-friendly description for this
      ' filter.
      Return Nothing
    End Get
	End Property

End Class
End Namespace
