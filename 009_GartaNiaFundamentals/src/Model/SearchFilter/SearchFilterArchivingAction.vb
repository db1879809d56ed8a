' Turns a pipe-separated ArchivingActionString into an OR of "fielddata_archivingaction contains"
' clauses. It also shows the integer ArchivingAction as a labelled display item and persists both
' values with position and removable flag as XML attributes. The two properties are independent:
' ToFilter reads only the string and ToUserFriendlyFilter reads only the integer. Clear resets
' both, setting the integer to -1 and the string to empty.
Imports System.Collections.Generic
Imports System.Text
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model

Namespace Model.SearchFilter

  Public Class SearchFilterArchivingAction

    Inherits SearchFilterItem

#Region "Life Cycle"

    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
    End Sub


    ''' <summary>
    ''' The constructor is Friend, so code outside this assembly must come through this factory or
    ''' FromXml.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As SearchFilterArchivingAction

      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim returnObject As New SearchFilterArchivingAction(provider)

      Return returnObject

    End Function


#End Region

#Region "Properties"

    ''' <summary>
    ''' Used only for display and persistence; it does not affect the query clause.
    ''' </summary>
    Public Property ArchivingAction() As Integer

    ''' <summary>
    ''' Holds the values that drive ToFilter, separated by the pipe character.
    ''' </summary>
    Public Property ArchivingActionString() As String

    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get
        ' A null or empty string contributes no clause.
        If String.IsNullOrEmpty(ArchivingActionString) Then
          Return String.Empty
        End If

        Dim result As String = String.Empty
        Dim tmpResult As String = String.Empty

        ' Segments are split on "|", and empty segments such as the middle one in "3||5" are
        ' skipped.
        Dim tmpList() As String = ArchivingActionString.Split("|"c)

        For Each tmpText As String In tmpList

          If Not String.IsNullOrEmpty(tmpText) Then

            ' Each value appears on both sides of "~~". A string of "3|5" becomes
            ' "((fielddata_archivingaction contains (3~~3)) or (fielddata_archivingaction contains
            ' (5~~5)))" after the trim and wrap below.
            tmpResult = "(fielddata_archivingaction contains (" & tmpText & "~~" & tmpText & "))"

            result &= tmpResult & " or "

          End If

        Next

        ' Trimming the characters space, o and r removes the trailing " or " and stops at the
        ' closing parenthesis of the last term.
        result = result.Trim(" or ".ToCharArray)
        result = "(" & result & ")"

        Return result
      End Get
    End Property

    Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get

        ' The label is resolved without passing a provider, and the value shown is the integer,
        ' not the string used in ToFilter.
        Return FilterItem.CreateArrayFromItem(Fundamentals.Label.GetLabel("@General_MarkedForSA"), Me.ArchivingAction.ToString, String.Empty)

      End Get
    End Property

#End Region

#Region "Serialization"

    Overrides Function ToXml(parentElement As XmlElement) As XmlElement

      Dim element As XmlElement = MyBase.ToXml(parentElement)

      ' Attributes are matched by name, so the order here need not match the order FromXml reads
      ' them.
      SetAttribute(element, "archivingaction", Me.ArchivingAction)
      SetAttribute(element, "archivingActionString", Me.ArchivingActionString)
      SetAttribute(element, "removable", Me.Removable)
      SetAttribute(element, "filterPosition", Me.FilterPosition)

      Return element

    End Function


    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterArchivingAction
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim returnObject As New SearchFilterArchivingAction(provider)

      ' Each attribute is applied only when present. A missing one leaves the default, which is 0
      ' for ArchivingAction and Nothing for ArchivingActionString.
      If currentElement.Attributes("archivingaction") IsNot Nothing Then
        returnObject.ArchivingAction = SerializableObject.GetInteger(currentElement, "archivingaction")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        returnObject.Removable = SerializableObject.GetBoolean(currentElement, "removable")
      End If

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        returnObject.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("archivingActionString") IsNot Nothing Then
        returnObject.ArchivingActionString = SerializableObject.GetString(currentElement, "archivingActionString")
      End If

      Return returnObject
    End Function

#End Region

#Region "Public Functions"

    Public Overrides Sub Clear()
      ' After Clear, ToFilter returns an empty string because the string is empty; the -1 changes
      ' only what ToUserFriendlyFilter displays.
      Me.ArchivingAction = -1
      Me.ArchivingActionString = String.Empty
    End Sub

#End Region

  End Class

End Namespace
