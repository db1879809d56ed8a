' Holds a list of contact positions and ORs them into one query clause, joins them into a
' semicolon-separated display item, and persists them as a nested XML list. ToFilter and
' ToUserFriendlyFilter read the backing field directly, while the public property re-creates an
' empty list on read if it was set to Nothing. FromXml restores position, removable flag and the
' list that ToXml wrote under the name "contactPositionList".
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model

Namespace Model.SearchFilter


  Public Class SearchFilterAddressbookPosition

    Inherits SearchFilterItem

#Region "Life Cycle"

    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
    End Sub


    ''' <summary>
    ''' The constructor is Friend, so code outside this assembly obtains instances here or through
    ''' FromXml.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As SearchFilterAddressbookPosition

      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim returnObject As New SearchFilterAddressbookPosition(provider)

      Return returnObject

    End Function

#End Region

#Region "Properties"

    Private _ContactPositionList As GartaNiaObjectList(Of AddressBook.ContactPosition) = New GartaNiaObjectList(Of AddressBook.ContactPosition)

    ''' <summary>
    ''' The getter replaces a Nothing field with a new empty list, so readers of the property never
    ''' receive Nothing; the setter still accepts Nothing.
    ''' </summary>
    Public Property ContactPositionList() As GartaNiaObjectList(Of AddressBook.ContactPosition)
      Get
        If (_ContactPositionList Is Nothing) Then
          _ContactPositionList = New GartaNiaObjectList(Of AddressBook.ContactPosition)
        End If

        Return _ContactPositionList
      End Get

      Set(ByVal value As GartaNiaObjectList(Of AddressBook.ContactPosition))
        _ContactPositionList = value
      End Set
    End Property

    ''' <summary>
    ''' Each position becomes its own "contains" term, and the terms are joined with "or". For
    ''' Manager and Clerk the loop builds "(position contains Manager) or (position contains Clerk)
    ''' or ", and the trim and wrap below turn this into "((position contains Manager) or (position
    ''' contains Clerk))".
    ''' </summary>
    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get

        Dim result As String = String.Empty
        Dim tmpResult As String = String.Empty

        ' A Nothing field yields an empty string, and an empty list returns early, so no clause is
        ' produced in either case.
        If _ContactPositionList IsNot Nothing Then
          If _ContactPositionList.Count = 0 Then
            Return String.Empty
          End If

          For Each contactPosition As AddressBook.ContactPosition In _ContactPositionList

            tmpResult = "(position contains " & contactPosition.Position & ")"
            result &= tmpResult & " or "
          Next

          ' Trim strips the characters space, o and r from both ends. It removes the trailing " or
          ' " and stops at the closing parenthesis of the last term; the leading parenthesis
          ' guards the start.
          result = result.Trim(" or ".ToCharArray)
          result = "(" & result & ")"

        End If

        Return result

      End Get
    End Property

    Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get
        Dim result As String = String.Empty

        ' An empty list gives Nothing, but a Nothing field skips this block and still returns an
        ' item with empty text.
        If _ContactPositionList IsNot Nothing Then
          If _ContactPositionList.Count = 0 Then
            Return Nothing
          End If

          For Each contactPosition As AddressBook.ContactPosition In _ContactPositionList
            ' Every entry gets a trailing separator, so Manager and Clerk display as "Manager;
            ' Clerk; ".
            result &= contactPosition.Position & "; "
          Next

        End If
        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@general_position"), result, String.Empty)

      End Get
    End Property

#End Region

#Region "Serialization"

    Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim element As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(element, "filterPosition", Me.FilterPosition)
      SetAttribute(element, "removable", Me.Removable)

      ' The list is written as a child structure under "contactPositionList", the name FromXml
      ' reads.
      If _ContactPositionList IsNot Nothing Then _ContactPositionList.ToXml(element, "contactPositionList")

      Return element
    End Function


    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterAddressbookPosition
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim returnObject As New SearchFilterAddressbookPosition(provider)

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        returnObject.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        returnObject.Removable = SerializableObject.GetBoolean(currentElement, "removable")
      End If

      ' The list is rebuilt through the provider's ContactPosition member and replaces the default
      ' empty list created with the instance.
      returnObject.ContactPositionList = GartaNiaObjectList(Of AddressBook.ContactPosition).FromXml(provider.ContactPosition, currentElement, "contactPositionList")


      Return returnObject
    End Function


#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Empties the existing list in place rather than replacing it, so anyone holding the same list
    ''' object sees it cleared.
    ''' </summary>
    Public Overrides Sub Clear()
      If (_ContactPositionList IsNot Nothing) Then
        _ContactPositionList.Clear()
      End If

    End Sub

#End Region

  End Class

End Namespace
